' Drives the report viewer control's actions: running one report once per row of a query,
' preloading the user's most used reports, zooming, printing, mailing as PDF and logging each
' output. Each toolbar handler starts from GetActiveCr, which yields the viewer that is the first
' control or sits on Tc's selected tab, and reads the report and its Cr_Tag from that viewer.
' Printing and mailing end in Trace, which raises Print and writes one EVENEMENT row per result of
' the tag's trace query. StatReport counts uses under "Stat_Cr:" keys, LoadTop5ReportParallel
' reads the five highest counts to fill the shared _Rps cache, and Clear empties that cache and
' stops Bg. Option Compare Text makes every = comparison on strings here ignore case.
Option Compare Text

#Region "Usings"
Imports PolymorpheRévolution
Imports PolymorpheRévolution.GlobalFunctions
#End Region

Partial Public Class Gutemberg
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' A text that starts with "select " in any case is run through _Pold.GetDataScalar and that
    ''' scalar is returned; any other text comes back as it was passed in.
    ''' </summary>
    Private Function GetVariable(ByVal Variable As String) As String
        GlobalFunctions.ReplaceAccodance(_Pols.CurrentPolymorphe, Variable, False)
        If Variable.ToLower.StartsWith("select ") Then
            Return _Pold.GetDataScalar(Variable, False, False)
        Else
            Return Variable
        End If
    End Function

    ''' <summary>
    ''' Param is a list of items separated by "¥", each item split by "Ð" into name, value and flag.
    ''' The result is True as soon as one item has a third part equal to "true" in any case, e.g.
    ''' "IdÐSELECT ...ÐTrue¥TypeÐ3ÐFalse" gives True; items with fewer than three parts never count.
    ''' </summary>
    Private Function Test_Dispatch(ByVal Param As String) As Boolean
        Dim Ls_Ls_Info() As String
        Dim Ls_Info() As String

        Ls_Ls_Info = Param.Split("¥")
        For Each ITem As String In Ls_Ls_Info
            Ls_Info = ITem.Split("Ð")
            If Ls_Info.Length > 2 Then
                If Isnull(Ls_Info(2), "").ToString.ToLower = "true" Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Runs the query held by the first ParamLink item flagged "true", then calls LoadData once per
    ''' returned row with a rewritten ParamLink. Example: "IdÐSELECT ...ÐTrue¥TypeÐ3ÐFalse¥" and a
    ''' row whose column 0 is 42 gives "IdÐ42ÐFalse¥TypeÐ3ÐFalse¥", so each LoadData sees that row's
    ''' key and no flag left set.
    ''' </summary>
    Sub Dispatch(ByVal Sl As Collection)
        Dim Param As String = ""
        Dim ParamLink As String = GlobalFunctions.Isnull(GetParam(Sl, "ParamLink"), "")
        Dim Param_Sup As String = ""
        Dim FinParam() As String = ParamLink.Split("¥")
        Dim Dt As DataTable
        For Each Item As String In FinParam
            Dim Ls_Info() As String = Item.Split("Ð")
            If Ls_Info.Length > 2 AndAlso Isnull(Ls_Info(2), "").ToLower = "true" Then
                Param = Ls_Info(1)
                Exit For
            End If
        Next

        ' With no flagged item Param stays empty and the query text is just the substituted empty
        ' string; a Nothing table ends the dispatch with no LoadData call.
        Dt = _Pold.GetDataQuery(GlobalFunctions.ReplaceAccodance(_Pols.CurrentPolymorphe, Param))
        If Dt Is Nothing Then
            Exit Sub
        End If
        For Each DtRw As DataRow In Dt.Rows
            Param_Sup = ""
            ' ParamLink was added back at the end of the previous row, so it is present here on
            ' every pass and must be removed before the new value is added under the same key.
            Sl.Remove("ParamLink")

            ' Mail fields come from fixed column positions: 1 is the recipient, 3 the subject, 4
            ' the PDF name and 5 the message; column 2 is not read. Each Add has its own Try, so a
            ' missing column only leaves that key out and the others are still set.
            If DtRw.Table.Columns.Count > 1 Then
                Try
                    If Sl.Contains("MailDestinataire") Then Sl.Remove("MailDestinataire")
                    If Sl.Contains("MailObjet") Then Sl.Remove("MailObjet")
                    If Sl.Contains("PDFName") Then Sl.Remove("PDFName")
                    If Sl.Contains("MailMessage") Then Sl.Remove("MailMessage")
                Catch

                End Try

                Try
                    Sl.Add(DtRw(1), "MailDestinataire")
                Catch

                End Try

                Try
                    Sl.Add(DtRw(3), "MailObjet")
                Catch

                End Try

                Try
                    Sl.Add(DtRw(4), "PDFName")
                Catch

                End Try

                Try
                    Sl.Add(DtRw(5), "MailMessage")
                Catch

                End Try
            End If


            For Each Item As String In FinParam
                Dim Ls_Info() As String = Item.Split("Ð")
                ' Only items that split into exactly three parts are rebuilt; others, including
                ' the empty piece after a trailing "¥", are dropped from the new ParamLink.
                If Ls_Info.Length = 3 Then
                    If Isnull(Ls_Info(2), "").ToLower = "true" Then
                        Param_Sup += Ls_Info(0) + "Ð" + DtRw(0).ToString + "ÐFalse¥"
                    Else
                        Param_Sup += Item + "¥"
                    End If
                End If

            Next

            Sl.Add(Param_Sup, "ParamLink")
            LoadData(Sl)
        Next
    End Sub

    ''' <summary>
    ''' The length and dash positions alone decide the result: 36 characters, a dash at index 8,
    ''' then after each cut a dash at index 4 three times, and 12 characters left.
    ''' "12345678-1234-1234-1234-123456789abc" passes; the characters between the dashes are not
    ''' examined.
    ''' </summary>
    Private Function IsGuid(ByVal Id As String) As Boolean
        If Not Id.Length = 36 Then
            Return False
        End If

        If Not Id.IndexOf("-") = 8 Then
            Return False
        End If

        'Retrait PartieI
        Id = Id.Substring(Id.IndexOf("-") + 1)

        If Not Id.IndexOf("-") = 4 Then
            Return False
        End If

        'Retrait partie II
        Id = Id.Substring(Id.IndexOf("-") + 1)

        If Not Id.IndexOf("-") = 4 Then
            Return False
        End If

        'Retrait partie III
        Id = Id.Substring(Id.IndexOf("-") + 1)

        If Not Id.IndexOf("-") = 4 Then
            Return False
        End If

        'Retrait partie IV
        Id = Id.Substring(Id.IndexOf("-") + 1)

        If Not Len(Id) = 12 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Every "{key}" in txt is replaced by that key's value from ht, and txt is ByRef so the
    ''' caller's string changes, e.g. "Client {ID}" with ID = 42 becomes "Client 42". Hashtable
    ''' order is not fixed, so a value that itself holds "{other}" may or may not be replaced.
    ''' </summary>
    Private Sub GetValueParametres(ByRef txt As String, ByVal ht As Hashtable)
        Dim entree As IDictionaryEnumerator
        entree = ht.GetEnumerator
        While entree.MoveNext()

            txt = txt.Replace("{" + entree.Key + "}", entree.Value)

        End While

    End Sub

    Private Sub Load_Enabled_Move_Button()
        Dim Cr As CrystalDecisions.Windows.Forms.CrystalReportViewer = GetActiveCr()
        Dim pv As CrystalDecisions.Windows.Forms.PageView = Nothing
        ' Both buttons are enabled first, so with no active viewer they stay enabled.
        TSPrevious.Enabled = True
        TSNext.Enabled = True
        If Cr Is Nothing Then
            Exit Sub
        End If


        ' The last PageView among the viewer's child controls is the one whose page numbers decide
        ' the buttons.
        For Each Item As Control In Cr.Controls
            If Item.GetType Is GetType(CrystalDecisions.Windows.Forms.PageView) Then
                pv = CType(Item, CrystalDecisions.Windows.Forms.PageView)
            End If
        Next

        ' Previous is disabled on page 1 and Next on the last page or in a one-page report; page 3
        ' of 3 leaves only Previous enabled.
        If pv.GetCurrentPageNumber > 1 Then
        Else
            TSPrevious.Enabled = False
        End If

        If (pv.GetCurrentPageNumber = pv.GetLastPageNumber) Or (pv.GetLastPageNumber = 1) Then
            TSNext.Enabled = False
        End If

    End Sub

    Private Sub Trace(ByVal Rp As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal Cr_Tag As Cr_Tag)
        ' Print is raised on every call, even when the tag has no trace query.
        RaiseEvent Print()
        If Not Cr_Tag._TraceImprim Is Nothing Then
            Dim Dr As DataRow
            Dim Dt As DataTable
            Dim I As Integer
            ' The query's substituted text is stored back into the tag before it is run.
            Cr_Tag._TraceImprim = GlobalFunctions.ReplaceAccodance(_Pols.CurrentPolymorphe, Cr_Tag._TraceImprim)
            ' The EVENEMENT table is read only for its columns, so NewRow can build rows that
            ' SaveDatarow then writes.
            Dt = _Pold.GetData("EVENEMENT", Nothing, Nothing, 0, False)

            Dim DtResult As DataTable = _Pold.GetDataQuery(Cr_Tag._TraceImprim)
            If Not DtResult Is Nothing Then
                Try
                    ' One event per result row: ATTACHE takes the row's first column, EVENEMENT a
                    ' new Guid, MESSAGE the report name. Each row is saved at once, so an error
                    ' stops the rest but keeps rows already written.
                    For I = 0 To DtResult.Rows.Count - 1
                        Dr = Dt.NewRow
                        Dr("ATTACHE") = DtResult.Rows(I)(0)
                        Dr("EVENEMENT") = Guid.NewGuid
                        Dr("MESSAGE") = _ReportName
                        Dt.Rows.Add(Dr)
                        _Pold.SaveDatarow(Dr)
                    Next
                Catch Ex As Exception
                    GlobalFunctions.PolyMessage(Ex.Message)
                End Try
            Else
                'Aucune trace possible
            End If
        End If
    End Sub

    Private Sub StatReport(ByVal ReportName As String)
        Dim i As Integer
        Try
            ' Per-report usage counter keyed "Stat_Cr:" plus the report name;
            ' LoadTop5ReportParallel reads it. Any failure is ignored, so counting never blocks
            ' showing a report.
            i = _Pold.GetConfig("Stat_Cr:" & ReportName)
            _Pold.SaveConfig("Stat_Cr:" & ReportName, i + 1)


        Catch

        End Try
    End Sub

    Public Sub LoadTop5Report()
    End Sub

    ''' <summary>
    ''' Uses its own PolyData connection P with _Pold's connection string and demo flag, not _Pold
    ''' itself.
    ''' </summary>
    Private Sub LoadTop5ReportParallel()
        Dim Rp As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim ReportName As String
        Dim LongName As String
        Dim Result As Boolean
        Dim Dt As DataTable
        Dim PG_Value As Integer = 20
        Dim O_GlobalFunctions As New GlobalFunctions

        P = New PolyData.PolyData(_Pold.ConnnectionString)
        P.Demo = _Pold.Demo

        If Not _LocalPath = "" Then
            CopyReportToLocal()
        End If

        'Récupération des 5 etats les plus utilisés
        Dt = P.GetDataQuery("SELECT TOP 5 PARAMETRE FROM SYS_CONFIG2 WHERE UTILISATEUR = USER_NAME() AND PARAMETRE LIKE 'Stat_Cr:%' ORDER BY VALEUR DESC", Nothing, True, False, False)

        ' Progress goes 20, 40, 60, 80, 100 over five rows. Bg is checked before each report, so
        ' once Clear sets it to Nothing the preload stops.
        For Each DtRw As DataRow In Dt.Rows
            If Bg Is Nothing Then Exit Sub
            Bg.ReportProgress(PG_Value)
            ' The key minus its prefix is the report's file name, e.g. "Stat_Cr:Orders.rpt" gives
            ' "Orders.rpt".
            ReportName = (GlobalFunctions.Isnull(DtRw(0), "").ToString.Replace("Stat_Cr:", Nothing))
            LongName = GetLongName(ReportName, False)

            ' With Option Compare Text, Nothing and "" compare equal, so an empty name is handled
            ' like an unresolved one.
            If Not LongName = Nothing Then
                If IO.File.Exists(LongName) Then
                    Try
                        Rp = New CrystalDecisions.CrystalReports.Engine.ReportDocument
                        Rp.Load(LongName, CrystalDecisions.Shared.OpenReportMethod.OpenReportByTempCopy)
                        ' A report is cached under its short name only if RedirReport returns
                        ' True; otherwise it is disposed. An entry already in _Rps is kept.
                        Result = RedirReport(Rp, True, False, _Pold.ConnnectionString, False)

                        If Result Then
                            If _Rps Is Nothing Then
                                _Rps = New Hashtable
                            End If

                            If Not _Rps.ContainsKey(ReportName) Then
                                _Rps.Add(ReportName, Rp)
                            End If
                        Else
                            Rp.Dispose()
                        End If
                    Catch Ex As Exception
                        ' One failing report ends the whole preload, so later reports in the top
                        ' five are not loaded.
                        If Not Rp Is Nothing Then Rp.Dispose()
                        Exit Sub
                    End Try
                Else
                    ' A counter whose report file no longer exists is deleted, so it stops taking
                    ' a place in the top five.
                    P.ExecuteQuery("DELETE SYS_CONFIG2 WHERE UTILISATEUR = USER_NAME() AND PARAMETRE = '" & DtRw(0).ToString.Replace("'", "''") & "'", False, 0)
                End If
            Else
                P.ExecuteQuery("DELETE SYS_CONFIG2 WHERE UTILISATEUR = USER_NAME() AND PARAMETRE = '" & DtRw(0).ToString.Replace("'", "''") & "'", False, 0)

            End If

            PG_Value = PG_Value + 20
        Next

        P = Nothing

    End Sub

    ''' <summary>
    ''' Zoom percent = (viewer width − 65) × 100 ÷ (page width ÷ 15). A viewer 865 wide and page
    ''' width 12000 give 800 × 100 ÷ 800 = 100.
    ''' </summary>
    Private Sub Adjust_Width()
        Dim pv As CrystalDecisions.Windows.Forms.PageView = Nothing

        Dim Cr As CrystalDecisions.Windows.Forms.CrystalReportViewer = GetActiveCr()
        If Cr Is Nothing Then
            Exit Sub
        End If
        For Each Item As Control In Cr.Controls
            If Item.GetType Is GetType(CrystalDecisions.Windows.Forms.PageView) Then
                pv = CType(Item, CrystalDecisions.Windows.Forms.PageView)
            End If
        Next

        If Not pv.ReportDocumentManager Is Nothing Then
            Dim Pg As CrystalDecisions.CrystalReports.ViewerObjectModel.PageObject
            Pg = CType(pv.ReportDocumentManager.GetActiveMainDocument, CrystalDecisions.Windows.Forms.ReportDocumentBase).GetPage(1)
            If Not Pg Is Nothing Then
                _Zoom = CType(((Cr.Width - 65) * 100 / (Pg.Size.Width / 15)), Integer)
                Cr.Zoom(_Zoom)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works out the zoom for height as well as width and keeps the smaller, so the whole page
    ''' fits. Height 700 with page height 15000 gives 600 × 100 ÷ 1000 = 60; against a width result
    ''' of 100 the zoom is 60.
    ''' </summary>
    Private Sub Adjust_Page()
        'Ajuste la fenêtre à la page (PAGE)
        Dim pv As CrystalDecisions.Windows.Forms.PageView = Nothing
        Dim Cr As CrystalDecisions.Windows.Forms.CrystalReportViewer = GetActiveCr()
        If Cr Is Nothing Then
            Exit Sub
        End If
        For Each Item As Control In Cr.Controls
            If Item.GetType Is GetType(CrystalDecisions.Windows.Forms.PageView) Then
                pv = CType(Item, CrystalDecisions.Windows.Forms.PageView)
            End If
        Next

        If Not pv.ReportDocumentManager Is Nothing Then
            Dim Pg As CrystalDecisions.CrystalReports.ViewerObjectModel.PageObject
            Pg = CType(pv.ReportDocumentManager.GetActiveMainDocument, CrystalDecisions.Windows.Forms.ReportDocumentBase).GetPage(1)
            Dim a As Integer = CType(((Cr.Height - 100) * 100 / (Pg.Size.Height / 15)), Integer)
            Dim b As Integer = CType(((Cr.Width - 65) * 100 / (Pg.Size.Width / 15)), Integer)
            _Zoom = IIf(a < b, a, b)
            Cr.Zoom(_Zoom)
        End If

    End Sub

    Sub Clear()

        ' _Rps is rebuilt as a synchronized Hashtable, as LoadTop5ReportParallel adds reports to
        ' it.
        _Rps = Hashtable.Synchronized(New Hashtable)
        ' Resetting _DefaultPath makes the next GetLongName call GetDefaultPath again.
        _DefaultPath = Nothing
        ' The preload worker's own connection is left to it while it runs.
        If Not P Is Nothing And (Bg Is Nothing OrElse Not Bg.IsBusy) Then P = Nothing


        Dim Cr As CrystalDecisions.Windows.Forms.CrystalReportViewer
        Cr = GetActiveCr()
        If Cr IsNot Nothing Then
            ' Clearing ReportSource and refreshing leaves the viewer blank and drops its link to
            ' the old report.
            Cr.ReportSource = Nothing
            Cr.RefreshReport()
        End If

        ' Cancelling and then setting Bg to Nothing is what LoadTop5ReportParallel checks before
        ' each report, so it halts at the next one.
        If Not Me.Bg Is Nothing Then
            If Me.Bg.IsBusy Then
                Me.Bg.CancelAsync()
            End If
            Me.Bg.Dispose()
            Me.Bg = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Resolves a short report name against _DefaultPath, filled on first use. A missing file gives
    ''' Nothing, with a message only when WithMessage is True.
    ''' </summary>
    Private Function GetLongName(ByVal ShortName As String, ByVal WithMessage As Boolean) As String
        If _DefaultPath = "" Then GetDefaultPath()
        If IO.File.Exists(_DefaultPath & "\" & ShortName) Then
            Return _DefaultPath & "\" & ShortName
        Else
            If WithMessage Then
                GlobalFunctions.PolyMessage("Chemin de l'état incorrect : " & ShortName, "Polymorphe 2.0", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Only the first child control is looked at: a TabControl gives the first control on Tc's
    ''' selected tab, a viewer is returned as is. Any other control, no selected tab or a failed
    ''' cast gives Nothing.
    ''' </summary>
    Private Function GetActiveCr() As CrystalDecisions.Windows.Forms.CrystalReportViewer
        Dim Obj As Object

        If Controls.Count = 0 Then
            Return Nothing
        End If

        Try
            Obj = Controls(0)

            If Obj.GetType Is GetType(TabControl) Then
                If Not Tc.SelectedTab Is Nothing Then
                    Return CType(Tc.SelectedTab.Controls(0), CrystalDecisions.Windows.Forms.CrystalReportViewer)
                End If
            ElseIf Obj.GetType Is GetType(CrystalDecisions.Windows.Forms.CrystalReportViewer) Then
                Return CType(Controls(0), CrystalDecisions.Windows.Forms.CrystalReportViewer)
            End If
        Catch
        End Try
        Return Nothing
    End Function
    Public Sub CloseActiveTab()
        ' Goes through TSClose's handler so closing from code follows the same path as the button.
        TSClose_Click(TSClose, Nothing)
    End Sub
