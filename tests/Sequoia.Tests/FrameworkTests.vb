Imports Polymorphe3

''' <summary>
''' The framework (stubs/Polymorphe) as the program joins it: a Polymorphes control on a form with
''' handlers attached like Samarkand's, against SQPX_TEST. Rows made here have keys starting "FWT".
''' </summary>
Public Class FrameworkTests
    ''' <summary>
    ''' Also given to GlobalFunctions.Pold in the constructor, so the framework works on the same
    ''' base as the checks.
    ''' </summary>
    Private ReadOnly Pold As New PolyData.PolyData("Data Source=127.0.0.1,54329;Initial Catalog=SQPX_TEST;Integrated Security=True")
    ''' <summary>
    ''' The handlers add one entry per event; the tests compare the entries joined with "|".
    ''' </summary>
    Private ReadOnly Log As New List(Of String)
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to this control.
    ''' </summary>
    Private WithEvents P As Polymorphes
    Private F As Form
    ''' <summary>
    ''' When True, the Before handler sets DontSaveNewValue so the edit is refused.
    ''' </summary>
    Private Refuse As Boolean
    ''' <summary>Loads the program's assembly, where the framework finds its classes by name.</summary>
    Private ReadOnly Program As Type = GetType(Sequoia.Samarkand)

    Public Sub New()
        GlobalFunctions.Pold = Pold
        ' FWT rows left by an earlier run are deleted first, so the inserts below do not clash
        ' with existing keys.
        Pold.ExecuteQuery("DELETE FROM ARTICLE WHERE ARTICLE LIKE 'FWT%'")
        Pold.ExecuteQuery("DELETE FROM NOMENCLATURE WHERE ARTICLE LIKE 'FWT%'")
        Pold.ExecuteQuery("DELETE FROM SYS_ACTION2 WHERE LIBELLE = 'FWT'")
        Pold.ExecuteQuery("INSERT INTO ARTICLE (ARTICLE, DESIGNATION) VALUES ('FWT1', 'Un'), ('FWT2', 'Deux'), ('FWT3', 'Trois')")
        ' FWT1 has FWT2 as its component; FWT2 has FWT3 (SOUS_ORDRE 1) and FWT1 (SOUS_ORDRE 2).
        ' The child-screen test reads these lists.
        Pold.ExecuteQuery("INSERT INTO NOMENCLATURE (ARTICLE, SOUS_ORDRE, COMPOSANT) VALUES ('FWT1', 1, 'FWT2'), ('FWT2', 1, 'FWT3'), ('FWT2', 2, 'FWT1')")
        P = New Polymorphes With {.Dock = DockStyle.Fill}
        F = New Form With {.Size = New Size(800, 600)}
        F.Controls.Add(P)
        F.Show()
        GlobalFunctions.Pols = P
        P.Init()
    End Sub

    Private Function Screen() As Polymorphe
        ' Loads ARTICLE limited to the three FWT rows; DoEvents lets queued window messages run
        ' before the screen is returned.
        Dim S = P.LoadPolymorphe("ARTICLE", "ARTICLE LIKE 'FWT%'")
        Application.DoEvents()
        Return S
    End Function

    Private Function Designation(Article As String) As String
        ' Reads the base directly, so a log entry shows whether the value was already saved when
        ' the event fired.
        Return Pold.GetDataScalar("SELECT DESIGNATION FROM ARTICLE WHERE ARTICLE = '" & Article & "'")
    End Function

    Private Sub Edit(G As PolyGrid, Row As Integer, Field As String, Text As String)
        ' Selects the cell, starts editing, types into the editing control and ends the edit, so
        ' the change goes through the grid the way a user's would.
        G.Dg.CurrentCell = G.Dg(Field, Row)
        G.Dg.BeginEdit(True)
        G.Dg.EditingControl.Text = Text
        G.Dg.EndEdit()
    End Sub

    Private Sub P_PolymorpheBeforeValueValidate(G As PolyGrid, ByRef NewValue As Object) Handles P.PolymorpheBeforeValueValidate
        ' Logs the field, the new value and the designation then in the base, which is still the
        ' old one here.
        Log.Add("Before " & G.CurrentCell.FieldNameWithoutAccodance & "=" & NewValue & " base=" & Designation(G.CurrentDr("ARTICLE")))
        ' NewValue is ByRef, so upper-casing it changes the value that gets saved: "premier" is
        ' stored as "PREMIER".
        NewValue = NewValue.ToString.ToUpper
        G.Pol.DontSaveNewValue = Refuse
    End Sub

    Private Sub P_PolymorpheValueValidate(G As PolyGrid, NewValue As Object) Handles P.PolymorpheValueValidate
        Log.Add("Validate " & NewValue & " base=" & Designation(G.CurrentDr("ARTICLE")))
    End Sub

    Private Sub P_PolymorpheBeforeDeletedDataRow(G As PolyGrid) Handles P.PolymorpheBeforeDeletedDataRow
        Log.Add("BeforeDelete " & G.CurrentDr("ARTICLE"))
    End Sub

    Private Sub P_PolymorpheDeleteDatarow(G As PolyGrid, Dr As DataRow) Handles P.PolymorpheDeleteDatarow
        ' Logs the row's state at this point; the delete test expects Detached.
        Log.Add("Delete " & Dr.RowState.ToString)
    End Sub

    Private Sub P_DragDropRow(G As PolyGrid, MoveDatarows As List(Of DataRow), TargetDatarow As DataRow, TargetDestination As Short, ByRef DontRefreshCurrentcell As Boolean) Handles P.DragDropRow
        Log.Add("Drag " & String.Join(",", MoveDatarows.Select(Function(r) r("ARTICLE"))) & " on " & TargetDatarow("ARTICLE") & " " & TargetDestination)
    End Sub

    Private Sub P_PolymorpheBeforeLoadData(S As Polymorphe) Handles P.PolymorpheBeforeLoadData
        ' Only screens without a parent are logged, so child screens loading with ARTICLE add
        ' nothing.
        If S.ParentPolymorphe Is Nothing Then Log.Add("Load " & S.TableMain)
    End Sub

    Private Sub P_ExecPersoFunction(Name As String) Handles P.ExecPersoFunction
        Log.Add("Perso " & Name)
    End Sub

    ''' <summary>
    ''' The action gets LIBELLE 'FWT', so the constructor's cleanup removes it; Params come in
    ''' name/value pairs, so ("Id", "Bonjour") gives one parameter row, Id = Bonjour.
    ''' </summary>
    Private Function NewAction(Type As String, AutoStart As Integer, ParamArray Params() As String) As Guid
        Dim Id = Guid.NewGuid
        Pold.ExecuteQuery("INSERT INTO SYS_ACTION2 (ID, ID_PARENT, LIBELLE, TYPE, AUTO_START) VALUES ('" & Id.ToString & "', 'a0000000-0000-0000-0000-000000000004', 'FWT', '" & Type & "', " & AutoStart & ")")
        For i = 0 To Params.Length - 1 Step 2
            Pold.ExecuteQuery("INSERT INTO SYS_ACTION_PARAM2 (ID_ACTION, PARAMETRE, VALEUR) VALUES ('" & Id.ToString & "', '" & Params(i) & "', '" & Params(i + 1) & "')")
        Next
        Return Id
    End Function

    Private Sub Queue(Id As Guid)
        ' Puts the action in the queue that TestActionForUser reads.
        Pold.ExecuteQuery("INSERT INTO SYS_ACTION_USER (ID_ACTION) VALUES ('" & Id.ToString & "')")
    End Sub

    Public Sub MenuIsBuiltFromTheActionRows()
        Dim Data = P.PMnu._Xml.Elements("Action").Single(Function(x) x.Attribute("Libelle").Value = "Données")
        ' The "Données" entry of the menu must have exactly Articles, Tiers and Ateliers as
        ' children, in that order.
        Same("Articles,Tiers,Ateliers", String.Join(",", Data.Elements("Action").Select(Function(x) x.Attribute("Libelle").Value)))
        Same("Polymorphe", Data.Elements("Action").First.Attribute("Type").Value)
        F.Close()
    End Sub

    Public Sub QueuedScreenActionOpensTheScreenInSpcDouble()
        Queue(New Guid("a0000000-0000-0000-0000-000000000002"))
        P.TestActionForUser()
        ' TestActionForUser must open the queued screen in Panel1 of Spc_Double.
        Dim S As Polymorphe = P.Spc_Double.Panel1.Controls(0)
        Same("ARTICLE", S.TableMain)
        Same("Load ARTICLE", Log(0))
        ' At least 3 rows, since the constructor inserts three FWT articles; the key is read as
        ' ARTICLE.
        Check(S.CurrentDt.Rows.Count >= 3 AndAlso S.CurrentDt.PrimaryKey(0).ColumnName = "ARTICLE")
        Same(0, CInt(Pold.GetDataScalar("SELECT COUNT(*) FROM SYS_ACTION_USER")), "the queue is emptied")
        F.Close()
    End Sub

    Public Sub EditingACellRaisesBeforeThenSavesThenValueValidate()
        Dim S = Screen()
        Log.Clear()
        Edit(S.PgGrid, 0, "DESIGNATION", "premier")
        ' Before sees the old base value "Un" and Validate sees "PREMIER", so the save happens
        ' between the two events.
        Same("Before DESIGNATION=premier base=Un|Validate PREMIER base=PREMIER", String.Join("|", Log))
        Same("PREMIER", S.CurrentDr("DESIGNATION"))
        F.Close()
    End Sub

    Public Sub DontSaveNewValueKeepsTheRow()
        Dim S = Screen()
        Refuse = True
        Log.Clear()
        Edit(S.PgGrid, 1, "DESIGNATION", "autre")
        ' With Refuse set, only Before fires, and both the base and the row keep "Deux".
        Same("Before DESIGNATION=autre base=Deux", String.Join("|", Log))
        Same("Deux", Designation("FWT2"))
        Same("Deux", S.PgGrid.CurrentDr("DESIGNATION"))
        F.Close()
    End Sub

    Public Sub ChildScreenFollowsItsParentsCurrentRow()
        Dim S = Screen()
        Dim N = S.Children.Single(Function(c) c.Link = "ARTICLE¶ARTICLE")
        Same("NOMENCLATURE", N.TableMain)
        ' On FWT1, the first row, the child shows only its component FWT2.
        Same("FWT2", String.Join(",", N.CurrentDt.Rows.Cast(Of DataRow).Select(Function(r) r("COMPOSANT"))))
        S.PgGrid.CurrentCell = GlobalPolymorphe.GetCellByRowColum(S.PgGrid, 1, 0)
        ' Moving to FWT2 reloads the child with FWT3 then FWT1.
        Same("FWT3,FWT1", String.Join(",", N.CurrentDt.Rows.Cast(Of DataRow).Select(Function(r) r("COMPOSANT"))))
        ' {ARTICLE.ARTICLE} in the child is resolved from the parent's current row, FWT2.
        Same("FWT2", GlobalFunctions.ReplaceAccodance(N, N.CurrentDr, "{ARTICLE.ARTICLE}"))
        F.Close()
    End Sub

    Public Sub DeletingTheSelectedRowsRaisesBeforeThenDeleteForEach()
        Dim S = Screen()
        Log.Clear()
        S.PgDg.Rows(0).Selected = True
        S.PgDg.Rows(2).Selected = True
        Dim V As Object = "{$ARTICLE} {DESIGNATION}"
        P.GetValue(V, False)
        ' {$ARTICLE} gives the selected keys quoted and joined by commas, while {DESIGNATION}
        ' gives the current row's "Un".
        Same("'FWT1','FWT3' Un", V)
        S.PgGrid.DeleteSelectedRows()
        ' BeforeDelete fires once for the current row, then Delete fires for each selected row,
        ' already Detached.
        Same("BeforeDelete FWT1|Delete Detached|Delete Detached", String.Join("|", Log))
        Same("FWT2", String.Join(",", S.CurrentDt.Rows.Cast(Of DataRow).Select(Function(r) r("ARTICLE"))))
        Same("FWT2", Pold.GetDataScalar("SELECT STRING_AGG(ARTICLE, ',') FROM ARTICLE WHERE ARTICLE LIKE 'FWT%'"))
        F.Close()
    End Sub

    Public Sub DroppingRowsRaisesDragDropRowWithTheTarget()
        Dim S = Screen()
        Log.Clear()
        Dim Rows = S.CurrentDt.Rows
        ' Rows FWT1 and FWT2 are dropped on FWT3 with destination 2, which the handler logs
        ' unchanged.
        S.PgGrid.DropRows(New List(Of DataRow) From {Rows(0), Rows(1)}, Rows(2), 2)
        Same("Drag FWT1,FWT2 on FWT3 2", String.Join("|", Log))
        F.Close()
    End Sub

    Public Sub SequoiaFunctionActionCallsTheSqMethodWithTheSplitValues()
        Dim Src = Path.Combine(Path.GetTempPath, "fwt_src.pdf"), Dst = Path.Combine(Path.GetTempPath, "fwt_dst.pdf")
        File.WriteAllText(Src, "pdf")
        If File.Exists(Dst) Then File.Delete(Dst)
        ' The PDF tool is set to /bin/cp, so the action copies the source to the destination; the
        ' Finally removes the setting and the action.
        Pold.SetParameter("Chemin_Logiciel_PDFA", "/bin/cp")
        ' The Parameter value holds source and destination joined by ¥, which the test expects to
        ' be split into the method's two values.
        Dim Id = NewAction("Fonction Séquoia", 0, "Id", "Sq_Pdf_To_PdfA", "Parameter", Src & "¥" & Dst)
        Try
            Queue(Id)
            P.TestActionForUser()
            Same("pdf", File.ReadAllText(Dst))
        Finally
            Pold.ExecuteQuery("DELETE FROM SYS_ACTION2 WHERE ID = '" & Id.ToString & "'")
            Pold.ExecuteQuery("DELETE FROM SYS_PARAMETRE WHERE SYS_PARAMETRE = 'Chemin_Logiciel_PDFA'")
            F.Close()
        End Try
    End Sub

    Public Sub AQueuedActionThatFailsIsWrittenToErreurTxtAndTheNextOneRuns()
        Dim Errors = Path.Combine(Application.StartupPath, "Erreur.txt")
        If File.Exists(Errors) Then File.Delete(Errors)
        ' An action naming a method that does not exist, queued ahead of a working Perso action.
        Dim Failing = NewAction("Fonction Séquoia", 0, "Id", "Sq_Inconnue"), Perso = NewAction("Fonction Perso", 0, "Id", "Bonjour")
        ' The program's handler is attached so that the failure is written to Erreur.txt; it is
        ' removed in Finally so it does not stay attached for the other tests.
        AddHandler Application.ThreadException, AddressOf Sequoia.Program.Sequoia_HandledException
        Try
            Queue(Failing)
            Queue(Perso)
            P.TestActionForUser()
            ' Only the second action logs, yet it still runs after the first one fails.
            Same("Perso Bonjour", String.Join("|", Log))
            Check(File.ReadAllText(Errors).StartsWith("Erreur d'application-"), File.ReadAllText(Errors))
            Same(0, CInt(Pold.GetDataScalar("SELECT COUNT(*) FROM SYS_ACTION_USER")), "the queue is emptied")
        Finally
            RemoveHandler Application.ThreadException, AddressOf Sequoia.Program.Sequoia_HandledException
            Pold.ExecuteQuery("DELETE FROM SYS_ACTION2 WHERE ID IN ('" & Failing.ToString & "', '" & Perso.ToString & "')")
            F.Close()
        End Try
    End Sub

    Public Sub AutoStartPersoFunctionRaisesExecPersoFunction()
        Dim Id = NewAction("Fonction Perso", 1, "Id", "Bonjour")
        Try
            ' Init again so the menu includes the action just inserted with AUTO_START 1.
            P.Init()
            P.PMnu.AutoStartAction(P.PMnu._Xml)
            Same("Perso Bonjour", String.Join("|", Log))
        Finally
            Pold.ExecuteQuery("DELETE FROM SYS_ACTION2 WHERE ID = '" & Id.ToString & "'")
            F.Close()
        End Try
    End Sub
End Class
