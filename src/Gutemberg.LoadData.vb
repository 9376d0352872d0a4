' Loads a Crystal Reports document from the options held in a Collection, then shows it in a
' viewer, prints it, mails it as a PDF or exports it to a PDF file. The report is first taken from
' the _Rps cache or loaded from disk. RedirReport redirects it to the _Pold connection. Its
' parameters are filled from the ParamLink text by asking the user, running queries or resolving
' variables. Mail recipients, subject, body and PDF name are resolved before the output mode is
' chosen, and they travel with the result in a Cr_Tag. _StopEvt is set while a load is in
' progress, which refuses any overlapping call. Option Compare Text makes the = and <> string
' tests below case-insensitive, but not String methods such as Replace or IndexOf.
Option Compare Text

Imports System.ComponentModel
Imports System.ComponentModel.Component
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports System.Xml.Serialization
Imports System.Drawing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Windows.Forms
Imports OnBarcode.Barcode
Imports PolyData
Imports Polymorphe
Imports PolymorpheRévolution

Partial Public Class Gutemberg
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Charge les données sources dans l'état Crystal REport
    ''' </summary>
    ''' <param name="Sl">La collection contenant les données</param>
    ''' <returns>un boolean true si OK, sinon False</returns>
    Public Function LoadData(ByVal Sl As Collection) As Boolean
        ' Any exception not caught by an inner handler ends up in the outer Catch at the bottom of
        ' the function.
        Try
            ' The collection is stored before the Nothing test, so a Nothing argument also clears
            ' _Sl.
            _Sl = Sl
            If _Sl Is Nothing Then Return False
            If _DefaultPath = "" Then GetDefaultPath()
            Erreur = False
            ' Erreur is cleared before this test. If another load still holds _StopEvt, the call
            ' returns False without touching the report or the toolbar.
            If _StopEvt Then Return False

            Dim CrReport As CrystalDecisions.CrystalReports.Engine.ReportDocument
            Dim Brindille As String
            Dim Filename$ = ""
            Dim SQLImage As String = Nothing
            Dim ParamLink As String = Nothing
            Dim DirectPrint As Boolean
            Dim ViewBeforeSend As Boolean
            Dim DirectSend As Boolean
            Dim MailDestinataire As String
            Dim MailMessage As String
            Dim MailObjet As String
            Dim MailPJ As String
            Dim ExportPDF As Boolean
            Dim ExportPDFFile As String
            Dim Pdf_Name As String
            Dim Mail_Object As String
            Dim Mail_Body As String
            Dim CC As String
            Dim CCI As String
            Dim ImpInterdite As Boolean
            Dim ImpInNewTab As Boolean
            Dim ImpInNewTabTitle As String
            Dim PrinterName As String
            Dim PaperSize As String

            ' CC and CCI start empty and are filled first from CcAuto and CciAuto, then from the
            ' current record further down.
            CC = ""
            CCI = ""
            ' Crystal is reset here so that a value from an earlier call does not carry over when
            ' AskByCrystal is absent.
            Crystal = False
            Nombre_Copie = 1
            Filename = Isnull(GetParam(Sl, "FileName"), "")
            Assemblées = Isnull(GetParam(Sl, "Assembled"), False)
            ' NbCopy is read in its own Try, so a value that cannot be converted leaves the copy
            ' count at 1 instead of aborting the load.
            Try
                Nombre_Copie = Isnull(GetParam(Sl, "NbCopy"), 1)
            Catch
            End Try

            ParamLink = Isnull(GetParam(Sl, "ParamLink"), "")

            DirectPrint = Isnull(GetParam(Sl, "DirectPrint"), False)
            SQLImage = Isnull(GetParam(Sl, "SQLImage"), "")
            TraceImprim = Isnull(GetParam(Sl, "PrintTrace"), "")
            DocAssociates = Isnull(GetParam(Sl, "DocAssociates"), "")
            Crystal = Isnull(GetParam(Sl, "AskByCrystal"), False)
            ViewBeforeSend = Isnull(GetParam(Sl, "ViewBeforeSend"), False)
            DirectSend = Isnull(GetParam(Sl, "DirectSend"), False)
            MailDestinataire = Isnull(GetParam(Sl, "MailDestinataire"), "")
            MailMessage = Isnull(GetParam(Sl, "MailMessage"), "")
            MailObjet = Isnull(GetParam(Sl, "MailObjet"), "")
            MailPJ = Isnull(GetParam(Sl, "MailPJ"), "")
            ImpInterdite = Isnull(GetParam(Sl, "ImpInterdite"), False)
            ImpInNewTab = Isnull(GetParam(Sl, "ImpInNewTab"), False)
            ImpInNewTabTitle = Isnull(GetParam(Sl, "ImpInNewTabTitle"), "")
            PrinterName = Isnull(GetParam(Sl, "PrinterName"), "")
            PaperSize = Isnull(GetParam(Sl, "PaperSize"), "")
            ExportPDF = Isnull(GetParam(Sl, "ExportPDF"), False)
            ExportPDFFile = Isnull(GetParam(Sl, "ExportPDFFile"), "")
            CCAuto = Isnull(GetParam(Sl, "CcAuto"), "")
            CCIAuto = Isnull(GetParam(Sl, "CciAuto"), "")
            ' The printer name goes through GetVariable, like the mail fields later on. An empty
            ' result keeps the report's own printer (see the PrinterName test further down).
            PrinterName = GetVariable(PrinterName)

            ' on regarde si l'utilisateur a activé une table de distribution
            ' si c'est le cas on récupère l'utilisateur
            ' puis on soumet le report pour chaque utilisateur
            If Test_Dispatch(ParamLink) Then
                ' When Test_Dispatch accepts the ParamLink, the whole collection is handed to
                ' Dispatch. This call then stops and returns False without loading anything
                ' itself.
                Dispatch(Sl)
                _StopEvt = False
                Return False
            Else
                ' Without dispatching, the dispatch number is set to 1 for this single run.
                _DispatchNo = 1
            End If

            ' Si l'utilisateur a appuyé sur SHIFT au moment de lancer l'impression de type RAPPORT,
            'on ouvre dans un nouvel onglet.
            If My.Computer.Keyboard.ShiftKeyDown = True Then
                ' Holding Shift at launch forces a new tab. This also bypasses the cached report
                ' below, because the cache is only used when ImpInNewTab is False.
                ImpInNewTab = True
            End If

            ' When no title is supplied, the title becomes the FileName option. The test further
            ' down that compares the title with Filename relies on this to tell that no title was
            ' given.
            If ImpInNewTabTitle = "" Then ImpInNewTabTitle = Filename

            ' The control is reused between loads, so every print, export and mail command is set
            ' on each call, either all disabled or all enabled again.
            If ImpInterdite Then
                TSPrint.Enabled = False
                TSPrintChoice.Enabled = False
                TSSendByMail.Enabled = False
                TSAddSendMail.Enabled = False
                TSExport.Enabled = False
                TSExportXLS.Enabled = False
                TSExportDOC.Enabled = False
                TSExportHTM.Enabled = False
                CMnu_Print.Enabled = False
                Cmnu_Excel.Enabled = False
                Cmnu_Word.Enabled = False
                Cmnu_PDF.Enabled = False
                Cmnu_HTML.Enabled = False
                Cmnu_Mail.Enabled = False
                Cmnu_AddMail.Enabled = False
            Else
                TSPrint.Enabled = True
                TSPrintChoice.Enabled = True
                TSSendByMail.Enabled = True
                TSAddSendMail.Enabled = True
                TSExport.Enabled = True
                TSExportXLS.Enabled = True
                TSExportDOC.Enabled = True
                TSExportHTM.Enabled = True
                CMnu_Print.Enabled = True
                Cmnu_Excel.Enabled = True
                Cmnu_Word.Enabled = True
                Cmnu_PDF.Enabled = True
                Cmnu_HTML.Enabled = True
                Cmnu_Mail.Enabled = True
                Cmnu_AddMail.Enabled = True
            End If

            ' GetLongName gives the path that is actually loaded. An empty result stops the load
            ' before the wait cursor or any message appears.
            Brindille = GetLongName(Filename, True)
            Me.Text = Brindille
            _Filename = Brindille
            If Brindille = "" Then
                _StopEvt = False
                Return False
            End If
            Cursor.Current = Cursors.WaitCursor

            Affiche_Message("Chargement de l'état", 0)
            ' Example: for Filename "C:\Etats\Facture.rpt", Replace gives "C:\Etats\Facture",
            ' LastIndexOf finds the backslash at index 8, and Remove(0, 9) leaves "Facture". With
            ' no backslash, LastIndexOf returns -1 and nothing is removed.
            _ReportName = Filename.Replace(".rpt", "").Remove(0, Filename.LastIndexOf("\") + 1)
            _Shortname = Filename
            Dim j As Integer

            ' These three options are the raw templates. Empty ones are replaced by stored
            ' defaults a few lines further down.
            Pdf_Name = Isnull(GetParam(Sl, "PDFName"), "")
            Mail_Object = Isnull(GetParam(Sl, "SubjectMail"), "")
            Mail_Body = Isnull(GetParam(Sl, "BodyMail"), "")


            ' _MailTo is cleared on each call. An explicit MailDestinataire wins only if
            ' GetVariable turns it into a non-empty text.
            _MailTo = ""
            If MailDestinataire <> "" Then
                MailDestinataire = GetVariable(MailDestinataire)
                If MailDestinataire <> "" Then _MailTo = MailDestinataire
            End If

            ' CcAuto and CciAuto follow the same rule as the recipient. An empty result leaves CC
            ' or CCI empty, so the record fallback below applies.
            If CCAuto <> "" Then
                CCAuto = GetVariable(CCAuto)
                If CCAuto <> "" Then CC = CCAuto
            End If
            If CCIAuto <> "" Then
                CCIAuto = GetVariable(CCIAuto)
                If CCIAuto <> "" Then CCI = CCIAuto
            End If

            ' destinataire
            If _MailTo = "" Then
                ' Fallback chain for the recipient. ReplaceAccodance is given the
                ' "{ET_GLOBAL.EMAIL_AD1}" placeholder against the current Polymorphe. If it comes
                ' back empty or unchanged, "{E_MAIL}" is tried instead, and an unchanged
                ' "{E_MAIL}" clears the recipient.
                _MailTo = "{ET_GLOBAL.EMAIL_AD1}"
                ReplaceAccodance(_Pols.CurrentPolymorphe, _MailTo)
                If _MailTo = "" Or _MailTo = "{ET_GLOBAL.EMAIL_AD1}" Then
                    _MailTo = "{E_MAIL}"
                    ReplaceAccodance(_Pols.CurrentPolymorphe, _MailTo)
                    If _MailTo = "{E_MAIL}" Then
                        _MailTo = ""
                    End If
                End If
            End If

            ' Cc
            If CC = "" Then
                ' CC gets one placeholder try only. Text that comes back unchanged means no value
                ' was found and is dropped.
                CC = "{ET_GLOBAL.CC}"
                ReplaceAccodance(_Pols.CurrentPolymorphe, CC)
                If CC = "{ET_GLOBAL.CC}" Then
                    CC = ""
                End If
            End If

            ' Cci
            If CCI = "" Then
                ' Same single-placeholder fallback as CC.
                CCI = "{ET_GLOBAL.CCI}"
                ReplaceAccodance(_Pols.CurrentPolymorphe, CCI)
                If CCI = "{ET_GLOBAL.CCI}" Then
                    CCI = ""
                End If
            End If

            ' Without a PDFName option, the name template comes from the stored "Crystal_PDFName"
            ' parameter, with "{ET_GLOBAL.TYPE} - {ET_GLOBAL.REF_INTERNE}" as its default. The
            ' subject follows the same rule below.
            If Pdf_Name = "" Then
                Pdf_Name = LoadParameter(_Pold, "Crystal_PDFName", "{ET_GLOBAL.TYPE} - {ET_GLOBAL.REF_INTERNE}")
            End If

            If Mail_Object = "" Then
                Mail_Object = LoadParameter(_Pold, "Crystal_SubjectMail", "{ET_GLOBAL.TYPE} - {ET_GLOBAL.REF_INTERNE}")
            End If

            If Mail_Body = "" Then
                Mail_Body = LoadParameter(_Pold, "Crystal_BodyMail", "")
            End If

            ' The raw templates stay in Pdf_Name, Mail_Object and Mail_Body. The resolved texts go
            ' into the underscored fields, and Cr_Tag receives both sets.
            _ExportPDFName = Pdf_Name
            _SubjectMail = Mail_Object
            _BodyMail = Mail_Body

            _ExportPDFName = GetVariable(_ExportPDFName)
            _SubjectMail = GetVariable(_SubjectMail)
            _BodyMail = GetVariable(_BodyMail)
            ' A name that GetVariable returned unchanged and that still holds a brace is treated
            ' as unresolved and emptied. For example, the default template returned as-is gives
            ' "".
            If _ExportPDFName = Pdf_Name And _ExportPDFName.IndexOf("{") >= 0 Then _ExportPDFName = ""

            ' Characters that Windows refuses in file names become "-". For example, "Devis A/B:
            ' v2?" gives "Devis A-B- v2-".
            _ExportPDFName = _ExportPDFName.Replace("/", "-").Replace("\", "-").Replace("""", "-").Replace(":", "-").Replace("*", "-").Replace("?", "-").Replace("<", "-").Replace(">", "-").Replace("|", "-")

            Dim pField As ParameterFieldDefinition = Nothing
            Dim t As Cr_Tag
            Dim nCrystal As CrystalReportViewer
            Dim nbpassageloop As Int16

            ' In display mode only, and only when no tab title was given, the current view takes
            ' the resolved PDF name. If the first child is a TabControl, the selected tab and its
            ' first control are renamed. Otherwise the first child is renamed. This runs before
            ' the new viewer is acquired further down.
            If ImpInNewTabTitle = Filename And Pdf_Name <> "" And DirectPrint = False And DirectSend = False And ExportPDF = False Then
                If Me.Controls.Count > 0 Then
                    If Me.Controls(0).GetType Is GetType(TabControl) Then
                        Dim t1 As TabControl
                        t1 = Me.Controls(0)
                        t1.SelectedTab.Controls(0).Name = _ExportPDFName
                        t1.SelectedTab.Text = _ExportPDFName
                    Else
                        Me.Controls(0).Name = _ExportPDFName
                    End If
                End If
            End If
            ' This Try catches only LoadSaveReportException. Other errors from loading go to the
            ' outer handler, which also clears _StopEvt.
            Try
                ' From here until the guard is released before the output step, the exits that
                ' return early each reset _StopEvt themselves.
                _StopEvt = True
                ' The cache is created on first use and keyed by the FileName option, not by the
                ' resolved path in Brindille.
                If _Rps Is Nothing Then _Rps = New Hashtable
                ' Le report est-il déjà chargé une fois pour toute ?
                If _Rps.ContainsKey(Filename) And Not ImpInNewTab Then
                    ' A cached document is reused. If it is no longer loaded, RedirReport is
                    ' called with True as its third argument instead of the False used for a fresh
                    ' load.
                    CrReport = _Rps(Filename)
                    If Not CrReport.IsLoaded Then
                        RedirReport(CrReport, , True, _Pold.ConnnectionString, False)
                    End If
                Else
                    CrReport = New CrystalDecisions.CrystalReports.Engine.ReportDocument()
                    Try
                        ' A fresh document is loaded from the resolved path. A failing redirect
                        ' disposes it and stops the load with a message.
                        CrReport.Load(Brindille, OpenReportMethod.OpenReportByDefault)

                        If Not RedirReport(CrReport, , False, _Pold.ConnnectionString, False) Then
                            PolyMessage("Impossible de visualiser l'état " + Brindille + ", Pb de redirection")
                            CrReport.Dispose()
                            Affiche_Message("Terminé", 0)
                            _StopEvt = False
                            Return False
                        End If
                    Catch ex As Exception
                        ' An exception from Load or RedirReport is reported as an installation
                        ' problem, the document is disposed, and the cursor and guard are
                        ' restored.
                        PolyMessage("Impossible de visualiser l'état " + Brindille + ", Pb Installation Crystal" + vbCrLf + ex.Message)
                        Affiche_Message("Terminé", 0)
                        CrReport.Dispose()
                        CrReport = Nothing
                        Cursor.Current = Cursors.Default
                        _StopEvt = False
                        Return False
                    End Try
                    ' A document opened for a new tab while the same file is already cached is not
                    ' added. The cached entry keeps the earlier document.
                    If Not _Rps.ContainsKey(Filename) Then
                        _Rps.Add(Filename, CrReport)
                    End If
                    ' StatReport runs for each load from disk, and not for cache hits.
                    StatReport(Filename)
                End If
                If PrinterName <> "" Then
                    Try
                        ' A printer name the report refuses is ignored, and the report keeps its
                        ' own printer.
                        CrReport.PrintOptions.PrinterName = PrinterName
                    Catch ex As Exception
                    End Try
                End If
                ' "nothing" in any case skips image handling. Any other text goes through
                ' _Pols.GetValue and then LoadImage. An empty option deletes the IMAGE rows of the
                ' current database user.
                If SQLImage <> "" Then
                    If SQLImage.ToLower <> "nothing" Then
                        _Pols.GetValue(SQLImage)
                        LoadImage(SQLImage, Pold, _Pols)
                    End If
                Else
                    _Pold.ExecuteQuery("DELETE IMAGE WHERE UTILISATEUR = USER_NAME()")
                End If
            Catch ex As LoadSaveReportException
                PolyMessage(ex.Message)
                CrReport = Nothing
                Cursor.Current = Cursors.Default
                _StopEvt = False
                Return False
            End Try
            Affiche_Message("Visualisation de l'état", 0)
            ' The report is refreshed before any parameter value is applied.
            CrReport.Refresh()
            ' With AskByCrystal set, the whole parameter block is skipped, and the report keeps
            ' the values it already has.
            If Not Crystal Then


                ' Lecture des paramètres

                If ParamLink <> Nothing Then
                    ' Because the variable is a String, comparing it with Nothing also treats ""
                    ' as absent. Rep is cleared so that it holds only this load's answers.
                    Rep.Clear()
                    ' ParamLink entries are separated by "¥", and each entry is split on "Ð" into
                    ' a parameter name and a value. An optional third part is accepted but never
                    ' read. Entries with any other number of parts are skipped. For example,
                    ' "DEBUTÐ{QUESTION}¥CLIENTÐUSER_NAME()" gives two entries.
                    Dim Defaults() = ParamLink.Split("¥")
                    For j = 0 To Defaults.Length - 1
                        Dim ptrdefault() As String = Defaults(j).Split("Ð")
                        If ptrdefault.Length = 2 Or ptrdefault.Length = 3 Then
                            Dim TmpValue
                            Dim CurrentParam
                            Dim Answered As Boolean = False
                            ' A COMException is retried, up to 15 attempts for each parameter.
                            ' Any other exception drops a cached report from _Rps and aborts, so
                            ' the next call reloads it from disk.
                            nbpassageloop = 0
                            Do
                                nbpassageloop = nbpassageloop + 1
                                Try
                                    ' Le paramlink est dans le controle de saisie
                                    pField = CrReport.DataDefinition.ParameterFields(ptrdefault(0))
                                    Exit Do
                                Catch ex As COMException
                                    If nbpassageloop = 15 Then
                                        PolyMessage("Nombre de tentative de visualisation dépassé")
                                        _StopEvt = False
                                        Return False
                                    End If
                                Catch ex As Exception
                                    PolyMessage("La Définition des paramètres est incorrect")
                                    If _Rps.Contains(Filename) Then
                                        _Rps.Remove(Filename)
                                        _StopEvt = False
                                        Return False
                                    Else
                                        Exit Do
                                    End If
                                End Try
                            Loop
                            ' On Recupere le type de Retour
                            ' On recupere la valeur en deconnant

                            TmpValue = ptrdefault(1)
                            CurrentParam = ptrdefault(0)

                            ' The prompt depends on the parameter type. Cancelling the date dialog
                            ' or the input box aborts the whole load; the input box gives an empty
                            ' text when cancelled, so an empty answer aborts too.
                            If TmpValue.ToString.ToUpper = "{QUESTION}" Then
                                ' Answered marks a value typed or picked by the user. For such a
                                ' value the GETDATE() and SELECT handling below is skipped, while
                                ' the USER_NAME() replacement still applies.
                                Answered = True
                                Select Case pField.ValueType
                                    Case CrystalDecisions.Shared.FieldValueType.DateField,
                                         CrystalDecisions.Shared.FieldValueType.DateTimeField
                                        Dim Calndr = New PolyCalendar

                                        Calndr.MultiSelect = False
                                        ' The calendar opens with the parameter's prompt text and
                                        ' today's date, and allows a single date only.
                                        Calndr.LoadData(pField.PromptText, Today)
                                        If Calndr.ShowDialog() = DialogResult.OK Then
                                            TmpValue = Calndr.SelectedDate
                                        Else
                                            Calndr.Dispose()
                                            _StopEvt = False
                                            Return False
                                        End If
                                        Calndr.Dispose()
                                    Case CrystalDecisions.Shared.FieldValueType.BooleanField
                                        ' The Yes/No answer becomes True or False. Neither answer
                                        ' cancels the load.
                                        If PolyMessage(pField.PromptText, Nothing, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                            TmpValue = True
                                        Else
                                            TmpValue = False
                                        End If
                                    Case Else
                                        ' The input box is titled with the report name worked out
                                        ' earlier.
                                        TmpValue = InputBox(pField.PromptText, _ReportName)
                                        If TmpValue = "" Then
                                            _StopEvt = False
                                            Return False
                                        End If
                                End Select
                            End If
                            ' The substitutions below apply only to text values. Dates and
                            ' booleans from the dialogs pass straight to the value-building step.
                            If TmpValue.GetType.ToString = "System.String" Then
                                ' The literal USER_NAME(), in any case, becomes the login user of
                                ' _Pold.
                                If TmpValue.ToString.ToUpper = "USER_NAME()" Then TmpValue = _Pold.User
                                If Not Answered AndAlso TmpValue.ToString.ToUpper.StartsWith("GETDATE()") Then
                                    ' A value starting with GETDATE() is evaluated by the
                                    ' database. For example, "GETDATE()-7" runs "SELECT
                                    ' GETDATE()-7", and the result replaces the text.
                                    TmpValue = _Pold.GetDataScalar("SELECT " + TmpValue)
                                End If
                                ' Text containing "SELECT " is a query. A copy is first passed to
                                ' _Pols.GetValue, and if the copy comes back different the value
                                ' follows it. Errors at that step are ignored, and the query then
                                ' runs.
                                If Not Answered AndAlso TmpValue.ToString.ToUpper.IndexOf("SELECT ") >= 0 Then
                                    Dim TmpSelect As String = TmpValue

                                    Try
                                        _Pols.GetValue(TmpSelect)
                                        If TmpSelect <> TmpValue Then
                                            TmpValue = TmpSelect
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    Dim dt = _Pold.GetDataQuery(TmpSelect)
                                    If dt IsNot Nothing Then
                                        ' More than one row opens a picker. OK takes its result,
                                        ' Ignore gives DBNull, and any other answer cancels the
                                        ' whole load.
                                        If dt.Rows.Count > 1 Then
                                            Dim ipcb As New PolyComboBox(_Pold.ConnnectionString)
                                            ipcb.LoadData(dt)
                                            Select Case ipcb.ShowDialog
                                                Case DialogResult.OK
                                                    TmpValue = ipcb.Result
                                                    ipcb.Dispose()
                                                Case DialogResult.Ignore
                                                    TmpValue = DBNull.Value
                                                    ipcb.Dispose()
                                                Case Else
                                                    ipcb.Dispose()
                                                    _StopEvt = False
                                                    Return False
                                            End Select
                                        Else
                                            Try
                                                ' With exactly one row, its first column is used.
                                                ' With no rows the index throws, the error is
                                                ' swallowed, and the value stays as the query text.
                                                TmpValue = dt.Rows(0).Item(0)
                                            Catch
                                            End Try
                                        End If
                                    End If
                                Else
                                    ' A "$" after the first character marks a list. After
                                    ' resolution, commas become "|" and quotes are removed. For
                                    ' example, "'A','B'" becomes "A|B", which is split into two
                                    ' values below.
                                    If TmpValue.ToString.IndexOf("$") > 0 Then
                                        _Pols.GetValue(TmpValue, True)
                                        TmpValue = TmpValue.ToString.Replace(",", "|").Replace("'", "")
                                    Else
                                        _Pols.GetValue(TmpValue, True)
                                    End If
                                End If
                            End If

                            ' Only discrete parameters get new values. A range parameter has its
                            ' current values applied back unchanged. Any error is swallowed, so
                            ' one bad parameter does not stop the others.
                            Try
                                Dim Prompt As CrystalDecisions.Shared.ParameterValues = pField.CurrentValues
                                Select Case pField.DiscreteOrRangeKind
                                    Case CrystalDecisions.Shared.DiscreteOrRangeKind.DiscreteValue
                                        Dim Valeur As ParameterDiscreteValue
                                        ' A "|" in the value adds one discrete value for each
                                        ' piece, with quotes removed. A piece that IsGuid accepts
                                        ' is wrapped in braces, so "x|y" yields two values.
                                        If TmpValue.ToString.Contains("|") Then
                                            Dim Valeurs() = TmpValue.ToString.Split("|")
                                            For Each mt As String In Valeurs
                                                mt = mt.Replace("'", "")
                                                Valeur = New CrystalDecisions.Shared.ParameterDiscreteValue
                                                If IsGuid(mt) Then
                                                    mt = "{" & mt & "}"
                                                End If
                                                Try
                                                    Valeur.Value = mt
                                                Catch
                                                    Valeur.Value = Isnull(mt, "")
                                                End Try
                                                Prompt.Add(Valeur)
                                            Next
                                        Else
                                            Valeur = New CrystalDecisions.Shared.ParameterDiscreteValue
                                            ' A GUID value is wrapped in braces, falling back to
                                            ' its plain text. Otherwise the raw value is tried
                                            ' first, and Isnull is used if the assignment throws.
                                            If IsGuid(TmpValue.ToString) Then
                                                Try
                                                    Valeur.Value = "{" & TmpValue.ToString & "}"
                                                Catch
                                                    Valeur.Value = TmpValue.ToString
                                                End Try
                                                Prompt.Add(Valeur)
                                            Else
                                                Try
                                                    Valeur.Value = TmpValue
                                                Catch
                                                    Valeur.Value = Isnull(TmpValue, "")
                                                End Try
                                                Prompt.Add(Valeur)
                                            End If
                                        End If
                                End Select
                                pField.ApplyCurrentValues(Prompt)
                                ' Rep keeps the first value applied for each parameter name, so a
                                ' repeated name in ParamLink does not overwrite it.
                                If Not Rep.Contains(CurrentParam) Then Rep.Add(CurrentParam, TmpValue)
                            Catch
                            End Try
                        End If
                    Next
                    Try
                        ' Any parameter still without a current value after ParamLink processing
                        ' gets its default values applied, and errors here are ignored.
                        For j = 0 To CrReport.DataDefinition.ParameterFields.Count - 1
                            pField = CrReport.DataDefinition.ParameterFields(j)
                            If pField.CurrentValues.Count = 0 And pField.DefaultValues.Count > 0 Then
                                pField.ApplyCurrentValues(pField.DefaultValues)
                            End If
                        Next j
                    Catch
                    End Try
                End If
            End If
            ' The guard is released before the output step, so the returns below do not need to
            ' reset it.
            _StopEvt = False

            ' The tag carries the raw templates, the resolved names, the recipients and the copy
            ' settings. It goes to the viewer, to GetPDFFile and to Trace.
            t = New Cr_Tag(Pdf_Name, Mail_Object, Mail_Body, _ExportPDFName, _SubjectMail, _BodyMail, _MailTo, DocAssociates, Filename, Brindille, Nombre_Copie, Assemblées, TraceImprim, CC, CCI)

            nCrystal = Nothing
            ' A viewer is acquired only in display mode. In the three other modes nCrystal stays
            ' Nothing.
            If Not DirectPrint And Not DirectSend And Not ExportPDF Then
                '  Acquisition d'une visualisation
                nCrystal = NewCr(ImpInNewTab, ImpInNewTabTitle)
                nCrystal.Tag = t
            End If

            If DirectSend Then
                ' Each mail field falls back to the value resolved earlier and goes through
                ' GetVariable again. The attachment name replaces the tag's PDF name, so the
                ' generated file uses it. The function still returns False after sending.
                LoadData = True
                If MailDestinataire = "" Then MailDestinataire = _MailTo
                MailDestinataire = GetVariable(MailDestinataire)
                If MailMessage = "" Then MailMessage = _BodyMail
                MailMessage = GetVariable(MailMessage)
                If MailObjet = "" Then MailObjet = _SubjectMail
                MailObjet = GetVariable(MailObjet)
                If MailPJ = "" Then MailPJ = _ExportPDFName
                MailPJ = GetVariable(MailPJ)
                t._ExportPDFName = MailPJ
                Dim PDFFile() As String = GetPDFFile(CrReport, t)
                ' Mail is sent only when GetPDFFile returns a file list. The flag passed is the
                ' inverse of ViewBeforeSend.
                If Not PDFFile Is Nothing Then SendMail(MailDestinataire, MailObjet, MailMessage, PDFFile, Nothing, Not ViewBeforeSend, CC, CCI)
                Return False
            ElseIf DirectPrint Then
                Try
                    ' Zero as both the start and end page prints the whole report, using the copy
                    ' count and collation read from the options. Trace runs only after a print
                    ' that did not throw.
                    CrReport.PrintToPrinter(Nombre_Copie, Assemblées, 0, 0)
                    Trace(CrReport, t)
                    _Pols.StatusInformation.Text = "Impression Terminée"
                Catch ex As Exception
                    _Pols.StatusInformation.Text = ex.Message
                End Try
                Return False
            ElseIf ExportPDF Then
                Try
                    ' The target path is resolved with GetVariable before the export. Success or
                    ' failure is reported only through the status bar, and the function returns
                    ' False in both cases.
                    ExportPDFFile = GetVariable(ExportPDFFile)
                    CrReport.ExportToDisk(ExportFormatType.PortableDocFormat, ExportPDFFile)
                    _Pols.StatusInformation.Text = "Export PDF Terminé"
                    Return False
                Catch ex As Exception
                    _Pols.StatusInformation.Text = "L'export PDF vers " + ExportPDFFile + ", n'a pas réussi." + vbCrLf + ex.Message
                End Try
                Return False
            Else
                ' The report is refreshed again here only when it has no parameter fields.
                If CrReport.DataDefinition.ParameterFields.Count = 0 Then CrReport.Refresh()
                Try
                    ' Binding the report to the viewer decides the return value. A failure yields
                    ' False, but the code below still runs.
                    nCrystal.ReportSource = CrReport
                    LoadData = True
                Catch ex As Exception
                    LoadData = False
                End Try

                ' #gestImpInNewTab
                ' Pour l'instant je n'ai pas trouvé comment utiliser 2 fois le même nom d'onglet dans un tabcontrol avec crystalreportviewer
                ' Ici, je stocke le nom de l'état dans le onglet de Crystal afin de gérer ctl+w et ctl+ tab
                For Each ctrl As Control In nCrystal.Controls
                    ' Only TabControls that are direct children of a PageView get the file name as
                    ' their tab text. A missing selected tab is ignored.
                    If ctrl.GetType Is GetType(PageView) Then
                        For Each ctrl2 As Control In ctrl.Controls
                            If ctrl2.GetType Is GetType(TabControl) Then
                                Try
                                    CType(ctrl2, TabControl).SelectedTab.Text = Filename
                                Catch
                                End Try
                            End If
                        Next
                    End If
                Next

                ' #gestImpInNewTab


                nCrystal.SelectionFormula = CrReport.RecordSelectionFormula
                ' The viewer takes the report's record selection formula and the zoom level kept
                ' in _Zoom.
                nCrystal.Zoom(_Zoom)
                Cursor.Current = Cursors.Default
                If Not DirectPrint And Not DirectSend And Not ExportPDF Then Load_Enabled_Move_Button()
            End If

        Catch ex As Exception
            ' Any other error is shown in the status bar, and the function returns False unless
            ' LoadData was already set. _StopEvt is reset so that later loads are not refused.
            _StopEvt = False
            _Pols.StatusInformation.Text = "L'erreur suivante est survenue : " + ex.Message + vbCrLf + "Relancez votre impression"
        End Try
    End Function

End Class
