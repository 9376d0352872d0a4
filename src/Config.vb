' Lets the user fill in the configuration answers of an article, either for a LG_GLOBALE line
' (when _B is empty) or for a BESOIN row (otherwise). Loaddata reads the answers into _Dt and
' fills Dg with two kinds of row: group header rows, whose Tag is a "+" or "-" sign followed by
' the group name, and answer rows, whose Tag is the DataRow itself. Each value change goes through
' ValueValidate, which swaps the child questions, recomputes dependent defaults with
' ResolveDefaultValues and then runs Test for visibility and validity. Dg_RowPrePaint draws every
' row by hand, and BtnOk_Click writes the rows back. Option Compare Text makes every "=" and "<>"
' on strings in this file case-insensitive.
Option Compare Text
Imports PolymorpheRévolution.GlobalFunctions

Public Class Config
    ''' <summary>
    ''' Pixel width of the click and draw zones for the group expand icon and the row-header list
    ''' button.
    ''' </summary>
    Const IconWidth As Int16 = 24
    Private _Pold As PolyData.PolyData
    Private _Pols As PolymorpheRévolution.Polymorphes
    Private _Article As String
    Public _Lg As Guid
    Public _B As Guid
    ''' <summary>
    ''' Answer rows for the current line or need; grid rows hold references to these same DataRows,
    ''' so an edit to either one is seen through the other.
    ''' </summary>
    Private _Dt As DataTable
    Friend _GroupeColor1 As Color = Color.Blue
    Friend _GroupeColor2 As Color = Color.White
    Friend _GroupeColor1Selected As Color = Color.GreenYellow
	Friend _GroupeColor2Selected As Color = Color.White
	Friend _DetailColor1 As Color = Color.Gray
    Friend _DetailColor2 As Color = Color.White
    ''' <summary>
    ''' Switches painting from gradient brushes to solid ones.
    ''' </summary>
    Private _LowDebit As Boolean

	''' <summary>
	''' Builds the data access from the connection string and restores the saved layout, if there is
	''' one; Loaddata must still be called before the grid has any content.
	''' </summary>
	Public Sub New(ByVal ConnectionString As String, ByVal Pols As PolymorpheRévolution.Polymorphes)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        _Pold = New PolyData.PolyData(ConnectionString)
        _Pols = Pols

        If _Pold IsNot Nothing Then
            ' The key includes the screen size, so each screen resolution keeps its own layout,
            ' written by Config_FormClosing in the same ten-field order.
            Dim Bounds As String = _Pold.GetConfig("Sequoia_Config:" & My.Computer.Screen.Bounds.Size.ToString)
            If Bounds <> "" Then
                ' Fields 0–4 are left, top, width, height and row-header width; the three columns
                ' are first split evenly, in case the saved widths cannot be read.
                Dim TableauBounds() As String = Bounds.Split(",")
                Me.SetBounds(TableauBounds(0), TableauBounds(1), TableauBounds(2), TableauBounds(3))
                Dg.RowHeadersWidth = TableauBounds(4)
                Dg.Columns(0).Width = (Dg.Width - Dg.RowHeadersWidth) / 3
                Dg.Columns(1).Width = (Dg.Width - Dg.RowHeadersWidth) / 3
                Dg.Columns(2).Width = (Dg.Width - Dg.RowHeadersWidth) / 3
                ' Fields 5–9 are the column widths, the collapsed state and the splitter distance;
                ' a missing or unconvertible field stops at that point and leaves the earlier
                ' values in place.
                Try
                    Dg.Columns(0).Width = TableauBounds(5)
                    Dg.Columns(1).Width = TableauBounds(6)
                    Dg.Columns(2).Width = TableauBounds(7)
                    Sp.Panel2Collapsed = TableauBounds(8)
                    Sp.SplitterDistance = TableauBounds(9)
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

	''' <summary>
	''' Loads the answers for a line, or for a need when B is given, and builds the grid; once _Lg
	''' and _B are set, later queries and placeholders depend on them.
	''' </summary>
	Public Sub Loaddata(ByVal Lg As Guid, Optional ByVal B As Guid = Nothing)
		_Lg = Lg
		_B = B
        ' Bd is both a table name and a prefix: it selects BESOIN/LG_GLOBALE and their
        ' "_CONFIGURE" answer tables.
        Dim Bd As String = IIf(_B = Guid.Empty, "LG_GLOBALE", "BESOIN")
        Dim Err As Boolean = False
        ' If this call sets Err, the form stays empty.
        Samarkand.ExecutePersoDLL("__LoadData", Nothing, Nothing, Nothing, Err, Me)
		If Err Then Exit Sub

		If Bd = "BESOIN" Then
            _Article = _Pold.GetDataScalar("SELECT B.COMPOSANT FROM BESOIN B WHERE B.BESOIN = '" & B.ToString & "'", False, False)
		Else
            _Article = _Pold.GetDataScalar("SELECT L.ARTICLE FROM LG_GLOBALE L WHERE L.LG_GLOBALE = '" & Lg.ToString & "'", False, False)
		End If
		Me.Text = Me.Text & _Article
        TxtArticle.Text = _Article
        TxtDescription.Text = Isnull(_Pold.GetDataScalar("SELECT DESIGNATION FROM ARTICLE WHERE ARTICLE='" & Replace(_Article, "'", "''") & "'", True, False), Nothing)
        Dim DtParam As DataTable = _Pold.GetDataQuery("SELECT * FROM ARTICLE_CONFIGURABLE", "ARTICLE_CONFIGURABLE", False, True, False)
        ' The two queries differ only by A.LIEN_HYPERTEXTE, which is selected only when
        ' ARTICLE_CONFIGURABLE has that column; in both, the ORDER BY keeps each group's rows
        ' together, which the header logic below relies on.
        If DtParam.Columns.Contains("LIEN_HYPERTEXTE") Then
            _Dt = _Pold.GetDataQuery("SELECT L.*, A.LIEN_HYPERTEXTE, A.COMMENTAIRE COMM_ART, A.TYPE, A.VALEUR VALEUR_CONF, A.FORMAT, A.DEFAUT, A.OBLIGATOIRE, ISNULL(A.LIMITER_LISTE,0) LIMITER_LISTE, A.TEST, A.MESSAGE_TEST, ISNULL(A.LECTURE_SEULE,0) LECTURE_SEULE, ISNULL(A.BLOQUE,0) BLOQUE, CASE WHEN L.VARIABLE LIKE '%\\%' THEN REPLACE(A.VISIBLE, '{CF_', '{CF_' + SUBSTRING(L.VARIABLE, 1, PATINDEX('%\\%', L.VARIABLE))) ELSE A.VISIBLE END AS VISIBLE, A.TRACE_VARIABLE, AA.DESIGNATION DESCRIPTION FROM " & Bd & "_CONFIGURE L INNER JOIN ARTICLE_CONFIGURABLE A ON L.ID_CONFIGURABLE = A.ID LEFT OUTER JOIN ARTICLE AA ON L.VALEUR = AA.ARTICLE " & _
            "WHERE L." & Bd & " = '" & IIf(Bd = "BESOIN", _B.ToString, _Lg.ToString) & "' " & _
                "ORDER BY L.GROUPE, L.ORDRE, L.VARIABLE", Bd & "_CONFIGURE", True, False, True)
        Else
            _Dt = _Pold.GetDataQuery("SELECT L.*, A.COMMENTAIRE COMM_ART, A.TYPE, A.VALEUR VALEUR_CONF, A.FORMAT, A.DEFAUT, A.OBLIGATOIRE, ISNULL(A.LIMITER_LISTE,0) LIMITER_LISTE, A.TEST, A.MESSAGE_TEST, ISNULL(A.LECTURE_SEULE,0) LECTURE_SEULE, ISNULL(A.BLOQUE,0) BLOQUE, CASE WHEN L.VARIABLE LIKE '%\\%' THEN REPLACE(A.VISIBLE, '{CF_', '{CF_' + SUBSTRING(L.VARIABLE, 1, PATINDEX('%\\%', L.VARIABLE))) ELSE A.VISIBLE END AS VISIBLE, A.TRACE_VARIABLE, AA.DESIGNATION DESCRIPTION FROM " & Bd & "_CONFIGURE L INNER JOIN ARTICLE_CONFIGURABLE A ON L.ID_CONFIGURABLE = A.ID LEFT OUTER JOIN ARTICLE AA ON L.VALEUR = AA.ARTICLE " & _
            "WHERE L." & Bd & " = '" & IIf(Bd = "BESOIN", _B.ToString, _Lg.ToString) & "' " & _
                "ORDER BY L.GROUPE, L.ORDRE, L.VARIABLE", Bd & "_CONFIGURE", True, False, True)
        End If
        ' CurrentGroupe starts as Nothing so that the first row always opens a header; a missing
        ' GROUPE counts as "Indéfini".
        Dim CurrentGroupe As String = Nothing
        If _Dt Is Nothing Then Exit Sub
        For Each Dr As DataRow In _Dt.Rows
            ' Because of Option Compare Text, groups whose names differ only in case share one
            ' header.
            If CurrentGroupe <> Isnull(Dr("GROUPE"), "Indéfini") Then
                CurrentGroupe = Isnull(Dr("GROUPE"), "Indéfini")
                ' The header row starts with "+", meaning expanded; Dg_CellMouseClick switches the
                ' sign and Dg_RowPrePaint draws the matching icon.
                Dim iGr As Integer = Dg.Rows.Add()
                Dg.Rows(iGr).Tag = "+" & CurrentGroupe
                Dg.Rows(iGr).ReadOnly = True
            End If
            Dim i As Integer = Dg.Rows.Add()
            Dg.Rows(i).Cells(0).Value = Dr("VALEUR")
            ' Uses the joined article designation when VALEUR is an article code; otherwise
            ' GetDescription looks it up again, falling back to SYS_LISTE.
            If Isnull(Dr("DESCRIPTION"), "") = "" Then
                Dg.Rows(i).Cells(1).Value = GetDescription(Dr)
            Else
                Dg.Rows(i).Cells(1).Value = Dr("DESCRIPTION")
            End If
            Dg.Rows(i).Cells(2).Value = Dr("COMMENTAIRE")
            Dg.Rows(i).Tag = Dr
            Dim Typ As String = Dr("TYPE").ToString.ToLower
            ' A "choix" answer is a checkbox: its cells are read-only and it is changed only by
            ' click or Space. An empty value takes its DEFAUT, where "true", "vrai" or "oui" give
            ' "True" and anything else gives "False".
            If Typ = "choix" Then
                Dg.Rows(i).Cells(0).ReadOnly = True
                Dg.Rows(i).Cells(1).ReadOnly = True
                If IsDBNull(Dr("VALEUR")) Then
                    If IsDBNull(Dr("DEFAUT")) Then
                        Dr("VALEUR") = "False"
                    ElseIf Dr("DEFAUT").ToString.Trim.ToLower = "true" Or _
                        Dr("DEFAUT").ToString.Trim.ToLower = "vrai" Or _
                        Dr("DEFAUT").ToString.Trim.ToLower = "oui" Then
                        Dr("VALEUR") = "True"
                    Else
                        Dr("VALEUR") = "False"
                    End If
                End If
                Dg.Rows(i).Cells(0).Value = Isnull(Dr("VALEUR"), "False")
            Else
                If CBool(Dr("LECTURE_SEULE")) Then
                    Dg.Rows(i).Cells(0).ReadOnly = True
                    Dg.Rows(i).Cells(1).ReadOnly = True
                Else
                    ' A "liste" answer with LIMITER_LISTE can only be set through the list dialog
                    ' (ClicOnButtonCell), not typed.
                    Dg.Rows(i).Cells(0).ReadOnly = Dr("LIMITER_LISTE") And (Typ = "liste")
                    Dg.Rows(i).Cells(1).ReadOnly = Dr("LIMITER_LISTE") And (Typ = "liste")
                End If
            End If
        Next
        ' Test runs once after the whole table is loaded, because VISIBLE and TEST formulas can
        ' refer to any variable.
        Test()
		Try
			' Row 0 is the first group header, so row 1 is the first answer; the Try covers an
			' empty table. CellEnter is called directly to fill the help text.
			Dg.Rows.Item(1).Cells(0).Selected = True
			Dg_CellEnter(Dg, New DataGridViewCellEventArgs(0, 1))
		Catch
		End Try
    End Sub

    ''' <summary>
    ''' Opens the selection dialog for a "liste" answer and applies the choice; other types and
    ''' read-only answers do nothing. ValueValidate writes into the current cell's grid row, so the
    ''' current cell must be on Dr's row.
    ''' </summary>
    Private Sub ClicOnButtonCell(ByVal Dr As DataRow)
        If Isnull(Dr("LECTURE_SEULE"), False) Then
            Exit Sub
        End If
        Dim Ret As Object = Nothing
        Dim Typ As String = Dr("TYPE").ToString.ToLower
        If Typ = "liste" Then
            ' VALEUR_CONF is either a query or an article code, after its placeholders are
            ' resolved.
            Dim Select1 As String = ReplaceAccodance(Isnull(Dr("VALEUR_CONF"), ""), Dr, Dr)
            ' If it matches an existing article, it is replaced by a query that lists that
            ' article's ARTICLE_LISTE entries with their designations; for example, "KIT" becomes
            ' the list of rows where L.ARTICLE = 'KIT'.
            If (Isnull(_Pold.GetDataScalar("SELECT ARTICLE FROM ARTICLE WHERE ARTICLE = '" & Select1.Replace("'", "''") & "'", False, False), "")).ToString.ToLower = Select1.ToLower Then Select1 = "SELECT L.LISTE 'Code', A.DESIGNATION 'Désignation' FROM ARTICLE_LISTE L INNER JOIN ARTICLE A ON L.LISTE = A.ARTICLE WHERE L.ARTICLE = '" & Select1.Replace("'", "''") & "'"
            Dim PlcB As New PolymorpheRévolution.PolyComboBox(_Pold.ConnnectionString)
            PlcB.IdSave = Dr("VARIABLE").ToString
            ' The null button is offered only to answers that are not mandatory.
            PlcB.ShowBtnNull = Not Isnull(Dr("OBLIGATOIRE"), False)
            PlcB.LoadData(Select1)
            Dim SelectedValue As String = Isnull(Dr("VALEUR"), "")
            ' Puts the dialog's current cell on the row whose code equals the present value.
            If SelectedValue <> "" Then
                For Each Row As DataGridViewRow In PlcB.Dg.Rows
                    If Row.Cells(0).Value = SelectedValue Then
                        PlcB.Dg.CurrentCell = Row.Cells(0)
                        Exit For
                    End If
                Next
            End If
            Dim Rep As DialogResult = PlcB.ShowDialog
            ' OK applies the picked value; Ignore, which comes from the null button, clears the
            ' answer.
            If Rep = Windows.Forms.DialogResult.OK Then
                ValueValidate(Dr, PlcB.Result)
            ElseIf Rep = Windows.Forms.DialogResult.Ignore Then
                ValueValidate(Dr, "")
            End If
            PlcB.Dispose()
        End If
    End Sub

	Private Sub ResolveDefaultValues(ByVal DrBase As DataRow, Optional ByVal Level As Short = 1)
		' Recursion stops at depth 32 so that defaults referring to each other cannot recurse
		' forever.
		If Level > 32 Then Exit Sub
		Try
			' Recomputes every default formula that references this variable, then recurses into
			' each recomputed row. A failing formula stops the remaining rows, because the Try wraps
			' the whole loop.
			Dim Rows() As DataRow = _Dt.Select("DEFAUT LIKE '%{CF_" & DrBase("VARIABLE").replace("'", "''") & "}%'")
			If Rows Is Nothing Then Exit Sub
			For Each Row As DataRow In Rows
				' DrBase is the changed row and Row is the one being recomputed, so "{variable}"
				' in a default names the changed variable and "{variable ligne}" names the row
				' itself.
				Row("VALEUR") = _
				PolymorpheRévolution.GlobalFunctions.CompileFunction(_Pold, ReplaceAccodance(Row("DEFAUT"), DrBase, Row), False, "Calcul", "/")
				ApplyValue(Row)
				ResolveDefaultValues(Row, Level + 1)
			Next
		Catch
		End Try
	End Sub

    ''' <summary>
    ''' Replaces {…} placeholders in a formula with current values. For example, if the row Longueur
    ''' holds 150, "{CF_Longueur}*2" becomes "150*2". A text with no brace is returned unchanged.
    ''' </summary>
    Private Function ReplaceAccodance(ByVal Value As String, ByVal CurrentDataRow As DataRow, ByVal DrResolve As DataRow) As String
        If Value.IndexOf("{") < 0 Then
            Return Value
        End If
        ' The CF_ prefix is dropped in any letter case, so {CF_X} and {X} mean the same thing.
        Value = Value.Replace("{CF_", "{")
        Value = Value.Replace("{Cf_", "{")
        Value = Value.Replace("{cf_", "{")
		Value = Value.Replace("{cF_", "{")
		Dim Reg As New System.Text.RegularExpressions.Regex("\{[^}]+\}")
        Dim Rm As System.Text.RegularExpressions.MatchCollection = Reg.Matches(Value)
        Dim MatchV As String
        For M As Integer = 0 To Rm.Count - 1
            ' The prefix is checked again after trimming, for placeholders that had spaces inside
            ' the braces.
            MatchV = Rm(M).ToString.Replace("{", Nothing).Replace("}", Nothing).Trim
            If MatchV.ToLower.StartsWith("cf_") Then
                MatchV = MatchV.Substring(3)
            End If
            ' Reserved names: lg_globale gives the _Lg Guid even when editing a need, article
            ' gives _Article, variable gives CurrentDataRow's variable and "variable ligne" gives
            ' DrResolve's.
            If MatchV.ToLower = "lg_globale" Then
                Value = Value.Replace("{" & MatchV & "}", _Lg.ToString)
            ElseIf MatchV.ToLower = "article" Then
                Value = Value.Replace("{" & MatchV & "}", _Article)
            ElseIf MatchV.ToLower = "variable" Then
                Value = Value.Replace("{" & MatchV & "}", Isnull(CurrentDataRow("VARIABLE"), ""))
            ElseIf MatchV.ToLower = "variable ligne" Then
                Value = Value.Replace("{" & MatchV & "}", Isnull(DrResolve("VARIABLE"), ""))
            Else
                ' Any other name is looked up as a variable in _Dt; rows deleted by ValueValidate
                ' are skipped by Select. An unknown name leaves its placeholder as it is.
                Dim Rows() As DataRow = _Dt.Select("VARIABLE = '" & MatchV.Replace("'", "''") & "'")
                If Rows IsNot Nothing Then
                    If Rows.Length > 0 Then
                        Value = Value.Replace("{" & MatchV & "}", Isnull(Rows(0).Item("VALEUR"), ""))
                    End If
                End If
            End If
        Next
        ' Any brace still left is handed to _Pols.GetValue, when a Polymorphes object was given.
        If Value.IndexOf("{") >= 0 Then
            If Me._Pols IsNot Nothing Then
                Me._Pols.GetValue(Value, False)
            End If
        End If
        Return Value
    End Function

    ''' <summary>
    ''' Finds the grid row tagged with this exact DataRow, refreshes its value and description, and
    ''' runs the variable's Samarkand.ExecutePersoDLL call; a row with no grid row is ignored.
    ''' </summary>
    Private Sub ApplyValue(ByVal Dr As DataRow)
        For R As Integer = 0 To Dg.Rows.Count - 1
            If Dg.Rows(R).Tag Is Dr Then
                Dg.Rows(R).Cells(0).Value = Dr("VALEUR")
                Dg.Rows(R).Cells(1).Value = GetDescription(Dr)
                Samarkand.ExecutePersoDLL(Dr("VARIABLE"), Dr("VALEUR"), Nothing, Dr, False, Me)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recomputes, for every answer row, its test result, its visibility and whether OK may be
    ''' enabled. Rows are walked from top to bottom, so a parent's visibility is already settled
    ''' when its children are checked.
    ''' </summary>
    Private Sub Test()
        Dim Result As String
        Dim DrR, DrP As DataRow
        Dim Value As Boolean
        Dim OkEnabled As Boolean = True
        For X As Integer = 0 To Dg.Rows.Count - 1
            Result = "True"
            If Dg.Rows(X).Tag.GetType Is GetType(DataRow) Then
                DrR = Dg.Rows(X).Tag
                ' A TEST result of "1" or "true" passes and clears the cell tag; any other result
                ' disables OK. If compiling throws, Result stays "True", and that text is stored
                ' as the tag.
                If Not Isnull(DrR("TEST"), "") = "" Then
                    Try
                        Result = _
                    PolymorpheRévolution.GlobalFunctions.CompileFunction(_Pold, ReplaceAccodance(DrR("TEST"), DrR, DrR), False, "Calcul", 8)
                        If Result = "1" Or Result.ToLower = "true" Then
                            Result = ""
                        Else
                            OkEnabled = False
                        End If
                    Catch
                    End Try
                    ' Cells(0).Tag holds the result: Dg_RowPrePaint draws an error icon when it is
                    ' not empty, and Dg_CellEnter turns it into a message.
                    Dg.Rows(X).Cells(0).Tag = Result
                End If
                ' Visibility is computed for rows with a VISIBLE formula and for nested rows (a
                ' backslash after the first character of VARIABLE).
                If Isnull(DrR("VISIBLE"), "") <> "" Or Isnull(DrR("VARIABLE"), "").ToString.LastIndexOf("\") > 0 Then
                    Try
                        Value = True
                        Result = Isnull(PolymorpheRévolution.GlobalFunctions.CompileFunction(_Pold, ReplaceAccodance(Isnull(DrR.Item("VISIBLE"), ""), DrR, DrR), False, "Calcul", 8), "")
                        ' "0", "false" or "faux" hide the row; any other result, an empty one
                        ' included, shows it.
                        If Result = "0" Or Result.ToLower = "false" Or Result.ToLower = "faux" Then
                            Value = False
                        Else
                            Value = True
                        End If
                        ' A visible nested row is hidden anyway if its parent is hidden. For
                        ' example, "Moteur\Puissance" looks back for the row "Moteur".
                        If Value And Isnull(DrR("VARIABLE"), "").ToString.LastIndexOf("\") > 0 Then
                            For R As Integer = X - 1 To 0 Step -1
                                DrP = Dg.Rows(R).Tag
                                If Isnull(DrP("VARIABLE"), "") = DrR("VARIABLE").ToString.Substring(0, Isnull(DrR("VARIABLE"), "").ToString.LastIndexOf("\")) Then
                                    If Not Isnull(Dg.Rows(R).Visible, True) Then Value = False
                                    Exit For
                                End If
                            Next
                        End If
                        ' The Samarkand call and ApplyValue run only when the visibility actually
                        ' changes.
                        If Dg.Rows(X).Visible <> Value Then
                            Dg.Rows(X).Visible = Value
                            Samarkand.ExecutePersoDLL("__ChangeVisibility", Value, Nothing, DrR, False, Me)
                            ApplyValue(DrR)
                        End If
                    Catch
                    End Try
                End If
                ' A mandatory answer that is empty blocks OK only while its row is visible.
                If Isnull(DrR("OBLIGATOIRE"), False) And (Isnull(DrR("VALEUR"), "") = "") And Dg.Rows(X).Visible Then OkEnabled = False
            End If
        Next
        BtnOk.Enabled = OkEnabled
    End Sub

    ''' <summary>
    ''' A click in column 0 of an answer whose LIEN_HYPERTEXTE is true opens its value as a link. If
    ''' that column was not loaded, reading it throws and the click does nothing.
    ''' </summary>
    Private Sub Dg_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles Dg.CellClick
        Try
            If e.ColumnIndex = 0 Then
                If Dg.Rows(e.RowIndex).Tag.GetType Is GetType(DataRow) Then
                    ' lien hypertexte
                    Dim Dr As DataRow = Dg.Rows(e.RowIndex).Tag
                    If CBool(Dr("LIEN_HYPERTEXTE")) Then
                        Cursor.Current = Cursors.WaitCursor
                        PolymorpheRévolution.GlobalFunctions.FollowHyperLink(Dr("VALEUR"))
                        Cursor.Current = Cursors.Arrow
                        Exit Sub
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Shows the article comment in blue in TxtHelp, then, if the last Test left a result, adds a
    ''' red message.
    ''' </summary>
    Private Sub Dg_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles Dg.CellEnter
        If Dg.Rows(e.RowIndex).Tag Is Nothing Then Exit Sub
        If Dg.Rows(e.RowIndex).Tag.GetType Is GetType(DataRow) Then
            Dim Dr As DataRow = Dg.Rows(e.RowIndex).Tag
            TxtHelp.Clear()
            TxtHelp.SelectionColor = Color.Blue
            TxtHelp.AppendText(Isnull(Dr("COMM_ART"), ""))
            If Not Isnull(Dg.Rows(e.RowIndex).Cells(0).Tag, "") = "" Then
                TxtHelp.SelectionColor = Color.Red
                ' A plain false result shows MESSAGE_TEST, or a default text if there is none; any
                ' other stored text is shown as a formula error along with the test.
                If Dg.Rows(e.RowIndex).Cells(0).Tag.ToString.ToLower = "false" Or Dg.Rows(e.RowIndex).Cells(0).Tag = "0" Then
                    TxtHelp.AppendText(vbLf & Isnull(Dr("MESSAGE_TEST"), "Pas de commentaire sur la nature de l'erreur suivant Test."))
                Else
                    TxtHelp.AppendText(vbLf & "Erreur dans votre formule de Test : " & vbLf & Dr("TEST") & vbLf & Dg.Rows(e.RowIndex).Cells(0).Tag)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws the row being left so that its header loses the selected colour, which
    ''' Dg_RowPrePaint picks from Dg.CurrentCell.
    ''' </summary>
    Private Sub Dg_CellLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles Dg.CellLeave
        Dg.InvalidateRow(e.RowIndex)
    End Sub
    ''' <summary>
    ''' Sends edits of column 0 on answer rows through ValueValidate. Every path of ValueValidate
    ''' returns True, so Cancel stays False.
    ''' </summary>
    Private Sub Dg_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles Dg.CellValidating
        If Dg.Rows(e.RowIndex).Tag Is Nothing Then Exit Sub
        If e.ColumnIndex <> 0 Then Exit Sub
        If Not (Dg.Rows(e.RowIndex).Tag.GetType Is GetType(DataRow)) Then Exit Sub
        Dim Dr As DataRow = Dg.Rows(e.RowIndex).Tag
        e.Cancel = Not ValueValidate(Dr, e.FormattedValue)
    End Sub

    ''' <summary>
    ''' Handled is set first, so the default painting never runs and this method draws the whole
    ''' row; a row with no Tag stays blank, and any exception just stops the drawing.
    ''' </summary>
    Private Sub Dg_RowPrePaint(ByVal sender As Object, ByVal e As DataGridViewRowPrePaintEventArgs) Handles Dg.RowPrePaint
        e.Handled = True
        Try
            Dim Gr As Graphics = e.Graphics
            Dim Dr As Object = Dg.Rows(e.RowIndex).Tag
            If Dr Is Nothing Then Exit Sub
            Dim t As Integer = e.RowBounds.Top
            Dim H As Integer = e.RowBounds.Height
            Dim X As Integer
            Dim W As Integer
            Dim Text As String
            Dim Rct As Rectangle
            Dim Fnt As Font
            Dim Padding As Integer
            Dim l As Integer
            ' Group header: a full-width band with the name after the sign, and the expand (+) or
            ' collapse icon at the right edge, where Dg_CellMouseClick tests for clicks.
            If Dr.GetType.ToString = "System.String" Then
                X = 0
                W = e.RowBounds.Width
                Text = Dr.ToString.Substring(1)
                Rct = New Rectangle(X, t, W, H)
                Fnt = New Font("Arial", 14, FontStyle.Bold)
				Dim L1 As New Drawing2D.LinearGradientBrush(Rct, _GroupeColor1, _GroupeColor2, Drawing2D.LinearGradientMode.Horizontal)
				If _LowDebit Then
					Gr.FillRectangle(Brushes.Blue, Rct)
				Else
					Gr.FillRectangle(L1, Rct)
				End If
				Gr.DrawString(Text, Fnt, Brushes.White, X, t)
                If Dr.ToString.Substring(0, 1) = "+" Then
                    Gr.DrawImage(ImgDg.Images(0), W - IconWidth, t + 2)
                Else
                    Gr.DrawImage(ImgDg.Images(1), W - IconWidth, t + 2)
                End If
                Padding = 12
            Else
                ' Answer row: the row header shows the last segment of the variable path, indented
                ' by segments + 1 times 10 px. For example, "A\B" is drawn as "B" at x = 30, while
                ' a top-level name is drawn at x = 0.
                X = 0
                Dim DrV As DataRow = Dr
                Text = DrV("VARIABLE")
                Dim P As String = Text
                If P.LastIndexOf("\") = -1 Then
                    l = 0
                Else
                    Text = Text.Substring(P.LastIndexOf("\") + 1)
                    l = P.Split("\").Length + 1
                End If
                W = Dg.RowHeadersWidth - X
                Rct = New Rectangle(X, t, W, H)
                Fnt = New Font("Arial", 12, FontStyle.Regular)
				Dim L1 As Drawing2D.LinearGradientBrush
				If _LowDebit Then
					If Dg.CurrentCell.RowIndex = e.RowIndex Then
						Gr.FillRectangle(Brushes.Green, Rct)
					Else
						Gr.FillRectangle(Brushes.LightGray, Rct)
					End If
				Else
					Dim c As Color
					If Dg.CurrentCell.RowIndex = e.RowIndex Then
						c = _GroupeColor1Selected
					Else
						c = _DetailColor1
					End If
					L1 = New Drawing2D.LinearGradientBrush(Rct, c, _DetailColor2, Drawing2D.LinearGradientMode.Horizontal)
					Gr.FillRectangle(L1, Rct)
				End If
				Dim SzT As SizeF = Gr.MeasureString(Text, Fnt)
                Dim SzI As SizeF = Gr.MeasureString("...", Fnt)
                If W - X < 0 Then W = 200
                ' Long names are cut in proportion and given "...". For example, with W = 150, a
                ' 200 px text and a 15 px ellipsis, 205 > 150, so a 20-character name keeps
                ' CInt(150/205*20) = 15 characters.
                If SzT.Width - SzI.Width + 20 > W - X Then
                    Text = Text.Substring(0, ((W - X) / Math.Floor(SzT.Width - SzI.Width + 20)) * Text.Length) & "..."
                End If
                Dim B As Brush
                ' Mandatory answers are named in red.
                If Isnull(Dr("OBLIGATOIRE"), False) Then B = Brushes.Red Else B = Brushes.Black
				Gr.DrawString(Text, Fnt, B, X + (l * 10), t)
				' The cells right of the row header are painted by the grid itself.
				Rct = New Rectangle(e.RowBounds.X + Dg.RowHeadersWidth, e.RowBounds.Y, e.RowBounds.Width - Dg.RowHeadersWidth, e.RowBounds.Height)
				e.PaintCells(Rct, DataGridViewPaintParts.All)
				' For a checkbox, a white strip covers the "True"/"False" text, and the check
				' image is drawn over it further down.
				If Isnull(DrV("TYPE"), "").ToString.ToLower = "choix" Then
					e.Graphics.FillRectangle(Brushes.White, New Rectangle(Rct.X + 1, Rct.Y + 1, 30, Rct.Height - 2))
				End If
                If Not Isnull(Dg.Rows(e.RowIndex).Cells(0).Tag, "") = "" Then
                    e.Graphics.DrawImage(Img.Images(2), New Point(e.RowBounds.X + Dg.RowHeadersWidth + Dg.Columns(0).Width - 16, e.RowBounds.Y))
                End If
                ' Painting also writes "False" into an empty checkbox value. The Case labels match
                ' in any letter case because of Option Compare Text.
                Select Case DrV("TYPE")
                    Case "Choix"
                        If Isnull(DrV("VALEUR"), "") = "" Then DrV("VALEUR") = "False"
                        If Isnull(DrV("VALEUR"), "False") Then
                            e.Graphics.DrawImage(Img.Images(1), New PointF(Dg.RowHeadersWidth + 2, t + 2))
                        Else
                            e.Graphics.DrawImage(Img.Images(0), New PointF(Dg.RowHeadersWidth + 2, t + 2))
                        End If
                    Case "Liste SQL", "Liste de Valeur", "Liste"
                        Gr.DrawImage(ImgDg.Images(2), Dg.RowHeadersWidth - 16, t + 2)
                    Case "Objet"
                        Gr.DrawImage(ImgDg.Images(3), Dg.RowHeadersWidth - 16, t + 2)
                End Select
            End If
        Catch : End Try
    End Sub

    ''' <summary>
    ''' On a header row, a click in the right IconWidth pixels of a column from index 1 on folds or
    ''' unfolds the group; on an answer row, it toggles a checkbox or opens the list button.
    ''' </summary>
    Private Sub Dg_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles Dg.CellMouseClick
        If e.RowIndex < 0 Then Exit Sub
        Dim Tag As Object = Dg.Rows(e.RowIndex).Tag
        If Tag Is Nothing Then Exit Sub
        Dim CellRect As Rectangle = Dg.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
        If Tag.GetType.ToString = "System.String" Then
            If e.ColumnIndex >= 1 And e.X >= CellRect.Width - IconWidth Then
                Dim State As String
                If Tag.ToString.Substring(0, 1) = "+" Then
                    State = "-"
                Else
                    State = "+"
                End If
                Dim I As Integer
                ' Answer rows up to the next header are shown when the new sign is "+" and hidden
                ' when it is "-", which also overrides Test's hiding until Test runs again. With
                ' Ctrl held, later headers take the same sign and the loop goes on through every
                ' group.
                For I = e.RowIndex + 1 To Dg.Rows.Count - 1
                    If Dg.Rows(I).Tag.GetType.ToString = "System.String" Then
                        If My.Computer.Keyboard.CtrlKeyDown Then
                            Dg.Rows(I).Tag = State & Dg.Rows(I).Tag.ToString.Substring(1)
                        Else
                            Exit For
                        End If
                    Else
                        Dg.Rows(I).Visible = State = "+"
                    End If
                Next
                Dg.Rows(e.RowIndex).Tag = State & Tag.ToString.Substring(1)
            End If
		Else
			Dim Dr As DataRow = Tag
			If Dr("TYPE").ToString.ToLower = "choix" Then
				' The checkbox image sits in the first 16 px of column 0.
				If e.ColumnIndex = 0 And e.X < 16 Then
					ValueValidate(Dr, CStr(Not CBool(Isnull(Dr("VALEUR"), "False"))))
				End If
			End If
			' Column -1 is the row header; its right IconWidth pixels hold the list icon.
			If e.ColumnIndex = -1 And e.X >= Dg.RowHeadersWidth - IconWidth Then
				ClicOnButtonCell(Dr)
			End If
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+Space opens the list dialog, and Space alone toggles a checkbox. F3 copies the value
    ''' from the row above in the same column, or toggles the answer if it is a checkbox.
    ''' </summary>
    Private Sub Dg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Dg.KeyDown
        If Dg.CurrentCell Is Nothing Then Exit Sub
        If Dg.Rows(Dg.CurrentCell.RowIndex).Tag Is Nothing Then Exit Sub
        If Dg.Rows(Dg.CurrentCell.RowIndex).Tag.GetType Is GetType(DataRow) Then
            Dim Dr As DataRow = Dg.Rows(Dg.CurrentCell.RowIndex).Tag
            If e.KeyCode = Keys.Space Then
                If e.Control Then
                    ClicOnButtonCell(Dg.Rows(Dg.CurrentCell.RowIndex).Tag)
                Else
                    If Dr("TYPE").ToString.ToLower = "choix" Then
                        ValueValidate(Dr, CStr(Not CBool(Isnull(Dr("VALEUR"), "False"))))
                    End If
                End If
			End If
			If e.KeyCode = Keys.F3 Then
				Try
					' On a row just after a header the value above is Nothing, and on row 0 the
					' index is -1 and the Try catches it; in both cases nothing changes.
					Dim Value As Object = Dg.Item(Dg.CurrentCell.ColumnIndex, Dg.CurrentCell.RowIndex - 1).Value
					If Value Is Nothing Then Exit Sub
					' The answer's own cell is left to ValueValidate, which does nothing when the cell
					' already holds the value.
					If Dg.CurrentCell.ColumnIndex <> 0 Then Dg.CurrentCell.Value = Value

					If Dr("TYPE").ToString.ToLower = "choix" Then
                        ValueValidate(Dr, CStr(Not CBool(Isnull(Dr("VALEUR"), "False"))))
                    Else
                        ValueValidate(Dr, Value)
                    End If
                Catch : End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Describes a value by its ARTICLE designation, or else by the SYS_LISTE text listed under the
    ''' variable's name; it returns what the second lookup gives when neither finds a match.
    ''' </summary>
    Private Function GetDescription(ByVal Dr As DataRow) As String
        Dim Sql As String = "SELECT DESIGNATION FROM ARTICLE WHERE ARTICLE = '" & Dr("VALEUR").ToString.Replace("'", "''") & "'"
        Dim GetD As String = _Pold.GetDataScalar(Sql, False, False)
        If GetD = "" Then
            Sql = "SELECT CODIFICATION_TEXTE FROM SYS_LISTE WHERE VALEUR = '" & Dr("VALEUR").ToString.Replace("'", "''") & "' AND SYS_LISTE = '" & Dr("VARIABLE").ToString.Replace("'", "''") & "'"
            GetD = _Pold.GetDataScalar(Sql, False, False)
        End If
        Return GetD
    End Function

    ''' <summary>
    ''' Applies NewValue to Dr through the current cell's row, so the current cell must be on Dr's
    ''' row. It then replaces the answer's child questions with those of the new value and
    ''' recomputes what depends on it.
    ''' </summary>
    Public Function ValueValidate(ByVal Dr As DataRow, ByVal NewValue As Object) As Boolean
        ' An empty checkbox value becomes False.
        If Dr("TYPE").ToString.ToLower = "choix" Then If NewValue = "" Then NewValue = False
        ' Is compares references, so only the very same object as the cell value counts as
        ' unchanged.
        If Dg.Rows(Dg.CurrentCell.RowIndex).Cells(0).Value Is NewValue Then
            Return True
        Else
            Dr("VALEUR") = NewValue
			Dg.Rows(Dg.CurrentCell.RowIndex).Cells(0).Value = NewValue
			Dg.Rows(Dg.CurrentCell.RowIndex).Cells(1).Value = GetDescription(Dr)
			'Remove childs
			Dim DrR As DataRow
            ' Every descendant at any depth (variable starting with "Parent\") is removed from the
            ' grid and deleted in _Dt; BtnOk_Click then saves the deletions. Children sit below
            ' their parent, so the scan stops at the current row.
            For R As Integer = Dg.Rows.Count - 1 To Dg.CurrentCell.RowIndex Step -1
                If Dg.Rows(R).Tag.GetType Is GetType(DataRow) Then
                    DrR = Dg.Rows(R).Tag
                    If DrR("VARIABLE").ToString.StartsWith(Dr("VARIABLE") + "\") Then
                        Dg.Rows.RemoveAt(R)
                        DrR.Delete()
                    End If
                End If
			Next
            Dim Err As Boolean = False
			Samarkand.ExecutePersoDLL(Dr("VARIABLE"), NewValue, Nothing, Dr, Err, Me)
			' If the Samarkand call sets Err, the old children are already gone and no new ones,
			' defaults or tests follow.
			If Err Then Return True
			Dim V As String = NewValue.ToString
            Dim Inc As Integer = 0
            ' A checked checkbox that has a VALEUR_CONF brings in that article's questions;
            ' otherwise the new value itself is taken as the article code.
            If Dr("TYPE").ToString.ToLower = "choix" Then
                If Not Isnull(Dr("VALEUR_CONF"), "") = "" And NewValue Then
                    V = Dr("VALEUR_CONF")
                End If
            End If
            Dim DtConf As DataTable = _Pold.GetDataQuery("SELECT * FROM ARTICLE_CONFIGURABLE WHERE ARTICLE = '" & V.Replace("'", "''") & "' ORDER BY GROUPE, ORDRE, VARIABLE", Nothing, True, False, True)
            If Not DtConf Is Nothing Then
                For Each DrC As DataRow In DtConf.Rows
                    Inc += 1
                    DrR = _Dt.NewRow
                    DrR("LG_GLOBALE") = Dr("LG_GLOBALE")
                    ' Child variables are the parent path plus the question name, for example
                    ' "Moteur" and "Puissance" give "Moteur\Puissance".
                    DrR("VARIABLE") = Dr("VARIABLE") & "\" & DrC("VARIABLE")
                    DrR("ID_CONFIGURABLE") = DrC("ID")
                    DrR("GROUPE") = Dr("GROUPE")
                    DrR("ORDRE") = DrC("ORDRE")

                    DrR("COMMENTAIRE") = DrC("COMMENTAIRE")
                    DrR("GROUPE") = Dr("GROUPE")
                    DrR("TYPE") = DrC("TYPE")
                    DrR("VALEUR_CONF") = DrC("VALEUR")
                    DrR("FORMAT") = DrC("FORMAT")
                    DrR("DEFAUT") = DrC("DEFAUT")
                    DrR("OBLIGATOIRE") = DrC("OBLIGATOIRE")
                    ' References in the child's VISIBLE formula are moved under the parent:
                    ' "{CF_Puissance}" becomes "{CF_Moteur\Puissance}".
                    DrR("VISIBLE") = DrC("VISIBLE").ToString.Replace("{CF_", "{CF_" & Dr("VARIABLE") & "\")
                    DrR("LIMITER_LISTE") = DrC("LIMITER_LISTE")
                    DrR("TEST") = DrC("TEST")
                    DrR("LECTURE_SEULE") = DrC("LECTURE_SEULE")
                    DrR("BLOQUE") = DrC("BLOQUE")
                    DrR("TRACE_VARIABLE") = DrC("TRACE_VARIABLE")
                    If DrR.Table.Columns.Contains("BESOIN") Then DrR("BESOIN") = _B
                    ' A default that fails to compile leaves the child's value empty; the row is
                    ' still added.
                    Try
                        DrR("VALEUR") = _
                        PolymorpheRévolution.GlobalFunctions.CompileFunction(_Pold, ReplaceAccodance(Isnull(DrR("DEFAUT"), ""), DrR, DrR), False, "Calcul", "/")
                    Catch ex As Exception
                        Debug.Print(ex.Message)
                    End Try
                    _Dt.Rows.Add(DrR)
                    Dim Values() As Object = {DrR("VALEUR"), _Pold.GetDataScalar("SELECT DESIGNATION FROM ARTICLE WHERE ARTICLE = '" & DrR("VALEUR").ToString.Replace("'", "''") & "'", False, False), DrR("COMMENTAIRE")}
                    ' Children go right under the current row in ORDRE order; Inc counts them, and
                    ' inserting below the current cell does not shift its index.
                    Dg.Rows.Insert(Dg.CurrentCell.RowIndex + Inc, Values)
                    Dg.Rows(Dg.CurrentCell.RowIndex + Inc).Tag = DrR
                Next
            End If
            ' Defaults that depend on this variable are recomputed before Test, so that visibility
            ' and validity see the new values.
            ResolveDefaultValues(Dr)
            Test()
            Dg.Invalidate()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Saves the layout in the order the constructor reads it back, whatever way the form is
    ''' closed.
    ''' </summary>
    Private Sub Config_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If _Pold Is Nothing Then Exit Sub
        Dim Bounds As String = Me.Left.ToString & "," & Me.Top.ToString & "," & Me.Width.ToString & "," & Me.Height.ToString & "," & Dg.RowHeadersWidth.ToString & "," & Dg.Columns(0).Width.ToString & "," & Dg.Columns(1).Width.ToString & "," & Dg.Columns(2).Width.ToString & "," & Sp.Panel2Collapsed.ToString & "," & Sp.SplitterDistance.ToString
        _Pold.SaveConfig("Sequoia_Config:" & My.Computer.Screen.Bounds.Size.ToString, Bounds)
    End Sub

    ''' <summary>
    ''' Writes every answer back, creates the article code from TxtArticle if it is new, can copy
    ''' the answers into ARTICLE_CONFIGURE, and moves the line or need onto the code shown.
    ''' </summary>
    Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Dim Dr As DataRow
        ' The answers removed with their parent's value (ValueValidate) are deleted first, so that
        ' a question added again is inserted anew.
        For Each Dr In _Dt.Select(Nothing, Nothing, DataViewRowState.Deleted)
            _Pold.SaveDatarow(Dr, False, 0, "")
        Next
        For Row As Integer = 0 To Dg.Rows.Count - 1
            If Dg.Rows(Row).Tag.GetType Is GetType(DataRow) Then
                Dr = Dg.Rows(Row).Tag
                ' ORDRE becomes the grid position, header rows counted, so the saved order follows
                ' the grid.
                Dr("ORDRE") = Row
                Dr("COMMENTAIRE") = Dg.Rows(Row).Cells(2).Value
                If Dr.Table.Columns.Contains("NON_VISIBLE") Then
                    Dr("NON_VISIBLE") = Not Dg.Rows(Row).Visible
                End If
                _Pold.SaveDatarow(Dr, False, 0, "")
            End If
        Next
        ' The new article is created by DUPLIQUE_ARTICLE from the loaded one before any line or
        ' need is pointed at it.
        If _Pold.GetDataScalar("SELECT Count(*) FROM ARTICLE WHERE ARTICLE = '" & TxtArticle.Text.Replace("'", "''") & "'", False, False) = 0 Then
            _Pold.ExecuteQuery("EXEC DUPLIQUE_ARTICLE @ARTICLE_BASE = '" & _Article.Replace("'", "''") & "', @ARTICLE = '" & TxtArticle.Text.Replace("'", "''") & "', @DESIGNATION = '" & TxtDescription.Text.Replace("'", "''") & "'", False, 0)
        End If
        ' With the parameter set, the article's ARTICLE_CONFIGURE rows are replaced by the answers
        ' just saved in the current _CONFIGURE table.
        If PolymorpheRévolution.GlobalFunctions.LoadParameter(_Pold, "Config_MAJ_Article_Configure", "False") = "True" Then
            _Pold.ExecuteQuery("DELETE ARTICLE_CONFIGURE WHERE ARTICLE = '" & TxtArticle.Text.Replace("'", "''") & "'", False, 0)
            _Pold.ExecuteQuery("INSERT ARTICLE_CONFIGURE (ARTICLE, VARIABLE, VALEUR) SELECT '" & TxtArticle.Text.Replace("'", "''") & "', VARIABLE, VALEUR FROM " & IIf(_B = System.Guid.Empty, "LG_GLOBALE", "BESOIN") & "_CONFIGURE WHERE " & IIf(_B = System.Guid.Empty, "LG_GLOBALE", "BESOIN") & " = '" & IIf(_B = System.Guid.Empty, _Lg, _B).ToString & "'", False, 0)
        End If
        If TxtArticle.Text <> _Article Then
            If _B = System.Guid.Empty Then
                _Pold.ExecuteQuery("UPDATE LG_GLOBALE SET ARTICLE = '" & TxtArticle.Text.Replace("'", "''") & "' WHERE LG_GLOBALE = '" & _Lg.ToString & "'", False, 0)
            Else
                _Pold.ExecuteQuery("UPDATE BESOIN SET COMPOSANT = '" & TxtArticle.Text.Replace("'", "''") & "' WHERE BESOIN = '" & _B.ToString & "'", False, 0)
            End If
        End If
        Dim Err As Boolean = False
        ' The Samarkand call runs after every database write above.
        Samarkand.ExecutePersoDLL("__ValidConfig", Nothing, Nothing, Nothing, Err, Me)
    End Sub

    ''' <summary>
    ''' Ctrl+Enter acts as the OK button.
    ''' </summary>
    Private Sub Config_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Control And e.KeyCode = Keys.Enter Then BtnOk.PerformClick()
    End Sub

    ''' <summary>
    ''' Shows or hides the second panel of Sp; Config_FormClosing saves that state.
    ''' </summary>
    Private Sub BtnRL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRL.Click
        Sp.Panel2Collapsed = Not Sp.Panel2Collapsed
    End Sub
End Class
