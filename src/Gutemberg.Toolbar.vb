' Gives the Gutemberg report control its toolbar and context-menu behaviour over Crystal Reports
' viewers held in the tabs of Tc: export and clipboard copy, page navigation, zoom, search,
' redirection and tab closing. Most handlers start by fetching the active viewer through
' GetActiveCr and its ReportDocument, and exit when either is missing. The zoom state (_Zoom,
' _SelectedZoom) and tree visibility (Tv) are shared: the resize handler reapplies the fit mode
' and the Disposed handler saves them through _Pold. A BackgroundWorker builds its own PolyData,
' can mirror the report folder locally, and preloads the user's most used reports into the _Rps
' cache. Option Compare Text makes the Select Case name matches and the Like test below
' case-insensitive.
Option Compare Text

Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports PolymorpheRévolution
Imports PolyData

Partial Public Class Gutemberg
    Inherits System.Windows.Forms.UserControl

#Region "Export (PDF, Excel, Word, HTML)"
    ''' <summary>
    ''' One handler serves every export and copy button, and the sender's Name picks both the
    ''' destination and the format. "Copy" senders write silently to the startup folder and put the
    ''' file on the clipboard. All others ask for a path and then offer to open the result.
    ''' </summary>
    Private Sub TSExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSExport.ButtonClick, TSExportHTM.Click, TSExportXLS.Click, TSExportDOC.Click, Cmnu_HTML.Click, Cmnu_Excel.Click, Cmnu_Word.Click, Cmnu_PDF.Click, TsCopy.Click, TSCopyExcel.Click, TSCopyHTML.Click, TSCopyWord.Click
        Dim Cr As CrystalReportViewer = GetActiveCr()
        If Cr Is Nothing Then Exit Sub
        Dim Sr As CrystalDecisions.CrystalReports.Engine.ReportDocument = Cr.ReportSource
        If Cr.ReportSource Is Nothing Then Exit Sub

        Dim Ctg As Cr_Tag = Cr.Tag
        Dim Filename As String
        ' Copy variants use a fixed name under Application.StartupPath plus an extension chosen
        ' from the sender. Because of Option Compare Text, the mixed-case "tscopyExcel" case still
        ' matches the lowered name.
        If sender.name.ToString.Contains("Copy") Then
            Filename = Application.StartupPath & "\" & Ctg._ExportPDFName
            Select Case sender.name.tolower
                Case "tscopy" : Filename &= ".pdf"
                Case "tscopyExcel" : Filename &= ".xls"
                Case "tscopyword" : Filename &= ".doc"
                Case "tscopyhtml" : Filename &= ".htm"
            End Select
        Else
            Dim Db As New SaveFileDialog
            ' The dialog's file-type filter is read from the sender's Tag, so each export button
            ' carries its own filter string.
            Db.Filter = sender.tag
            Db.FileName = Ctg._ExportPDFName
            ' Cancelling the dialog disposes it and leaves before the cursor changes or anything
            ' is written.
            If Db.ShowDialog = DialogResult.OK Then
                Filename = Db.FileName
            Else
                Db.Dispose()
                Exit Sub
            End If
            Db.Dispose()
            Db = Nothing
        End If

        Me.Cursor = Cursors.WaitCursor
        Try
            ' Names are matched in groups, so each format is reached from its toolbar button, its
            ' context-menu item and its copy button alike.
            Select Case sender.name.Tolower
                Case "tsexport", "cmnu_pdf", "tscopy"
                    Sr.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat, Filename)
                    ' PDF exports may be converted in place to PDF/A afterwards, depending on the
                    ' TSPDFA toggle.
                    IsPDFA(Filename)
                Case "tsexportxls", "cmnu_excel", "tscopyexcel"
                    Sr.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.Excel, Filename)
                Case "tsexportdoc", "cmnu_word", "tscopyword"
                    Sr.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.WordForWindows, Filename)
                Case "tsexporthtm", "cmnu_html", "tscopyhtml"
                    Sr.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.HTML40, Filename)
            End Select
            ' Trace runs only after a successful export. An exception jumps to the Catch, which
            ' shows the message and resets the cursor.
            Trace(Sr, Ctg)
            Me.Cursor = Cursors.Default

            If sender.name.ToString.Contains("Copy") Then
                Dim Col As New Specialized.StringCollection
                Col.Add(Filename)
                ' The exported file itself is placed on the clipboard as a file drop list, so it
                ' can be pasted into a folder, not as text.
                My.Computer.Clipboard.SetFileDropList(Col)

                _Pols.StatusInformation.Text = "Fichier " & Ctg._ExportPDFName & " à été copié dans votre presse-papier."
            Else
                If GlobalFunctions.PolyMessage("L'exportation est terminée, voulez-vous ouvrir le document", "Polymorphe 2.0", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then System.Diagnostics.Process.Start(Filename)
            End If
        Catch ex As Exception
            GlobalFunctions.PolyMessage(ex.Message, "Polymorphe 2.0", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Converts the just-exported PDF to PDF/A through SequoiaFunctions, only when the TSPDFA
    ''' toolbar toggle is checked.
    ''' </summary>
    Private Sub IsPDFA(ByVal Filename As String)
        If TSPDFA.Checked Then
            Dim SqF As New SequoiaFunctions(_Pold)
            SqF.Sq_Pdf_To_PdfA(Filename, "")
        End If
    End Sub
#End Region

#Region "TS"
    Private Sub TSTree_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSTree.Click
        Dim Cr As CrystalReportViewer = GetActiveCr()
        If Cr Is Nothing Then Exit Sub

        ' Toggles between no tool panel and the group tree, and mirrors the choice in Tv so it can
        ' be saved and restored.
        If Cr.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None Then
            Cr.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.GroupTree
            Tv = CrystalDecisions.Windows.Forms.ToolPanelViewType.GroupTree
        Else
            Cr.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
            Tv = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
        End If
        ' Calls the Disposed handler directly so the new tree state and zoom are written to config
        ' at once, not only when the control is disposed.
        Gutemberg_Disposed(Me, Nothing)
    End Sub

    Private Sub TSRefresh_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSRefresh.ButtonClick, Cmnu_Refresh.Click
        LoadData(_Sl)
    End Sub

    Private Sub ActualiserToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActualiserToolStripMenuItem.Click
        LoadData(_Sl)
    End Sub

    Private Sub ActualiserRechargerLaStructureToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActualiserRechargerLaStructureToolStripMenuItem.Click
        ' Drops the report cached in _Rps under the current short name (the cache Bg_DoWork
        ' fills), then reloads.
        If _Shortname <> Nothing Then
            If _Rps.ContainsKey(_Shortname) Then _Rps.Remove(_Shortname)
        End If
        LoadData(_Sl)
    End Sub

    Private Sub TSNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSNext.ButtonClick
        ' When no viewer is active, the Null reference is swallowed here, and the navigation
        ' buttons are still refreshed.
        Try
            Dim Cr As CrystalReportViewer = GetActiveCr()
            Cr.ShowNextPage()
        Catch ex As Exception
        End Try
        Load_Enabled_Move_Button()
    End Sub

    Private Sub TSPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSPrevious.ButtonClick
        Try
            Dim Cr As CrystalReportViewer = GetActiveCr()
            Cr.ShowPreviousPage()
        Catch ex As Exception
        End Try
        Load_Enabled_Move_Button()
    End Sub

    Private Sub TSFirstPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSFirstPage.Click
        Dim Cr As CrystalReportViewer = GetActiveCr()
        If Cr Is Nothing Then Exit Sub
        Cr.ShowFirstPage()
        Load_Enabled_Move_Button()
    End Sub

    Private Sub TSLastPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSLastPage.Click
        Dim Cr As CrystalReportViewer = GetActiveCr()
        If Cr Is Nothing Then Exit Sub
        Cr.ShowLastPage()
        Load_Enabled_Move_Button()
    End Sub

    Private Sub TSPageNumber1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSPageNumber1.Click, TSPageNumber2.Click
        Dim Cr As CrystalReportViewer = GetActiveCr()
        Dim Ti As Integer
        Try
            ' The prompt is prefilled with the current page. Cancel or non-numeric input makes
            ' CInt throw, and the Catch ignores it.
            Ti = CInt(InputBox("N° de page à atteindre", , Cr.GetCurrentPageNumber))
            Cr.ShowNthPage(Ti)
        Catch ex As Exception
        End Try
        Load_Enabled_Move_Button()
    End Sub

    Private Sub TSFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSFind.Click, CMnu_Search.Click
        Dim Texte As String = InputBox("Texte à rechercher ?")
        ' An empty answer, which is also what Cancel returns, ends the search.
        If Texte = "" Then Exit Sub

        Dim Cr As CrystalReportViewer = GetActiveCr()
        If Cr Is Nothing Then Exit Sub
        Cr.SearchForText(Texte)
    End Sub

    Private Sub TSZoomL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSZoomL.Click, Cmnu_Width.Click
        ' Remembers "fit width" so Cr_Resize reapplies it whenever the viewer is resized.
        Adjust_Width()
        _SelectedZoom = _ListZoom.Largeur
    End Sub

    Private Sub TSZoom_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSZoom.ButtonClick
        ' Each click scales the zoom by 10%, up without Ctrl and down with Ctrl. For example 100
        ' becomes 110, then 121, and Ctrl brings 121 back to about 108.9.
        If My.Computer.Keyboard.CtrlKeyDown Then
            _Zoom *= 0.9
        Else
            _Zoom *= 1.1
        End If
        ' Any value that drops below 0.25 is reset to 0.
        If _Zoom < 0.25 Then _Zoom = 0

        Dim Cr As CrystalReportViewer = GetActiveCr()
        If Cr Is Nothing Then Exit Sub
        Cr.Zoom(_Zoom)
        ' A manual zoom switches off the page and width fit modes, so resizing no longer changes
        ' it.
        _SelectedZoom = _ListZoom.Manuel
    End Sub

    Private Sub Cr_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The wheel zooms only while Ctrl is held. A positive Delta (wheel away from the user)
        ' shrinks the zoom by 10% and a negative one enlarges it by 10%.
        If My.Computer.Keyboard.CtrlKeyDown Then
            If e.Delta > 0 Then
                _Zoom *= 0.9
            Else
                _Zoom *= 1.1
            End If
            If _Zoom < 0.25 Then _Zoom = 0

            Dim Cr As CrystalReportViewer = GetActiveCr()
            Cr.Zoom(_Zoom)
            _SelectedZoom = _ListZoom.Manuel
        End If
    End Sub

    Private Sub TSZoomH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSZoomH.Click, Cmnu_Height.Click
        Adjust_Page()
        _SelectedZoom = _ListZoom.Page
    End Sub

    ''' <summary>
    ''' Only the Page and Largeur modes react to resizing. A manual zoom keeps its value.
    ''' </summary>
    Private Sub Cr_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case _SelectedZoom
            Case _ListZoom.Page : Adjust_Page()
            Case _ListZoom.Largeur : Adjust_Width()
        End Select
    End Sub

    Private Sub TS_Redir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_Redir.Click
        Dim Cr As CrystalReportViewer = GetActiveCr()
        If Cr Is Nothing Then Exit Sub
        Dim Sr As CrystalDecisions.CrystalReports.Engine.ReportDocument = Cr.ReportSource
        If Sr Is Nothing Then Exit Sub

        Cursor.Current = Cursors.WaitCursor
        _Pols.StatusInformation.Text = "Redirection de l'état"
        Me.ParentForm.Refresh()

        ' Rebinds the shown report to the current PolyData connection string. The status text
        ' before and after shows progress, and the parent form is refreshed so the first message
        ' appears.
        RedirReport(Sr, True, False, _Pold.ConnnectionString, True)

        _Pols.StatusInformation.Text = "Redirection Terminé"
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Ts_UpdateField_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ts_UpdateField.Click
        ' The user confirms first. Answering No leaves before any file is touched.
        If GlobalFunctions.PolyMessage("Vous allez mettre à jour et copier le document, ceci peut prendre quelques secondes." & vbCrLf & "Attendez le message suivant avant de coller le document sur un poste distant." & vbCrLf & "Voulez-vous continuer ?", "Polymorphe 2.0", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.No Then Exit Sub
        Dim Cr As CrystalReportViewer = GetActiveCr()
        If Cr Is Nothing Then Exit Sub
        Dim Sr As CrystalDecisions.CrystalReports.Engine.ReportDocument = Cr.ReportSource
        File.Copy(Sr.FileName.ToLower.Replace("rassdk://", ""), Sr.FileName.ToLower.Replace("rassdk://", "").Replace(".rpt", ".old"), True)

        Cursor.Current = Cursors.WaitCursor
        ' Verifies the database and saves the report over its own file. Then the path in _Filename
        ' goes on the clipboard as a file to paste.
        Sr.VerifyDatabase()
        Sr.SaveAs(Sr.FileName)

        Dim Col As New Specialized.StringCollection
        Col.Add(_Filename)
        My.Computer.Clipboard.SetFileDropList(Col)

        Cursor.Current = Cursors.Default
        GlobalFunctions.PolyMessage("Traitement Terminé, votre fichier est copié dans le presse-papier", "Polymorphe 2.0", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    Private Sub TS_OpenDir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_OpenDir.Click
        ' Opens the folder that holds the report, that is, everything before the last backslash of
        ' _Filename.
        GlobalFunctions.FollowHyperLink(_Filename.Substring(0, _Filename.LastIndexOf("\")))
    End Sub

    Private Sub TSTableList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSTableList.Click
        Dim Cr As CrystalReportViewer = GetActiveCr()
        If Cr Is Nothing Then Exit Sub
        Dim Sr As CrystalDecisions.CrystalReports.Engine.ReportDocument = Cr.ReportSource
        If Sr Is Nothing Then Exit Sub

        Dim St As String = ""
        ' Lists the name of each table the report reads, one per line, in a message box.
        For Each T As CrystalDecisions.CrystalReports.Engine.Table In Sr.Database.Tables
            St &= T.Name & vbLf
        Next
        GlobalFunctions.PolyMessage("Voici les tables constituant l'état " & Sr.FileName & " : " & vbLf & St, "Polymorphe 2.0", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    Private Sub TSModifyView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSModifyView.Click
        Dim Cr As CrystalReportViewer = GetActiveCr()
        If Cr Is Nothing Then Exit Sub

        Dim Sr As CrystalDecisions.CrystalReports.Engine.ReportDocument = Cr.ReportSource
        If Sr Is Nothing Then Exit Sub

        Dim Pq As PolymorpheRévolution.PolyQueryEditor = New PolymorpheRévolution.PolyQueryEditor(_Pold, "", False)
        For Each Table As CrystalDecisions.CrystalReports.Engine.Table In Sr.Database.Tables
            ' Looks up each report table in sysobjects as a view (XTYPE 'V'), with quotes doubled,
            ' and queues an ALTER script for every one found in a single query editor. That editor
            ' is shown once after the loop.
            Dim Dtx As DataTable = _Pold.GetDataQuery("SELECT NAME VALEUR, ID FROM dbo.sysobjects WHERE XTYPE = 'V' AND NAME = '" & Table.Name.Replace("'", "''") & "'", Nothing, True, False, True)
            If Dtx IsNot Nothing Then Pq.CreateAlter("ALTER", Dtx.Rows(0))
        Next
        Pq.Show()
        Pq.Focus()
    End Sub

    Private Sub FnPerso_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FnPerso.Click
        Dim Cr As CrystalReportViewer = GetActiveCr()
        Dim Sr As CrystalDecisions.CrystalReports.Engine.ReportDocument = Cr.ReportSource

        ' Passes the active viewer and its report to whoever handles FunctionPerso.
        RaiseEvent FunctionPerso(Cr, Sr)
    End Sub

    Private Sub Gutemberg_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        Dim Cr As CrystalReportViewer = GetActiveCr()
        If Cr Is Nothing Then Exit Sub

        Dim Sr As CrystalDecisions.CrystalReports.Engine.ReportDocument = Cr.ReportSource
        If _Pols Is Nothing Then Exit Sub
        If Sr Is Nothing Then Exit Sub

        ' When the control gains focus with a report shown, its toolbar TS is loaded into the host
        ' PolyMenu.
        _Pols.PolyMenu.LoadExternalToolStrip(New ToolStrip() {TS})
    End Sub

    Private Sub Gutemberg_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If _Pold Is Nothing Then Exit Sub

        ' Stored as "zoom;True" or "zoom;False", where the flag says whether the group tree is
        ' showing, alongside the PDF/A toggle state.
        _Pold.SaveConfig("Gutemberg_Zoom", _Zoom.ToString + ";" + IIf(Tv = CrystalDecisions.Windows.Forms.ToolPanelViewType.GroupTree, "True", "False"))
        _Pold.SaveConfig("Gutemberg_PDFA", TSPDFA.Checked)
    End Sub

    Private Sub Gutemberg_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim Cr As CrystalReportViewer = GetActiveCr()

        ' Ctrl+P prints and then traces the report, when one is shown.
        If e.Control And e.KeyCode = Keys.P And Cr IsNot Nothing Then
            Cr.PrintReport()
            Trace(Cr.ReportSource, Cr.Tag)
        End If
        ' _Control tracks whether Ctrl is held. KeyUp clears it whatever key is released.
        _Control = e.Control

        ' F5 reloads the data, the same as the refresh buttons.
        If e.KeyCode = Keys.F5 Then LoadData(_Sl)
    End Sub

    Private Sub Gutemberg_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        _Control = False
    End Sub

    'Gestion des exceptions
    Private Sub Cr_HandleException(ByVal source As Object, ByVal e As CrystalDecisions.Windows.Forms.ExceptionEventArgs)
        Dim Cr As CrystalReportViewer = GetActiveCr()

        ' An error whose message contains "param" is tolerated only while Crystal is set and no
        ' earlier error was recorded. Any other error, or any error after the first, clears the
        ' viewer's report.
        If Not (e.Exception.Message Like "*param*" And Crystal) Or Erreur Then
            Cr.ReportSource = Nothing
        End If
        Erreur = True
    End Sub

    Private Sub Cr_Navigate(ByVal source As Object, ByVal e As CrystalDecisions.Windows.Forms.NavigateEventArgs)
        ' Records the target page of every navigation in NewPage.
        NewPage = e.NewPageNumber
    End Sub

#End Region

    Public Property Pols() As PolymorpheRévolution.Polymorphes
        Get
            Return _Pols
        End Get
        Set(ByVal Value As PolymorpheRévolution.Polymorphes)
            _Pols = Value
        End Set
    End Property

    Public Property SPanel() As SecondPanel
        Get
            Return _SPanel
        End Get
        Set(ByVal Value As SecondPanel)
            _SPanel = Value
        End Set
    End Property

    ''' <summary>
    ''' Requires an active viewer with a loaded report. Otherwise reading Sr.FilePath throws.
    ''' </summary>
    Public ReadOnly Property FilePath() As String
        Get
            Dim Cr As CrystalReportViewer = GetActiveCr()
            Dim Sr As CrystalDecisions.CrystalReports.Engine.ReportDocument = Cr.ReportSource
            Return Sr.FilePath
        End Get
    End Property
    Public ReadOnly Property GetTS As ToolStrip()
        Get
            ' Returns a new one-element array around TS on each call, the same form used for
            ' LoadExternalToolStrip.
            Return New ToolStrip() {TS}
        End Get
    End Property


    Public Property Pold() As PolyData.PolyData
        Get
            Return _Pold
        End Get
        Set(ByVal Value As PolyData.PolyData)
            _Pold = Value
        End Set
    End Property


    ''' <summary>
    ''' Runs on the worker thread with its own PolyData copy (P), so these queries do not go through
    ''' _Pold.
    ''' </summary>
    Private Sub Bg_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Bg.DoWork
        P = New PolyData.PolyData(_Pold.ConnnectionString)
        P.Demo = _Pold.Demo

        If _LocalPath <> "" Then CopyReportToLocal()

        ' Reads up to five "Stat_Cr:" entries for the current user, ordered by VALEUR descending.
        ' Each row then adds 20 to the progress value, giving 20, 40, … 100.
        Dim Dt As DataTable = P.GetDataQuery("SELECT TOP 5 PARAMETRE FROM SYS_CONFIG2 WHERE UTILISATEUR = USER_NAME() AND PARAMETRE LIKE 'Stat_Cr:%' ORDER BY VALEUR DESC", Nothing, True, False, False)

        Dim St, T As String
        Dim Pb As Integer = 20
        Dim Gf As New GlobalFunctions
        For Each Dr As DataRow In Dt.Rows
            ' Bg is set to Nothing when the worker completes, which also stops the loop.
            If Bg Is Nothing Then Exit Sub
            sender.ReportProgress(Pb)
            St = GlobalFunctions.Isnull(Dr(0), "").ToString.Replace("Stat_Cr:", Nothing)
            ' The short name is the parameter without its "Stat_Cr:" prefix, mapped to a file path
            ' by GetLongName.
            T = GetLongName(St, False)
            If T <> Nothing Then
                If File.Exists(T) Then
                    Try
                        Dim Sr As New ReportDocument
                        Sr.Load(T, CrystalDecisions.Shared.OpenReportMethod.OpenReportByTempCopy)
                        ' Only reports that redirect successfully are cached in _Rps under their
                        ' short name. A duplicate or failed one is disposed at once so its temp
                        ' copy is released.
                        If RedirReport(Sr, True, False, _Pold.ConnnectionString, False) Then
                            If _Rps Is Nothing Then _Rps = New Hashtable
                            If Not _Rps.ContainsKey(St) Then _Rps.Add(St, Sr) Else Sr.Dispose()
                        Else
                            Sr.Dispose()
                        End If
                    Catch ex As Exception : Exit Sub 'Erreur de chargement, problème de connexion
                    End Try
                Else
                    ' An entry whose file is gone, or whose name does not resolve, is deleted from
                    ' SYS_CONFIG2, so it is not tried again.
                    P.ExecuteQuery("DELETE SYS_CONFIG2 WHERE UTILISATEUR = USER_NAME() AND PARAMETRE = '" & Dr(0).ToString.Replace("'", "''") & "'", False, 0)
                End If
            Else
                P.ExecuteQuery("DELETE SYS_CONFIG2 WHERE UTILISATEUR = USER_NAME() AND PARAMETRE = '" & Dr(0).ToString.Replace("'", "''") & "'", False, 0)
            End If
            Pb += 20
        Next

        P = Nothing
    End Sub

    Private Sub CopyReportToLocal()
        ' The report root comes from the "chemin_etat" parameter. If that folder does not exist,
        ' nothing is mirrored.
        LinkPath = P.GetParameter("chemin_etat", "")
        If Not Directory.Exists(LinkPath) Then Exit Sub

        ScrutDir(LinkPath)
    End Sub

    ''' <summary>
    ''' Walks the tree depth-first, copying the files of each folder before going into its
    ''' subfolders.
    ''' </summary>
    Private Sub ScrutDir(ByVal Directory As String)
        For Each Filename As String In IO.Directory.GetFiles(Directory)
            Copy(Filename)
        Next
        For Each Sdir As String In IO.Directory.GetDirectories(Directory)
            ScrutDir(Sdir)
        Next
    End Sub

    Private Sub Copy(ByVal File As String)
        ' Maps the source path onto _LocalPath by cutting LinkPath and its separator. For example,
        ' "X:\etats\a\b.rpt" under LinkPath "X:\etats" becomes _LocalPath & "\a\b.rpt".
        Dim St As String = _LocalPath & "\" & File.Substring(LinkPath.Length + 1)
        If IO.File.Exists(St) Then
            ' An existing copy with the same timestamp is left alone. Otherwise the target folder
            ' chain is created before copying.
            If FileSystem.FileDateTime(File) = FileSystem.FileDateTime(St) Then Exit Sub
        Else
            CreateDir(St.Substring(0, St.LastIndexOf("\")))
        End If
        Try
            ' Copy errors are ignored file by file, so one locked file does not stop the
            ' mirroring.
            IO.File.Copy(File, St, True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CreateDir(ByVal Path As String)
        ' Builds the path one segment at a time from the first two. For example, "C:\Loc\a\b"
        ' creates "C:\Loc\a", then "C:\Loc\a\b". The path needs at least two backslash-separated
        ' parts.
        Dim Tb() As String = Path.Split("\")
        Dim StrPath As String = Tb(0) & "\" & Tb(1)
        For I As Integer = 2 To Tb.Length - 1
            StrPath &= "\" & Tb(I)
            If Not IO.Directory.Exists(StrPath) Then
                Try
                    IO.Directory.CreateDirectory(StrPath)
                Catch ex As Exception
                End Try
            End If
        Next
    End Sub

    Private Sub Bg_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles Bg.ProgressChanged
    End Sub

    Private Sub Bg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Bg.RunWorkerCompleted
        Try
            ' Resets the status progress bar and releases the worker. Bg_DoWork checks Bg for
            ' Nothing, and errors here are ignored.
            Pols.StatusProgression.Value = 0
            Bg.Dispose()
            Bg = Nothing
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TSClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSClose.Click
        If Tc.SelectedTab Is Nothing Then Exit Sub
        If Tc.SelectedTab.Controls.Count > 0 Then
            ' The viewer is taken to be the tab's first control and is disposed before its tab is
            ' removed.
            Dim Cr As CrystalReportViewer = Tc.SelectedTab.Controls(0)
            Cr.Dispose()
        End If
        Tc.TabPages.Remove(Tc.SelectedTab)
    End Sub

    Private Sub TSCloseAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSCloseAll.Click
        ClearTabPage(False)
    End Sub

    Friend Sub ClearTabPage(ByVal WithSelectedTab As Boolean)
        If Tc Is Nothing Then Exit Sub
        ' Runs backwards so removing a tab does not shift the indexes still to be visited. The
        ' selected tab is kept unless WithSelectedTab is True.
        For I As Integer = Tc.TabPages.Count - 1 To 0 Step -1
            If Tc.SelectedTab IsNot Tc.TabPages(I) Or WithSelectedTab Then
                Try
                    ' A tab without a viewer throws here and is still removed after the Catch.
                    Dim Cr As CrystalReportViewer = Tc.TabPages(I).Controls(0)
                    Cr.Dispose()
                    Cr = Nothing
                Catch ex As Exception
                End Try
                Tc.TabPages.Remove(Tc.TabPages(I))
            End If
        Next
    End Sub

    Private Sub TSClosedAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSClosedAll.Click
        ClearTabPage(True)
        ' Removes every child control and drops Tc, after which ClearTabPage returns at once.
        Me.Controls.Clear()
        Tc = Nothing
    End Sub

    Private Sub Tc_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tc.SelectedIndexChanged
        Load_Enabled_Move_Button()
    End Sub

End Class
