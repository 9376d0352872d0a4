Imports System.Reflection
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic
Imports Polymorphe3

''' <summary>
''' The main window's own jobs (Samarkand, Program) on the test base: its handlers of the framework's
''' grid events, the personal functions DLL, the Infocob exchange and the tasks of opening and closing.
''' Each test opens the window, works on rows of its own and closes it.
''' </summary>
Public Class SamarkandTests
    ''' <summary>
    ''' Connection to the test base: Db runs every fixture insert and every checking query on it, so
    ''' rows a test adds are in the base before its window opens.
    ''' </summary>
    Private Const Cs As String = "Data Source=127.0.0.1,54329;Initial Catalog=SQPX_TEST;Integrated Security=True"
    Private ReadOnly Db As New PolyData.PolyData(Cs)
    ''' <summary>
    ''' The window under test. Open sets it, each test works on it, and Close closes it in the
    ''' test's Finally, so a failing test still leaves no window behind.
    ''' </summary>
    Private S As Sequoia.Samarkand

    ''' <summary>
    ''' PHelp is cleared before each opening so a value left by an earlier window can't pass for one
    ''' this opening sets, which NewsAreShownOnceForEachChangeOfNewsRtf relies on. DefaultInstance
    ''' takes the My.Forms instance instead of a new one; the personal functions test needs it so
    ''' that a Config screen built apart reaches the running window. DoEvents lets the work queued
    ''' by Show run before the test goes on.
    ''' </summary>
    Private Sub Open(Optional DefaultInstance As Boolean = False)
        GlobalPolymorphe.PHelp = Nothing
        S = If(DefaultInstance, Sequoia.My.MyProject.Forms.Samarkand, New Sequoia.Samarkand)
        S.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Tps and Tps_Infocob are stopped explicitly after Close, so nothing of this window keeps
    ''' running into the next test's window. Tps_Infocob is checked for Nothing first because it is
    ''' not always set.
    ''' </summary>
    Private Sub Close()
        S.Close()
        S.Tps.Stop()
        If S.Tps_Infocob IsNot Nothing Then S.Tps_Infocob.Stop()
    End Sub

    ''' <summary>
    ''' Polls Condition every 50 ms and pumps the message loop in between, so the window's timers
    ''' and queued work can run on this thread while the test waits. The result is Condition's value
    ''' after the loop, so a condition that turns true right at the limit still passes. With the
    ''' default 15 seconds, that is about 300 polls.
    ''' </summary>
    Private Shared Function WaitFor(Condition As Func(Of Boolean), Optional Seconds As Integer = 15) As Boolean
        Dim Limit = Now.AddSeconds(Seconds)
        Do Until Condition() OrElse Now > Limit
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return Condition()
    End Function

    ''' <summary>Runs Act, answering R to the first message box it shows; gives that box's title (Nothing when none).
    ''' Unlike Runner.Answer, it pumps no events once Act has returned: with them pumped, the
    ''' grid's next edit in these tests shows no box.</summary>
    Private Shared Function Answer(R As DialogResult, Act As Action) As String
        ' Title stays Nothing unless a box is seen. Done is set by this thread once Act returns
        ' and is read by the watcher.
        Dim Title As String = Nothing, Done As Boolean
        ' The watcher runs beside Act, because a message box is modal and blocks this thread until
        ' it is answered.
        Dim Watch As New Threading.Thread(Sub()
                                              Do
                                                  Threading.Thread.Sleep(100)
                                                  ' Done is tested before each scan, so a box that
                                                  ' shows after Act has returned is left unanswered.
                                                  If Done Then Exit Do
                                                  ' A box is known by its type name and by being
                                                  ' visible. The list is copied with ToList before the
                                                  ' loop so OpenForms can change while the boxes are
                                                  ' answered.
                                                  For Each F In Application.OpenForms.Cast(Of Form).Where(Function(X) X.GetType.Name.Contains("MessageBox") AndAlso X.Visible).ToList
                                                      Title = F.Text
                                                      ' DialogResult is set through BeginInvoke on the
                                                      ' box's own thread, and setting it closes the modal
                                                      ' box with R as its answer.
                                                      F.BeginInvoke(Sub() F.DialogResult = R)
                                                  Next
                                              Loop While Title Is Nothing
                                          End Sub) With {.IsBackground = True}
        ' IsBackground lets the process end even if the watcher is still looping when a test
        ' fails.
        Watch.Start()
        Act()
        Done = True
        Return Title
    End Function

    ''' <summary>Types Text into the cell of Field on row Row (the new row when -1) and leaves it, as a user does.</summary>
    Private Shared Sub Edit(P As Polymorphe, Row As Integer, Field As String, Text As String)
        Dim Dg = P.PgDg
        ' The screen is made current so the framework's grid handlers act on P and not on
        ' whichever screen was current before.
        P.Pols.CurrentPolymorphe = P
        ' A Row of -1 maps to NewRowIndex, the grid's empty row at the bottom. For example, a grid
        ' with two rows gives index 2.
        Dg.CurrentCell = Dg.Rows(If(Row < 0, Dg.NewRowIndex, Row)).Cells(Field)
        Type(P, Text, Keys.None)
    End Sub

    ''' <summary>Types Text into the current cell and presses Key, as a user does (Keys.None: the edit is ended).</summary>
    Private Shared Sub Type(P As Polymorphe, Text As String, Key As Keys)
        Dim Dg = P.PgDg
        ' BeginEdit(True) selects the cell's text, so the Text set next replaces it instead of
        ' being added to it.
        Dg.BeginEdit(True)
        Dg.EditingControl.Text = Text
        ' Marking the cell dirty makes the grid treat the value as changed; without it, ending the
        ' edit could commit nothing.
        Dg.NotifyCurrentCellDirty(True)
        If Key = Keys.None Then
            Dg.EndEdit()
        Else
            ' ProcessDialogKey is not public, so it is called by reflection. This runs the grid's
            ' own handling of Tab, Enter or Escape, the same as a key pressed in the cell.
            GetType(DataGridView).GetMethod("ProcessDialogKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Dg, {Key})
        End If
        ' DoEvents lets the handlers that the commit queued, such as saving the row, run before
        ' the test reads the grid or the base.
        Application.DoEvents()
    End Sub

    Private Shared Function Child(P As Polymorphe, Title As String) As Polymorphe
        ' First throws when no child screen has the caption Title, so a screen that lost its child
        ' fails at once.
        Return P.Children.First(Function(C) C.Text = Title)
    End Function

    Private Shared Function Column(P As Polymorphe, Field As String) As String
        ' Reads the data table and not the grid, in the table's row order, with DBNull giving an
        ' empty string. For example, rows S4_CADRE and S4_ROUE give "S4_CADRE,S4_ROUE".
        Return String.Join(",", P.CurrentDt.Rows.Cast(Of DataRow).Select(Function(R) R(Field).ToString))
    End Function

    ''' <summary>The values of Field the grid shows, its new row left out.</summary>
    Private Shared Function Shown(P As Polymorphe, Field As String) As String
        ' Rows 0 up to NewRowIndex - 1 are the rows the grid shows. This may differ from Column
        ' when the table and the grid are not in step.
        Return String.Join(",", Enumerable.Range(0, P.PgDg.NewRowIndex).Select(Function(I) P.PgDg.Rows(I).Cells(Field).Value.ToString))
    End Function

    Private Shared Function Rows(P As Polymorphe, ParamArray Keys() As String) As List(Of DataRow)
        ' For each key, the first row holding a column value equal to that key. The result follows
        ' the order of Keys, and that order is the one DropRows receives.
        Return Keys.Select(Function(K) P.CurrentDt.Rows.Cast(Of DataRow).First(Function(R) R.ItemArray.Contains(K))).ToList
    End Function

    Private Function Scalar(Sql As String) As String
        ' "" is given to Db.IsNull as the fallback, and the result is compared as text.
        Return Db.IsNull(Db.GetDataScalar(Sql), "").ToString
    End Function

    ''' <summary>
    ''' Checks that the Arborescence child is filled when its screen loads, that a refresh picks up
    ''' rows written straight to the base, and that a typed component is saved under the article.
    ''' </summary>
    Public Sub NomenclatureTreeIsLoadedBeforeItsScreenAndANewComponentJoinsIt()
        Db.ExecuteQuery("INSERT INTO ARTICLE (ARTICLE) VALUES ('S4_VELO'), ('S4_ROUE'), ('S4_CADRE'), ('S4_RAYON'), ('S4_SELLE');
            INSERT INTO NOMENCLATURE (ARTICLE, SOUS_ORDRE, COMPOSANT) VALUES ('S4_VELO', 1, 'S4_CADRE'), ('S4_VELO', 2, 'S4_ROUE')")
        Open()
        Try
            Dim Tree = Child(S.P.LoadPolymorphe("ARTICLE", "ARTICLE = 'S4_VELO'"), "Arborescence")
            ' __ArboView lists the components in tree order.
            Same("S4_CADRE,S4_ROUE", Column(Tree, "__ArboView"))
            Db.ExecuteQuery("INSERT INTO NOMENCLATURE (ARTICLE, SOUS_ORDRE, COMPOSANT) VALUES ('S4_ROUE', 1, 'S4_RAYON')")
            Tree.RefreshDatas()
            ' S4_RAYON is a component of S4_ROUE. It comes right after its parent, with four
            ' spaces of indent for its level.
            Same("S4_CADRE,S4_ROUE,    S4_RAYON", Column(Tree, "__ArboView"))
            ' A component typed in the new row joins at the top level of the tree, after the
            ' others.
            Edit(Tree, -1, "COMPOSANT", "S4_SELLE")
            Same("S4_CADRE,S4_ROUE,    S4_RAYON,S4_SELLE", Column(Tree, "__ArboView"))
            ' The new row is saved under S4_VELO with SOUS_ORDRE 3, one past the highest existing
            ' value of 2.
            Same("S4_VELO 3", String.Join(" ", Db.GetDataQuery("SELECT ARTICLE, SOUS_ORDRE FROM NOMENCLATURE WHERE COMPOSANT = 'S4_SELLE'").Rows(0).ItemArray))
        Finally
            Close()
        End Try
    End Sub

    ''' <summary>
    ''' Moves the current article back and forth to check that the tree follows the master row and
    ''' still has the rows typed in it.
    ''' </summary>
    Public Sub NewComponentsAreShownInTheTreeWithAllItsRowsForEachArticle()
        Db.ExecuteQuery("INSERT INTO ARTICLE (ARTICLE) VALUES ('S11_VELO'), ('S11_VIDE'), ('S11_ROUE'), ('S11_SELLE'), ('S11_CADRE');
            INSERT INTO NOMENCLATURE (ARTICLE, SOUS_ORDRE, COMPOSANT) VALUES ('S11_VELO', 1, 'S11_ROUE')")
        Open()
        Try
            Dim Articles = S.P.LoadPolymorphe("ARTICLE", "ARTICLE IN ('S11_VELO', 'S11_VIDE')")
            Dim Tree = Child(Articles, "Arborescence")
            Dim GoTo_ = Sub(Article As String)
                            ' Setting the current cell in column 0 of the article's row makes that
                            ' row current. The tree child then reloads for it.
                            Articles.PgGrid.CurrentCell = GlobalPolymorphe.GetCellByRowColum(Articles.PgGrid, Articles.CurrentDt.Rows.IndexOf(Rows(Articles, Article)(0)), 0)
                            Application.DoEvents()
                        End Sub
            GoTo_("S11_VELO")
            Edit(Tree, -1, "COMPOSANT", "S11_SELLE")
            Edit(Tree, -1, "COMPOSANT", "S11_CADRE")
            Same("S11_ROUE,S11_SELLE,S11_CADRE", Shown(Tree, "__ArboView"))
            ' string_agg ordered by SOUS_ORDRE must give the typing order, so the two new
            ' components got the next orders after the existing one.
            Same("S11_ROUE,S11_SELLE,S11_CADRE", Scalar("SELECT string_agg(COMPOSANT, ',' ORDER BY SOUS_ORDRE) FROM NOMENCLATURE WHERE ARTICLE = 'S11_VELO'"))
            GoTo_("S11_VIDE")
            ' An article with no components shows an empty tree.
            Same("", Shown(Tree, "__ArboView"))
            GoTo_("S11_VELO")
            ' Coming back to S4_VELO shows all three rows, now read from the base.
            Same("S11_ROUE,S11_SELLE,S11_CADRE", Shown(Tree, "__ArboView"))
        Finally
            Close()
        End Try
    End Sub

    Public Sub TiersTypedOneAfterTheOtherInTheNewRowAreSavedOnceTheirKeyIsComplete()
        Open()
        Try
            ' The backslash in LIKE escapes the underscore, so only codes that really begin with
            ' "S11_" match.
            Dim T = S.P.LoadPolymorphe("TIERS", "TIERS LIKE 'S11\_%'")
            Edit(T, -1, "TYPE", "Client")
            ' TYPE alone is typed, and the row is expected to stay out of the base until its TIERS
            ' key is filled.
            Same("0", Scalar("SELECT COUNT(*) FROM TIERS WHERE TIERS LIKE 'S11%'"), "the row waits for its key")
            Edit(T, -1, "TIERS", "S11_MARTIN")
            Edit(T, -1, "TYPE", "Client")
            Edit(T, -1, "TIERS", "S11_LEROY")
            ' Both rows stay in the grid and in the data table in the order they were typed, not
            ' in the ORDER BY TIERS order the base query uses.
            Same("S11_MARTIN,S11_LEROY", Shown(T, "TIERS"))
            Same("S11_MARTIN,S11_LEROY", Column(T, "TIERS"))
            Same("Client S11_LEROY,Client S11_MARTIN", Scalar("SELECT string_agg(TYPE || ' ' || TIERS, ',' ORDER BY TIERS) FROM TIERS WHERE TIERS LIKE 'S11%'"))
        Finally
            Close()
        End Try
    End Sub

    Public Sub EscapeDropsTheNewRowAndTheGridGoesOn()
        Open()
        Try
            Dim W = S.P.LoadPolymorphe("ATELIER", "ATELIER LIKE 'S16\_%'")
            W.PgDg.CurrentCell = W.PgDg.Rows(W.PgDg.NewRowIndex).Cells("ATELIER")
            ' Escape in the new row's cell is expected to drop the row, so nothing is shown and
            ' nothing is saved.
            Type(W, "S16_ESSAI", Keys.Escape)
            Same("", Shown(W, "ATELIER"))
            ' After the drop, the grid must still take a new row. The base check then expects only
            ' this second code.
            Edit(W, -1, "ATELIER", "S16_MONTAGE")
            Same("S16_MONTAGE", Shown(W, "ATELIER"))
            Same("S16_MONTAGE", Scalar("SELECT string_agg(ATELIER, ',') FROM ATELIER WHERE ATELIER LIKE 'S16%'"))
        Finally
            Close()
        End Try
    End Sub

    Public Sub UtilisateurSequoiaIsForTheAdministratorAndMakesOrDropsTheUser()
        ' The two staff rows start with UTILISATEUR_SEQUOIA at 0. The roles the test expects are
        ' named after their DESIGNATION values.
        Db.ExecuteQuery("INSERT INTO TIERS (TYPE, TIERS, DESIGNATION, UTILISATEUR_SEQUOIA) VALUES ('Personnel', 'S4_PAUL', 's4_paul', 0), ('Personnel', 'S4_ANNE', 's4_anne', 0)")
        ' Roles are server-wide, so any left by a run that failed are dropped before this one
        ' starts.
        DropTestUsers()
        Open()
        ' Lists the two test roles that exist, in name order. "" means neither exists.
        Dim Users = Function() Scalar("SELECT string_agg(rolname, ',' ORDER BY rolname) FROM pg_roles WHERE rolname IN ('s4_paul', 's4_anne')")
        Try
            Dim T = S.P.LoadPolymorphe("TIERS", "TIERS LIKE 'S4\_%'")
            ' These indexes in CurrentDt are used as grid row indexes by Edit.
            Dim Anne = T.CurrentDt.Rows.IndexOf(Rows(T, "S4_ANNE")(0)), Paul = T.CurrentDt.Rows.IndexOf(Rows(T, "S4_PAUL")(0))
            ' Answer returning Nothing means that ticking the box showed no message. The role is
            ' expected to exist right after.
            Same(Nothing, Answer(DialogResult.OK, Sub() Edit(T, Anne, "UTILISATEUR_SEQUOIA", "1")))
            Same(Nothing, Answer(DialogResult.OK, Sub() Edit(T, Paul, "UTILISATEUR_SEQUOIA", "1")))
            Same("s4_anne,s4_paul", Users())
            ' Paul's role is given a membership and a schema of its own, so the later drop must
            ' cope with a role that has both.
            Db.ExecuteQuery("GRANT s4_paul TO sequoia; CREATE SCHEMA s4_paul AUTHORIZATION s4_paul")
            Same("1,1", Column(T, "UTILISATEUR_SEQUOIA"))
            ' Unticking asks a question, and answering No is expected to keep the flag and the
            ' role.
            Same("Séquoia PX", Answer(DialogResult.No, Sub() Edit(T, Paul, "UTILISATEUR_SEQUOIA", "0")))
            Same("1", Scalar("SELECT UTILISATEUR_SEQUOIA FROM TIERS WHERE TIERS = 'S4_PAUL'"), "kept when the user says no")
            Same("Séquoia PX", Answer(DialogResult.Yes, Sub() Edit(T, Paul, "UTILISATEUR_SEQUOIA", "0")))
            Same("s4_anne", Users())
            Same("0", Scalar("SELECT UTILISATEUR_SEQUOIA FROM TIERS WHERE TIERS = 'S4_PAUL'"))
            ' After Paul's role is dropped, the other user's table rights are expected to be
            ' granted again.
            Same("True", Scalar("SELECT has_table_privilege('s4_anne', 'tiers', 'UPDATE')"), "the others are granted again")

            Dim Admin = GlobalFunctions.Pold
            ' The global connection is swapped for one logged in as the non-administrator role, so
            ' the handler sees a plain user.
            GlobalFunctions.Pold = New PolyData.PolyData("Data Source=127.0.0.1,54329;Initial Catalog=SQPX_TEST;User ID=s4_anne;Password=x")
            Try
                Same("Séquoia PX", Answer(DialogResult.OK, Sub() Edit(T, Paul, "UTILISATEUR_SEQUOIA", "1")))
            Finally
                ' The administrator's connection is put back in Finally, so later steps and tests
                ' do not run as the test role.
                GlobalFunctions.Pold = Admin
            End Try
            ' The plain user gets a message, and no role is made.
            Same("s4_anne", Users(), "refused to a user")
            Same("0", Scalar("SELECT UTILISATEUR_SEQUOIA FROM TIERS WHERE TIERS = 'S4_PAUL'"))
            Answer(DialogResult.Yes, Sub() Edit(T, Anne, "UTILISATEUR_SEQUOIA", "0"))
            ' Unticking the last one with Yes leaves no test role at all.
            Same("", Users())
        Finally
            Close()
            DropTestUsers()
        End Try
    End Sub

    ''' <summary>Users belong to the whole server: those a failed run left are dropped.</summary>
    Private Sub DropTestUsers()
        ' Each role's table rights are revoked before DROP ROLE, since PostgreSQL refuses to drop
        ' a role that still holds privileges. IF EXISTS makes the block do nothing for a role that
        ' is absent.
        Db.ExecuteQuery("DO $$ BEGIN
            IF EXISTS (SELECT FROM pg_roles WHERE rolname = 's4_paul') THEN REVOKE ALL ON ALL TABLES IN SCHEMA public FROM s4_paul; DROP ROLE s4_paul; END IF;
            IF EXISTS (SELECT FROM pg_roles WHERE rolname = 's4_anne') THEN REVOKE ALL ON ALL TABLES IN SCHEMA public FROM s4_anne; DROP ROLE s4_anne; END IF; END $$")
    End Sub

    Public Sub ADeletedNeedReloadsItsScreen()
        Db.ExecuteQuery("INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, REF_INTERNE) VALUES ('5a3c4000-0000-4000-8000-000000000001', 'Devis', 'S4_DEL');
            INSERT INTO LG_GLOBALE (LG_GLOBALE, ET_GLOBAL, LIGNE, ARTICLE) VALUES ('5a3c4000-0000-4000-8000-000000000011', '5a3c4000-0000-4000-8000-000000000001', 1, 'ROUE');
            INSERT INTO BESOIN (ET_GLOBAL, LG_GLOBALE, COMPOSANT, CLE) VALUES ('5a3c4000-0000-4000-8000-000000000001', '5a3c4000-0000-4000-8000-000000000011', 'ROUE', '000'),
                ('5a3c4000-0000-4000-8000-000000000001', '5a3c4000-0000-4000-8000-000000000011', 'JANTE', '000001')")
        Open()
        Try
            ' Besoins is a child of the BESOIN_EN_TETE screen filtered on the header's
            ' REF_INTERNE.
            Dim Needs = Child(S.P.LoadPolymorphe("BESOIN_EN_TETE", "REF_INTERNE = 'S4_DEL'"), "Besoins")
            Same("ROUE,JANTE", Column(Needs, "COMPOSANT"))
            ' RAYON is written straight to the base after loading, so the grid doesn't have it
            ' yet.
            Db.ExecuteQuery("INSERT INTO BESOIN (ET_GLOBAL, LG_GLOBALE, COMPOSANT, CLE) VALUES ('5a3c4000-0000-4000-8000-000000000001', '5a3c4000-0000-4000-8000-000000000011', 'RAYON', '000002')")
            Needs.PgDg.ClearSelection()
            Needs.PgDg.Rows(1).Selected = True
            ' Deleting the second row (JANTE) is expected to reload the screen. The result then
            ' holds RAYON, which the grid never loaded, as a reload would show.
            Needs.PgGrid.DeleteSelectedRows()
            Same("ROUE,RAYON", Column(Needs, "COMPOSANT"))
        Finally
            Close()
        End Try
    End Sub

    Public Sub ALineTypedUnderAnOrderIsSavedUnderIt()
        Db.ExecuteQuery("INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, REF_INTERNE) VALUES ('5a3c4000-0000-4000-8000-000000000003', 'Devis', 'S4_LG')")
        Open()
        Try
            Dim Lines = Child(S.P.LoadPolymorphe("BESOIN_EN_TETE", "REF_INTERNE = 'S4_LG'"), "Lignes")
            ' ARTICLE typed in the new row of Lignes, under the header, is expected to be saved
            ' with the header's ET_GLOBAL.
            Edit(Lines, -1, "ARTICLE", "ROUE")
            Same("ROUE", Scalar("SELECT ARTICLE FROM LG_GLOBALE WHERE ET_GLOBAL = '5a3c4000-0000-4000-8000-000000000003'"))
        Finally
            Close()
        End Try
    End Sub

    Public Sub ValuesTypedAcrossANewOrderLineMakeOneLine()
        Db.ExecuteQuery("INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, REF_INTERNE) VALUES ('5a3c4000-0000-4000-8000-000000000004', 'Devis', 'S16_LG')")
        Open()
        Try
            Dim Lines = Child(S.P.LoadPolymorphe("BESOIN_EN_TETE", "REF_INTERNE = 'S16_LG'"), "Lignes")
            Lines.PgDg.CurrentCell = Lines.PgDg.Rows(Lines.PgDg.NewRowIndex).Cells("LIGNE")
            ' Tab moves the edit from cell to cell within the same new row. Enter on the last cell
            ' ends the row.
            Type(Lines, "2", Keys.Tab)
            Type(Lines, "PORTAIL", Keys.Tab)
            Type(Lines, "MAG", Keys.Tab)
            Type(Lines, "4", Keys.Enter)
            ' concat_ws joins one row's four values with spaces, and string_agg joins rows with
            ' commas. So the expected text with no comma means a single LG_GLOBALE row.
            Same("2 PORTAIL MAG 4", Scalar("SELECT string_agg(concat_ws(' ', LIGNE, ARTICLE, LOCALISATION, QUANTITE_U_STOCK), ',') FROM LG_GLOBALE WHERE ET_GLOBAL = '5a3c4000-0000-4000-8000-000000000004'"))
        Finally
            Close()
        End Try
    End Sub

    Public Sub DragAndDropReordersThroughTheProceduresOrTheCodesOwnWay()
        Db.ExecuteQuery("INSERT INTO ARTICLE (ARTICLE) VALUES ('S4_DD');
            INSERT INTO NOMENCLATURE (ARTICLE, SOUS_ORDRE, COMPOSANT) VALUES ('S4_DD', 1, 'S4_A'), ('S4_DD', 2, 'S4_B'), ('S4_DD', 3, 'S4_C');
            INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, REF_INTERNE) VALUES ('5a3c4000-0000-4000-8000-000000000002', 'Devis', 'S4_DD');
            INSERT INTO LG_GLOBALE (LG_GLOBALE, ET_GLOBAL, LIGNE, ARTICLE) VALUES ('5a3c4000-0000-4000-8000-000000000021', '5a3c4000-0000-4000-8000-000000000002', 1, 'S4_L1'),
                ('5a3c4000-0000-4000-8000-000000000022', '5a3c4000-0000-4000-8000-000000000002', 2, 'S4_L2'), ('5a3c4000-0000-4000-8000-000000000023', '5a3c4000-0000-4000-8000-000000000002', 3, 'S4_L3');
            INSERT INTO BESOIN (ET_GLOBAL, LG_GLOBALE, COMPOSANT, CLE, SOUS_ORDRE) VALUES ('5a3c4000-0000-4000-8000-000000000002', '5a3c4000-0000-4000-8000-000000000021', 'S4_L1', '000', NULL),
                ('5a3c4000-0000-4000-8000-000000000002', '5a3c4000-0000-4000-8000-000000000021', 'S4_N1', '000001', 1), ('5a3c4000-0000-4000-8000-000000000002', '5a3c4000-0000-4000-8000-000000000021', 'S4_N2', '000002', 2);
            INSERT INTO ARTICLE_CONFIGURABLE (ARTICLE, VARIABLE, ORDRE) VALUES ('S4_DD', 'S4_Q1', 1), ('S4_DD', 'S4_Q2', 2)")
        Open()
        Try
            Dim Bom = Child(S.P.LoadPolymorphe("ARTICLE", "ARTICLE = 'S4_DD'"), "Arborescence")
            ' S4_C dropped onto S4_A with 1 as the last argument lands before it. The result is
            ' C,A,B, and the moved row becomes current.
            Bom.PgGrid.DropRows(Rows(Bom, "S4_C"), Rows(Bom, "S4_A")(0), 1)
            Same("S4_C,S4_A,S4_B", Column(Bom, "COMPOSANT"))
            Same("S4_C", Bom.CurrentDr("COMPOSANT"), "the moved row is current")
            Dim Head = S.P.LoadPolymorphe("BESOIN_EN_TETE", "REF_INTERNE = 'S4_DD'")
            Dim Lines = Child(Head, "Lignes"), Needs = Child(Head, "Besoins")
            ' Two lines dropped together onto S4_L3 with 3 are expected to come after it, in the
            ' order given: L3,L1,L2.
            Lines.PgGrid.DropRows(Rows(Lines, "S4_L1", "S4_L2"), Rows(Lines, "S4_L3")(0), 3)
            Same("S4_L3,S4_L1,S4_L2", Column(Lines, "ARTICLE"))
            Needs.PgGrid.DropRows(Rows(Needs, "S4_N2"), Rows(Needs, "S4_N1")(0), 1)
            ' S4_L1, the line's own row with a NULL SOUS_ORDRE, stays first. Only the needs below
            ' it swap.
            Same("S4_L1,S4_N2,S4_N1", Column(Needs, "COMPOSANT"))
            Same("S4_N2", Needs.CurrentDr("COMPOSANT"))
            Dim Questions = S.P.LoadPolymorphe("ARTICLE_CONFIGURABLE", "ARTICLE = 'S4_DD'")
            ' The configurable questions are reordered the same way, through the ORDRE values of
            ' their rows.
            Questions.PgGrid.DropRows(Rows(Questions, "S4_Q2"), Rows(Questions, "S4_Q1")(0), 1)
            Same("S4_Q2,S4_Q1", Column(Questions, "VARIABLE"))

            ' The two DragDrop_ functions are renamed so they can't be found under their usual
            ' names. The screens are reloaded, and the same drops must then be done by the code's
            ' own reordering.
            Db.ExecuteQuery("ALTER FUNCTION DragDrop_NOMENCLATURE RENAME TO S4_DragDrop_NOMENCLATURE; ALTER FUNCTION DragDrop_LG_GLOBALE RENAME TO S4_DragDrop_LG_GLOBALE")
            Try
                Bom = Child(S.P.LoadPolymorphe("ARTICLE", "ARTICLE = 'S4_DD'"), "Arborescence")
                Bom.PgGrid.DropRows(Rows(Bom, "S4_B"), Rows(Bom, "S4_C")(0), 1)
                ' S4_B dropped before S4_C on C,A,B gives B,C,A.
                Same("S4_B,S4_C,S4_A", Column(Bom, "COMPOSANT"))
                Lines = Child(S.P.LoadPolymorphe("BESOIN_EN_TETE", "REF_INTERNE = 'S4_DD'"), "Lignes")
                Lines.PgGrid.DropRows(Rows(Lines, "S4_L3"), Rows(Lines, "S4_L2")(0), 3)
                ' S4_L3 dropped after S4_L2 on L3,L1,L2 gives L1,L2,L3.
                Same("S4_L1,S4_L2,S4_L3", Column(Lines, "ARTICLE"))
            Finally
                ' The functions get their names back even when a check above fails, so later tests
                ' and runs find them.
                Db.ExecuteQuery("ALTER FUNCTION S4_DragDrop_NOMENCLATURE RENAME TO DragDrop_NOMENCLATURE; ALTER FUNCTION S4_DragDrop_LG_GLOBALE RENAME TO DragDrop_LG_GLOBALE")
            End Try
        Finally
            Close()
        End Try
    End Sub

    ''' <summary>Compiles the customer's plug-in: class Perso, whose calls are written to perso.log.</summary>
    Private Shared Sub BuildPerso(Dll As String)
        ' BeforeFieldValidating turns the value to upper case through its ByRef parameter. Config
        ' sets Err to True. The test checks the effects of both.
        Dim Source = "Public Class Perso
    Private Shared Sub Log(Text As String)
        System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, ""perso.log""), Text & System.Environment.NewLine)
    End Sub
    Public Sub Init(Pols As Object)
        Log(""Init "" & Pols.GetType.Name)
    End Sub
    Public Sub action(Id As String)
        Log(""action "" & Id)
    End Sub
    Public Sub BeforeFieldValidating(Id As String, ByRef NewValue As Object, Dr As System.Data.DataRow, ByRef DontSaveNewValue As Boolean)
        Log(""BeforeFieldValidating "" & Id & "" "" & NewValue.ToString & "" "" & Dr(""TIERS"").ToString)
        NewValue = NewValue.ToString.ToUpper
    End Sub
    Public Sub FieldValidating(Id As String, ByRef NewValue As Object, Dr As System.Data.DataRow, ByRef DontSaveNewValue As Boolean)
        Log(""FieldValidating "" & Id & "" "" & NewValue.ToString)
    End Sub
    Public Sub Config(Id As String, ByRef NewValue As Object, Dr As System.Data.DataRow, ByRef Err As Boolean, Cfg As Object)
        Log(""Config "" & Id & "" "" & Cfg.GetType.Name)
        Err = True
    End Sub
End Class"
        ' Object, Uri, DataRow and the Visual Basic constants stand for the core library, System,
        ' System.Data and the Visual Basic runtime, which the source above needs to compile.
        Dim Refs = {GetType(Object), GetType(Uri), GetType(DataRow), GetType(Microsoft.VisualBasic.Constants)}.Select(Function(T) MetadataReference.CreateFromFile(T.Assembly.Location))
        ' The assembly is named like the DLL file the window looks for.
        Dim C = VisualBasicCompilation.Create("Fonction Perso", {VisualBasicSyntaxTree.ParseText(Source)}, Refs,
                                              New VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary))
        Dim R = C.Emit(Dll)
        ' A failed build reports its diagnostics, one per line.
        Check(R.Success, String.Join(vbLf, R.Diagnostics))
    End Sub

    Public Sub PersonalFunctionsAreLoadedFromTheirFolderAndCalled()
        ' The folder is emptied and made again, so only the DLL built by this run is in it.
        Dim Folder = Path.Combine(Path.GetTempPath, "s4perso")
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Directory.CreateDirectory(Folder)
        BuildPerso(Path.Combine(Folder, "Fonction Perso.DLL"))
        Dim Installed = Path.Combine(Application.StartupPath, "Fonction Perso.DLL"), Log = Path.Combine(Application.StartupPath, "perso.log")
        ' A text file with an old write time stands in the installed place. The test expects the
        ' window to replace it with the newer DLL from the folder.
        File.WriteAllText(Installed, "ancienne version")
        File.SetLastWriteTime(Installed, New Date(2000, 1, 1))
        ' The log is deleted so lines from an earlier run can't satisfy Logged.
        File.Delete(Log)
        Dim Logged = Function(Line As String) File.Exists(Log) AndAlso File.ReadAllLines(Log).Contains(Line)
        Db.SetParameter("Répertoire Fonction Perso", Folder)
        ' An action of type 'Fonction Perso' whose Id parameter is S4_ACTION. It is linked to the
        ' user later, at the step that runs it.
        Db.ExecuteQuery("INSERT INTO TIERS (TYPE, TIERS) VALUES ('Client', 'S4_PERSO');
            INSERT INTO SYS_ACTION2 (ID, LIBELLE, TYPE) VALUES ('5a3c4000-0000-4000-8000-0000000000a1', 'Fonction du client', 'Fonction Perso');
            INSERT INTO SYS_ACTION_PARAM2 (ID_ACTION, PARAMETRE, VALEUR) VALUES ('5a3c4000-0000-4000-8000-0000000000a1', 'Id', 'S4_ACTION')")
        Open(True)
        Try
            ' The call is repeated until the log shows it, because the DLL may be copied and
            ' loaded only some time after the window opens.
            Check(WaitFor(Function()
                              S.ExecutePersoDLL("PING", Nothing, "Action", Nothing)
                              Return Logged("action PING")
                          End Function), "the newer DLL is copied and loaded")
            ' Init receives the Polymorphes object.
            Check(Logged("Init Polymorphes"))
            Db.ExecuteQuery("INSERT INTO SYS_ACTION_USER (ID_ACTION) VALUES ('5a3c4000-0000-4000-8000-0000000000a1')")
            ' Running the user's actions is expected to call the DLL's action with the action's Id
            ' parameter.
            S.P.TestActionForUser()
            Check(Logged("action S4_ACTION"), "from the menu action")

            Dim T = S.P.LoadPolymorphe("TIERS", "TIERS = 'S4_PERSO'")
            ' Editing VILLE calls BeforeFieldValidating with the table and field as its Id, the
            ' typed value and the row's TIERS. FieldValidating then receives the value the DLL
            ' changed, and that value is saved.
            Edit(T, 0, "VILLE", "Nantes")
            Check(Logged("BeforeFieldValidating TIERS_VILLE Nantes S4_PERSO"))
            Check(Logged("FieldValidating TIERS_VILLE NANTES"))
            Same("NANTES", Scalar("SELECT VILLE FROM TIERS WHERE TIERS = 'S4_PERSO'"), "the value the DLL gives is saved")

            ' A Config built apart from the window is expected to call the DLL loaded by the
            ' running window. Its Err = True is expected to leave the article box empty.
            Dim C As New Sequoia.Config(Cs, S.P)
            C.Loaddata(New Guid("5e9d1c2a-0000-4000-8000-000000000011"))
            Check(Logged("Config __LoadData Config"), "Config reaches the running window's DLL")
            Same("", C.TxtArticle.Text, "its Err stops the loading")
            C.Dispose()
        Finally
            Close()
            ' The folder parameter is reset and the installed file removed, so no later opening
            ' loads this test's DLL.
            Db.SetParameter("Répertoire Fonction Perso", "")
            File.Delete(Installed)
        End Try
    End Sub

    Public Sub AnInfocobFileIsEnteredAndItsScreenOpened()
        Dim Folder = Path.Combine(Path.GetTempPath, "s4infocob")
        Directory.CreateDirectory(Folder)
        Dim Exchange = Path.Combine(Folder, "transfert.txt"), Entry = Path.Combine(Folder, "tiers.txt")
        ' The entry file holds NAME=value lines and is written in the system's default encoding,
        ' as the accented designation needs.
        File.WriteAllText(Entry, "TIERS=S4_INFOCOB" & vbCrLf & "DESIGNATION=Vélos de l'Ouest" & vbCrLf & "VILLE=Angers" & vbCrLf, System.Text.Encoding.Default)
        Db.SetParameter("Infocob:Liaison Infocob Sequoia Active", "True")
        Db.SetParameter("Infocob: Fichier Echange Infocob Sequoia", Exchange)
        Open()
        Try
            ' The exchange file gives the screen on its first line, a filter on its second, and
            ' then, after a blank line, the paths of the entry files.
            File.WriteAllText(Exchange, "TIERS" & vbCrLf & "TIERS = 'S4_INFOCOB'" & vbCrLf & vbCrLf & Entry & vbCrLf)
            ' The file's removal shows that the window has read it.
            Check(WaitFor(Function() Not File.Exists(Exchange)), "the exchange file is consumed")
            ' The entered row is expected as a Client with the designation and city from the entry
            ' file.
            Same("Vélos de l'Ouest Angers", String.Join(" ", Db.GetDataQuery("SELECT DESIGNATION, VILLE FROM TIERS WHERE TYPE = 'Client' AND TIERS = 'S4_INFOCOB'").Rows(0).ItemArray))
            ' The screen named in the exchange file is expected to be opened, filtered on the new
            ' row.
            Same("TIERS", S.P.CurrentPolymorphe.TableMain)
            Same("S4_INFOCOB", Column(S.P.CurrentPolymorphe, "TIERS"))
            File.WriteAllText(Exchange, "NOPE" & vbCrLf & vbCrLf)
            Check(WaitFor(Function() Not File.Exists(Exchange)))
            ' An unknown screen name shows an alert in the status text.
            Same("Attention le polymorphe demandé par Infocob NOPE, n'existe pas", S.SST_Alert.Text)
            ' A file with only a screen name is expected to be removed anyway.
            File.WriteAllText(Exchange, "TIERS")
            Check(WaitFor(Function() Not File.Exists(Exchange)), "a file that fails is consumed too")
        Finally
            Db.SetParameter("Infocob:Liaison Infocob Sequoia Active", "False")
            Close()
        End Try
    End Sub

    ''' <summary>The default exchange file, under "Mes Documents", is found with the case of its name.</summary>
    Public Sub TheDefaultInfocobFileIsFoundInMyDocuments()
        ' No folder is given, so the default name under My Documents is the one read.
        Dim Exchange = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Transfert Infocob Sequoia.txt")
        Db.SetParameter("Infocob:Liaison Infocob Sequoia Active", "True")
        ' Deleting the file parameter makes the window fall back to its default file.
        Db.ExecuteQuery("DELETE FROM SYS_PARAMETRE WHERE SYS_PARAMETRE = 'Infocob: Fichier Echange Infocob Sequoia'")
        Open()
        Try
            File.WriteAllText(Exchange, "TIERS" & vbCrLf & "TIERS = 'DURAND'" & vbCrLf)
            Check(WaitFor(Function() Not File.Exists(Exchange)), "the exchange file is consumed")
            Same("DURAND", Column(S.P.CurrentPolymorphe, "TIERS"))
        Finally
            Db.SetParameter("Infocob:Liaison Infocob Sequoia Active", "False")
            Close()
            ' The file is deleted in case the window never consumed it.
            File.Delete(Exchange)
        End Try
    End Sub

    ''' <summary>An entry file without TIERS is passed over, the others are entered and the exchange file is consumed once.</summary>
    Public Sub AnInfocobEntryWithoutTiersIsPassedOver()
        Dim Folder = Path.Combine(Path.GetTempPath, "s4infocob")
        Directory.CreateDirectory(Folder)
        Dim Exchange = Path.Combine(Folder, "transfert.txt"), Without = Path.Combine(Folder, "sans.txt"), Entry = Path.Combine(Folder, "tiers6.txt")
        ' One entry file has no TIERS line, and the other has one.
        File.WriteAllText(Without, "DESIGNATION=Sans code" & vbCrLf)
        File.WriteAllText(Entry, "TIERS=S4_INFOCOB6" & vbCrLf)
        Db.SetParameter("Infocob:Liaison Infocob Sequoia Active", "True")
        Db.SetParameter("Infocob: Fichier Echange Infocob Sequoia", Exchange)
        Open()
        Try
            File.WriteAllText(Exchange, "TIERS" & vbCrLf & "TIERS = 'S4_INFOCOB6'" & vbCrLf & vbCrLf & Without & vbCrLf & Entry & vbCrLf)
            Check(WaitFor(Function() Not File.Exists(Exchange)), "the exchange file is consumed")
            ' The valid entry is still entered and opened after the entry without TIERS is passed
            ' over.
            Same("S4_INFOCOB6", Column(S.P.CurrentPolymorphe, "TIERS"))
        Finally
            Db.SetParameter("Infocob:Liaison Infocob Sequoia Active", "False")
            Close()
        End Try
    End Sub

    Public Sub OpeningRunsAutoStartAndItsSettingsAndClosingRunsAutoExit()
        ' AutoStart and AutoExit each leave a marker parameter. ON CONFLICT DO NOTHING lets them
        ' run again without failing on a marker that is already there.
        Db.ExecuteQuery("CREATE OR REPLACE FUNCTION AutoStart() RETURNS void LANGUAGE sql AS $$ INSERT INTO SYS_PARAMETRE VALUES ('S4 AutoStart', 'fait') ON CONFLICT DO NOTHING $$;
            CREATE OR REPLACE FUNCTION AutoExit() RETURNS void LANGUAGE sql AS $$ INSERT INTO SYS_PARAMETRE VALUES ('S4 AutoExit', 'fait') ON CONFLICT DO NOTHING $$")
        Db.SetParameter("Anti-Fraude TVA-Gestion des règlements désactivée", "true")
        Dim Temp = Path.Combine(Application.StartupPath, "Temp")
        ' Temp is deleted first, so its presence after opening shows that opening made it.
        If Directory.Exists(Temp) Then Directory.Delete(Temp, True)
        Try
            Open()
            Check(WaitFor(Function() Db.GetParameter("S4 AutoStart") = "fait"), "AutoStart")
            Check(GlobalFunctions.LoiAntiFraudeDesactive)
            Check(Directory.Exists(Temp))
            ' AutoExit must not have run while the window is open.
            Same(Nothing, Db.GetParameter("S4 AutoExit"))
            Close()
            ' Close is expected to have run AutoExit by the time it returns, since there is no
            ' wait here.
            Same("fait", Db.GetParameter("S4 AutoExit"))
        Finally
            Db.SetParameter("Anti-Fraude TVA-Gestion des règlements désactivée", "false")
            ' Both functions are given empty bodies, so other tests open and close without
            ' markers.
            Db.ExecuteQuery("CREATE OR REPLACE FUNCTION AutoStart() RETURNS void LANGUAGE sql AS ''; CREATE OR REPLACE FUNCTION AutoExit() RETURNS void LANGUAGE sql AS ''")
        End Try
    End Sub

    Public Sub NewsAreShownOnceForEachChangeOfNewsRtf()
        Dim News = Path.Combine(Path.GetDirectoryName(GetType(Sequoia.Samarkand).Assembly.Location), "News.rtf")
        ' A News.rtf is placed next to the assembly with a fixed write time.
        File.WriteAllText(News, "{\rtf1 Nouveau : l'arborescence des nomenclatures.}")
        File.SetLastWriteTime(News, New Date(2030, 1, 1, 10, 0, 0))
        ' Deleting the stored 'News' value makes the first opening count as unseen news.
        Db.ExecuteQuery("DELETE FROM SYS_CONFIG2 WHERE PARAMETRE = 'News'")
        Dim Shown = Function()
                        Open()
                        ' The news are counted as shown when this opening set the help screen
                        ' GlobalPolymorphe.PHelp, which Open cleared before.
                        Dim R = GlobalPolymorphe.PHelp IsNot Nothing AndAlso S.P.Contains(GlobalPolymorphe.PHelp)
                        Close()
                        Return R
                    End Function
        Try
            Check(Shown(), "new news")
            Check(Not Shown(), "already seen")
            ' Only the write time moves, by five minutes, and the news are expected to show again.
            ' So a change of write time counts as new news.
            File.SetLastWriteTime(News, New Date(2030, 1, 1, 10, 5, 0))
            Check(Shown(), "changed news")
        Finally
            File.Delete(News)
        End Try
    End Sub

    ''' <summary>
    ''' At the first start on a base, the data set of this version comes from the download server that
    ''' FtpSequoia names by default (stubs/download, started as start.sh does): its rows are added or
    ''' updated, and the colour models replace the old ones.
    ''' </summary>
    Public Sub ThePublishedDataSetOfThisVersionIsSavedIntoItsTables()
        ' The stub server's script is started through bash. Its path goes up from the test's
        ' output folder to the stubs folder.
        Dim Server = Process.Start("bash", """" & Path.Combine(Application.StartupPath, "../../../../../stubs/download/serve.sh") & """")
        Try
            ' Waits until a TCP connection to the stub's port succeeds, so the window never starts
            ' before the server listens.
            Check(WaitFor(Function()
                              Try
                                  Using C As New Net.Sockets.TcpClient("127.0.0.1", 8026)
                                      Return True
                                  End Using
                              Catch
                                  Return False
                              End Try
                          End Function), "the download server")
            ' An old query model and an old colour model are planted. The version marker is
            ' deleted so that opening counts as the first start of this version.
            Db.ExecuteQuery("INSERT INTO SYS_LISTE (SYS_LISTE, VALEUR, CODIFICATION_TEXTE) VALUES ('PolyQueryEditor Modèles', 'Articles', 'ancien') ON CONFLICT (SYS_LISTE, VALEUR) DO UPDATE SET CODIFICATION_TEXTE = 'ancien';
                INSERT INTO SYS_COULEUR (UTILISATEUR, ELEMENT, COULEUR) VALUES ('__MODELE__Ancien', 'Fond', 0);
                DELETE FROM SYS_PARAMETRE WHERE SYS_PARAMETRE = 'DownloadXmlDataForSequoia'")
            ' An empty FtpSequoia setting makes the window use its default server, which is the
            ' stub.
            GlobalFunctions.SetConfigElement("FtpSequoia", "")
            Open()
            Try
                ' The marker is expected to become this build's ProductVersion once the download
                ' is done.
                Check(WaitFor(Function() Db.GetParameter("DownloadXmlDataForSequoia") = Application.ProductVersion), "downloaded")
                ' Only the models from the data set remain, so the planted __MODELE__Ancien row
                ' must be gone.
                Check(WaitFor(Function() Scalar("SELECT string_agg(UTILISATEUR || ' ' || ELEMENT, ',' ORDER BY UTILISATEUR, ELEMENT) FROM SYS_COULEUR") = "__MODELE__Classique Fond,__MODELE__Classique Sélection,__MODELE__Sombre Fond,__MODELE__Sombre Sélection"), "saved")
                ' The planted 'Articles' row is expected to be updated from 'ancien', and
                ' 'Clients' to be added.
                Same("Articles SELECT ARTICLE, DESIGNATION FROM ARTICLE ORDER BY ARTICLE,Clients SELECT TIERS, DESIGNATION, VILLE FROM TIERS WHERE TYPE = 'Client' ORDER BY TIERS",
                     Scalar("SELECT string_agg(VALEUR || ' ' || CODIFICATION_TEXTE, ',' ORDER BY VALEUR) FROM SYS_LISTE WHERE SYS_LISTE = 'PolyQueryEditor Modèles'"))
                Same("2", Scalar("SELECT COUNT(*) FROM SYS_LISTE_ET WHERE SYS_LISTE_ET LIKE 'PolyQueryEditor%'"))
            Finally
                Close()
            End Try
        Finally
            ' The stub is killed if it is still running, even when a check failed.
            If Not Server.HasExited Then Server.Kill()
        End Try
    End Sub

    Public Sub KeysReachTheScreenAndThePrintPreview()
        Open()
        Try
            Dim M As New Message
            ' A modifier key on its own is taken, and RedirCmd returns True.
            Check(S.RedirCmd(M, Keys.ControlKey Or Keys.Control), "a modifier alone is taken")
            ' F5 with no screen open is not taken.
            Check(Not S.RedirCmd(M, Keys.F5), "nothing open")
            Dim T = S.P.LoadPolymorphe("TIERS")
            Dim Before = T.CurrentDt
            Check(S.RedirCmd(M, Keys.F5))
            ' F5 is expected to reload the current screen, giving it a new data table object.
            Check(T.CurrentDt IsNot Before, "F5 reloads the screen")
            Dim Preview As New PolyPrint2, Pressed As Keys
            AddHandler Preview.KeyDown, Sub(o, e) Pressed = e.KeyCode
            S.P.LastLoadObject = Preview
            ' OnKeyUp is not public, so it is called on the window by reflection. The key is
            ' expected to be passed on as a KeyDown of the print preview set as LastLoadObject.
            GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(S, {New KeyEventArgs(Keys.PageDown)})
            Same(Keys.PageDown, Pressed)
        Finally
            Close()
        End Try
    End Sub
End Class