#Region "Menu Mail"

    Private Sub TSSendByMail_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSSendByMail.ButtonClick, Cmnu_Mail.Click
        Dim Smtp As String
        Dim Cr As CrystalDecisions.Windows.Forms.CrystalReportViewer
        Dim Tg As Cr_Tag
        Cr = GetActiveCr()

        If Cr Is Nothing OrElse Cr.ReportSource Is Nothing Then
            Exit Sub
        End If

        Smtp = LoadParameter(_Pold, "Serveur SMTP", "")

        ' The sender address is read from the user's E_MAIL only while _MailFrom is empty, then
        ' reused.
        If _MailFrom = "" Then
            _MailFrom = _Pold.GetDataScalar("SELECT E_MAIL FROM UTILISATEUR_RENSEIGNEMENTS WHERE UTILISATEUR = USER_NAME()")
        End If

        Tg = CType(Cr.Tag, Cr_Tag)

        Dim PDFFile() As String = GetPDFFile(CType(Cr.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument), Tg)
        ' Nothing means the PDF export failed; no mail is sent and no trace is written.
        If PDFFile Is Nothing Then Exit Sub
        SendMail(Tg._MailTo, Tg._SubjectMail, Tg._BodyMail, PDFFile, _MailFrom, False, Tg._CC, Tg._CCi, "Default")
        Trace(CType(Cr.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument), Tg)
    End Sub

    Private Sub TSAddSendMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSAddSendMail.Click, Cmnu_AddMail.Click
        Dim Cr As CrystalDecisions.Windows.Forms.CrystalReportViewer
        Cr = GetActiveCr()

        If Cr Is Nothing OrElse Cr.ReportSource Is Nothing Then
            Exit Sub
        End If

        Dim PDFFile() As String = GetPDFFile(CType(Cr.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument), CType(Cr.Tag, Cr_Tag))
        If PDFFile Is Nothing Then Exit Sub
        ' The PDFs are handed to AddMail instead of being sent, and the output is still traced.
        AddMail(PDFFile)
        Trace(CType(Cr.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument), CType(Cr.Tag, Cr_Tag))
    End Sub
    Private Function GetPDFFile(ByVal Rp As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal Cr_Tag As Cr_Tag) As String()
        Dim PDFFile(0) As String

        Pols.StatusInformation.Text = "Création du Fichier PDF"
        Cursor.Current = Cursors.WaitCursor
        ' Every PDF in the startup folder is deleted before the export, so no older export is
        ' attached; the reports added to the mail were kept by AddMail.
        ClearPDF()

        Dim LongName As String
        ' An empty export name falls back to "Export", giving StartupPath\Export.pdf.
        If Cr_Tag._ExportPDFName = "" Then
            LongName = "Export"
        Else
            LongName = Cr_Tag._ExportPDFName
        End If


        LongName = Application.StartupPath & "\" & LongName & ".pdf"

        Try
            ' An export failure is shown and gives Nothing, so that no mail goes without the report.
            Rp.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, LongName)
        Catch Ex As Exception
            Pols.StatusInformation.Text = ""
            GlobalFunctions.PolyMessage(Ex.Message)
            Return Nothing
        End Try
        IsPDFA(LongName)


        PDFFile(0) = LongName
        Pols.StatusInformation.Text = ""
        Cursor.Current = Cursors.Default

        ' The tag field only decides whether associated documents are added; the query itself is
        ' the DocAssociates text after substitution.
        If Not Cr_Tag._DocAssociates = "" Then
            Dim DTmp As String

            DTmp = DocAssociates
            Try
                DTmp = ReplaceAccodance(_Pols.CurrentPolymorphe, DTmp)

                Dim Dt As DataTable = _Pold.GetDataQuery(DTmp, "LG_GLOBALE")
                If Not Dt Is Nothing Then
                    For i As Integer = 0 To Dt.Rows.Count - 1
                        ' A path with "*" is split at its last backslash into folder and pattern,
                        ' e.g. "C:\Docs\*.pdf" gives folder "C:\Docs" and pattern "*.pdf", and
                        ' every match is added. A path without "*" is added as is, unchecked.
                        If Dt.Rows(i)(0).ToString.Contains("*") Then
                            Try
                                Dim Files() As String = IO.Directory.GetFiles(Dt.Rows(i)(0).ToString.Substring(0, Dt.Rows(i)(0).ToString.LastIndexOf("\")), Dt.Rows(i)(0).ToString.Substring(Dt.Rows(i)(0).ToString.LastIndexOf("\") + 1))
                                For Each Item As String In Files
                                    ' The array grows by one slot per added file, so index 0
                                    ' always holds the exported report.
                                    ReDim Preserve PDFFile(PDFFile.Length)
                                    PDFFile(PDFFile.Length - 1) = Item
                                Next
                            Catch
                            End Try

                        Else
                            ReDim Preserve PDFFile(PDFFile.Length)
                            PDFFile(PDFFile.Length - 1) = Dt.Rows(i)(0).ToString
                        End If
                    Next
                End If
            Catch
            End Try
        End If
        Return PDFFile
    End Function

    Private Sub ClearPDF()
        Try
            ' The first file that cannot be deleted ends the loop silently, leaving the rest in
            ' place.
            Dim File() As String = IO.Directory.GetFiles(Application.StartupPath, "*.pdf")
            For Each Item As String In File
                IO.File.Delete(Item)
            Next
        Catch
        End Try
    End Sub


#End Region

    Private Sub TSPrintChoice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSPrintChoice.Click, CMnu_Print.Click
        Dim Cr As CrystalDecisions.Windows.Forms.CrystalReportViewer

        Cr = GetActiveCr()

        If Cr Is Nothing OrElse Cr.ReportSource Is Nothing Then
            Exit Sub
        End If
        Cr.Focus()
        Cr.PrintReport()
        ' When the user's PB_IMP_WIN7 flag is true, AppActivate brings this process back to the
        ' front after the print dialog.
        If CBool(_Pold.GetDataScalar("SELECT PB_IMP_WIN7 FROM UTILISATEUR_RENSEIGNEMENTS WHERE UTILISATEUR = USER_NAME()")) Then
            AppActivate(Process.GetCurrentProcess.Id)
        End If

        Trace(CType(Cr.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument), CType(Cr.Tag, Cr_Tag))
    End Sub

    Private Sub TSPrint_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSPrint.ButtonClick
        If Controls.Count = 0 Then
            Exit Sub
        End If

        ' Holding Shift while the first control is Tc prints the report of every tab; otherwise
        ' only the active viewer prints.
        If My.Computer.Keyboard.ShiftKeyDown And Controls(0) Is Tc Then
            For Each TbPg As TabPage In Tc.TabPages
                PrintDoc(CType(TbPg.Controls(0), CrystalDecisions.Windows.Forms.CrystalReportViewer))
            Next
        Else
            PrintDoc(GetActiveCr)
        End If
    End Sub

    Private Sub PrintDoc(ByVal Cr As CrystalDecisions.Windows.Forms.CrystalReportViewer)
        If Cr Is Nothing OrElse Cr.ReportSource Is Nothing Then
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        Dim Rp As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim O_Tag As Cr_Tag
        Rp = CType(Cr.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument)
        O_Tag = CType(Cr.Tag, Cr_Tag)
        Try
            ' Copies and collation come from the viewer's tag; start and end page 0 print all
            ' pages. Trace runs only when printing did not throw.
            Rp.PrintToPrinter(O_Tag._Nombre_Copie, O_Tag._Assemblées, 0, 0)
            Trace(Rp, O_Tag)
        Catch Ex As Exception
            GlobalFunctions.PolyMessage(Ex.Message)
        End Try

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub TSModify_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSModify.Click
        Dim Cr As CrystalDecisions.Windows.Forms.CrystalReportViewer
        Dim Cr_Tg As Cr_Tag

        Cr = GetActiveCr()
        If Cr Is Nothing Then
            Exit Sub
        End If

        If Cr.ReportSource Is Nothing Then
            Exit Sub
        End If

        Cr_Tg = CType(Cr.Tag, Cr_Tag)
        Try
            ' Process.Start opens the report file with the application the system associates with
            ' it.
            Process.Start(Cr_Tg._LongName)
        Catch Ex As Exception
            GlobalFunctions.PolyMessage(Ex.Message)
        End Try

    End Sub

End Class
