Imports PolymorpheRévolution

''' <summary>
''' The screens that only a Séquoia function opens (src/SequoiaFunctions.Screens.vb), started by
''' those functions on the test base while a timer answers their windows. Rows of their own: SCR….
''' </summary>
Public Class ScreensTests
    ''' <summary>
    ''' Connection to the test base that every test here uses.
    ''' </summary>
    Private Const Cs As String = "Data Source=127.0.0.1,54329;Initial Catalog=SQPX_TEST;Integrated Security=True"
    Private ReadOnly P As New PolyData.PolyData(Cs)
    ''' <summary>
    ''' Sq runs the Séquoia functions on P, the same connection the tests read back from.
    ''' </summary>
    Private ReadOnly Sq As New Sequoia.SequoiaFunctions(P)

    Public Sub New()
        ' The global connection is set to P, so code that reads GlobalFunctions.Pold works on this
        ' test base.
        GlobalFunctions.Pold = P
    End Sub

    ''' <summary>The rows of the query, values separated by spaces and rows by "|".</summary>
    Private Function Rows(Sql As String) As String
        ' Decimals are formatted with "0.####" in the invariant culture, so 0.50 gives "0.5" and
        ' 2.0000 gives "2", with a dot whatever the machine's culture. Values in a row are joined
        ' by spaces and rows by "|".
        Return String.Join("|", P.GetDataQuery(Sql).Rows.Cast(Of DataRow).Select(Function(R) String.Join(" ", R.ItemArray.Select(
            Function(V) If(TypeOf V Is Decimal, CDec(V).ToString("0.####", Globalization.CultureInfo.InvariantCulture), V.ToString)))))
    End Function

    ''' <summary>Opens screen Id (filtered by Where) in a Polymorphes shown as the running one.</summary>
    Private Shared Function Screen(Id As String, Where As String) As Polymorphes
        ' The form hosts the Polymorphes, and the caller closes it through FindForm.
        Dim Pols As New Polymorphe3.Polymorphes With {.Dock = DockStyle.Fill}
        Dim F As New Form With {.Size = New Size(900, 500)}
        F.Controls.Add(Pols)
        F.Show()
        ' The functions under test read the running screens from GlobalFunctions.Pols, so this
        ' Polymorphes is set as that global.
        GlobalFunctions.Pols = Pols
        Pols.LoadPolymorphe(Id, Where)
        Application.DoEvents()
        Return Pols
    End Function

    ''' <summary>
    ''' Runs Act while a timer answers the windows it shows: each step acts, in turn, on the next
    ''' window whose type name ends with the step's key; once the steps are spent, any other new
    ''' window is closed. Gives the number of steps taken; a failed step closes its window and fails.
    ''' </summary>
    Private Shared Function Drive(Act As Action, ParamArray Steps() As KeyValuePair(Of String, Action(Of Form))) As Integer
        Dim i = 0
        Dim Failure As Exception = Nothing
        ' Forms already open before Act are known, so only windows that Act opens are driven.
        Dim Known = Application.OpenForms.Cast(Of Form).ToList
        ' A Windows Forms timer ticks on this thread, through the message loops that the modal
        ' windows of Act run. Each tick handles at most one new window.
        Using T As New Timer With {.Interval = 50}
            AddHandler T.Tick, Sub()
                                   Dim F = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso Not Known.Contains(x))
                                   If F Is Nothing Then Return
                                   Known.Add(F)
                                   ' A window that is not the next step's is closed without using
                                   ' up the step. Once the steps are spent, every new window is
                                   ' closed.
                                   If i >= Steps.Length OrElse Not F.GetType.Name.EndsWith(Steps(i).Key) Then
                                       F.BeginInvoke(Sub() F.Close())
                                       Return
                                   End If
                                   Dim S = Steps(i).Value
                                   ' i counts each step started, a failed one included. This count
                                   ' is what Drive returns.
                                   i += 1
                                   F.BeginInvoke(Sub()
                                                     Try
                                                         S(F)
                                                     Catch ex As Exception
                                                         ' Only the first exception is kept. It is thrown
                                                         ' after Act returns, with the step count in its
                                                         ' message.
                                                         Failure = If(Failure, ex)
                                                         F.Close()
                                                     End Try
                                                 End Sub)
                               End Sub
            T.Start()
            Act()
        End Using
        If Failure IsNot Nothing Then Throw New Exception("step " & i, Failure)
        Return i
    End Function

    Private Shared Function [On](Of T As Form)(Act As Action(Of T)) As KeyValuePair(Of String, Action(Of Form))
        ' The key is the type name of T, and the Form found is passed to Act as a T.
        Return New KeyValuePair(Of String, Action(Of Form))(GetType(T).Name, Sub(F) Act(F))
    End Function

    Private Shared Function Msg(Act As Action(Of Form)) As KeyValuePair(Of String, Action(Of Form))
        ' Message boxes are matched by the type name ending in MessageBoxForm.
        Return New KeyValuePair(Of String, Action(Of Form))("MessageBoxForm", Act)
    End Function

    ''' <summary>Keeps the text of a message box (Mono's) in Said, then closes it.</summary>
    Private Shared Function Msg(Said As List(Of String)) As KeyValuePair(Of String, Action(Of Form))
        Return Msg(Sub(M)
                       ' The text is read from the box's non-public msgbox_text field by
                       ' reflection.
                       Said.Add(M.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(M))
                       M.Close()
                   End Sub)
    End Function

    ''' <summary>Answers Yes (the first button) to a Yes/No message box.</summary>
    Private Shared Function Yes() As KeyValuePair(Of String, Action(Of Form))
        Return Msg(Sub(M) M.Controls.OfType(Of Button).First.PerformClick())
    End Function

    ''' <summary>Chooses the row of the pick list whose first cell is Value.</summary>
    Private Shared Function Pick(Value As String) As KeyValuePair(Of String, Action(Of Form))
        Return [On](Of PolyComboBox)(
            Sub(C)
                ' The row is found by its first cell. First throws when no row has Value, and
                ' Drive reports that as a failed step.
                C.Dg.CurrentCell = C.Dg.Rows.Cast(Of DataGridViewRow).First(Function(R) R.Cells(0).Value.ToString = Value).Cells(0)
                ' Setting DialogResult closes the modal pick list with OK.
                C.DialogResult = DialogResult.OK
            End Sub)
    End Function

    Private Shared Sub Click(L As LinkLabel)
        ' OnLinkClicked is not public, so it is called by reflection with the label's first link,
        ' as a click would raise it.
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(L, {New LinkLabelLinkClickedEventArgs(L.Links(0))})
    End Sub

    Public Sub DupliqueArticleCopiesTheChosenPartsOfTheCurrentArticle()
        P.ExecuteQuery("INSERT INTO ARTICLE (ARTICLE, DESIGNATION, TYPE) VALUES ('SCR07', 'Source', 'Produit fini');
            INSERT INTO NOMENCLATURE (NOMENCLATURE, ARTICLE, SOUS_ORDRE, COMPOSANT, QUANTITE) VALUES ('5c000000-0000-4000-8000-000000000001', 'SCR07', 1, 'TUBE', '2');
            INSERT INTO NOMENCLATURE_MAJ_VARIABLE VALUES ('5c000000-0000-4000-8000-000000000001', 'LONG', '{CF_L}');
            INSERT INTO ARTICLE_CONFIGURABLE (ARTICLE, VARIABLE) VALUES ('SCR07', 'L');
            INSERT INTO ARTICLE_CONFIGURE VALUES ('SCR07', 'L', '5');
            INSERT INTO ARTICLE_TARIF (ARTICLE, PRIX) VALUES ('SCR07', 10);
            INSERT INTO ARTICLE_INDICE (ARTICLE, INDICE) VALUES ('SCR07', 'A')")
        ' The saved tick for the tariff is False, so the form is expected to open with the tariff
        ' box unticked.
        P.SaveConfig("Duplique_Article_ChkTarif", "False")
        Dim Pols = Screen("ARTICLE", "ARTICLE = 'SCR07'")
        Dim Proposed As String = Nothing, Tarif As Boolean = True
        Drive(AddressOf Sq.Sq_Duplique_Article, [On](Of Sequoia.Duplique_Article)(
            Sub(F)
                Proposed = F.TxtArticle.Text
                Tarif = F.ChkTarif.Checked
                F.TxtDésignation.Text = "Copie"
                F.ChkConfig.Checked = False
                F.BtnValider.PerformClick()
            End Sub))
        Pols.FindForm.Close()
        ' The proposed code is expected to be the one after the current article's code: SCR07
        ' gives SCR08.
        Same("SCR08", Proposed)
        Check(Not Tarif, "the saved tick")
        Same("SCR08 Copie Produit fini", Rows("SELECT ARTICLE, DESIGNATION, TYPE FROM ARTICLE WHERE ARTICLE = 'SCR08'"))
        Same("TUBE 2 LONG {CF_L}", Rows("SELECT N.COMPOSANT, N.QUANTITE, V.VARIABLE, V.FORMULE FROM NOMENCLATURE N INNER JOIN NOMENCLATURE_MAJ_VARIABLE V ON V.ID_NOMENCLATURE = N.NOMENCLATURE WHERE N.ARTICLE = 'SCR08'"))
        ' With the tariff and configuration boxes unticked, only the index is copied. The result
        ' reads 0 0 0 1.
        Same("0 0 0 1", Rows("SELECT (SELECT COUNT(*) FROM ARTICLE_TARIF WHERE ARTICLE = 'SCR08'), (SELECT COUNT(*) FROM ARTICLE_CONFIGURABLE WHERE ARTICLE = 'SCR08'),
            (SELECT COUNT(*) FROM ARTICLE_CONFIGURE WHERE ARTICLE = 'SCR08'), (SELECT COUNT(*) FROM ARTICLE_INDICE WHERE ARTICLE = 'SCR08')"))
        ' The configuration box's state is saved as a setting when the form is confirmed.
        Same("False", P.GetConfig("Duplique_Article_ChkConfig"))
    End Sub

    Public Sub DupliqueArticleRefusesAnExistingCodeAndAScreenWithoutArticle()
        Dim Pols = Screen("ARTICLE", "ARTICLE = 'VELO'")
        Dim Result As DialogResult, Said As New List(Of String)
        ' Drive returns 2: the form and the message box that the refused code shows.
        Same(2, Drive(AddressOf Sq.Sq_Duplique_Article, [On](Of Sequoia.Duplique_Article)(
            Sub(F)
                ' The code is typed in lower case, and the test expects it to be refused as the
                ' existing CADRE.
                F.TxtArticle.Text = "cadre"
                F.BtnValider.PerformClick()
                Result = F.DialogResult
                F.Close()
            End Sub), Msg(Said)))
        Same("Ce Code Article existe déjà", Said(0))
        ' The refusal leaves DialogResult at None, so the form stays open.
        Same(DialogResult.None, Result)
        Same("1 Cadre acier", Rows("SELECT (SELECT COUNT(*) FROM NOMENCLATURE N WHERE N.ARTICLE = 'CADRE'), DESIGNATION FROM ARTICLE WHERE ARTICLE = 'CADRE'"))
        Pols.LoadPolymorphe("ARTICLE", "1 = 0")
        ' A screen with no rows is expected to open no window at all, so Drive returns 0.
        Same(0, Drive(AddressOf Sq.Sq_Duplique_Article, [On](Of Sequoia.Duplique_Article)(Sub(F) F.Close())))
        Pols.FindForm.Close()
    End Sub

    Public Sub GA_EventsSendsTheCurrentRowToTheChosenUsersAgenda()
        ' The address holds a CR LF, and the expected place gives it as spaces.
        P.ExecuteQuery("INSERT INTO TIERS (TYPE, TIERS, DESIGNATION, ADRESSE, VILLE) VALUES ('Client', 'SCR_GA', 'Garage Sud', '3 quai Est' || chr(13) || chr(10) || 'Bât. B', 'Sète');
            INSERT INTO UTILISATEUR_RENSEIGNEMENTS (UTILISATEUR, GOOGLE_COMPTE) VALUES ('SCR_U1', 'scr.u1@example.com'), ('SCR_U2', '')")
        Dim Pols = Screen("TIERS", "TIERS = 'SCR_GA'")
        Dim Users As String = Nothing
        Drive(AddressOf Sq.Sq_GA_Events, [On](Of Sequoia.GA_Events)(
            Sub(F)
                Users = String.Join(",", F.LbUser.Items.Cast(Of Object))
                F.LbUser.SelectedItem = "SCR_U1"
                F.DPStart.Value = #5/6/2031 10:00:00 AM#
                F.DPEnd.Value = #5/6/2031 11:30:00 AM#
                F.BtnOk.PerformClick()
            End Sub))
        Pols.FindForm.Close()
        ' Only users with an account are expected to be offered.
        Check(Users.Contains("SCR_U1") AndAlso Not Users.Contains("SCR_U2"), Users)
        ' The appointment is expected to be saved under the chosen user's account, with the tiers'
        ' name and address and the chosen start and end. JOURNEE is 0.
        Same("Rendez-vous avec Garage Sud 3 quai Est Bât. B Sète 2031-05-06 10:00 11:30 0",
             Rows("SELECT OBJET, LIEU, to_char(DEBUT, 'YYYY-MM-DD HH24:MI'), to_char(FIN, 'HH24:MI'), JOURNEE FROM GOOGLE_AGENDA WHERE COMPTE = 'scr.u1@example.com'"))
    End Sub

    Public Sub GenerateurSaisieAddsThenDeletesTheEntriesOfTheSelectedStaff()
        P.ExecuteQuery("INSERT INTO TIERS (TYPE, TIERS, DESIGNATION, ATELIER, INTERIM, INACTIF) VALUES ('Personnel', 'SCR_P1', 'Un', 'MONTAGE', 1, 0), ('Personnel', 'SCR_P2', 'Deux', 'PEINTURE', 0, 0)")
        Dim Pols = Screen("TIERS", "TIERS LIKE 'SCR_P%'")
        ' Every row of the screen is selected, and the form takes its staff from that selection.
        Pols.CurrentPolyGrid.Dg.SelectAll()
        Dim Added As String = Nothing, Left As String = Nothing, Enabled As Boolean = True
        Drive(AddressOf Sq.Sq_Generateur_Saisie, [On](Of Sequoia.Generateur_Saisie)(
            Sub(F)
                ' The add button is read before any code is picked.
                Enabled = F.BtnAdd.Enabled
                ' The two links open the pick lists, answered in order by the two Pick steps.
                Click(F.LinkLabel1)
                Click(F.LinkLabel2)
                F.DTDeb.Value = #3/3/2031#
                F.DTFin.Value = #3/9/2031#
                ' Hours are typed as HHmm. HDed 0030 is expected to be saved as a DUREE_DEDUCTIBLE
                ' of 0.5, half an hour.
                F.HDeb.Text = "0800"
                F.HFin.Text = "1200"
                F.HDed.Text = "0030"
                F.Chk5.Checked = False
                F.Chk6.Checked = True
                F.BtnAdd.PerformClick()
                ' Read inside the step, before the delete below runs.
                Added = Rows("SELECT TIERS, ARTICLE, INTERIM, ATELIER, COMMENTAIRE_PAYE, DUREE_DEDUCTIBLE, string_agg(to_char(DATE_HEURE_DEBUT, 'DD HH24:MI') || '-' || to_char(HEURE_REEL_FIN, 'HH24:MI'), ',' ORDER BY DATE_HEURE_DEBUT)
                    FROM FICHE_SAISIE WHERE TIERS LIKE 'SCR_P%' GROUP BY 1, 2, 3, 4, 5, 6 ORDER BY 1")
                F.BtnDelete.PerformClick()
                Left = Rows("SELECT COUNT(*) FROM FICHE_SAISIE WHERE TIERS LIKE 'SCR_P%'")
                F.Close()
            End Sub), Pick("CONGE"), Pick("Journée entière"), Yes(), Yes())
        Pols.FindForm.Close()
        Check(Not Enabled, "no code, no button")
        ' The expected days leave out 07 and 09 of the range, with the two day boxes set as above.
        Dim Days = "03 08:00-12:00,04 08:00-12:00,05 08:00-12:00,06 08:00-12:00,08 08:00-12:00"
        ' INTERIM and ATELIER are expected to be taken from each staff row.
        Same("SCR_P1 CONGE 1 MONTAGE Journée entière 0.5 " & Days & "|SCR_P2 CONGE 0 PEINTURE Journée entière 0.5 " & Days, Added)
        Same("0", Left)
    End Sub

    Public Sub GenerateurSaisieTakesTheStaffOfTheSelectedWorkshops()
        P.ExecuteQuery("INSERT INTO ATELIER (ATELIER) VALUES ('SCR_A'); INSERT INTO TIERS (TYPE, TIERS, DESIGNATION, ATELIER, INTERIM, INACTIF) VALUES ('Personnel', 'SCR_W1', 'Un', 'SCR_A', 0, 0)")
        Dim Pols = Screen("ATELIER", "ATELIER = 'SCR_A'")
        ' Selecting a workshop is expected to bring in the staff attached to it.
        Pols.CurrentPolyGrid.Dg.SelectAll()
        Dim Added As String = Nothing
        Drive(AddressOf Sq.Sq_Generateur_Saisie, [On](Of Sequoia.Generateur_Saisie)(
            Sub(F)
                Click(F.LinkLabel1)
                Click(F.LinkLabel2)
                F.DTDeb.Value = #3/3/2031#
                F.DTFin.Value = #3/3/2031#
                F.HDeb.Text = "0800"
                F.HFin.Text = "1200"
                F.BtnAdd.PerformClick()
                Added = Rows("SELECT TIERS FROM FICHE_SAISIE WHERE TIERS LIKE 'SCR_W%'")
                F.BtnDelete.PerformClick()
                F.Close()
            End Sub), Pick("CONGE"), Pick("Journée entière"), Yes(), Yes())
        Pols.FindForm.Close()
        Same("SCR_W1", Added)
    End Sub

    Public Sub GenerateurSaisieClosesWhenTheSelectionHoldsNoStaff()
        Dim Pols = Screen("TIERS", "TIERS = 'DURAND'")
        Pols.CurrentPolyGrid.Dg.SelectAll()
        Dim Said As New List(Of String)
        ' Drive returns 1: the message shows, and the form itself never opens.
        Same(1, Drive(AddressOf Sq.Sq_Generateur_Saisie, Msg(Said), [On](Of Sequoia.Generateur_Saisie)(Sub(F) F.Close())))
        Pols.CurrentPolyGrid.Dg.ClearSelection()
        Same(1, Drive(AddressOf Sq.Sq_Generateur_Saisie, Msg(Said), [On](Of Sequoia.Generateur_Saisie)(Sub(F) F.Close())), "nothing selected")
        Pols.FindForm.Close()
        ' Both a selection without staff and an empty selection are expected to give the same
        ' message.
        Check(Said.Count = 2 AndAlso Said.All(Function(T) T.StartsWith("Aucune Sélection de Personnel")), String.Join("|", Said))
    End Sub

    Public Sub GestionStockRestoresPicksAndSavesTheCriteria()
        ' Commas separate the saved criteria. The doubled quote is kept in the saved text.
        P.SaveConfig("Gestion_Stock:Parametres Selection", "Produit fini,CYCLE,,VELO L''ANE,,,01/01/2000,True,MAG")
        ' The supplier pick list is filled from this query, which gives the single row SCR_F.
        P.SetParameter("Gestion_Stock_FOURNISSEUR", "SELECT 'SCR_F' AS TIERS")
        Dim Restored As String = Nothing
        Drive(AddressOf Sq.Sq_Gestion_Stock, [On](Of Sequoia.Gestion_Stock)(
            Sub(F)
                Restored = String.Join(",", F.TxtTypeArticle.Text, F.TxtFamille.Text, F.TxtArticle.Text, F.ChMvt.Checked, F.TxtLocalisation.Text, F.ChCalcBesNet.Checked)
                Click(F.FOURNISSEUR)
                Click(F.SOUS_FAMILLE)
                F.BtnOk.PerformClick()
            End Sub), Pick("SCR_F"), Pick("VILLE"))
        P.ExecuteQuery("DELETE SYS_PARAMETRE WHERE SYS_PARAMETRE = 'Gestion_Stock_FOURNISSEUR'")
        ' Restoring is expected to show the doubled quote as a single one.
        Same("Produit fini,CYCLE,VELO L'ANE,True,MAG,False", Restored)
        ' After confirming, the supplier and sub-family picked are expected in their places, along
        ' with a date ten years after today.
        Same("Produit fini,CYCLE,VILLE,VELO L''ANE,,SCR_F," & Today.AddYears(10).ToString("dd/MM/yyyy") & ",True,MAG,False", P.GetConfig("Gestion_Stock:Parametres Selection"))
    End Sub

    Public Sub ParamSequoiaFunctionSavesTheValuesThatTheActionRunsWith()
        Dim Id = Guid.NewGuid
        P.ExecuteQuery("INSERT INTO SYS_ACTION2 (ID, LIBELLE, TYPE) VALUES ('" & Id.ToString & "', 'SCR', 'Fonction Séquoia')")
        Dim Pa As New Sequoia.ParamSequoiaFunction With {.Pold = P}
        Pa.LoadData(Id)
        ' The function list is expected to hold the Sq_ methods.
        Check(Pa.CbFunction.Items.Contains("Sq_Duplique_Article") AndAlso Pa.CbFunction.Items.Contains("Sq_Pdf_To_PdfA"), "the Sq_ methods")
        Pa.CbFunction.SelectedItem = "Sq_Finalisation"
        ' Choosing Sq_Finalisation is expected to list its parameter's name and type.
        Same("DataDirectory System.String", Pa.Dg(0, 0).Value & " " & Pa.Dg(1, 0).Value)
        Pa.Dg(2, 0).Value = "/tmp/a"
        Pa.SaveData()
        Pa = New Sequoia.ParamSequoiaFunction With {.Pold = P}
        Pa.LoadData(Id)
        ' A new instance reads back the value saved.
        Same("/tmp/a", Pa.Dg(2, 0).Value)
        Pa.Dg(2, 0).Value = "/tmp/scr"
        Pa.SaveData()
        ' The function name is saved as the 'Id' row and the value as the 'Parameter' row, so a
        ' second save replaces the first value and does not add to it.
        Same("Id Sq_Finalisation|Parameter /tmp/scr", Rows("SELECT PARAMETRE, VALEUR FROM SYS_ACTION_PARAM2 WHERE ID_ACTION = '" & Id.ToString & "' ORDER BY 1"))
        P.ExecuteQuery("INSERT INTO SYS_ACTION_USER (ID_ACTION) VALUES ('" & Id.ToString & "')")
        Dim Pols As New Polymorphe3.Polymorphes
        ' Running the user's actions is expected to open the Finalisation form, the one window
        ' here. Running it also sets DataDirectory to the saved value.
        Same(1, Drive(AddressOf Pols.TestActionForUser, [On](Of Sequoia.Finalisation)(Sub(F) F.Close())))
        Same("/tmp/scr", AppDomain.CurrentDomain.GetData("DataDirectory"))
        ' DataDirectory is cleared so that no later test starts with it set.
        AppDomain.CurrentDomain.SetData("DataDirectory", Nothing)
    End Sub

    Public Sub ParamSequoiaFunctionReadsValuesStoredBeforeTheFunctionName()
        Dim Id = Guid.NewGuid
        P.ExecuteQuery("INSERT INTO SYS_ACTION2 (ID, LIBELLE, TYPE) VALUES ('" & Id.ToString & "', 'SCR', 'Fonction Séquoia')")
        ' The parameter row is written before the 'Id' row, and it must still be read.
        P.ExecuteQuery("INSERT INTO SYS_ACTION_PARAM2 (ID_ACTION, PARAMETRE, VALEUR) VALUES ('" & Id.ToString & "', 'Parameter', '/tmp/b')")
        P.ExecuteQuery("INSERT INTO SYS_ACTION_PARAM2 (ID_ACTION, PARAMETRE, VALEUR) VALUES ('" & Id.ToString & "', 'Id', 'Sq_Finalisation')")
        Dim Pa As New Sequoia.ParamSequoiaFunction With {.Pold = P}
        Pa.LoadData(Id)
        Same("/tmp/b", Pa.Dg(2, 0).Value)
    End Sub

    Public Sub ParamSequoiaFunctionClearedForANewActionLeavesTheOtherOnesRows()
        Dim Ids = {Guid.NewGuid, Guid.NewGuid}
        P.ExecuteQuery("INSERT INTO SYS_ACTION2 (ID, LIBELLE, TYPE) VALUES ('" & Ids(0).ToString & "', 'SCR', 'Fonction Séquoia'), ('" & Ids(1).ToString & "', 'SCR', 'Fonction Séquoia')")
        Dim Pa As New Sequoia.ParamSequoiaFunction With {.Pold = P}
        Pa.LoadData(Ids(0))
        Pa.CbFunction.SelectedItem = "Sq_Finalisation"
        Pa.SaveData()
        Pa.LoadData(Ids(0))
        ' Clear before loading another action must not delete the first action's rows. Both 'Id'
        ' rows are expected at the end.
        Pa.Clear()
        Pa.LoadData(Ids(1))
        Pa.CbFunction.SelectedItem = "Sq_Config"
        Pa.SaveData()
        Same("Sq_Finalisation|Sq_Config", Rows("SELECT VALEUR FROM SYS_ACTION_PARAM2 WHERE PARAMETRE = 'Id' AND ID_ACTION IN ('" & Ids(0).ToString & "', '" & Ids(1).ToString & "') ORDER BY VALEUR DESC"))
    End Sub

    Public Sub FinalisationCopiesTheBaseThenStopsWithoutSqlServer()
        Dim Src = Path.Combine(Path.GetTempPath, "SCR_SRC"), Dst = Path.Combine(Path.GetTempPath, "SCR_DST")
        Directory.CreateDirectory(Src)
        File.WriteAllText(Path.Combine(Src, "SEQUOIA_PR.MDF"), "base")
        If Directory.Exists(Dst) Then Directory.Delete(Dst, True)
        Dim Said As New List(Of String)
        ' The same source is used twice and then an empty one, and DataDirectory is reset before
        ' each pass. Each pass is expected to show the form and then one message.
        For Each Folder In {Src, Src, ""}
            AppDomain.CurrentDomain.SetData("DataDirectory", Nothing)
            Same(2, Drive(Sub() Sq.Sq_Finalisation(Folder), [On](Of Sequoia.Finalisation)(
                Sub(F)
                    F.TxtPath.Text = Dst
                    F.BtnStart.PerformClick()
                End Sub), Msg(Said)))
        Next
        ' The first pass copied the file.
        Same("base", File.ReadAllText(Path.Combine(Dst, "SEQUOIA_PR.MDF")))
        ' The expected messages: after the first copy the application closes, the second copy
        ' fails, and the empty source gives the instantiation message.
        Check(Said(0).EndsWith("L'application va se fermer") AndAlso Said(1).StartsWith("Problème de Recopie de Fichier") AndAlso
              Said(2) = "Problème d'instanciation, l'application va se fermer", String.Join(" / ", Said))
    End Sub
End Class
