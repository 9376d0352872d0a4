' Stand-in for the maker's Polymorphes control (the main window's framework: menu, actions, data
' screens), written from its callers in src/ (Samarkand, Gutemberg, Config, GA_Events, CodeEditor).
Imports System.Reflection

Namespace PolymorpheRévolution
    Public Class Polymorphes
        Inherits UserControl

        Public WithEvents PMnu As Polymorphe3.PolyMenu
        Public WithEvents Spc_Double As SplitContainer
        Public WithEvents Btn_Close As Button
        Private Tc_Sp As TabControl
        Private _CurrentPolymorphe As Polymorphe

        Public Property LastLoadObject As Object
        Public Property SpeechRecognition As Boolean
        Public Property Tactile As Boolean

        Public Sub New()
            Spc_Double = New SplitContainer With {.Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal, .Panel2Collapsed = True}
            Tc_Sp = New TabControl With {.Dock = DockStyle.Fill}
            Spc_Double.Panel2.Controls.Add(Tc_Sp)
            PMnu = New Polymorphe3.PolyMenu With {.Dock = DockStyle.Top, .Pols = Me}
            Btn_Close = New Button With {.Text = "X", .Dock = DockStyle.Right, .Width = 30, .BackColor = SystemColors.Control}
            PMnu.Controls.Add(Btn_Close)
            Controls.Add(Spc_Double)
            Controls.Add(PMnu)
        End Sub

        Public Sub Init()
            PMnu.LoadMenu()
        End Sub

        Public ReadOnly Property PolyMenu As Polymorphe3.PolyMenu
            Get
                Return PMnu
            End Get
        End Property

        Public Property CurrentPolymorphe As Polymorphe
            Get
                Return _CurrentPolymorphe
            End Get
            Set(value As Polymorphe)
                _CurrentPolymorphe = value
            End Set
        End Property

        Public ReadOnly Property CurrentPol As Polymorphe
            Get
                Return _CurrentPolymorphe
            End Get
        End Property

        Public Property CurrentPolyGrid As PolyGrid
            Get
                Return If(_CurrentPolymorphe Is Nothing, Nothing, _CurrentPolymorphe.PgGrid)
            End Get
            Set(value As PolyGrid)
                If value IsNot Nothing Then _CurrentPolymorphe = value.Pol
            End Set
        End Property

        Public ReadOnly Property CurrentDatarow As DataRow
            Get
                Return If(_CurrentPolymorphe Is Nothing, Nothing, _CurrentPolymorphe.CurrentDr)
            End Get
        End Property

        Public ReadOnly Property StatusInformation As ToolStripItem
            Get
                Return GlobalFunctions.StInfos
            End Get
        End Property

        Public ReadOnly Property StatusProgression As ToolStripProgressBar
            Get
                Return GlobalFunctions.StProgress
            End Get
        End Property

        ''' <summary>Replaces {$FIELD} by the quoted values of FIELD over the selected rows of the current screen, then the other {FIELD}s as ReplaceAccodance does.</summary>
        Public Sub GetValue(ByRef Value As Object, Optional Ask As Boolean = True)
            If Value Is Nothing OrElse IsDBNull(Value) Then Return
            Dim S As String = Value
            Dim G = CurrentPolyGrid
            If G IsNot Nothing Then
                For Each M As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(S, "\{\$([^}]+)\}")
                    Dim L As New List(Of String)
                    For Each Dr In G.SelectedDatarows
                        If Dr.Table.Columns.Contains(M.Groups(1).Value) Then L.Add("'" & Dr(M.Groups(1).Value).ToString.Replace("'", "''") & "'")
                    Next
                    S = S.Replace(M.Value, String.Join(",", L))
                Next
            End If
            GlobalFunctions.ReplaceAccodance(CurrentPolymorphe, S, Ask)
            Value = S
        End Sub

#Region "Actions"
        Public Sub TestActionForUser()
            Dim Dt = Polymorphe3.GlobalPolymorphe.Query("SELECT * FROM SYS_ACTION_USER WHERE UTILISATEUR = USER_NAME()", "SYS_ACTION_USER")
            If Dt Is Nothing Then Return
            For Each Dr As DataRow In Dt.Select()
                Dim Id As Guid = Dr("ID_ACTION")
                Dr.Delete()
                GlobalFunctions.Pold.SaveDatarow(Dr)
                RunAction(Id)
            Next
        End Sub

        Friend Function ActionParams(Id As Guid) As Collection
            Dim Sl As New Collection
            For Each Dr As DataRow In Polymorphe3.GlobalPolymorphe.Query("SELECT PARAMETRE, VALEUR FROM SYS_ACTION_PARAM2 WHERE ID_ACTION = @p0", "SYS_ACTION_PARAM2", Id).Rows
                If Not Sl.Contains(Dr("PARAMETRE")) Then Sl.Add(If(IsDBNull(Dr("VALEUR")), "", Dr("VALEUR")), Dr("PARAMETRE"))
            Next
            Return Sl
        End Function

        Private Shared Function Param(Sl As Collection, Key As String) As String
            Return If(Sl.Contains(Key), Sl(Key).ToString, "")
        End Function

        ''' <summary>Runs an action; an error goes to the program's handler (Erreur.txt), from the menu, the queue or the start alike.</summary>
        Friend Sub RunAction(Id As Guid)
            Try
                Dim Dt = Polymorphe3.GlobalPolymorphe.Query("SELECT TYPE FROM SYS_ACTION2 WHERE ID = @p0", "SYS_ACTION2", Id)
                If Dt.Rows.Count = 0 Then Return
                Dim Sl = ActionParams(Id)
                Select Case Dt.Rows(0)("TYPE").ToString
                    Case "Polymorphe"
                        LoadPolymorphe(Param(Sl, "Id"), Param(Sl, "Where"))
                    Case "Etat"
                        LoadReport(Sl)
                    Case "Fonction Séquoia"
                        RunSequoiaFunction(Param(Sl, "Id"), Param(Sl, "Parameter"))
                    Case "Fonction Perso"
                        OnExecPersoFunction(Param(Sl, "Id"))
                End Select
            Catch ex As Exception
                Application.OnThreadException(ex)
            End Try
        End Sub

        Friend Shared Function ProgramType(Name As String) As Type
            For Each A In AppDomain.CurrentDomain.GetAssemblies()
                Dim T = A.GetType(Name, False)
                If T IsNot Nothing Then Return T
            Next
            Return Nothing
        End Function

        Private Sub LoadReport(Sl As Collection)
            Dim Sp As Form = Activator.CreateInstance(ProgramType("Sequoia.SecondPanel"))
            Dim G As Object = Activator.CreateInstance(ProgramType("Sequoia.Gutemberg"))
            G.Dock = DockStyle.Fill
            G.SPanel = Sp
            G.Pols = Me
            G.Pold = GlobalFunctions.Pold
            Sp.Controls.Find("Pnl_Tc", True)(0).Controls.Add(G)
            Sp.Text = Param(Sl, "FileName")
            LastLoadObject = G
            If G.LoadData(Sl) Then Sp.Show() Else Sp.Dispose()
        End Sub

        Private Sub RunSequoiaFunction(Name As String, Values As String)
            Dim T = ProgramType("Sequoia.SequoiaFunctions")
            Dim Sq = Activator.CreateInstance(T, GlobalFunctions.Pold)
            Dim M = T.GetMethod(Name)
            Dim Ps = M.GetParameters()
            Dim V = If(Values = "", New String() {}, Values.Split("¥"c))
            Dim Args(Ps.Length - 1) As Object
            For i = 0 To Ps.Length - 1
                If i < V.Length Then
                    Args(i) = Convert.ChangeType(V(i), Ps(i).ParameterType)
                ElseIf Ps(i).HasDefaultValue Then
                    Args(i) = Ps(i).DefaultValue
                End If
            Next
            M.Invoke(Sq, Args)
        End Sub

        ''' <summary>Opens the settings panel of the action (the program's ParamAction for its type) in a dialog; OK saves.</summary>
        Friend Sub EditAction(Id As Guid, TypeAction As String)
            Dim T = ProgramType(If(TypeAction = "Etat", "Sequoia.Etat", "Sequoia.ParamSequoiaFunction"))
            Dim Pa As ParamAction
            If T.GetConstructor({GetType(String)}) IsNot Nothing Then
                Pa = Activator.CreateInstance(T, GlobalFunctions.Pold.ConnnectionString)
            Else
                Pa = Activator.CreateInstance(T)
                Pa.Pold = GlobalFunctions.Pold
            End If
            Using F As New Form With {.Text = "Paramètres", .Size = New Size(Pa.Width + 20, Pa.Height + 80), .StartPosition = FormStartPosition.CenterParent}
                Dim Ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
                Pa.Dock = DockStyle.Fill
                F.Controls.Add(Pa)
                F.Controls.Add(Ok)
                F.AcceptButton = Ok
                Pa.LoadData(Id)
                If F.ShowDialog(Me) = DialogResult.OK Then Pa.SaveData()
            End Using
        End Sub
#End Region

#Region "Screens"
        ''' <summary>Opens the POLYMORPHE3 screen Id (with its child screens) in Spc_Double; Find selects the row of that key.</summary>
        Public Function LoadPolymorphe(Id As String, Optional Where As String = "", Optional ParentPolymorphe As Polymorphe = Nothing, Optional Find As String = Nothing) As Polymorphe
            Dim Def = Polymorphe3.GlobalPolymorphe.Query("SELECT * FROM POLYMORPHE3 WHERE ID = @p0", "POLYMORPHE3", Id)
            If Def.Rows.Count = 0 Then Return Nothing
            Dim D = Def.Rows(0)
            Dim P As New Polymorphe3.Polymorphe With {.Pols = Me, .Dock = DockStyle.Fill, .ParentPolymorphe = ParentPolymorphe,
                .TableMain = D("TABLE_MAIN"), .Filter = GlobalFunctions.Isnull(D("FILTRE"), ""), .Sort = GlobalFunctions.Isnull(D("TRI"), ""),
                .Link = GlobalFunctions.Isnull(D("LIEN"), ""), .Text = GlobalFunctions.Isnull(D("LIBELLE"), Id)}
            If ParentPolymorphe Is Nothing Then
                Btn_Close_Click(Nothing, Nothing)
                Spc_Double.Panel1.Controls.Add(P)
                _CurrentPolymorphe = P
            Else
                ParentPolymorphe.Children.Add(P)
                AddInSPPanel(P, False, P.Text, SystemColors.Control)
            End If
            P.LoadData(Where)
            If Find IsNot Nothing Then P.PgGrid.SelectRowByKey(Find)
            For Each C As DataRow In Polymorphe3.GlobalPolymorphe.Query("SELECT ID FROM POLYMORPHE3 WHERE ID_PARENT = @p0 ORDER BY ID", "POLYMORPHE3", Id).Rows
                LoadPolymorphe(C("ID"), "", P)
            Next
            LastLoadObject = P
            Return P
        End Function

        Public Sub AddInSPPanel(C As Control, ClearBefore As Boolean, Title As String, BackColor As Color)
            If ClearBefore Then Tc_Sp.TabPages.Clear()
            Dim Tp As New TabPage(Title) With {.BackColor = BackColor}
            C.Dock = DockStyle.Fill
            Tp.Controls.Add(C)
            Tc_Sp.TabPages.Add(Tp)
            Spc_Double.Panel2Collapsed = False
        End Sub

        ''' <summary>Closes the open screen and its child screens.</summary>
        Public Sub Btn_Close_Click(sender As Object, e As EventArgs) Handles Btn_Close.Click
            For Each P As Polymorphe In Spc_Double.Panel1.Controls.OfType(Of Polymorphe).ToList
                P.PgGrid.EndEdit()
                For Each Tp In Tc_Sp.TabPages.Cast(Of TabPage).Where(Function(x) x.Controls.Count > 0 AndAlso TypeOf x.Controls(0) Is Polymorphe).ToList
                    Tc_Sp.TabPages.Remove(Tp)
                    Tp.Dispose()
                Next
                Spc_Double.Panel1.Controls.Remove(P)
                P.Dispose()
            Next
            Spc_Double.Panel2Collapsed = Tc_Sp.TabPages.Count = 0
            _CurrentPolymorphe = Nothing
        End Sub

        ''' <summary>Escape closes the open drop-down of the menu at that level.</summary>
        Public Function HideSubMenu(Level As Integer) As Boolean
            Return PMnu.HideDropDowns()
        End Function

        ''' <summary>F5 reloads the current screen.</summary>
        Public Function CmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            If keyData = Keys.F5 AndAlso _CurrentPolymorphe IsNot Nothing Then
                _CurrentPolymorphe.RefreshDatas()
                Return True
            End If
            Return False
        End Function
#End Region

#Region "Events raised by the Polymorphe3 control"
        Friend Overridable Sub OnBeforeLoadData(P As Polymorphe)
        End Sub
        Friend Overridable Sub OnBeforeValueValidate(P As PolyGrid, ByRef NewValue As Object)
        End Sub
        Friend Overridable Sub OnValueValidate(P As PolyGrid, NewValue As Object)
        End Sub
        Friend Overridable Sub OnBeforeDeletedDataRow(P As PolyGrid)
        End Sub
        Friend Overridable Sub OnDeleteDatarow(P As PolyGrid, Dr As DataRow)
        End Sub
        Friend Overridable Sub OnDragDropRow(P As PolyGrid, MoveDatarows As List(Of DataRow), TargetDatarow As DataRow, TargetDestination As Short, ByRef DontRefreshCurrentcell As Boolean)
        End Sub
        Friend Overridable Sub OnExecPersoFunction(Name As String)
        End Sub
#End Region
    End Class
End Namespace

Namespace Polymorphe3
    Public Class Polymorphes
        Inherits PolymorpheRévolution.Polymorphes
        Public Event PolymorpheBeforeLoadData(P As Polymorphe)
        Public Event PolymorpheBeforeValueValidate(P As PolyGrid, ByRef NewValue As Object)
        Public Event PolymorpheValueValidate(P As PolyGrid, NewValue As Object)
        Public Event PolymorpheBeforeDeletedDataRow(P As PolyGrid)
        Public Event PolymorpheDeleteDatarow(P As PolyGrid, Dr As DataRow)
        Public Event DragDropRow(P As PolyGrid, MoveDatarows As List(Of DataRow), TargetDatarow As DataRow, TargetDestination As Short, ByRef DontRefreshCurrentcell As Boolean)
        Public Event ExecPersoFunction(Name As String)

        Friend Overrides Sub OnBeforeLoadData(P As PolymorpheRévolution.Polymorphe)
            RaiseEvent PolymorpheBeforeLoadData(P)
        End Sub
        Friend Overrides Sub OnBeforeValueValidate(P As PolymorpheRévolution.PolyGrid, ByRef NewValue As Object)
            RaiseEvent PolymorpheBeforeValueValidate(P, NewValue)
        End Sub
        Friend Overrides Sub OnValueValidate(P As PolymorpheRévolution.PolyGrid, NewValue As Object)
            RaiseEvent PolymorpheValueValidate(P, NewValue)
        End Sub
        Friend Overrides Sub OnBeforeDeletedDataRow(P As PolymorpheRévolution.PolyGrid)
            RaiseEvent PolymorpheBeforeDeletedDataRow(P)
        End Sub
        Friend Overrides Sub OnDeleteDatarow(P As PolymorpheRévolution.PolyGrid, Dr As DataRow)
            RaiseEvent PolymorpheDeleteDatarow(P, Dr)
        End Sub
        Friend Overrides Sub OnDragDropRow(P As PolymorpheRévolution.PolyGrid, MoveDatarows As List(Of DataRow), TargetDatarow As DataRow, TargetDestination As Short, ByRef DontRefreshCurrentcell As Boolean)
            RaiseEvent DragDropRow(P, MoveDatarows, TargetDatarow, TargetDestination, DontRefreshCurrentcell)
        End Sub
        Friend Overrides Sub OnExecPersoFunction(Name As String)
            RaiseEvent ExecPersoFunction(Name)
        End Sub
    End Class
End Namespace
