Imports System.Net.Sockets
Imports System.Reflection
Imports CrystalDecisions.CrystalReports.Engine
Imports PolymorpheRévolution

''' <summary>Gutemberg (the report viewer), on the reports of a folder that chemin_etat names, and Etat (its settings).</summary>
Public Class ReportTests
    ''' <summary>
    ''' Shared by every instance, so each test writes into and reads from the same temporary folder;
    ''' the constructor creates it if absent.
    ''' </summary>
    Private Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "sequoia-etats")
    ''' <summary>
    ''' Connection built with Nothing; the constructor shares it through GlobalFunctions.Pold.
    ''' </summary>
    Private ReadOnly Pold As New PolyData.PolyData(Nothing)

    ''' <summary>
    ''' The runner builds a new instance for each test, so this runs before every test and resets
    ''' what a previous test changed, such as chemin_etat.
    ''' </summary>
    Public Sub New()
        GlobalFunctions.Pold = Pold
        If GlobalFunctions.StInfos Is Nothing Then GlobalFunctions.StInfos = New ToolStripStatusLabel
        Directory.CreateDirectory(Folder)
        ' The report file is plain text whose single Parameter line declares Jour as a date field;
        ' tests that read Jour back rely on it.
        File.WriteAllText(Path.Combine(Folder, "essai.rpt"), "Parameter=Jour;DateField;Jour;" & vbLf)
        ' Points chemin_etat back at the temporary folder, undoing a test that pointed it
        ' elsewhere.
        Pold.SetParameter("chemin_etat", Folder)
    End Sub

    ''' <summary>Runs a report action whose settings are the given key, value pairs.</summary>
    Private Function Report(ParamArray KeysValues() As String) As Sequoia.Gutemberg
        ' Collection.Add takes the item first and the key second, so each pair is stored as the
        ' value keyed by its name. A repeated key makes Add throw, and an odd count of arguments
        ' runs past the end of the array.
        Dim Sl As New Collection
        For i = 0 To KeysValues.Length - 1 Step 2
            Sl.Add(KeysValues(i + 1), KeysValues(i))
        Next
        ' Each call builds a fresh viewer, so no report state carries over between calls.
        Dim G As New Sequoia.Gutemberg With {.Pols = New Polymorphes, .Pold = Pold}
        Dim Sp As New Sequoia.SecondPanel
        ' The viewer gets a parent form before LoadData, so FindForm works later, as the toolbar
        ' test needs.
        Sp.Pnl_Tc.Controls.Add(G)
        ' The Boolean that LoadData returns is ignored here; AFailedQueryLetsTheNextReportLoad
        ' checks it directly.
        G.LoadData(Sl)
        Return G
    End Function

    Private Shared Function Values(G As Sequoia.Gutemberg, Name As String) As String
        ' Expects the viewer control as the first child of G; when no report was loaded, the
        ' indexing or the cast fails.
        Dim Rd As ReportDocument = CType(G.Controls(0), CrystalDecisions.Windows.Forms.CrystalReportViewer).ReportSource
        ' Several current values of one parameter join with "|", so "A|'B'" is expected back as
        ' "A|B": two values with the quotes gone.
        Return String.Join("|", Rd.DataDefinition.ParameterFields(Name).CurrentValues.Select(Function(V) CStr(V.Value)))
    End Function

    Private Shared Function Private_(Name As String, ParamArray Args() As Object) As Object
        ' Calls a non-public instance method by name on a fresh Gutemberg. An unknown name leaves
        ' GetMethod with Nothing, and Invoke then fails.
        Return GetType(Sequoia.Gutemberg).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New Sequoia.Gutemberg, Args)
    End Function

    ''' <summary>Runs Act, closing each dialog it shows (a question or a message), as a user cancels it.</summary>
    Private Shared Sub Cancelling(Act As Action)
        ' A Windows Forms timer ticks only while a message loop runs, and the modal loop of a
        ' dialog that Act opens provides one. Every 100 ms the handler closes the dialogs shown by
        ' then, and Using disposes the timer once Act returns.
        Using T As New Timer With {.Interval = 100}
            AddHandler T.Tick, Sub()
                                   ' ToList copies the forms first, because closing them changes
                                   ' Application.OpenForms during the loop.
                                   For Each F In Application.OpenForms.Cast(Of Form).Where(Function(X) X.Visible AndAlso X.Modal).ToList
                                       F.Close()
                                   Next
                               End Sub
            T.Start()
            Act()
        End Using
    End Sub

    ''' <summary>
    ''' Each ParamLink entry is name, value and flag, separated by Ð and ended by ¥. Here the values
    ''' are a constant, a list, a GUID, a query and GETDATE().
    ''' </summary>
    Public Sub ParamLinkFillsTheReportParameters()
        Dim G = Report("FileName", "essai.rpt", "ParamLink", "NomÐDURANDÐFalse¥ListeÐA|'B'ÐFalse¥IdÐ5e9d1c2a-0000-4000-8000-000000000001¥ClientÐSELECT TIERS FROM TIERS WHERE TIERS = 'DURAND'ÐFalse¥JourÐGETDATE()ÐFalse¥")
        Same("DURAND", Values(G, "Nom"))
        Same("A|B", Values(G, "Liste"))
        ' The bare GUID given in the ParamLink comes back wrapped in braces.
        Same("{5e9d1c2a-0000-4000-8000-000000000001}", Values(G, "Id"))
        Same("DURAND", Values(G, "Client"))
        ' Only the date part is compared, since the value GETDATE() gives carries a time.
        Same(Today, CDate(Values(G, "Jour")).Date)
    End Sub

    ''' <summary>A report whose parameter query fails leaves the viewer ready for the next one.</summary>
    Public Sub AFailedQueryLetsTheNextReportLoad()
        ' The table in the query does not exist, so this first load fails.
        Dim G = Report("FileName", "essai.rpt", "ParamLink", "NomÐSELECT NOM FROM TABLE_INCONNUEÐFalse¥")
        ' A collection initializer calls Add(item, key) as well, so each pair lists the value
        ' before the key.
        Dim Sl As New Collection From {{"essai.rpt", "FileName"}, {"NomÐDURANDÐFalse¥", "ParamLink"}}
        ' After the failure, the same viewer must accept a new collection and show the constant
        ' DURAND.
        Check(G.LoadData(Sl), "the next report is refused")
        Same("DURAND", Values(G, "Nom"))
    End Sub

    ''' <summary>Cancelling the question of a {QUESTION} parameter abandons the report.</summary>
    Public Sub CancellingAQuestionAbandonsTheReport()
        Dim G As Sequoia.Gutemberg = Nothing
        ' G is assigned inside the lambda. Cancelling closes the question dialog, and then no
        ' viewer control may have been added.
        Cancelling(Sub() G = Report("FileName", "essai.rpt", "ParamLink", "NomÐ{QUESTION}ÐFalse¥"))
        Same(0, G.Controls.Count, "a viewer was opened")
    End Sub

    ''' <summary>
    ''' The third field of an entry is its flag. In "BÐtrue¥" the flag sits in the second place, so
    ''' no dispatch is asked for.
    ''' </summary>
    Public Sub OnlyAThirdFieldTrueAsksForDispatch()
        Check(Private_("Test_Dispatch", "AÐ1ÐFalse¥BÐSELECT 1Ðtrue¥"))
        Check(Not Private_("Test_Dispatch", "AÐ1ÐFalse¥BÐtrue¥"))
    End Sub

    ''' <summary>A flagged query prints the report once per row with that row's value, and each print is traced.</summary>
    Public Sub DispatchPrintsOncePerRowOfTheQuery()
        ' Printed is shared and keeps growing across tests, so only the entries added after Before
        ' are counted.
        Dim Before = ReportDocument.Printed.Count
        ' The count is taken first, so earlier traces do not affect the equality at the end.
        Dim Traces = CInt(Pold.GetDataScalar("SELECT COUNT(*) FROM EVENEMENT WHERE MESSAGE = 'essai'"))
        ' The flagged Article query returns CADRE then ROUE, ordered, so two prints are expected.
        ' Titre is a plain constant that each print carries.
        Report("FileName", "essai.rpt", "DirectPrint", "True", "NbCopy", "2", "PrintTrace", "SELECT 'trace'",
               "ParamLink", "ArticleÐSELECT ARTICLE FROM ARTICLE WHERE ARTICLE IN ('CADRE', 'ROUE') ORDER BY ARTICLEÐTrue¥TitreÐFicheÐFalse¥")
        ' Each print record is split into lines so that whole Key=Value lines can be matched.
        Dim Printed = ReportDocument.Printed.Skip(Before).Select(Function(P) P.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)).ToList
        Same(2, Printed.Count)
        Check(Printed(0).Contains("Article=CADRE") And Printed(0).Contains("Titre=Fiche") And Printed(0).Contains("Copies=2"), String.Join(" ", Printed(0)))
        Check(Printed(1).Contains("Article=ROUE") And Printed(1).Contains("Titre=Fiche"), String.Join(" ", Printed(1)))
        ' One trace per printed row, each attached with the value of the PrintTrace query.
        Same(Traces + 2, CInt(Pold.GetDataScalar("SELECT COUNT(*) FROM EVENEMENT WHERE MESSAGE = 'essai' AND ATTACHE = 'trace'")))
    End Sub

    ''' <summary>A dispatch query may give numbers, and an entry without a flag may come before the flagged one.</summary>
    Public Sub DispatchTakesNumbersAndSkipsShortEntries()
        Dim Before = ReportDocument.Printed.Count
        ' The empty entry between ¥¥ has no flag and must be skipped. SELECT 42 gives a number,
        ' not text, and it must still dispatch once.
        Report("FileName", "essai.rpt", "DirectPrint", "True", "ParamLink", "TitreÐFicheÐFalse¥¥NumÐSELECT 42ÐTrue¥")
        Same(1, ReportDocument.Printed.Count - Before)
        Check(ReportDocument.Printed.Last.Contains("Num=42"), ReportDocument.Printed.Last)
    End Sub

    ''' <summary>
    ''' The first string has the 8-4-4-4-12 layout. The second moves a digit from the second group
    ''' into the first. The third is braced and has an 11-digit last group.
    ''' </summary>
    Public Sub IsGuidChecksTheLayout()
        Check(Private_("IsGuid", "5e9d1c2a-0000-4000-8000-000000000001"))
        Check(Not Private_("IsGuid", "5e9d1c2a0-000-4000-8000-000000000001"))
        Check(Not Private_("IsGuid", "{5e9d1c2a-0000-4000-8000-00000000001}"))
    End Sub

    ''' <summary>
    ''' Saves once with every setting, reloads, changes only the file name and saves again, then
    ''' checks that the second save kept the other settings.
    ''' </summary>
    Public Sub EtatSavesAndReloadsItsKeys()
        ' A query that matches no row returns the table's columns with no rows, ready for a new
        ' row.
        Dim Dt = Pold.GetDataQuery("SELECT * FROM SYS_ACTION2 WHERE ID IS NULL", "SYS_ACTION2")
        Dim Id = Guid.NewGuid
        Dt.Rows.Add(Dt.NewRow)
        Dt.Rows(0)("ID") = Id : Dt.Rows(0)("LIBELLE") = "Essai" : Dt.Rows(0)("TYPE") = "Etat"
        Pold.SaveDatarow(Dt.Rows(0))
        Dim E As New Sequoia.Etat(Pold.ConnnectionString)
        E.LoadData(Id)
        E.TxtFileName.Text = "essai.rpt"
        E.RBMail.Checked = True
        E.DUD.SelectedItem = "3"
        E.TxtDestinataire.Text = "client@example.com"
        E.dg.Rows.Add("Titre", "{QUESTION}", False)
        E.dg.Rows.Add("Client", "SELECT TIERS FROM TIERS", True)
        E.SaveData()
        E = New Sequoia.Etat(Pold.ConnnectionString)
        E.LoadData(Id)
        E.TxtFileName.Text = "autre.rpt"
        E.SaveData()
        E = New Sequoia.Etat(Pold.ConnnectionString)
        E.LoadData(Id)
        Same("autre.rpt", E.TxtFileName.Text)
        Check(E.RBMail.Checked And Not E.RBImpression.Checked)
        Same("3", E.DUD.Text)
        Same("client@example.com", E.TxtDestinataire.Text)
        ' The stored VALEUR joins the entries in the same name Ð value Ð flag ¥ form as ParamLink,
        ' in the order they were added.
        Same("TitreÐ{QUESTION}ÐFalse¥ClientÐSELECT TIERS FROM TIERSÐTrue¥", CType(E.dg.Tag, DataRow)("VALEUR"))
        Same(2, E.dg.Rows.Count)
        Same("True", E.dg(2, 1).Value)
    End Sub

    ''' <summary>
    ''' Reads the report from a folder whose name has capitals, then lists its one declared
    ''' parameter, Jour.
    ''' </summary>
    Public Sub EtatListsTheParametersOfAReportInAFolderWithCapitals()
        Dim Caps = Path.Combine(Path.GetTempPath(), "Sequoia-Etats-Maj")
        Directory.CreateDirectory(Caps)
        File.WriteAllText(Path.Combine(Caps, "essai.rpt"), "Parameter=Jour;DateField;Jour;" & vbLf)
        ' Changes chemin_etat only for this test; the next instance's constructor resets it.
        Pold.SetParameter("chemin_etat", Caps)
        Dim E As New Sequoia.Etat(Pold.ConnnectionString)
        E.TxtFileName.Text = "essai.rpt"
        E.BtnRefresh.PerformClick()
        Same(1, E.dg.Rows.Count)
        Same("Jour", E.dg(0, 0).Value)
    End Sub

    ''' <summary>
    ''' One editor instance is reused across two actions, so saving the second must not overwrite
    ''' the first one's FileName row.
    ''' </summary>
    Public Sub EtatClearedForANewActionLeavesTheOtherOnesRows()
        Dim Ids = {Guid.NewGuid, Guid.NewGuid}
        ' Guid.ToString gives the hyphenated form without braces, inserted here as text.
        Pold.ExecuteQuery("INSERT INTO SYS_ACTION2 (ID, LIBELLE, TYPE) VALUES ('" & Ids(0).ToString & "', 'Un', 'Etat'), ('" & Ids(1).ToString & "', 'Deux', 'Etat')")
        Dim E As New Sequoia.Etat(Pold.ConnnectionString)
        E.LoadData(Ids(0))
        E.TxtFileName.Text = "essai.rpt"
        E.SaveData()
        E.LoadData(Ids(0))
        E.Clear()
        E.LoadData(Ids(1))
        E.TxtFileName.Text = "autre.rpt"
        E.SaveData()
        ' Each action keeps its own file name: essai.rpt for the first, autre.rpt for the second.
        For i = 0 To 1
            Same({"essai.rpt", "autre.rpt"}(i), Pold.GetDataScalar("SELECT VALEUR FROM SYS_ACTION_PARAM2 WHERE PARAMETRE = 'FileName' AND ID_ACTION = '" & Ids(i).ToString & "'"))
        Next
    End Sub

    ''' <summary>Centimetres become pixels at the image's resolution, capped by the given one (a 96 dpi image here).</summary>
    Public Sub ConvertImageSizesInCentimetresAndRotates()
        ' The image is 200 by 100 pixels at 96 dpi.
        Dim F = Path.Combine(Folder, "image.png")
        Using B As New Bitmap(200, 100)
            B.SetResolution(96, 96)
            B.Save(F, Imaging.ImageFormat.Png)
        End Using
        Dim G As New Sequoia.Gutemberg
        ' 5 cm at 96 dpi is 5 / 2.54 × 96 ≈ 189 pixels, the 189 in the expected size.
        Using I As New Bitmap(New MemoryStream(G.ConvertImage(F, 5, 0, "90")))
            Same(New Size(100, 189), I.Size)
        End Using
        ' With 72 dpi given, 72 is below the image's 96 and is used: 4 cm gives 4 / 2.54 × 72 ≈
        ' 113 pixels.
        Using I As New Bitmap(New MemoryStream(G.ConvertImage(F, 0, 4, "WH90", 72, 72)))
            Same(New Size(113, 200), I.Size)
        End Using
        ' 1 cm at 72 dpi is 1 / 2.54 × 72 ≈ 28 pixels.
        Using I As New Bitmap(New MemoryStream(G.ConvertImage(F, 1, 0, "WH270", 72, 72)))
            Same(New Size(28, 100), I.Size)
        End Using
    End Sub

    Public Sub GetBarCode2DGivesAReadableBlackAndWhiteCode()
        Dim G As New Sequoia.Gutemberg
        ' P is larger by 12 pixels on each side, leaving a white margin around the code for the
        ' reader.
        Using B = G.GetBarCode2D("Sequoia 12"), P As New Bitmap(B.Width + 24, B.Height + 24)
            For X = 0 To B.Width - 1
                For Y = 0 To B.Height - 1
                    ' Every pixel must be pure black or pure white, with no grey from smoothing.
                    Check(B.GetPixel(X, Y).ToArgb = Color.Black.ToArgb Or B.GetPixel(X, Y).ToArgb = Color.White.ToArgb)
                Next
            Next
            Using Gr = Graphics.FromImage(P)
                Gr.Clear(Color.White)
                Gr.DrawImageUnscaled(B, 12, 12)
            End Using
            ' The decoded text comes back in capitals: SEQUOIA 12 for the input Sequoia 12.
            Same("SEQUOIA 12", New ZXing.BarcodeReader().Decode(P).Text)
        End Using
    End Sub

    ''' <summary>Direct mail sends the PDF export and the associated documents to the SMTP server of "Serveur SMTP".</summary>
    Public Sub DirectSendMailsTheExportAndTheAssociatedDocuments()
        File.WriteAllText(Path.Combine(Folder, "cgv.txt"), "conditions")
        ' Port 0 lets the system choose a free port, which is then read back from LocalEndpoint.
        Dim L As New TcpListener(Net.IPAddress.Loopback, 0)
        L.Start()
        Pold.SetParameter("Serveur SMTP", "127.0.0.1:" & CType(L.LocalEndpoint, Net.IPEndPoint).Port)
        ' The sink accepts one session on a worker task, so it must be started before the report
        ' sends.
        Dim Mail = Task.Run(Function() Sink(L))
        ' DocAssociates is a query. Here it appends \*.txt to the chemin_etat value, which matches
        ' the cgv.txt written above.
        Report("FileName", "essai.rpt", "DirectSend", "True", "MailDestinataire", "client@example.com", "PDFName", "Fiche",
               "SubjectMail", "Votre fiche", "ParamLink", "NomÐDURANDÐFalse¥",
               "DocAssociates", "SELECT VALEUR || '\*.txt' FROM SYS_PARAMETRE WHERE SYS_PARAMETRE = 'chemin_etat'")
        ' The sink returns the DATA text, and the checks look there for the subject header, the
        ' recipient and both attachment names.
        Check(Mail.Wait(10000), "no mail")
        L.Stop()
        For Each S In {"Subject: Votre fiche", "client@example.com", "Fiche.pdf", "cgv.txt"}
            Check(Mail.Result.Contains(S), S & " missing in " & Mail.Result)
        Next
    End Sub

    ''' <summary>When the PDF cannot be written (here its name is too long for a file), no mail goes without it.</summary>
    Public Sub NoMailGoesWhenThePdfFails()
        Dim L As New TcpListener(Net.IPAddress.Loopback, 0)
        L.Start()
        Pold.SetParameter("Serveur SMTP", "127.0.0.1:" & CType(L.LocalEndpoint, Net.IPEndPoint).Port)
        Dim Mail = Task.Run(Function() Sink(L))
        ' A name of 300 characters is too long for a file. Cancelling closes any dialog the
        ' failure raises.
        Cancelling(Sub() Report("FileName", "essai.rpt", "DirectSend", "True", "MailDestinataire", "client@example.com", "PDFName", New String("F"c, 300)))
        ' Wait returns False when no session ended within a second. The message is built before
        ' L.Stop, so Result is read only if a mail did come.
        Check(Not Mail.Wait(1000), "a mail went: " & If(Mail.IsCompleted, Mail.Result, ""))
        L.Stop()
    End Sub

    ''' <summary>A report added to the mail goes with the next one sent, though that one's export clears the PDFs of the program's folder.</summary>
    Public Sub AReportAddedToTheMailGoesWithTheNextMail()
        Dim L As New TcpListener(Net.IPAddress.Loopback, 0)
        L.Start()
        Pold.SetParameter("Serveur SMTP", "127.0.0.1:" & CType(L.LocalEndpoint, Net.IPEndPoint).Port)
        ' This report is not sent. Its PDF, Annexe, is only added to the next mail.
        Report("FileName", "essai.rpt", "PDFName", "Annexe", "ParamLink", "NomÐDURANDÐFalse¥").Cmnu_AddMail.PerformClick()
        ' The sink starts only after the first report, so only the direct send of the second
        ' connects.
        Dim Mail = Task.Run(Function() Sink(L))
        Report("FileName", "essai.rpt", "DirectSend", "True", "MailDestinataire", "client@example.com", "PDFName", "Fiche", "ParamLink", "NomÐDURANDÐFalse¥")
        Check(Mail.Wait(10000), "no mail")
        L.Stop()
        Check(Mail.Result.Contains("Fiche.pdf") And Mail.Result.Contains("Annexe.pdf"), Mail.Result)
    End Sub

    ''' <summary>The mail and print buttons of a viewer with no report open do nothing.</summary>
    Public Sub MailAndPrintWithoutAReportDoNothing()
        ' A viewer never given a report; passing means none of the three clicks throws.
        Dim G As New Sequoia.Gutemberg With {.Pols = New Polymorphes, .Pold = Pold}
        G.Cmnu_Mail.PerformClick()
        G.Cmnu_AddMail.PerformClick()
        G.CMnu_Print.PerformClick()
    End Sub

    ''' <summary>A report action run in a direct mode leaves no window; a preview opens the viewer.</summary>
    Public Sub ADirectReportActionOpensNoWindow()
        ' Action e1 prints directly and e2 only names a file. At first only e1 is listed in
        ' SYS_ACTION_USER.
        Pold.ExecuteQuery("INSERT INTO SYS_ACTION2 (ID, LIBELLE, TYPE) VALUES ('5e9d1c2a-0000-4000-8000-0000000000e1', 'Directe', 'Etat'), ('5e9d1c2a-0000-4000-8000-0000000000e2', 'Aperçu', 'Etat');
            INSERT INTO SYS_ACTION_PARAM2 (ID_ACTION, PARAMETRE, VALEUR) VALUES ('5e9d1c2a-0000-4000-8000-0000000000e1', 'FileName', 'essai.rpt'),
                ('5e9d1c2a-0000-4000-8000-0000000000e1', 'DirectPrint', 'True'), ('5e9d1c2a-0000-4000-8000-0000000000e2', 'FileName', 'essai.rpt');
            INSERT INTO SYS_ACTION_USER (ID_ACTION) VALUES ('5e9d1c2a-0000-4000-8000-0000000000e1')")
        Dim Pols As New Polymorphes, Printed = ReportDocument.Printed.Count
        Dim Panels = Function() Application.OpenForms.OfType(Of Sequoia.SecondPanel).ToList
        ' Running e1 must print once and leave no SecondPanel open.
        Pols.TestActionForUser()
        Same(Printed + 1, ReportDocument.Printed.Count)
        Same(0, Panels().Count, "no empty window")
        ' Listing e2 as well must open its viewer as the only SecondPanel.
        Pold.ExecuteQuery("INSERT INTO SYS_ACTION_USER (ID_ACTION) VALUES ('5e9d1c2a-0000-4000-8000-0000000000e2')")
        Pols.TestActionForUser()
        Same(1, Panels().Count, "the viewer")
        ' The window is closed so that later tests count no leftover panel.
        Panels()(0).Close()
    End Sub

    ''' <summary>The toolbar of a report window shown for the first time has each of its items where it is clicked, none over another.</summary>
    Public Sub TheToolbarIsLaidOutWhenTheWindowFirstShows()
        Dim G = Report("FileName", "essai.rpt"), Ts = G.GetTS(0)
        G.FindForm().Show()
        ' Only items in the main area are checked; overflow items are not laid out on the strip.
        Dim Shown = Ts.Items.Cast(Of ToolStripItem).Where(Function(I) I.Placement = ToolStripItemPlacement.Main).ToList
        For Each I In Shown
            ' Hit-testing the middle of each item's bounds must return that item itself.
            Same(I, Ts.GetItemAt(I.Bounds.X + I.Bounds.Width \ 2, I.Bounds.Y + I.Bounds.Height \ 2), "clicked in its middle")
            Check(Not Shown.Any(Function(J) J IsNot I AndAlso J.Bounds.IntersectsWith(I.Bounds)), I.Name & " is over another item")
        Next
        G.FindForm().Close()
    End Sub

    ''' <summary>Takes one SMTP session and returns what came after DATA.</summary>
    Private Shared Function Sink(L As TcpListener) As String
        ' AutoFlush sends each reply at once, and SMTP needs CR LF line endings.
        Using C = L.AcceptTcpClient(), S = C.GetStream(), R As New StreamReader(S), W As New StreamWriter(S) With {.AutoFlush = True, .NewLine = vbCrLf}
            Dim Data As New Text.StringBuilder, InData = False
            ' The greeting comes first, because the client waits for it before sending any
            ' command.
            W.WriteLine("220 sink")
            Do
                Dim Line = R.ReadLine()
                ' A Nothing line means the client closed the connection. QUIT counts only outside
                ' DATA, so a body line starting with QUIT does not end the session.
                If Line Is Nothing OrElse (Not InData AndAlso Line.StartsWith("QUIT")) Then Exit Do
                If InData Then
                    ' A line holding only "." ends the DATA text, which is then acknowledged with
                    ' 250.
                    InData = Line <> "."
                    If InData Then Data.AppendLine(Line) Else W.WriteLine("250 ok")
                Else
                    ' Every command except DATA gets 250. DATA gets 354, and the lines that follow
                    ' are collected.
                    InData = Line.StartsWith("DATA")
                    W.WriteLine(If(InData, "354 go", "250 ok"))
                End If
            Loop
            W.WriteLine("221 bye")
            Return Data.ToString
        End Using
    End Function

    ''' <summary>Without a saved zoom, the archival-PDF button is still set up: disabled with no converter.</summary>
    Public Sub WithNoSavedZoomThePdfaButtonFollowsItsConverter()
        ' Removes any saved zoom so that the report loads without one.
        Pold.ExecuteQuery("DELETE FROM SYS_CONFIG2 WHERE PARAMETRE = 'Gutemberg_Zoom'")
        Check(Not Report("FileName", "essai.rpt").TSPDFA.Enabled)
    End Sub

    ''' <summary>A report redirected to the base whose file cannot be replaced (open elsewhere) is still shown, redirected.</summary>
    Public Sub ARedirectedReportWhoseFileIsInUseStaysLoaded()
        Dim F = Path.Combine(Folder, "autre_base.rpt")
        ' The file names another server and database, which loading is expected to redirect to
        ' Pold's database.
        File.WriteAllText(F, "Server=ailleurs" & vbLf & "Database=AUTRE" & vbLf & "Table=ARTICLE" & vbLf)
        ' FileShare.Read lets others read the file but not write it, so it cannot be replaced
        ' while this stream is open.
        Using Open As New FileStream(F, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim Rd As ReportDocument = CType(Report("FileName", "autre_base.rpt").Controls(0), CrystalDecisions.Windows.Forms.CrystalReportViewer).ReportSource
            Check(Rd.IsLoaded, "the report is closed")
            ' The first connection now points to Pold.DataBase.
            Same(Pold.DataBase, Rd.DataSourceConnections(0).DatabaseName)
        End Using
    End Sub

    ''' <summary>A row without width takes its image's own, not the width of the row before.</summary>
    Public Sub LoadImageGivesEachRowItsOwnSize()
        ' Creates the shared progress bar if none exists yet, before LoadImage runs.
        If GlobalFunctions.StProgress Is Nothing Then GlobalFunctions.StProgress = New ToolStripProgressBar
        Using B As New Bitmap(200, 100)
            B.SetResolution(96, 96)
            B.Save(Path.Combine(Folder, "image27.png"), Imaging.ImageFormat.Png)
        End Using
        Dim F = Folder & "\image27.png"
        ' Row R27A has width 5, which is 189 pixels at 96 dpi. Row R27B has a NULL width and must
        ' keep the image's own 200, not the 189 of the row before.
        Call New Sequoia.Gutemberg().LoadImage("SELECT 'R27A' AS ID, '" & F & "' AS CHEMIN, 5 AS LARGEUR UNION ALL SELECT 'R27B', '" & F & "', NULL", Pold, New Polymorphes)
        Using I As New Bitmap(New MemoryStream(CType(Pold.GetDataScalar("SELECT IMAGE FROM IMAGE WHERE ID = 'R27B'"), Byte())))
            Same(200, I.Width)
        End Using
    End Sub

    ''' <summary>A row with neither path nor 2D code gives an image row without image, and no error box.</summary>
    Public Sub LoadImageTakesARowWithNoPathNorCode()
        If GlobalFunctions.StProgress Is Nothing Then GlobalFunctions.StProgress = New ToolStripProgressBar
        ' Answer gives the title of a message box shown while LoadImage runs, and Nothing when
        ' none appears.
        Same(Nothing, Answer(Sub() Call New Sequoia.Gutemberg().LoadImage("SELECT 'R30' AS ID, NULL AS CHEMIN, NULL AS CODE_BARRE_2D", Pold, New Polymorphes)), "an error box")
        ' Same compares by ToString when the objects differ, so the integer type the count comes
        ' back as does not matter.
        Same(1, Pold.GetDataScalar("SELECT COUNT(*) FROM IMAGE WHERE ID = 'R30' AND IMAGE IS NULL"))
    End Sub

    ''' <summary>
    ''' Clear is called on a viewer that never showed a report, and then Bg must be Nothing.
    ''' </summary>
    Public Sub ClearWithNoReportShownStopsThePreload()
        Dim G As New Sequoia.Gutemberg
        G.Clear()
        Check(G.Bg Is Nothing)
    End Sub

    ''' <summary>Ctrl+P once every report is closed prints nothing, and fails not.</summary>
    Public Sub CtrlPWithNoReportOpenPrintsNothing()
        Dim G = Report("FileName", "essai.rpt"), Printed = ReportDocument.Printed.Count
        G.TSClosedAll.PerformClick()
        ' OnKeyDown is protected, so it is reached through reflection with Ctrl+P after every
        ' report has been closed.
        GetType(Sequoia.Gutemberg).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(G, {New KeyEventArgs(Keys.Control Or Keys.P)})
        Same(Printed, ReportDocument.Printed.Count)
    End Sub
End Class
