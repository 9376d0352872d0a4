' A Windows Forms editor for formula text. LoadData fills a tree of items the user can insert:
' configurable-article variables, LG_GLOBALE columns, FORMULE ids, fixed parent and link field
' names, formula templates, and Math and String methods found by reflection. Double-clicking a
' leaf writes a token into RTB, and its syntax depends on which root node holds it. Execute runs
' the text through GlobalFunctions and shows the result. The caller passes text in and out through
' Result and reads DialogResult, while window bounds persist between sessions under the config key
' "CodeEditorSequoia".
Option Compare Text
Imports System.Reflection
Imports System.IO
Public Class CodeEditor
    ''' <summary>
    ''' Used for every database query in LoadData, for saving and loading window bounds, and as the
    ''' context passed to CompileFunction.
    ''' </summary>
    Dim _Pold As PolyData.PolyData
    ''' <summary>
    ''' Only its CurrentPolymorphe is read, when Execute substitutes values into the formula text.
    ''' </summary>
    Dim _Pols As PolymorpheRévolution.Polymorphes

    ''' <summary>
    ''' InitializeComponent must run first so TRV and RTB exist. The tree stays empty until the
    ''' caller invokes LoadData, which is not called here.
    ''' </summary>
    Sub New(ByVal Pold As PolyData.PolyData, ByVal Pols As PolymorpheRévolution.Polymorphes)
        InitializeComponent()
        _Pold = Pold
        _Pols = Pols
    End Sub

    ''' <summary>
    ''' Assumes the designer created at least seven root nodes in TRV, addressed by index 0 to 6.
    ''' Nothing is cleared first, so calling this twice duplicates every child node.
    ''' </summary>
    Public Sub LoadData()
        ' DISTINCT with ORDER BY 1 yields one sorted child per variable name. DoubleClick later
        ' turns each child into a {CF_name} token.
        Dim DT As DataTable = _Pold.GetDataQuery("SELECT DISTINCT VARIABLE FROM ARTICLE_CONFIGURABLE ORDER BY 1", Nothing, True, False, False)
        Dim NewNode As TreeNode
        Dim NVar As TreeNode = TRV.Nodes(0)
        For Each DR As DataRow In DT.Rows
            NewNode = NVar.Nodes.Add(DR(0))
            ' Children copy their root's image indices so they show the same icon as their group.
            NewNode.ImageIndex = NVar.ImageIndex
            NewNode.SelectedImageIndex = NVar.SelectedImageIndex
        Next
        NVar = TRV.Nodes(1)
        ' The table is used only for its column schema. Each column name becomes a child, and
        ' these children keep the TreeView's default image.
        DT = _Pold.GetData("LG_GLOBALE", Nothing, Nothing, 0, False, True)
        For Each Dc As DataColumn In DT.Columns
            NewNode = NVar.Nodes.Add(Dc.ColumnName)
        Next
        NVar = TRV.Nodes(6)
        Dim DR2 As DataRow
        DT = _Pold.GetDataQuery("SELECT ID FROM FORMULE", Nothing, False, False, True)
        ' Only this query result is checked for Nothing. When it is Nothing, the formula root is
        ' left empty.
        If DT IsNot Nothing Then
            For Each DR2 In DT.Rows
                NVar.Nodes.Add(DR2(0))
            Next
        End If
        ' Root 2 holds fixed field names. Their tooltip text is what TRV_BeforeSelect copies into
        ' TxtHelp.
        NVar = TRV.Nodes(2)
        NewNode = NVar.Nodes.Add("PARENT_NOMBRE_BRUT_SP")
        NewNode.ToolTipText = "Représente le Champ Nombre de l'élément parent, sans tenir compte du coeff de perte sur la fiche article de l'élément parent"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("PARENT_NOMBRE_BRUT")
        NewNode.ToolTipText = "Représente le Champ Nombre de l'élément parent, en tenant compte du coeff de perte sur la fiche article de l'élément parent"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("PARENT_LONGUEUR")
        NewNode.ToolTipText = "Longueur de l'élément parent"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("PARENT_LARGEUR")
        NewNode.ToolTipText = "Largeur de l'élément parent"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("PARENT_EPAISSEUR")
        NewNode.ToolTipText = "Epaisseur de l'élément parent"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("PARENT_BESOIN_BRUT_SP")
        NewNode.ToolTipText = "Représente la quantité du lien de nomenclature parent, sans tenir compte du coeff de perte sur la fiche article de l'élément parent"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("PARENT_BESOIN_BRUT")
        NewNode.ToolTipText = "Représente la quantité du lien de nomenclature parent, en tenant compte du coeff de perte sur la fiche article de l'élément parent"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("PARENT_POIDS")
        NewNode.ToolTipText = "Poids de l'élément parent"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("PARENT_DIAMETRE")
        NewNode.ToolTipText = "Diamètre de l'élément parent"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("PARENT_RAYON")
        NewNode.ToolTipText = "Rayon de l'élément parent"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("PARENT_SURFACE")
        NewNode.ToolTipText = "Surface de l'élément parent, qui est un élément fixe, si aucune de formule de calcul n'est inscrite sur celui-ci"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("PARENT_VOLUME")
        NewNode.ToolTipText = "Volume de l'élément parent, qui est un élément fixe, si aucune de formule de calcul n'est inscrite sur celui-ci"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("LONGUEUR")
        NewNode.ToolTipText = "Longueur qui se trouve sur le lien de nomenclature courant"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("LARGEUR")
        NewNode.ToolTipText = "Largeur qui se trouve sur le lien de nomenclature courant"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("EPAISSEUR")
        NewNode.ToolTipText = "Epaisseur qui se trouve sur le lien de nomenclature courant"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("NOMBRE_BRUT_SP")
        NewNode.ToolTipText = "Nombre qui se trouve sur le lien de nomenclature courant, qui n'est pas pondéré par le coeff de perte du composant du lien courant."
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        ' Root 5 holds ready-made templates containing line feeds and tabs. They carry no Tag, so
        ' DoubleClick inserts their text verbatim. The user is meant to replace {Votre_Variable}.
        ' Blue marks numeric, red marks boolean, and the default colour marks alphanumeric,
        ' matching each tooltip.
        NVar = TRV.Nodes(5)
        NewNode = NVar.Nodes.Add("IF ""{Votre_Variable}"" THEN" & ControlChars.Lf & ControlChars.Tab & "RETURN ""Reponse_Si_Oui""" & ControlChars.Lf & "ELSE" & ControlChars.Lf & ControlChars.Tab & "RETURN ""Reponse_Si_Non""" & ControlChars.Lf & "END IF")
        NewNode.ToolTipText = "Formule pré construite avec incorporation de variable de type Alphanumérique"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("IF {Votre_Variable} THEN" & ControlChars.Lf & ControlChars.Tab & "RETURN 1000" & ControlChars.Lf & "ELSE" & ControlChars.Lf & ControlChars.Tab & "RETURN 2000" & ControlChars.Lf & "END IF")
        NewNode.ToolTipText = "Formule pré construite avec incorporation de variable de type Numérique"
        NewNode.ForeColor = Color.Blue
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("SELECT CASE ""{Votre_Variable}""" & ControlChars.Lf & ControlChars.Tab & "CASE ""A""" & ControlChars.Lf & ControlChars.Tab & ControlChars.Tab & "RETURN ""Reponse_A""" & ControlChars.Lf & ControlChars.Tab & "CASE ""B""" & ControlChars.Lf & ControlChars.Tab & ControlChars.Tab & "RETURN ""Reponse_B""" & ControlChars.Lf & ControlChars.Tab & "CASE ""C""" & ControlChars.Lf & ControlChars.Tab & ControlChars.Tab & "RETURN ""Reponse_C""" & ControlChars.Lf & ControlChars.Tab & "CASE ELSE" & ControlChars.Lf & ControlChars.Tab & ControlChars.Tab & "RETURN ""Autres_Reponses""" & ControlChars.Lf & "END SELECT")
        NewNode.ToolTipText = "Formule pré construite avec incorporation de variable de type Alphanumérique"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("SELECT CASE {Votre_Variable}" & ControlChars.Lf & ControlChars.Tab & "CASE 1000" & ControlChars.Lf & ControlChars.Tab & ControlChars.Tab & "RETURN {Votre_Variable}" & ControlChars.Lf & ControlChars.Tab & "CASE 1500" & ControlChars.Lf & ControlChars.Tab & ControlChars.Tab & "RETURN {Votre_Variable} + 100" & ControlChars.Lf & ControlChars.Tab & "CASE 2000" & ControlChars.Lf & ControlChars.Tab & ControlChars.Tab & "RETURN {Votre_Variable} + 200" & ControlChars.Lf & ControlChars.Tab & "CASE ELSE" & ControlChars.Lf & ControlChars.Tab & ControlChars.Tab & "RETURN {Votre_Variable} + 10" & ControlChars.Lf & "END SELECT")
        NewNode.ToolTipText = "Formule pré construite avec incorporation de variable de type Numérique"
        NewNode.ForeColor = Color.Blue
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("Iif(""{Votre_Variable}"" = ""A"",""Reponse_Si_Oui"",""Reponse_Si_Non"")")
        NewNode.ToolTipText = "Formule pré construite avec incorporation de variable de type Alphanumérique"
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("Iif({Votre_Variable} > 500,{Votre_Variable} + 100,{Votre_Variable} + 200)")
        NewNode.ToolTipText = "Formule pré construite avec incorporation de variable de type Numérique"
        NewNode.ForeColor = Color.Blue
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex

        NewNode = NVar.Nodes.Add("Iif({Votre_Variable},100,200)")
        NewNode.ToolTipText = "Formule pré construite avec incorporation de variable de type Booleen"
        NewNode.ForeColor = Color.Red
        NewNode.ImageIndex = NVar.ImageIndex
        NewNode.SelectedImageIndex = NVar.SelectedImageIndex
        ' Roots 3 and 4 are filled by reflection, so their contents follow whatever public methods
        ' the runtime's Math and String types expose.
        NVar = TRV.Nodes(3)
        ScrutClass(GetType(Math), NVar)
        NVar = TRV.Nodes(4)
        ScrutClass(GetType(String), NVar)
    End Sub
    ''' <summary>
    ''' Adds one child per method name, keeping the MethodInfo in Tag for DoubleClick. Duplicates
    ''' are skipped only when they are adjacent to the previous method, so consecutive overloads
    ''' such as several Abs entries collapse to one node holding the first overload seen.
    ''' PreviousName is updated on every pass, even when no node is added.
    ''' </summary>
    Private Sub ScrutClass(ByVal T As Type, ByVal N As TreeNode)
        Dim TT() As MethodInfo = T.GetMethods()
        Dim NewNode As TreeNode
        Dim PreviousName As String = ""
        For Each M As MethodInfo In TT
            If PreviousName <> M.Name And M.IsPublic = True Then
                NewNode = N.Nodes.Add(M.Name)
                NewNode.ImageIndex = N.ImageIndex
                NewNode.SelectedImageIndex = N.SelectedImageIndex
                NewNode.Tag = M
            End If
            PreviousName = M.Name
        Next
    End Sub
    ''' <summary>
    ''' Fires before the selection changes and shows the newly chosen node's tooltip. Nodes without
    ''' one, such as the reflected methods, blank the help box.
    ''' </summary>
    Private Sub TRV_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TRV.BeforeSelect
        Me.TxtHelp.Text = e.Node.ToolTipText
    End Sub
    Private Sub CodeEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The stored value has the form "left,top,width,height", as written by
        ' CodeEditor_FormClosed.
        Dim S As String = _Pold.GetConfig("CodeEditorSequoia")
        If S <> "" Then
            ' A malformed value or one with fewer than four parts makes CInt or the indexing
            ' throw. The error is swallowed, and the designer bounds stay in place.
            Try
                Dim i() As String = S.Split(","c)
                Me.SetBounds(CInt(i(0)), CInt(i(1)), CInt(i(2)), CInt(i(3)))
            Catch
            End Try
        End If
        ' Puts the caret after any text already supplied through Result and gives the editor
        ' focus.
        RTB.Select(RTB.TextLength, 0)
        RTB.Focus()
    End Sub
    Private Sub CodeEditor_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Saves the current bounds on every close, whether the form closes through OK, Cancel or
        ' the window frame.
        _Pold.SaveConfig("CodeEditorSequoia", Me.Left.ToString & "," & Me.Top.ToString & "," & Me.Width.ToString & "," & Me.Height.ToString)
    End Sub

    Private Sub CodeEditor_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' F5 reuses the Execute toolbar handler, so the keyboard path and the button behave
        ' identically.
        If e.KeyCode = Keys.F5 Then
            TSExecute_Click(TsExecute, New EventArgs)
        End If
    End Sub

    Private Sub TRV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TRV.DoubleClick
        ' Root nodes are ignored. The token inserted depends on the parent root: for example,
        ' variable LONG under root 0 becomes {CF_LONG}, column X under root 1 becomes
        ' {LG_GLOBALE.X}, and formula 12 under root 6 becomes #12#.
        If TRV.SelectedNode.Level = 0 Then Exit Sub
        If TRV.SelectedNode.Parent Is TRV.Nodes(0) Then
            RTB.SelectedText = "{CF_" & TRV.SelectedNode.Text & "}"
        ElseIf TRV.SelectedNode.Parent Is TRV.Nodes(1) Then
            RTB.SelectedText = "{LG_GLOBALE." & TRV.SelectedNode.Text & "}"
        ElseIf TRV.SelectedNode.Parent Is TRV.Nodes(2) Then
            RTB.SelectedText = "{" & TRV.SelectedNode.Text & "}"
        ElseIf TRV.SelectedNode.Parent Is TRV.Nodes(6) Then
            RTB.SelectedText = "#" & TRV.SelectedNode.Text & "#"
        Else
            ' Only ScrutClass sets Tag, so a non-empty Tag identifies a reflected method. Untagged
            ' nodes, such as templates, are inserted as plain text.
            If TRV.SelectedNode.Tag IsNot Nothing Then
                Dim M As MethodInfo = CType(TRV.SelectedNode.Tag, MethodInfo)
                ' Builds a call skeleton from the stored overload's parameter names. For example,
                ' a method Max with parameters val1 and val2 gives "Max(val1," before the trim and
                ' "Max(val1,val2)" after it.
                Dim CallText As String = M.Name & "("
                For Each pi As ParameterInfo In M.GetParameters
                    CallText &= pi.Name & ","
                Next
                ' With no parameters, the last character is "(" rather than a comma, so nothing is
                ' trimmed and the result is "Name()".
                If CallText.Substring(CallText.Length - 1) = "," Then CallText = CallText.Substring(0, CallText.Length - 1)
                CallText &= ")"
                RTB.SelectedText = CallText
            Else
                RTB.SelectedText = TRV.SelectedNode.Text
            End If
        End If
        ' Re-highlights the whole text after insertion, then returns focus to the editor so typing
        ' can continue.
        RTB.ColorAll()
        RTB.Select()
    End Sub
    Private Sub TSExecute_Click(sender As Object, e As EventArgs) Handles TsExecute.Click
        ' TXT is a separate string, so the substitution and compilation below never change what
        ' the editor shows.
        Dim TXT As String = RTB.Text
        PolymorpheRévolution.GlobalFunctions.ReplaceAccodance(_Pols.CurrentPolymorphe, TXT)
        Dim CF As Object = PolymorpheRévolution.GlobalFunctions.CompileFunction(_Pold, TXT, True, "Calcul", "/")
        ' A result is shown only when CompileFunction returns a non-Nothing value.
        If CF IsNot Nothing Then _
            PolymorpheRévolution.GlobalFunctions.PolyMessage(CF.ToString, "Polymorphe 2.0", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
    End Sub

#Region "OUTILS DE BARRE"
    Private Sub TSNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSNew.Click
        RTB.Clear()
    End Sub

    Private Sub TSOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSOpen.Click
        Dim ofd As New OpenFileDialog()
        ' The dialog offers .vb files first and all files second. The whole editor text is
        ' replaced by the file's contents.
        ofd.Filter = "Fichier VB(*.vb)|*.vb|Tous les Fichiers|*.*"
        If ofd.ShowDialog() = DialogResult.OK Then
            Using reader As New StreamReader(ofd.FileName)
                RTB.Text = reader.ReadToEnd()
            End Using
        End If
        ofd.Dispose()
        ' Colouring runs even when the dialog is cancelled, which simply recolours the unchanged
        ' text.
        RTB.ColorAll()
    End Sub

    Private Sub TSSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSSave.Click
        Dim sfd As New SaveFileDialog()
        ' The extension is appended only when the user types a file name without one. No filter is
        ' set, so any file type can be chosen.
        sfd.DefaultExt = "Vb"
        If sfd.ShowDialog() = DialogResult.OK Then
            Try
                Using writer As New StreamWriter(sfd.FileName)
                    writer.Write(RTB.Text)
                    writer.Flush()
                End Using
            Catch ex As Exception
                PolymorpheRévolution.GlobalFunctions.PolyMessage(ex.Message, "Polymorphe 2.0", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            End Try
        End If
        sfd.Dispose()
    End Sub

    ''' <summary>
    ''' The undo, redo, cut, copy and paste handlers each serve both a toolbar button and a menu
    ''' item, through the two entries in Handles.
    ''' </summary>
    Private Sub TSUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSUndo.Click, TSMUndo.Click
        RTB.Undo()
    End Sub

    Private Sub TSRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSRedo.Click, TSMRedo.Click
        RTB.Redo()
    End Sub

    Private Sub TSCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSCut.Click, TSMCut.Click
        RTB.Cut()
    End Sub

    Private Sub TSCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSCopy.Click, TSMCopy.Click
        RTB.Copy()
    End Sub

    Private Sub TSPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSPaste.Click, TSMPaste.Click
        RTB.Paste()
    End Sub

    Private Sub TS_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TS_Ok.Click
        ' DialogResult is set before Close so a caller using ShowDialog can tell OK from Cancel
        ' and then read Result.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub TSCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

    ''' <summary>
    ''' Get returns the raw editor text, without the substitution that Execute applies. Set replaces
    ''' the text and recolours it, and if it is called before the form loads, CodeEditor_Load places
    ''' the caret at the end of that text.
    ''' </summary>
    Public Property Result() As String
        Get
            Return RTB.Text
        End Get
        Set(ByVal nR As String)
            RTB.Text = nR
            RTB.ColorAll()
        End Set
    End Property


End Class
