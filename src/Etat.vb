' Edits the settings of one report action, kept as PARAMETRE/VALEUR rows of SYS_ACTION_PARAM2 for
' a single action id. LoadData reads those rows, puts each value into its control and keeps the
' row itself in the control's Tag. SaveData then writes each control back into its tagged row, or
' into a new row from AddParameters, and saves the rows one by one through PolyData. The grid of
' report parameters is packed into the single ParamLink value, and LoadReportParam rebuilds that
' grid from the Crystal report's own parameter fields. Clear must run between two actions, and
' LoadData must run before SaveData, because AddParameters needs the id and table that LoadData
' sets.
Option Compare Text

Imports CrystalDecisions.CrystalReports.Engine
Imports PolymorpheRévolution
Imports PolymorpheRévolution.GlobalFunctions
Imports System.IO
Imports PolyData.PolyData

Public Class Etat
    Inherits PolymorpheRévolution.ParamAction

    ''' <summary>
    ''' Id of the action being edited, set by LoadData and written into every row made by
    ''' AddParameters.
    ''' </summary>
    Dim _G As Guid
    ''' <summary>
    ''' Rows of the loaded action; AddParameters appends to this table, so it is Nothing until
    ''' LoadData has run.
    ''' </summary>
    Dim _Dt As DataTable
    ''' <summary>
    ''' Data access used here to read and save rows and to read the "chemin_etat" folder; it is also
    ''' handed to each query editor.
    ''' </summary>
    Dim _Pold As PolyData.PolyData

    ''' <summary>
    ''' Builds the data access from the connection string and gives the grid the same tooltip as
    ''' Label2.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String)
        Me.InitializeComponent()
        Me._Pold = New PolyData.PolyData(ConnectionString)
        Me.Tp.SetToolTip(Me.dg, Me.Tp.GetToolTip(Me.Label2))
    End Sub

    ''' <summary>
    ''' Puts the form back to defaults. Checking RBExecution shows the preview panel through
    ''' RBExecution_CheckedChanged.
    ''' </summary>
    Public Overrides Sub Clear()
        Me.TxtFileName.Text = Nothing
        Me.dg.Rows.Clear()
        Me.RBExecution.Checked = True
        Me.Ch_QCrystal.Checked = False
        Me.Chk_Assemblees.Checked = False
        Me.TxtDestinataire.Text = Nothing
        Me.TxtMessage.Text = Nothing
        Me.TxtObjet.Text = Nothing
        Me.TxtPJ.Text = Nothing
        Me.TxtPDFName.Text = Nothing
        Me.ChkBloquerImp.Checked = False
        ' The rows of the action loaded before are let go, so SaveData adds those of the next one.
        For Each C As Control In New Control() {Me.TxtFileName, Me.RBImpression, Me.Ch_QCrystal, Me.DUD, Me.Chk_Assemblees, Me.TxtImage, Me.TxtTrace, Me.TxtDocAssociés, Me.RBMail, Me.Ch_VisuMail, Me.TxtDestinataire, Me.TxtObjet, Me.TxtMessage, Me.TxtPJ, Me.TxtPDFName, Me.TxtSubjectMail, Me.TxtBodyMail, Me.ChkBloquerImp, Me.Ch_NewTab, Me.Txt_TitleTab, Me.Cb_PrintName, Me.Cb_PaperSize, Me.RBExportPDF, Me.Txt_ExportPDFFile, Me.TxtCc, Me.TxtCCi, Me.dg}
            C.Tag = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Each known PARAMETRE fills one control, and the Tag is set only after the value is assigned.
    ''' If the conversion fails, the empty Catch leaves both the control and its Tag as they were,
    ''' and SaveData then adds a fresh row for that parameter.
    ''' </summary>
    Public Overrides Sub LoadData(G As Guid)
        Me._G = G
        Me._Dt = Me._Pold.GetDataQuery("SELECT * FROM SYS_ACTION_PARAM2 WHERE ID_ACTION = '" & G.ToString() & "'", "SYS_ACTION_PARAM2", True, False, False)
        Dim Dr As DataRow
        For Each Dr In Me._Dt.Rows
            ' Option Compare Text makes this match case-insensitive, so "filename" also selects
            ' the first case; names that match no case are ignored.
            Select Case Dr("PARAMETRE")
                Case "FileName"
                    Try
                        Me.TxtFileName.Text = Dr("VALEUR")
                        Me.TxtFileName.Tag = Dr
                    Catch
                    End Try
                Case "DirectPrint"
                    Try
                        ' The stored text must convert to Boolean, as the True/False that SaveData
                        ' writes from Checked does; any other text is dropped by the Catch.
                        Me.RBImpression.Checked = Dr("VALEUR")
                        Me.RBImpression.Tag = Dr
                    Catch
                    End Try
                Case "AskByCrystal"
                    Try
                        Me.Ch_QCrystal.Checked = Dr("VALEUR")
                        Me.Ch_QCrystal.Tag = Dr
                    Catch
                    End Try
                Case "NbCopy"
                    Try
                        ' SaveData reads this value back from DUD.Text, not from SelectedItem.
                        Me.DUD.SelectedItem = Dr("VALEUR")
                        Me.DUD.Tag = Dr
                    Catch
                    End Try
                Case "Assembled"
                    Try
                        Me.Chk_Assemblees.Checked = Dr("VALEUR")
                        Me.Chk_Assemblees.Tag = Dr
                    Catch
                    End Try
                Case "SQLImage"
                    Try
                        Me.TxtImage.Text = Dr("VALEUR")
                        Me.TxtImage.Tag = Dr
                    Catch
                    End Try
                Case "PrintTrace"
                    Try
                        Me.TxtTrace.Text = Dr("VALEUR")
                        Me.TxtTrace.Tag = Dr
                    Catch
                    End Try
                Case "DocAssociates"
                    Try
                        Me.TxtDocAssociés.Text = Dr("VALEUR")
                        Me.TxtDocAssociés.Tag = Dr
                    Catch
                    End Try
                Case "DirectSend"
                    Try
                        Me.RBMail.Checked = Dr("VALEUR")
                        Me.RBMail.Tag = Dr
                    Catch
                    End Try
                Case "ViewBeforeSend"
                    Try
                        Me.Ch_VisuMail.Checked = Dr("VALEUR")
                        Me.Ch_VisuMail.Tag = Dr
                    Catch
                    End Try
                Case "MailDestinataire"
                    Try
                        Me.TxtDestinataire.Text = Dr("VALEUR")
                        Me.TxtDestinataire.Tag = Dr
                    Catch
                    End Try
                Case "MailObjet"
                    Try
                        Me.TxtObjet.Text = Dr("VALEUR")
                        Me.TxtObjet.Tag = Dr
                    Catch
                    End Try
                Case "MailMessage"
                    Try
                        Me.TxtMessage.Text = Dr("VALEUR")
                        Me.TxtMessage.Tag = Dr
                    Catch
                    End Try
                Case "MailPJ"
                    Try
                        Me.TxtPJ.Text = Dr("VALEUR")
                        Me.TxtPJ.Tag = Dr
                    Catch
                    End Try
                Case "PDFName"
                    Try
                        Me.TxtPDFName.Text = Dr("VALEUR")
                        Me.TxtPDFName.Tag = Dr
                    Catch
                    End Try
                Case "SubjectMail"
                    Try
                        Me.TxtSubjectMail.Text = Dr("VALEUR")
                        Me.TxtSubjectMail.Tag = Dr
                    Catch
                    End Try
                Case "BodyMail"
                    Try
                        Me.TxtBodyMail.Text = Dr("VALEUR")
                        Me.TxtBodyMail.Tag = Dr
                    Catch
                    End Try
                Case "ImpInterdite"
                    Try
                        Me.ChkBloquerImp.Checked = Dr("VALEUR")
                        Me.ChkBloquerImp.Tag = Dr
                    Catch
                    End Try
                Case "ImpInNewTab"
                    Try
                        Me.Ch_NewTab.Checked = Dr("VALEUR")
                        Me.Ch_NewTab.Tag = Dr
                    Catch
                    End Try
                Case "ImpInNewTabTitle"
                    Try
                        Me.Txt_TitleTab.Text = Dr("VALEUR")
                        Me.Txt_TitleTab.Tag = Dr
                    Catch
                    End Try
                Case "PrinterName"
                    Try
                        Me.Cb_PrintName.Text = Dr("VALEUR")
                        Me.Cb_PrintName.Tag = Dr
                    Catch
                    End Try
                ' The key is spelled exactly as SaveData writes it; both places must keep the same
                ' text or the value is lost on reload.
                Case "PaperSizee"
                    Try
                        Me.Cb_PaperSize.Text = Dr("VALEUR")
                        Me.Cb_PaperSize.Tag = Dr
                    Catch
                    End Try
                Case "ExportPDF"
                    Try
                        Me.RBExportPDF.Checked = Dr("VALEUR")
                        Me.RBExportPDF.Tag = Dr
                    Catch
                    End Try
                Case "ExportPDFFile"
                    Try
                        Me.Txt_ExportPDFFile.Text = Dr("VALEUR")
                        Me.Txt_ExportPDFFile.Tag = Dr
                    Catch
                    End Try
                Case "CcAuto"
                    Try
                        Me.TxtCc.Text = Dr("VALEUR")
                        Me.TxtCc.Tag = Dr
                    Catch
                    End Try
                Case "CciAuto"
                    Try
                        Me.TxtCCi.Text = Dr("VALEUR")
                        Me.TxtCCi.Tag = Dr
                    Catch
                    End Try
                ' The value packs the whole grid as rows separated by "¥", each row being
                ' parameter, value and dispatch flag separated by "Ð". For example, "DateÐSELECT
                ' 1ÐTrue¥ClientÐ12ÐFalse¥" gives two rows. The trailing "¥" leaves an empty last
                ' piece, which the Ligne <> "" test skips.
                Case "ParamLink"
                    Try
                        ' The grid is emptied first so that the rows of the packed value replace
                        ' the rows already shown.
                        Me.dg.Rows.Clear()
                        Dim Ligne As String = Dr("VALEUR")
                        Dim Lignes() As String = Ligne.Split("¥"c)
                        Dim Champs() As String
                        For Each Ligne In Lignes
                            If Ligne <> "" Then
                                Champs = Ligne.Split("Ð"c)
                                ' A row with only two fields, such as "DateÐ12", has no Champs(2);
                                ' the inner Catch leaves its flag cell empty. A row with no "Ð" at
                                ' all throws on Champs(1), and the outer Catch stops the parsing
                                ' there.
                                Me.dg.Rows.Add(New DataGridViewRow())
                                Me.dg(0, Me.dg.Rows.Count - 1).Value = Champs(0)
                                Me.dg(1, Me.dg.Rows.Count - 1).Value = Champs(1)
                                Try
                                    Me.dg(2, Me.dg.Rows.Count - 1).Value = Champs(2)
                                Catch
                                End Try
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                    ' The Tag is set outside the Try, so even after a parse failure SaveData
                    ' overwrites this same row with whatever the grid holds.
                    Me.dg.Tag = Dr
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Every parameter is written even if it is unchanged, with one SaveDatarow call each. Check
    ''' boxes and radio buttons store their Checked value, which LoadData converts back.
    ''' </summary>
    Public Overrides Sub SaveData()
        Dim Dr As DataRow = Me.TxtFileName.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("FileName")
        Dr("VALEUR") = Me.TxtFileName.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.RBImpression.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("DirectPrint")
        Dr("VALEUR") = Me.RBImpression.Checked
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.Ch_QCrystal.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("AskByCrystal")
        Dr("VALEUR") = Me.Ch_QCrystal.Checked
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.DUD.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("NbCopy")
        ' When DUD.Text is Nothing, VALEUR keeps its loaded value, or "" on a row just made by
        ' AddParameters.
        If Me.DUD.Text IsNot Nothing Then
            Dr("VALEUR") = Me.DUD.Text
        End If
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.Chk_Assemblees.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("Assembled")
        Dr("VALEUR") = Me.Chk_Assemblees.Checked
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.TxtImage.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("SQLImage")
        Dr("VALEUR") = Me.TxtImage.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.TxtTrace.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("PrintTrace")
        Dr("VALEUR") = Me.TxtTrace.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.TxtDocAssociés.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("DocAssociates")
        Dr("VALEUR") = Me.TxtDocAssociés.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.RBMail.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("DirectSend")
        Dr("VALEUR") = Me.RBMail.Checked
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.TxtDestinataire.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("MailDestinataire")
        Dr("VALEUR") = Me.TxtDestinataire.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.Ch_VisuMail.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("ViewBeforeSend")
        Dr("VALEUR") = Me.Ch_VisuMail.Checked
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.TxtObjet.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("MailObjet")
        Dr("VALEUR") = Me.TxtObjet.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.TxtMessage.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("MailMessage")
        Dr("VALEUR") = Me.TxtMessage.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.TxtPJ.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("MailPJ")
        Dr("VALEUR") = Me.TxtPJ.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.TxtPDFName.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("PDFName")
        Dr("VALEUR") = Me.TxtPDFName.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.TxtSubjectMail.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("SubjectMail")
        Dr("VALEUR") = Me.TxtSubjectMail.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.TxtBodyMail.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("BodyMail")
        Dr("VALEUR") = Me.TxtBodyMail.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.ChkBloquerImp.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("ImpInterdite")
        Dr("VALEUR") = Me.ChkBloquerImp.Checked
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.Ch_NewTab.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("ImpInNewTab")
        Dr("VALEUR") = Me.Ch_NewTab.Checked
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.Txt_TitleTab.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("ImpInNewTabTitle")
        Dr("VALEUR") = Me.Txt_TitleTab.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.Cb_PrintName.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("PrinterName")
        Dr("VALEUR") = Me.Cb_PrintName.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.RBExportPDF.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("ExportPDF")
        Dr("VALEUR") = Me.RBExportPDF.Checked
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.Txt_ExportPDFFile.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("ExportPDFFile")
        Dr("VALEUR") = Me.Txt_ExportPDFFile.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.Cb_PaperSize.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("PaperSizee")
        Dr("VALEUR") = Me.Cb_PaperSize.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.TxtCc.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("CcAuto")
        Dr("VALEUR") = Me.TxtCc.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.TxtCCi.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("CciAuto")
        Dr("VALEUR") = Me.TxtCCi.Text
        Me._Pold.SaveDatarow(Dr, False, 0, "")
        Dr = Me.dg.Tag
        If Dr Is Nothing Then Dr = Me.AddParameters("ParamLink")
        Dim Valeur As String = Nothing
        ' Packs the grid in the format that LoadData splits. A row with Client, 12 and an empty
        ' flag cell gives "ClientÐ12ÐFalse¥", because Isnull turns the empty flag into False. An
        ' empty name or value cell gives an empty field.
        For i As Integer = 0 To Me.dg.Rows.Count - 1
            Valeur += Me.dg(0, i).Value + "Ð"
            Valeur += Me.dg(1, i).Value + "Ð"
            Valeur += GlobalFunctions.Isnull(Me.dg(2, i).Value, False).ToString() + "¥"
        Next
        ' If the grid has no rows, Valeur stays Nothing and the stored VALEUR is emptied.
        Dr("VALEUR") = GlobalFunctions.Isnull(Valeur, "")
        Me._Pold.SaveDatarow(Dr, False, 0, "")
    End Sub

    ''' <summary>
    ''' Makes a new row for the loaded action with an empty VALEUR and adds it to the loaded table.
    ''' The caller sets the value and saves the row.
    ''' </summary>
    Public Function AddParameters(Parametre As String) As DataRow
        Dim Dr As DataRow = Me._Dt.NewRow()
        Dr("ID_ACTION") = Me._G
        Dr("PARAMETRE") = Parametre
        Dr("VALEUR") = ""
        Me._Dt.Rows.Add(Dr)
        Return Dr
    End Function

    ''' <summary>
    ''' Full path of a report name under the "chemin_etat" folder; Nothing gives the folder itself,
    ''' and a name that is already a full path is kept.
    ''' </summary>
    Private Function GetFilename(ByVal Name As String) As String
        Dim Folder As String = Me._Pold.GetParameter("chemin_etat", "").ToString
        ' Under Option Compare Text, Nothing compares equal to "", so GetFilename(Nothing) returns
        ' the folder itself.
        If Name = "" Then Return Folder
        If IO.Path.IsPathRooted(Name) Then Return Name
        ' For example, folder C:\Etats and name fact.rpt give C:\Etats\fact.rpt.
        Return Folder & "\" & Name
    End Function

    ''' <summary>
    ''' Reloads the grid from the parameters of the chosen report file. Values already typed are
    ''' kept by parameter name, and the wait cursor is restored on every exit path.
    ''' </summary>
    Private Sub LoadReportParam()
        Cursor.Current = Cursors.WaitCursor
        Dim Rd As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim Rpt As String = GetFilename(Me.TxtFileName.Text)
        ' A missing file ends the method silently and leaves the grid untouched.
        If Not IO.File.Exists(Rpt) Then
            Rd.Dispose() : Cursor.Current = Cursors.Default
            Exit Sub
        End If
        Try
            Rd.Load(Rpt)
        Catch ex As Exception
            Rd.Dispose() : Cursor.Current = Cursors.Default
            MsgBox(ex.Message)
            Exit Sub
        End Try
        Dim Col As New Collection
        For Each Row As DataGridViewRow In Me.dg.Rows
            ' Saves the current values keyed by parameter name before the grid is cleared. VB
            ' Collection keys are case-insensitive. The flag column is not kept, so rebuilt rows
            ' start with no flag.
            Col.Add((Me._Pold.IsNull(Row.Cells("VALEUR").Value, "")).ToString, Row.Cells("PARAMETRE").Value.ToString, Nothing, Nothing)
        Next
        Me.dg.Rows.Clear()
        Dim i, Tries As Integer
        Dim oParam As ParameterFieldDefinition
        While True
            Try
                ' Only parameters with an empty ReportName are listed, which leaves out the
                ' parameters that belong to subreports.
                For i = 0 To Rd.DataDefinition.ParameterFields.Count - 1
                    oParam = Rd.DataDefinition.ParameterFields(i)
                    If oParam.ReportName = "" Then
                        Me.dg.Rows.Add()
                        Me.dg(0, Me.dg.Rows.Count - 1).Value = oParam.Name
                        Try
                            ' A name with no earlier value is not a key in the collection, so the
                            ' lookup throws and the value cell stays empty.
                            Me.dg(1, Me.dg.Rows.Count - 1).Value = Col(oParam.Name)
                        Catch
                        End Try
                    End If
                Next
            Catch ex As System.Runtime.InteropServices.COMException
                ' The engine's error is retried a few times only, then shown.
                Tries += 1
                If Tries < 3 Then Continue While
                MsgBox(ex.Message)
            End Try
            ' Reached after a full pass, or after the third failure has been shown.
            Exit While
        End While
        Col.Clear()
        Rd.Dispose()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The list is refilled with the installed printers each time the box gets focus. The saved
    ''' value is the box's Text, so a name that is not in the list is kept.
    ''' </summary>
    Private Sub Cb_PrintName_Enter(sender As Object, e As EventArgs) Handles Cb_PrintName.Enter
        Me.Cb_PrintName.Items.Clear()
        For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            Me.Cb_PrintName.Items.Add(strPrinter)
        Next
    End Sub

    ''' <summary>
    ''' When Crystal asks for the parameters itself, the grid is hidden. Its rows are still saved as
    ''' ParamLink.
    ''' </summary>
    Private Sub Ch_QCrystal_CheckedChanged(sender As Object, e As EventArgs) Handles Ch_QCrystal.CheckedChanged
        Me.dg.Visible = Not Me.Ch_QCrystal.Checked
    End Sub

    ''' <summary>
    ''' The flag column acts as a single choice. Checking one row clears the flag on every other
    ''' row, so at most one row is flagged after any edit. EndEdit commits the check, so
    ''' CurrentCell.Value holds the new state.
    ''' </summary>
    Private Sub dg_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dg.CellEndEdit
        If e.ColumnIndex = 2 Then
            Me.dg.EndEdit()
            If CBool(Me.dg.CurrentCell.Value) Then
                For Each Row As DataGridViewRow In Me.dg.Rows
                    If Not Row.Index = Me.dg.CurrentCell.RowIndex Then
                        Row.Cells(2).Value = False
                    End If
                Next
            End If
        End If
        ' Repaints so the button image drawn by dg_RowPostPaint follows the current cell.
        Me.dg.Invalidate()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim Ofd As New OpenFileDialog
        ' The dialog opens in the report folder.
        Ofd.InitialDirectory = GetFilename(Nothing)
        Ofd.Filter = "Crystal Reports|*.rpt"
        If Ofd.ShowDialog = DialogResult.OK Then
            ' The stored name is lowercased, and the folder from GetFilename(Nothing) plus the
            ' separator is removed, so a report in that folder is saved as a relative name. A file
            ' elsewhere keeps its full path.
            Me.TxtFileName.Text = Ofd.FileName.ToLower.Replace(GetFilename(Nothing).ToLower & IO.Path.DirectorySeparatorChar, "")
            ' Choosing a report reloads its parameter list at once.
            Me.LoadReportParam()
        End If
        Ofd.Dispose()
        Ofd = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the report named in TxtFileName, for example after the file has
    ''' changed.
    ''' </summary>
    Private Sub BtnRefresh_Click(sender As Object, e As EventArgs) Handles BtnRefresh.Click
        Me.LoadReportParam()
    End Sub

    Private Sub TxtFileName_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles TxtFileName.LinkClicked
        If Me.TxtFileName.Text = "" Then
            Exit Sub
        End If
        Try
            ' The link opens the file under the "chemin_etat" folder, or a full path as it is. Any
            ' failure to start it is shown as an invalid document.
            Process.Start(GetFilename(Me.TxtFileName.Text))
        Catch ex As Exception
            PolyMessage("Document non valide", "Polymorphe 2.0", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub dg_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dg.CellLeave
        Me.dg.Invalidate()
    End Sub

    Private Sub dg_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dg.CellMouseUp
        ' The hit zone is the last 16 pixels of the value column, where dg_RowPostPaint draws the
        ' button image. With a column width of 200, a click at X 184 or more opens the query
        ' editor.
        If e.ColumnIndex = 1 And e.X >= Me.dg.Columns(1).Width - 16 Then
            Me.dg.EndEdit()
            Me.ClicOnButtonCell()
        End If
    End Sub

    Private Sub dg_KeyUp(sender As Object, e As KeyEventArgs) Handles dg.KeyUp
        Try
            ' Ctrl+Space gives keyboard access to the same editor. The Catch covers a grid with no
            ' current cell.
            If e.Control And e.KeyCode = Keys.Space And Me.dg.CurrentCell.ColumnIndex = 1 Then
                Me.ClicOnButtonCell()
            End If
        Catch : End Try
    End Sub

    Private Sub dg_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles dg.RowPostPaint
        If Me.dg.CurrentRow Is Nothing Then Exit Sub
        If e.RowIndex = Me.dg.CurrentRow.Index Then
            If Me.dg.CurrentCell.ColumnIndex = 1 Then
                ' Draws a 12 by 12 image 16 pixels before the right edge of the value column, on
                ' the current row only. With the row at left 0, headers 40 wide and columns 100
                ' and 200 wide, it lands at x 324, inside the zone tested in dg_CellMouseUp.
                e.Graphics.DrawImage(Me.Img.Images(0), e.RowBounds.Left + Me.dg.RowHeadersWidth + Me.dg.Columns(0).Width + Me.dg.Columns(1).Width - 16, e.RowBounds.Top + 1, 12, 12)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the query editor on the current cell's text; only OK writes the edited text back. Rows
    ''' are resized afterwards so that a multi-line query shows in full.
    ''' </summary>
    Private Sub ClicOnButtonCell()
        Dim Qe As New PolyQueryEditor(Me._Pold, Me.dg.CurrentCell.Value, True)
        If Qe.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.dg.CurrentCell.Value = Qe.SQLString
            Me.dg.AutoResizeRows()
        End If
        Qe.Dispose()
    End Sub

    ''' <summary>
    ''' The printer may also be given as a query text written in the editor, and this text is saved
    ''' as PrinterName like a plain printer name.
    ''' </summary>
    Private Sub Label10_Click(sender As Object, e As EventArgs) Handles Label10.Click
        Dim Qe As New PolyQueryEditor(Me._Pold, Me.Cb_PrintName.Text, True)
        If Qe.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.Cb_PrintName.Text = Qe.SQLString
        End If
        Qe.Dispose()
    End Sub

    ''' <summary>
    ''' Each label click below follows the same pattern: its text box is edited in the query editor,
    ''' and is changed only when the editor returns OK.
    ''' </summary>
    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click
        Dim Qe As New PolyQueryEditor(Me._Pold, Me.TxtTrace.Text, True)
        If Qe.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.TxtTrace.Text = Qe.SQLString
        End If
        Qe.Dispose()
    End Sub

    Private Sub Label5_Click(sender As Object, e As EventArgs) Handles Label5.Click
        Dim Qe As New PolyQueryEditor(Me._Pold, Me.TxtImage.Text, True)
        If Qe.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.TxtImage.Text = Qe.SQLString
        End If
        Qe.Dispose()
    End Sub

    Private Sub Label7_Click(sender As Object, e As EventArgs) Handles Label7.Click
        Dim Qe As New PolyQueryEditor(Me._Pold, Me.TxtDocAssociés.Text, True)
        If Qe.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.TxtDocAssociés.Text = Qe.SQLString
        End If
        Qe.Dispose()
    End Sub

    Private Sub Label13_Click(sender As Object, e As EventArgs) Handles Label13.Click
        Dim Qe As New PolyQueryEditor(Me._Pold, Me.TxtDestinataire.Text, True)
        If Qe.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.TxtDestinataire.Text = Qe.SQLString
        End If
        Qe.Dispose()
    End Sub

    Private Sub Label11_Click(sender As Object, e As EventArgs) Handles Label11.Click
        Dim Qe As New PolyQueryEditor(Me._Pold, Me.TxtCc.Text, True)
        If Qe.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.TxtCc.Text = Qe.SQLString
        End If
        Qe.Dispose()
    End Sub

    Private Sub Label12_Click(sender As Object, e As EventArgs) Handles Label12.Click
        Dim Qe As New PolyQueryEditor(Me._Pold, Me.TxtCCi.Text, True)
        If Qe.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.TxtCCi.Text = Qe.SQLString
        End If
        Qe.Dispose()
    End Sub

    ''' <summary>
    ''' One handler serves all four radio buttons. It hides every panel and then shows only the one
    ''' that matches the checked button. A switch fires it twice, once for the button that is
    ''' cleared and once for the one that is checked, and both calls give the same result.
    ''' </summary>
    Private Sub RBExecution_CheckedChanged(sender As Object, e As EventArgs) Handles RBExecution.CheckedChanged, RBImpression.CheckedChanged, RBMail.CheckedChanged, RBExportPDF.CheckedChanged
        Me.Pnl_Imp.Visible = False
        Me.Pnl_Mail.Visible = False
        Me.PnlPrevisu.Visible = False
        Me.Txt_ExportPDFFile.Visible = False
        Me.Pnl_Imp.Visible = Me.RBImpression.Checked
        Me.Pnl_Mail.Visible = Me.RBMail.Checked
        Me.PnlPrevisu.Visible = Me.RBExecution.Checked
        Me.Txt_ExportPDFFile.Visible = Me.RBExportPDF.Checked
    End Sub

    Private Sub Label6_Click(sender As Object, e As EventArgs) Handles Label6.Click
        Dim Qe As New PolyQueryEditor(Me._Pold, Me.TxtPDFName.Text, True)
        If Qe.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.TxtPDFName.Text = Qe.SQLString
        End If
        Qe.Dispose()
    End Sub

    Private Sub Label8_Click(sender As Object, e As EventArgs) Handles Label8.Click
        Dim Qe As New PolyQueryEditor(Me._Pold, Me.TxtSubjectMail.Text, True)
        If Qe.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.TxtSubjectMail.Text = Qe.SQLString
        End If
        Qe.Dispose()
    End Sub

    Private Sub Label9_Click(sender As Object, e As EventArgs) Handles Label9.Click
        Dim Qe As New PolyQueryEditor(Me._Pold, Me.TxtBodyMail.Text, True)
        If Qe.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.TxtBodyMail.Text = Qe.SQLString
        End If
        Qe.Dispose()
    End Sub

    Private Sub Lbl_TitleTab_Click(sender As Object, e As EventArgs) Handles Lbl_TitleTab.Click
        Dim Qe As New PolyQueryEditor(Me._Pold, Me.Txt_TitleTab.Text, True)
        If Qe.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.Txt_TitleTab.Text = Qe.SQLString
        End If
        Qe.Dispose()
    End Sub

    ''' <summary>
    ''' The tab title can be edited only when printing in a new tab; its text is still saved when it
    ''' is disabled.
    ''' </summary>
    Private Sub Ch_NewTab_CheckedChanged(sender As Object, e As EventArgs) Handles Ch_NewTab.CheckedChanged
        Me.Txt_TitleTab.Enabled = Me.Ch_NewTab.Checked
        Me.Lbl_TitleTab.Enabled = Me.Ch_NewTab.Checked
    End Sub

End Class
