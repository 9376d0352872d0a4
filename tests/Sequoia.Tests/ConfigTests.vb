Imports System.Reflection

''' <summary>
''' Config (the product configurator) on the demo bicycle VELO_MESURE of db/40_config.sql: each test
''' orders one on a new line of the test base (which gives the line its questions), answers through
''' the form's own code, and removes the line.
''' </summary>
Public Class ConfigTests
    Private Const Cs As String = "Data Source=127.0.0.1,54329;Initial Catalog=SQPX_TEST;Integrated Security=True"
    Private ReadOnly P As New PolyData.PolyData(Cs)
    ''' <summary>
    ''' Key of the order line, one new Guid per instance; it is used to insert the line, to load its
    ''' configuration and to find the answers saved for it.
    ''' </summary>
    Private ReadOnly Lg As Guid = Guid.NewGuid
    ''' <summary>
    ''' The configurator currently open; Reopen closes it before replacing it, and Close closes it
    ''' at the end of each test.
    ''' </summary>
    Private C As Sequoia.Config
    ''' <summary>
    ''' The inserted row, kept so that Close can delete it from the base.
    ''' </summary>
    Private Line As DataRow

    Private Sub Open(Optional ArticleAfterInsert As Boolean = False)
        ' The condition "1 = 0" returns no rows, so the call only provides a table with the
        ' LG_GLOBALE columns for NewRow.
        Dim Dt = P.GetData("LG_GLOBALE", "1 = 0", Nothing, 0, True, True)
        Line = Dt.NewRow
        Line("LG_GLOBALE") = Lg
        Line("ET_GLOBAL") = New Guid("c4000000-0000-4000-8000-000000000001")
        Dt.Rows.Add(Line)
        ' With ArticleAfterInsert the line is first inserted without an article, so the next save
        ' is an update that sets ARTICLE, the case
        ' ALineWhoseArticleIsSetAfterItsInsertGetsItsQuestions checks; otherwise the single save
        ' inserts the line with its article.
        If ArticleAfterInsert Then P.SaveDatarow(Line)
        Line("ARTICLE") = "VELO_MESURE"
        P.SaveDatarow(Line)
        ' The configuration is opened only after the save, so Loaddata reads the line as stored.
        Reopen()
    End Sub

    ''' <summary>Opens the line's configuration (again).</summary>
    Private Sub Reopen()
        If C IsNot Nothing Then C.Close()
        C = New Sequoia.Config(Cs, Nothing)
        ' Loaddata runs before Show, so the grid has its question rows by the time the tests look
        ' them up.
        C.Loaddata(Lg)
        C.Show()
    End Sub

    Private Sub Close()
        C.Close()
        ' Delete marks the row Deleted and SaveDatarow then removes it from the base; every test
        ' calls this in Finally so the line never outlives its test.
        Line.Delete()
        P.SaveDatarow(Line)
    End Sub

    Private Function Row(Variable As String) As DataGridViewRow
        ' Grid rows whose Tag is not a DataRow are skipped; First throws when no question has that
        ' VARIABLE, so a missing question fails the test.
        Return C.Dg.Rows.Cast(Of DataGridViewRow).First(Function(R) TypeOf R.Tag Is DataRow AndAlso CType(R.Tag, DataRow)("VARIABLE") = Variable)
    End Function

    ''' <summary>Makes the question current and answers it, as the grid does.</summary>
    Private Sub Answer(Variable As String, Value As Object)
        ' The question is made current before ValueValidate gets its row, in the order the grid
        ' itself follows.
        C.Dg.CurrentCell = Row(Variable).Cells(0)
        C.ValueValidate(Row(Variable).Tag, Value)
    End Sub

    Private Function Accodance(Text As String, Dr As DataRow, DrResolve As DataRow) As String
        ' ReplaceAccodance is not public, so it is reached by reflection as an instance method of
        ' C and given the text, the row and the resolving row.
        Return GetType(Sequoia.Config).GetMethod("ReplaceAccodance", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(C, {Text, Dr, DrResolve})
    End Function

    Private Function Saved(Table As String, Key As String, Id As Object) As Dictionary(Of String, String)
        ' Reads the whole table and maps VARIABLE to VALEUR as text for the rows whose Key column
        ' equals Id; ToDictionary throws if one VARIABLE is saved twice for the same Id.
        Return P.GetData(Table).Rows.Cast(Of DataRow).Where(Function(R) R(Key).Equals(Id)).ToDictionary(Function(R) R("VARIABLE").ToString, Function(R) R("VALEUR").ToString)
    End Function

    Public Sub ReplaceAccodanceGivesAnswersAndReservedNames()
        Open()
        Try
            Answer("TAILLE", "54")
            ' Expected: {CF_TAILLE} and {cf_taille} both give 54, so case is ignored; {CF_SELLE}
            ' gives an empty string; {LG_GLOBALE} gives the line key; {Article} gives the article;
            ' {variable} gives USAGE, the first row; {Variable Ligne} gives TAILLE, the resolving
            ' row; the unknown {INCONNU} stays as written.
            Same("54|54||" & Lg.ToString & "|VELO_MESURE|USAGE|TAILLE|{INCONNU}",
                 Accodance("{CF_TAILLE}|{cf_taille}|{CF_SELLE}|{LG_GLOBALE}|{Article}|{variable}|{Variable Ligne}|{INCONNU}", Row("USAGE").Tag, Row("TAILLE").Tag))
            Same("sans accolade", Accodance("sans accolade", Row("USAGE").Tag, Row("USAGE").Tag))
        Finally
            Close()
        End Try
    End Sub

    Public Sub ALineWhoseArticleIsSetAfterItsInsertGetsItsQuestions()
        Open(ArticleAfterInsert:=True)
        Try
            Check(Row("TAILLE").Visible AndAlso Row("NB_VITESSES").Visible)
            ' Right after the update, the unticked PORTE_BAGAGES is already saved as "False".
            Same("False", Saved("LG_GLOBALE_CONFIGURE", "LG_GLOBALE", Lg)("PORTE_BAGAGES"))
        Finally
            Close()
        End Try
    End Sub

    Public Sub TickBringsChildrenHiddenUnderAHiddenParent()
        Open()
        Try
            Answer("PORTE_BAGAGES", "True")
            ' Ticking adds the child questions; CHARGE shows its default 25.
            Same("25", Row("PORTE_BAGAGES\CHARGE").Cells(0).Value)
            Check(Row("PORTE_BAGAGES\SACOCHES").Visible)
            ' ROUTE makes the formula of PORTE_BAGAGES hide it, and its children are hidden along
            ' with it.
            Answer("USAGE", "ROUTE")
            Check(Not Row("PORTE_BAGAGES").Visible, "parent hidden by its formula")
            Check(Not Row("PORTE_BAGAGES\CHARGE").Visible AndAlso Not Row("PORTE_BAGAGES\SACOCHES").Visible, "children hidden with it")
            Answer("USAGE", "VILLE")
            Check(Row("PORTE_BAGAGES\SACOCHES").Visible)
            Answer("PORTE_BAGAGES", "False")
            ' Unticking removes the child rows from the grid altogether, rather than only hiding
            ' them.
            Check(Not C.Dg.Rows.Cast(Of DataGridViewRow).Any(Function(R) TypeOf R.Tag Is DataRow AndAlso CType(R.Tag, DataRow)("VARIABLE").ToString.StartsWith("PORTE_BAGAGES\")), "untick removes them")
        Finally
            Close()
        End Try
    End Sub

    Public Sub MandatoryAnswerAndFailingTestKeepOkDisabled()
        Open()
        Try
            Check(Not C.BtnOk.Enabled, "TAILLE is mandatory")
            Answer("TAILLE", "54")
            Check(C.BtnOk.Enabled)
            Answer("NB_VITESSES", "27")
            ' 27 fails the test Val("{CF_NB_VITESSES}") <= 21 of NB_VITESSES.
            Check(Not C.BtnOk.Enabled, "more than 21 speeds")
            ' Leaving NB_VITESSES and coming back refreshes the help text, which must then show
            ' the message of the failing test.
            C.Dg.CurrentCell = Row("TAILLE").Cells(0)
            C.Dg.CurrentCell = Row("NB_VITESSES").Cells(0)
            Check(C.TxtHelp.Text.Contains("Le dérailleur propose au plus 21 vitesses."), C.TxtHelp.Text)
            Answer("NB_VITESSES", "9")
            Check(C.BtnOk.Enabled)
        Finally
            Close()
        End Try
    End Sub

    Public Sub ATestThatDoesNotCompileIsMarkedAndKeepsOkDisabled()
        ' The base itself is changed, so the Finally restores the "<= 21" test even when an
        ' assertion fails; otherwise the other tests would run against the broken formula.
        P.ExecuteQuery("UPDATE ARTICLE_CONFIGURABLE SET TEST = 'Val(""{CF_NB_VITESSES}"") >' WHERE ARTICLE = 'VELO_MESURE' AND VARIABLE = 'NB_VITESSES'")
        Open()
        Try
            Answer("TAILLE", "54")
            Check(Not C.BtnOk.Enabled, "the test of NB_VITESSES does not compile")
            C.Dg.CurrentCell = Row("NB_VITESSES").Cells(0)
            Dim Err As String = Row("NB_VITESSES").Cells(0).Tag
            ' The compile error is kept in the cell's Tag; the help text must end with the prefix,
            ' the formula and that error, joined by vbLf.
            Check(Err <> "" AndAlso C.TxtHelp.Text.EndsWith("Erreur dans votre formule de Test : " & vbLf & "Val(""{CF_NB_VITESSES}"") >" & vbLf & Err), C.TxtHelp.Text)
        Finally
            P.ExecuteQuery("UPDATE ARTICLE_CONFIGURABLE SET TEST = 'Val(""{CF_NB_VITESSES}"") <= 21' WHERE ARTICLE = 'VELO_MESURE' AND VARIABLE = 'NB_VITESSES'")
            Close()
        End Try
    End Sub

    Public Sub OkSavesTheRemovalOfSubAnswers()
        Open()
        Try
            Answer("TAILLE", "54")
            Answer("PORTE_BAGAGES", "True")
            C.BtnOk.PerformClick()
            ' Reopen builds a new form from what OK saved, so the untick below starts from stored
            ' answers.
            Reopen()
            Answer("PORTE_BAGAGES", "False")
            C.BtnOk.PerformClick()
            Check(Not Saved("LG_GLOBALE_CONFIGURE", "LG_GLOBALE", Lg).Keys.Any(Function(V) V.StartsWith("PORTE_BAGAGES\")), "unticked, its answers are gone")
            Answer("PORTE_BAGAGES", "True")
            ' 30 replaces the default 25 and is what gets saved.
            Answer("PORTE_BAGAGES\CHARGE", "30")
            C.BtnOk.PerformClick()
            Same("30", Saved("LG_GLOBALE_CONFIGURE", "LG_GLOBALE", Lg)("PORTE_BAGAGES\CHARGE"))
        Finally
            Close()
        End Try
    End Sub

    Public Sub OkSavesAnswersAndCreatesTheTypedArticle()
        ' Gives a unique article name: "VELO_" followed by the first 8 hex digits of Lg without
        ' dashes, so a Guid starting 1a2b3c4d gives VELO_1a2b3c4d.
        Dim Article As String = "VELO_" & Lg.ToString("N").Substring(0, 8)
        ' With this setting OK also creates the typed article; the Finally sets it back to
        ' "False".
        P.SetParameter("Config_MAJ_Article_Configure", "True")
        Open()
        Try
            Answer("TAILLE", "54")
            Answer("PORTE_BAGAGES", "True")
            C.TxtArticle.Text = Article
            C.TxtDescription.Text = "Vélo de Jean"
            C.BtnOk.PerformClick()
            Dim A = Saved("LG_GLOBALE_CONFIGURE", "LG_GLOBALE", Lg)
            Same("54", A("TAILLE"))
            Same("True", A("PORTE_BAGAGES"))
            ' CHARGE was never answered, so its default 25 is what gets saved.
            Same("25", A("PORTE_BAGAGES\CHARGE"))
            Same("Vélo de Jean", P.GetData("ARTICLE").Rows.Cast(Of DataRow).Single(Function(R) R("ARTICLE") = Article)("DESIGNATION"))
            Same(Article, P.GetData("LG_GLOBALE").Rows.Cast(Of DataRow).Single(Function(R) R("LG_GLOBALE").Equals(Lg))("ARTICLE"))
            Same("54", Saved("ARTICLE_CONFIGURE", "ARTICLE", Article)("TAILLE"))
        Finally
            P.SetParameter("Config_MAJ_Article_Configure", "False")
            Close()
        End Try
    End Sub

    Public Sub F3CopiesTheAnswerAboveIntoTheQuestion()
        Open()
        Try
            Answer("TAILLE", "54")
            C.Dg.CurrentCell = Row("USAGE").Cells(0)
            ' Dg_KeyDown is not public and is invoked by reflection with F3 while USAGE is
            ' current; the test expects TAILLE's 54 to be copied into USAGE.
            GetType(Sequoia.Config).GetMethod("Dg_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(C, {C.Dg, New KeyEventArgs(Keys.F3)})
            C.BtnOk.PerformClick()
            Same("54", Saved("LG_GLOBALE_CONFIGURE", "LG_GLOBALE", Lg)("USAGE"))
        Finally
            Close()
        End Try
    End Sub

    Public Sub DefaultsThatReferToEachOtherAreResolved()
        ' The defaults of TAILLE and NB_VITESSES refer to each other; the Finally sets both back
        ' to NULL.
        P.ExecuteQuery("UPDATE ARTICLE_CONFIGURABLE SET DEFAUT = '{CF_NB_VITESSES}' WHERE ARTICLE = 'VELO_MESURE' AND VARIABLE = 'TAILLE';
            UPDATE ARTICLE_CONFIGURABLE SET DEFAUT = '{CF_TAILLE}' WHERE ARTICLE = 'VELO_MESURE' AND VARIABLE = 'NB_VITESSES'")
        Open()
        Try
            Answer("TAILLE", "18")
            ' Answering TAILLE breaks the cycle: the default of NB_VITESSES resolves to 18.
            Same("18", Row("NB_VITESSES").Cells(0).Value)
        Finally
            P.ExecuteQuery("UPDATE ARTICLE_CONFIGURABLE SET DEFAUT = NULL WHERE ARTICLE = 'VELO_MESURE' AND VARIABLE IN ('TAILLE', 'NB_VITESSES')")
            Close()
        End Try
    End Sub
End Class
