' Stand-in for the maker's PolyQueryEditor, the SQL editor, written from its callers in src/ (Etat,
' ParamSequoiaFunction, Gutemberg). As a dialog it returns the edited text on OK; Exécuter (F5) runs
' the text, batch by batch between GO lines, and shows the rows of a SELECT.
Namespace PolymorpheRévolution
    Public Class PolyQueryEditor
        Inherits Form

        Private _Pold As PolyData.PolyData
        Private Txt As New TextBox With {.Multiline = True, .AcceptsReturn = True, .AcceptsTab = True, .ScrollBars = ScrollBars.Both,
            .WordWrap = False, .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 10)}
        Private Dg As New DataGridView With {.Dock = DockStyle.Bottom, .Height = 160, .ReadOnly = True, .AllowUserToAddRows = False}

        Public Sub New(Pold As PolyData.PolyData, Sql As String, Dialog As Boolean)
            _Pold = Pold
            Text = "Éditeur de requête"
            Size = New Size(800, 560)
            StartPosition = FormStartPosition.CenterParent
            KeyPreview = True
            Txt.Text = Sql
            Dim Ts As New ToolStrip
            Ts.Items.Add("Exécuter (F5)", Nothing, Sub() Execute())
            If Dialog Then
                Ts.Items.Add("OK", Nothing, Sub() DialogResult = DialogResult.OK)
                Ts.Items.Add("Annuler", Nothing, Sub() DialogResult = DialogResult.Cancel)
            End If
            Controls.Add(Txt)
            Controls.Add(Dg)
            Controls.Add(Ts)
        End Sub

        Public Property SQLString As String
            Get
                Return Txt.Text
            End Get
            Set(Value As String)
                Txt.Text = Value
            End Set
        End Property

        Public ReadOnly Property Result As String
            Get
                Return Txt.Text
            End Get
        End Property

        ''' <summary>Adds the definition of the view of Dr (VALEUR, ID from sysobjects), its CREATE turned into Mode.</summary>
        Public Sub CreateAlter(Mode As String, Dr As DataRow)
            Dim Def = _Pold.GetDataQuery("SELECT OBJECT_ID, DEFINITION FROM sys.sql_modules").Rows.Cast(Of DataRow).
                FirstOrDefault(Function(R) CLng(R("OBJECT_ID")) = CLng(Dr("ID")))
            If Def Is Nothing Then Return
            Txt.AppendText(System.Text.RegularExpressions.Regex.Replace(Def("DEFINITION").ToString, "^\s*CREATE\b", Mode, System.Text.RegularExpressions.RegexOptions.IgnoreCase) & vbCrLf & "GO" & vbCrLf)
        End Sub

        Private Sub Execute()
            Try
                For Each Batch As String In System.Text.RegularExpressions.Regex.Split(Txt.Text, "^\s*GO\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Multiline)
                    If Batch.Trim = "" Then Continue For
                    If Batch.Trim.StartsWith("SELECT", StringComparison.OrdinalIgnoreCase) Then
                        Dg.DataSource = _Pold.GetDataQuery(Batch)
                    Else
                        _Pold.ExecuteQuery(Batch)
                    End If
                Next
            Catch ex As Exception
                GlobalFunctions.PolyMessage(ex.Message, "Polymorphe 2.0", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.F5 Then Execute()
            MyBase.OnKeyDown(e)
        End Sub
    End Class
End Namespace
