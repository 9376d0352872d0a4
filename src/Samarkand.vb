Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Deployment.Application
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms

Imports Polymorphe3

''' <summary>
''' Main window of the application: it publishes its status controls and itself through
''' GlobalFunctions, owns the main Polymorphes control P, sends grid events to built-in table rules
''' and to an optional customization assembly, and saves and restores its own size and position.
''' </summary>
Public Class Samarkand

    ''' <summary>
    ''' The order matters: the culture is set before any data is read, the database object Pold is
    ''' created before anything uses it, and the background tasks and timers start only after the
    ''' status controls are published.
    ''' </summary>
    Private Sub Samarkand_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The current culture is copied and only its decimal separator is changed, so "3.5" parses
        ' as 3.5 even under a culture whose default separator is a comma.
        GlobalFunctions.ApplicationCultureInfo = New Globalization.CultureInfo(My.Application.Culture.Name)
        '## Ok, cela gère bien les , et . !!!
        GlobalFunctions.ApplicationCultureInfo.NumberFormat.NumberDecimalSeparator = "."
        System.Windows.Forms.Application.CurrentCulture = GlobalFunctions.ApplicationCultureInfo

        Text = "Séquoia PX - Version " & Application.ProductVersion
        ' Other code reports progress, alerts and information through these shared references, so
        ' they must be set before any background task writes to them.
        GlobalFunctions.StInfos = SSt_Infos
        GlobalFunctions.StOperations = Sst_Operation
        GlobalFunctions.StAlert = SST_Alert
        GlobalFunctions.StProgress = Sst_Progress
        ' The Task.Run blocks below write to status labels and call dialogs from pool threads;
        ' turning this check off stops WinForms from throwing on those cross-thread control
        ' accesses.
        CheckForIllegalCrossThreadCalls = False
        GlobalFunctions.SequoiaForm = Me

        ' The AutoStart procedure is started in the background and never awaited, so Load goes on
        ' while it runs.
        GlobalFunctions.Pold = New PolyData.PolyData(Nothing)
        Task.Run(Sub()
                     GlobalFunctions.Pold.ExecuteQuery("EXEC AutoStart")
                 End Sub)

        ' Synchronisation runs only on the listed machines, and only when the server is local, a
        ' link server name is returned and SYS_PARAMETRE holds exactly one row.
        If {"DEVPC1", "DEVPC2"}.Contains(My.Computer.Name.ToUpper) Then
            'Toute Synchronisation Doit se Faire Localement
            If Disconnect.ServerIsLocal(GlobalFunctions.Pold.Server) Then
                'Cherche si Synchro Distant
                If Disconnect.GetLinkServer() <> "" Then
                    If GlobalFunctions.Pold.GetDataScalar("SELECT COUNT(*) FROM SYS_PARAMETRE") = 1 Then Disconnect.Synchro()
                End If
            End If
        End If

        ' P is the form's own Polymorphes control, whose events are handled below; registering it
        ' in LPols lets shared code reach it beside any extra desktops made by NewDeskTop.
        GlobalFunctions.Pols = P
        GlobalPolymorphe.LPols.Add(GlobalFunctions.Pols)
        ' The parameter text is read with "false" as its default when it is missing.
        GlobalFunctions.LoiAntiFraudeDesactive = GlobalFunctions.Pold.GetParameter("Anti-Fraude TVA-Gestion des règlements désactivée", "false")

        ' The Temp folder is shared by the report runtime download and by both XML data transfer
        ' routines.
        If Not IO.Directory.Exists(Application.StartupPath & "\Temp") Then IO.Directory.CreateDirectory(Application.StartupPath & "\Temp")

        ' GetPerso runs in the background, so TPerso stays Nothing until it has finished and
        ' ExecutePersoDLL calls made before then return without doing anything.
        Task.Run(Sub()
                     GetPerso()
                 End Sub)

        Task.Run(Sub()
                     SetupCrystal()
                 End Sub)

        P.Init()

        ' The saved value is "X,Y,Width,Height,Flag", as written by Samarkand_Closed; a first
        ' field of "Maximize" means a full-screen layout instead.
        Dim Dim_Actuel As String = GlobalFunctions.GetConfigElement("SamarkandDim")

        If Dim_Actuel <> "" Then
            Dim tbDim = Dim_Actuel.Split(",")
            Dim isMaximized As Boolean = False
            ' A fifth field of "M" restores a maximized window; for example "0,0,1920,1040,M"
            ' gives isMaximized True, while "100,50,1200,800," gives False.
            If tbDim.Length = 5 Then isMaximized = tbDim(4) = "M"
            If tbDim(0) = "Maximize" Then
                GlobalFunctions.FormSetBounds(Me, 0, 0, 100, 100, True)
            Else
                ' When the saved top-left corner fails the screen check, for example after a
                ' monitor is removed, only the position is reset to 0,0 and the saved size is
                ' kept.
                If Not GlobalFunctions.TopLeftIsInAllScreens(tbDim(0), tbDim(1)) Then
                    tbDim(0) = "0"
                    tbDim(1) = "0"
                End If
                GlobalFunctions.FormSetBounds(Me, tbDim(0), tbDim(1), tbDim(2), tbDim(3), isMaximized)
                If Not isMaximized Then WindowState = FormWindowState.Normal
            End If
        End If

        ' The database name is shown without its "SQPX_" prefix, so "SQPX_DEMO" appears as "DEMO".
        Text = "Séquoia PX " & GlobalFunctions.Pold.DataBase.Replace("SQPX_", "") & ", serveur : " & GlobalFunctions.Pold.Server & ", utilisateur : " & GlobalFunctions.Pold.User & " - Version " & Application.ProductVersion

        ' The update check runs off the UI thread, and any exception, such as the one
        ' CurrentDeployment throws when the program was not network-deployed, is dropped;
        ' UpdateSequoia is marshalled back with Invoke because it shows dialogs.
        Task.Run(Sub()
                     Try
                         If ApplicationDeployment.CurrentDeployment.CheckForUpdate Then
                             PolyStatusInfos("Une mise a jour de Séquoia est en cours d'installation....", Color.Blue)
                             Invoke(New MethodInvoker(AddressOf UpdateSequoia))
                         End If
                     Catch ex As Exception
                     End Try
                 End Sub)

        ' The value is compared in lower case, so "True" and "true" both enable the exchange-file
        ' poll, which then runs every two seconds.
        If Pold.GetParameter("Infocob:Liaison Infocob Sequoia Active", "False").ToString.ToLower = "true" Then
            Tps_Infocob = New Timer With {.Interval = 2000}
            Tps_Infocob.Start()
        End If


        Pols.Visible = True
        Task.Run(Sub()
                     DownloadXmlDataForSequoia()
                 End Sub)

        ViewNews()
        ' Calling the tick handler directly runs the user action check at once instead of waiting
        ' for the first ten-second interval.
        Tps_Tick(Nothing, Nothing)
        Tps = New Timer With {.Interval = 10000}
        Tps.Start()
        Pols.PMnu.AutoStartAction(Pols.PMnu._Xml)

    End Sub
    ''' <summary>
    ''' The report runtime is offered only when a report folder parameter names an existing folder
    ''' and the runtime's registry key is absent; any failure, including a registry access error, is
    ''' ignored.
    ''' </summary>
    Private Sub SetupCrystal()
        Try
            Dim Rep_Etat As String = GlobalFunctions.Pold.GetParameter("Répertoire Etats")
            If Rep_Etat <> "" Then
                If IO.Directory.Exists(Rep_Etat) Then
                    Dim KeyCR = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\SAP BusinessObjects\Crystal Reports for .NET Framework 4.0\Crystal Reports")
                    If KeyCR Is Nothing Then
                        LoadCrystal()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The installer matching the OS bitness is downloaded to Temp\CRSetup.msi, and the user is
    ''' then asked whether to launch it.
    ''' </summary>
    Public Sub LoadCrystal()
        Dim UrlCrystal = "ftp://ftp.files.example/CRRuntime/"
        Dim CrystalFolder As String = Application.StartupPath & "\Temp"
        If Environment.Is64BitOperatingSystem Then
            UrlCrystal &= "CRRuntime_64bit_13_0_3.msi"
        Else
            UrlCrystal &= "CRRuntime_32bit_13_0_3.msi"
        End If
        If Not Directory.Exists(CrystalFolder) Then Directory.CreateDirectory(CrystalFolder)
        CrystalFolder &= "\CRSetup.msi"
        ' An installer already present from an earlier run is reused and not downloaded again.
        If Not File.Exists(CrystalFolder) Then
            My.Computer.Network.DownloadFile(UrlCrystal, CrystalFolder, "FTP_USER", "FTP_PASSWORD")
        End If
        ' Only a Yes answer hands the installer path to FollowHyperLink; otherwise the file stays
        ' in Temp for next time.
        If GlobalFunctions.PolyMessage("L'installation sera complète lorsque le composant CrystalReport sera installé, " & vbNewLine & " il est nécessaire au bon fonctionnement de Séquoia." & vbNewLine & "Souhaitez-vous l'installer maintenant (vous pouvez continuer à travailler pendant ce temps)", "Séquoia PX", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
            GlobalFunctions.FollowHyperLink(CrystalFolder)
        End If

    End Sub

    ''' <summary>
    ''' Exposes the protected key dispatch below, so other controls can send keys through the same
    ''' routing as the main window.
    ''' </summary>
    Public Function RedirCmd(ByRef msg As Message, keyData As Keys) As Boolean
        Return ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Returning True marks a key as handled; returning False lets it go on to the focused control
    ''' as an ordinary key message.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        Try
            ' WinForms reports a lone Ctrl, Alt or Shift press as the key code combined with its
            ' own modifier flag, so these lines swallow bare modifier presses before they reach
            ' the screens.
            If keyData = (Keys.ControlKey Or Keys.Control) Then Return True
            If keyData = (Keys.Menu Or Keys.Alt) Then Return True
            If keyData = (Keys.ShiftKey Or Keys.Shift) Then Return True
            If keyData = (Keys.Menu Or Keys.Control Or Keys.Alt) Or
            keyData = (Keys.ControlKey Or Keys.Control Or Keys.Alt) Then Return True

            ' Until P has been assigned in Load, no key is handled here.
            If Pols Is Nothing Then Return False

            ' Escape is used only when a submenu was open and HideSubMenu closed it; otherwise it
            ' goes on to the screen like any other key.
            If keyData = Keys.Escape Then
                If Pols.HideSubMenu(0) Then Return True
            End If
            ' An empty first panel, or a first control other than a report designer, sends the key
            ' to the Polymorphes control itself.
            If Pols.Spc_Double.Panel1.Controls.Count = 0 Then Return Pols.CmdKey(msg, keyData)

            Dim c As Object = Pols.Spc_Double.Panel1.Controls.Item(0)
            If c Is Nothing Then Return Pols.CmdKey(msg, keyData)
            ' The exact type is compared, so a subclass of PolyReportDesign falls through to
            ' Pols.CmdKey; the call is late-bound through Object.
            If c.GetType Is GetType(PolyReportDesign) Then
                Return c.cmdkey(msg, keyData)
            End If

            Return Pols.CmdKey(msg, keyData)
        Catch
        End Try
        ' Any exception during dispatch ends here, leaving the key unhandled.
        Return False
    End Function

    ''' <summary>
    ''' On the listed machines Ctrl+Alt+Shift+Q exports the reference data; otherwise key-ups go
    ''' only to a PolyPrint2 that was the last object loaded.
    ''' </summary>
    Private Sub Samarkand_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If {"DEVPC1", "DEVSERVER"}.Contains(My.Computer.Name.ToUpper) Then
            If e.KeyCode = Keys.Q And My.Computer.Keyboard.CtrlKeyDown And My.Computer.Keyboard.AltKeyDown And My.Computer.Keyboard.ShiftKeyDown Then
                UploadXmlDataForSequoia()
                Return
            End If
        End If

        If Pols Is Nothing Then Return
        If Pols.LastLoadObject Is Nothing Then Return
        If Pols.LastLoadObject.GetType Is GetType(PolyPrint2) Then DirectCast(Pols.LastLoadObject, PolyPrint2).PolyPrint_KeyDown(e)
    End Sub

    ''' <summary>
    ''' Bounds are saved before anything is closed, then open edit screens get their closing
    ''' handlers, and the AutoExit procedure runs last.
    ''' </summary>
    Private Sub Samarkand_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' A minimized window is also flagged "M", so it comes back maximized on the next start.
        Dim IsMaximized As String = If(WindowState = FormWindowState.Maximized Or WindowState = FormWindowState.Minimized, "M", "")
        ' A maximized window usually reports its desktop bounds 8 pixels outside the screen, so
        ' for example X = -8 is saved as 0, which keeps the corner on a screen for the check in
        ' Load.
        SetConfigElement("SamarkandDim", (DesktopBounds.X + If(IsMaximized = "M", 8, 0)).ToString & "," & (DesktopBounds.Y + If(IsMaximized = "M", 8, 0)).ToString & "," & DesktopBounds.Width.ToString & "," & DesktopBounds.Height.ToString & "," & IsMaximized)
        GlobalFunctions.SaveConfig()
        GlobalPolymorphe.ClearTemp()
        ' Only the first control in the left panel is looked at; its Create member is late-bound
        ' and decides whether its own close routine runs.
        If Pols.Spc_Double.Panel1.Controls.Count > 0 Then
            Dim c As Object = Pols.Spc_Double.Panel1.Controls(0)
            If c.GetType Is GetType(Polymorphe) Then
                If c.Create Then Pols.Btn_Close_Click(Nothing, Nothing)
            ElseIf c.GetType Is GetType(PolyReportDesign) Then
                If c.prb.Create Then
                    c.CloseApplication = True
                    c.TSClosedAll_Click(Nothing, Nothing)
                End If
            End If
        End If
        ' The SpeakerCorner and SqServices windows are closed only when they were opened.
        If GlobalFunctions.SpeakerCorner IsNot Nothing Then GlobalFunctions.SpeakerCorner.Close()
        If GlobalFunctions.SqServices IsNot Nothing Then GlobalFunctions.SqServices.Close()
        ' The second argument passed with AutoExit differs from the AutoStart call in Load.
        GlobalFunctions.Pold.ExecuteQuery("EXEC AutoExit", False)
    End Sub

    ''' <summary>
    ''' The news panel opens once each time News.rtf changes; the last timestamp that was seen is
    ''' stored through Pold.SetConfig.
    ''' </summary>
    Private Sub ViewNews()
        Dim FileNews = My.Application.Info.DirectoryPath & "\News.rtf"
        If File.Exists(FileNews) Then
            ' The timestamp is cut to the minute, so two writes within the same minute count as
            ' one version.
            Dim NewsModifiedLast = File.GetLastWriteTime(FileNews).ToString("dd/MM/yy HH:mm")
            Dim NewsModifiedActual = GlobalFunctions.Pold.GetConfig("News")
            ' A missing stored value never equals a formatted date, so the first run always shows
            ' the news.
            If NewsModifiedLast <> NewsModifiedActual Then
                GlobalFunctions.Pold.SetConfig("News", NewsModifiedLast)
                If GlobalPolymorphe.PHelp Is Nothing Then GlobalPolymorphe.PHelp = New PolyHelp
                GlobalPolymorphe.PHelp.LoadDataNews()
                GlobalPolymorphe.PHelp.Sp.Panel1Collapsed = True
                GlobalFunctions.Pols.AddInSPPanel(GlobalPolymorphe.PHelp, False, "News", GlobalFunctions.DefaultBackColorAction)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs on the UI thread via Invoke from Load and checks again before updating, so the "no
    ''' update" message appears only when this second check finds nothing.
    ''' </summary>
    Private Sub UpdateSequoia()
        Dim msg As String
        Dim CurrentApplicationDeployment = ApplicationDeployment.CurrentDeployment()
        ' A failed Update shows the error and returns before any restart prompt.
        If CurrentApplicationDeployment.CheckForUpdate() Then
            Try
                CurrentApplicationDeployment.Update()
            Catch ex As Exception
                PolyMessage("Erreur de Mise à Jour." & vbNewLine & ex.Message & vbNewLine & "Pensez à désactiver temporairement votre Antivirus, et réessayez.", "Séquoia PX", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Return
            End Try
            msg = "OK"
        Else
            msg = "Il n'y a pas de mise à jour disponible"
        End If
        If msg = "OK" Then
            If PolyMessage("La mise à jour a été installée. Elle sera effective au prochain redémarrage de Séquoia." & vbNewLine & "Souhaitez-vous redémarrer Séquoia maintenant ?", "MAJ Sequoia", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                ' The configuration is saved before Application.Restart so the settings in memory
                ' are written before the process ends.
                GlobalFunctions.SaveConfig()
                Application.Restart()
            End If
        Else
            PolyMessage(msg, "Séquoia PX", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If


    End Sub

    ''' <summary>
    ''' Called every ten seconds by Tps, and once directly at the end of Load.
    ''' </summary>
    Private Sub Tps_Tick(sender As Object, e As EventArgs) Handles Tps.Tick
        GlobalFunctions.Pols.TestActionForUser()
    End Sub

    ''' <summary>
    ''' The strip is repainted at once, because the label text is often set from background threads
    ''' while the UI thread is busy.
    ''' </summary>
    Private Sub SSt_Infos_TextChanged(sender As Object, e As EventArgs) Handles SSt_Infos.TextChanged
        SSt.Refresh()
    End Sub

    ''' <summary>
    ''' For a tree-style NOMENCLATURE child screen, Arbo_Chargement is run for the parent's key
    ''' before the grid loads, so the grid shows the rebuilt tree; the parameter P hides the form's
    ''' field P here.
    ''' </summary>
    Private Sub P_PolymorpheBeforeLoadData(P As Polymorphe3.Polymorphe) Handles P.PolymorpheBeforeLoadData
        If P Is Nothing Then Exit Sub
        If P.CurrentDt Is Nothing Then Exit Sub
        If Isnull(P.TableMain, "") = "" Then Exit Sub
        If P.TableMain.ToUpper = "NOMENCLATURE" And P.CurrentDt.Columns.Contains("__ArboView") And P.ParentPolymorphe IsNot Nothing Then
            If P.ParentPolymorphe.CurrentDr Is Nothing Then Return
            ' The parent column is the part of Link before "¶"; with Link "ARTICLE¶X" the parent
            ' row's ARTICLE value is used.
            Dim _Article As String = P.ParentPolymorphe.CurrentDr.Item(P.Link.Split("¶")(0))
            GlobalFunctions.Pold.ExecuteQuery("EXEC Arbo_Chargement '" & _Article.Replace("'", "''") & "'")
            Return
        End If
    End Sub

    ''' <summary>
    ''' Runs before a grid cell value is stored, and may change NewValue or set DontSaveNewValue to
    ''' stop the grid saving it.
    ''' </summary>
    Private Sub P_PolymorpheBeforeValueValidate(P As PolyGrid, ByRef NewValue As Object) Handles P.PolymorpheBeforeValueValidate
        If P.Pol Is Nothing Then Exit Sub
        ' The hook name is upper-case TABLE_FIELD, for example "TIERS_DESIGNATION"; the custom
        ' code can still change NewValue or set the skip flag.
        ExecutePersoDLL(P.CurrentDt.TableName.ToUpper & "_" & P.CurrentCell.FieldNameWithoutAccodance.ToUpper, NewValue, "BeforeFieldValidating", P.CurrentDr)
        ' When the custom hook has taken over the save, none of the built-in rules below run.
        If P.Pol.DontSaveNewValue Then Return

        ' A component typed into a tree-style nomenclature is saved directly here instead of
        ' through the grid.
        If P.CurrentDt.TableName.ToUpper = "NOMENCLATURE" Then
            If P.CurrentCell.FieldNameWithoutAccodance.ToUpper = "COMPOSANT" Then
                If P.CurrentDr.Table.Columns.Contains("__ArboView") Then
                    P.CurrentDr.Item("COMPOSANT") = NewValue
                    If Isnull(P.CurrentDr.Item("ARTICLE"), "") = "" Then P.CurrentDr.Item("ARTICLE") = P.Pol.ParentPolymorphe.CurrentDr.Item(P.Pol.Link.Split("¶")(0))
                    If P.CurrentDr.RowState = DataRowState.Detached Then P.CurrentDt.Rows.Add(P.CurrentDr)
                    ' A new line goes after the parent's last one: with existing SOUS_ORDRE values
                    ' 1 to 4 it gets 5, and with no lines the NULL maximum counts as 0, so it gets
                    ' 1.
                    If IsDBNull(P.CurrentDr.Item("SOUS_ORDRE")) Then P.CurrentDr.Item("SOUS_ORDRE") = Isnull(GlobalFunctions.Pold.GetDataScalar("SELECT MAX(SOUS_ORDRE) FROM NOMENCLATURE WHERE ARTICLE = '" & P.CurrentDr.Item("ARTICLE").ToString.Replace("'", "''") & "'"), 0) + 1
                    GlobalFunctions.Pold.SaveDatarow(P.CurrentDr)
                    P.ValidateDrUnder()
                    GlobalFunctions.Pold.ExecuteQuery("EXEC Arbo_Chargement '" & P.CurrentDr.Item("ARTICLE").ToString.Replace("'", "''") & "'")
                    Dim c = P.CurrentCell
                    P.Pol.RefreshDatas()
                    P.CurrentCell = c
                    ' The row was saved above, so the grid is told not to save the value a second
                    ' time; the current cell is kept across the refresh.
                    P.Pol.DontSaveNewValue = True
                End If
            End If
        End If

        ' The field name is compared as written here, without the upper-casing used for the table
        ' name.
        If P.CurrentDt.TableName.ToUpper = "TIERS" Then
            If P.CurrentCell.FieldNameWithoutAccodance = "UTILISATEUR_SEQUOIA" Then
                ' Only the dbo login may change this flag; for anyone else NewValue is reset to
                ' the stored value, which cancels the edit.
                If GlobalFunctions.Pold.User.ToLower <> "dbo" Then
                    GlobalFunctions.PolyMessage("Pour cocher ou décocher cette case, vous devez passer en mode Administrateur", "Séquoia PX", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    NewValue = P.CurrentDr.Item("UTILISATEUR_SEQUOIA")
                    Exit Sub
                End If
                ' Checking the box stores whatever SQ_CreateUser returns, so the flag stays
                ' unchecked if that call returns False.
                If CBool(NewValue) Then
                    Dim stand As New StandardFunctions
                    NewValue = stand.SQ_CreateUser
                Else
                    If PolyMessage("Etes-vous certain de vouloir décocher Utilisateur Séquoia", "Séquoia PX", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

                        ' SQL Server refuses DROP USER while the user owns a schema, so the user's
                        ' own schema is handed to dbo first; the name is bracket-escaped.
                        Dim Schema_Coworker As String = GlobalFunctions.Pold.GetDataScalar("SELECT name FROM  sys.schemas WHERE principal_id = USER_ID('" & P.CurrentDr.Item("DESIGNATION").Replace("'", "''") & "')")
                        If Schema_Coworker <> "" Then GlobalFunctions.Pold.ExecuteQuery("ALTER AUTHORIZATION ON SCHEMA::[" & Schema_Coworker.Replace("]", "]]") & "] TO [dbo]")
                        GlobalFunctions.Pold.ExecuteQuery("DROP USER [" & P.CurrentDr.Item("DESIGNATION").ToString.Replace("]", "]]") & "]", True)
                        ' Authorizations are applied again for every other personnel row still
                        ' flagged as a user.
                        Dim dl = GlobalFunctions.Pold.GetDataQuery("SELECT DESIGNATION FROM TIERS WHERE TYPE = 'Personnel' AND UTILISATEUR_SEQUOIA = 1 AND DESIGNATION <> '" & P.CurrentDr.Item("DESIGNATION").Replace("'", "''") & "'")
                        For Each dr As DataRow In dl.Rows
                            GlobalFunctions.Pold.AuthorizationForUser(dr.Item(0))
                        Next
                    Else
                        ' When the user declines, the flag is put back to checked.
                        NewValue = True
                    End If
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs after validation and only forwards the value to the custom "FieldValidating" hook under
    ''' the same TABLE_FIELD name.
    ''' </summary>
    Private Sub P_PolymorpheValueValidate(P As PolyGrid, NewValue As Object) Handles P.PolymorpheValueValidate
        If P.Pol Is Nothing Then Exit Sub
        ExecutePersoDLL(P.CurrentDt.TableName.ToUpper & "_" & P.CurrentCell.FieldNameWithoutAccodance.ToUpper, NewValue, "FieldValidating", P.CurrentDr)
    End Sub

    Private Sub P_PolymorpheBeforeDeletedDataRow(P As Polymorphe3.PolyGrid) Handles P.PolymorpheBeforeDeletedDataRow
        If P.Pol Is Nothing Then
            Exit Sub
        End If
        If P.Pol.TableMain = "NOMENCLATURE" Then
        End If
    End Sub


    ''' <summary>
    ''' After a BESOIN row is deleted, the screen reloads with its current filter so the grid
    ''' matches what is stored.
    ''' </summary>
    Private Sub P_PolymorpheDeleteDatarow(P As PolyGrid, Dr As DataRow) Handles P.PolymorpheDeleteDatarow
        If P.Pol Is Nothing Then
            Exit Sub
        End If
        If P.CurrentDt.TableName = "BESOIN" Then P.Pol.LoadData(P.Pol.Where)

    End Sub

    ''' <summary>
    ''' Moves are applied on the server, the grid is reloaded and, where the moved row can be found
    ''' again, it is reselected; DontRefreshCurrentcell then stops the grid from moving the
    ''' selection itself.
    ''' </summary>
    Private Sub P_DragDropRow(P As PolyGrid, MoveDatarows As List(Of DataRow), TargetDatarow As DataRow, TargetDestination As Short, ByRef DontRefreshCurrentcell As Boolean) Handles P.DragDropRow

        ' Window repainting is frozen during the moves and reloads and released at the end of the
        ' method.
        LockWindowUpdate(Me.Handle)

        Select Case P.Pol.TableMain
            Case "NOMENCLATURE"

                ' The server-side procedure is used when it exists in sysobjects; otherwise the
                ' moves are done here on the client.
                If Isnull(GlobalFunctions.Pold.GetDataScalar("SELECT NAME FROM dbo.sysobjects WHERE NAME = 'DragDrop_Nomenclature'"), "").ToString.ToLower = "dragdrop_nomenclature" Then

                    Dim idDest As Guid
                    ' Destinations 1 and 2 send the rows first to last, and 3 and 4 last to first;
                    ' three rows give indexes 0,1,2 against 2,1,0.
                    Dim id = If(TargetDestination <= 2, 0, MoveDatarows.Count - 1)
                    Dim idn = If(TargetDestination <= 2, MoveDatarows.Count - 1, 0)
                    Dim cp = If(TargetDestination <= 2, 1, -1)
                    For M = id To idn Step cp
                        GlobalFunctions.Pold.ExecuteQuery("EXEC DragDrop_Nomenclature '" & MoveDatarows(M).Item("NOMENCLATURE").ToString & "','" & TargetDatarow.Item("NOMENCLATURE").ToString & "'," & TargetDestination.ToString)
                        ' idDest ends as the last row sent: the last moved row for destinations 1
                        ' and 2, and the first one for 3 and 4.
                        idDest = MoveDatarows(M).Item("NOMENCLATURE")
                    Next

                    GlobalFunctions.Pold.ExecuteQuery("EXEC Arbo_Chargement '" & ReplaceAccodance(P.Pol, P.CurrentDr, P.Pol.ParentPolymorphe.CurrentDr.Item(P.Pol.Link.Split("¶")(0))).Replace("'", "''") & "'")

                    ' After the reload, the row with that key is looked for; when it is not found,
                    ' newIndex stays 0 and the first row is selected.
                    P.Pol.RefreshDatas()
                    Dim newIndex As Integer
                    For i As Integer = 0 To P.CurrentDt.Rows.Count - 1
                        If P.CurrentDt.Rows.Item(i).Item("NOMENCLATURE").ToString = idDest.ToString Then newIndex = i : Exit For
                    Next
                    P.SelectedZones.Clear()
                    P.CurrentCell = GlobalPolymorphe.GetCellByRowColum(P, newIndex, P.CurrentCell.Column)
                    GlobalPolymorphe.BuildSelectedZoneByCurrentCell(P)
                    DontRefreshCurrentcell = True

                Else
                    ObsoleteDragDropNomenclature(P, MoveDatarows, TargetDatarow, TargetDestination)
                End If

            ' Same pattern keyed on ID, with a client-side fallback when DragDrop_LG_GLOBALE is
            ' missing; the selection is not restored here.
            Case "LG_GLOBALE"

                If Isnull(GlobalFunctions.Pold.GetDataScalar("SELECT NAME FROM dbo.sysobjects WHERE NAME = 'DragDrop_LG_GLOBALE'"), "").ToString.ToLower = "dragdrop_lg_globale" Then

                    Dim id = If(TargetDestination <= 2, 0, MoveDatarows.Count - 1)
                    Dim idn = If(TargetDestination <= 2, MoveDatarows.Count - 1, 0)
                    Dim cp = If(TargetDestination <= 2, 1, -1)
                    For M = id To idn Step cp
                        GlobalFunctions.Pold.ExecuteQuery("EXEC DragDrop_LG_GLOBALE '" & MoveDatarows(M).Item("ID").ToString & "','" & TargetDatarow.Item("ID").ToString & "'," & TargetDestination.ToString)
                    Next
                    P.Pol.RefreshDatas()
                Else
                    ObsoleteDragDropLG_GLOBALE(P, MoveDatarows, TargetDatarow, TargetDestination)
                End If

            ' BESOIN always uses its procedure with no fallback, and the parent screen is
            ' refreshed first so any totals shown there follow the move.
            Case "BESOIN"

                Dim id = If(TargetDestination <= 2, 0, MoveDatarows.Count - 1)
                Dim idn = If(TargetDestination <= 2, MoveDatarows.Count - 1, 0)
                Dim cp = If(TargetDestination <= 2, 1, -1)
                Dim idDest As Guid
                For M = id To idn Step cp
                    GlobalFunctions.Pold.ExecuteQuery("EXEC DragDrop_Besoin '" & MoveDatarows(M).Item("ID").ToString & "','" & TargetDatarow.Item("ID").ToString & "'," & TargetDestination.ToString)
                    idDest = MoveDatarows(M).Item("ID")
                Next
                If P.Pol.ParentPolymorphe IsNot Nothing Then P.Pol.ParentPolymorphe.RefreshCurrentData(P.Pol)
                P.Pol.RefreshDatas()
                Dim newIndex As Integer
                For i As Integer = 0 To P.CurrentDt.Rows.Count - 1
                    If P.CurrentDt.Rows.Item(i).Item("ID").ToString = idDest.ToString Then newIndex = i : Exit For
                Next
                P.SelectedZones.Clear()
                P.CurrentCell = GlobalPolymorphe.GetCellByRowColum(P, newIndex, P.CurrentCell.Column)
                GlobalPolymorphe.BuildSelectedZoneByCurrentCell(P)
                DontRefreshCurrentcell = True
            ' Any other table uses a procedure named DragDrop_ followed by the table name, and its
            ' first primary key column.
            Case Else

                Try

                    If GlobalFunctions.Pold.GetDataScalar("SELECT NAME FROM dbo.sysobjects WHERE NAME = 'DragDrop_" & P.Pol.TableMain & "'").ToString.ToLower = "dragdrop_" & P.Pol.TableMain.ToLower Then
                        ' A missing procedure, a table without a primary key or a failing call all
                        ' land in the empty Catch, and nothing is moved.
                        Dim PK = P.Pol.CurrentDt.PrimaryKey(0).ColumnName
                        Dim id = If(TargetDestination <= 2, 0, MoveDatarows.Count - 1)
                        Dim idn = If(TargetDestination <= 2, MoveDatarows.Count - 1, 0)
                        Dim cp = If(TargetDestination <= 2, 1, -1)
                        For M = id To idn Step cp
                            GlobalFunctions.Pold.ExecuteQuery("EXEC DragDrop_" & P.Pol.TableMain & "'" & MoveDatarows(M).Item(PK).ToString & "','" & TargetDatarow.Item(PK).ToString & "'," & TargetDestination.ToString)
                        Next
                        P.Pol.RefreshDatas()
                    End If
                Catch
                End Try

        End Select

        ' Passing a zero handle ends the repaint freeze started above.
        LockWindowUpdate(IntPtr.Zero)
    End Sub

    ''' <summary>
    ''' Client-side move for nomenclature trees: it finds the parent article and the order number to
    ''' insert after, shifts that parent's later lines up by the number of moved rows, then numbers
    ''' the moved rows one after another.
    ''' </summary>
    Private Sub ObsoleteDragDropNomenclature(P As PolyGrid, MoveDatarows As List(Of DataRow), TargetDatarow As DataRow, TargetDestination As Short)
        Dim Article As String = ""
        Dim OSousOrdre As Integer
        ' Destination 1 puts the rows above the target, 2 makes them the target's first children,
        ' 3 puts them after the target and 4 moves them under the target's own parent; any other
        ' value leaves Article empty and the order at 0.
        Select Case TargetDestination
            Case 1 '*** Dessus
                Article = TargetDatarow.Item("ARTICLE")
                OSousOrdre = TargetDatarow.Item("SOUS_ORDRE") - 1
            Case 2 '*** Dessous
                Article = TargetDatarow.Item("COMPOSANT")
                OSousOrdre = -1
            Case 3
                Article = TargetDatarow.Item("ARTICLE")
                OSousOrdre = TargetDatarow.Item("SOUS_ORDRE")
            ' Both scalar queries read the first row where the target's article appears as a
            ' component, lowest SOUS_ORDRE first.
            Case 4
                Article = GlobalFunctions.Pold.GetDataScalar("SELECT ARTICLE FROM NOMENCLATURE WHERE COMPOSANT = '" & TargetDatarow.Item("ARTICLE").ToString.Replace("'", "''") & "' ORDER BY SOUS_ORDRE")
                OSousOrdre = GlobalFunctions.Pold.GetDataScalar("SELECT SOUS_ORDRE FROM NOMENCLATURE WHERE COMPOSANT = '" & TargetDatarow.Item("ARTICLE").ToString.Replace("'", "''") & "' ORDER BY SOUS_ORDRE")
        End Select
        ' The starting order number is captured before the loop and later used as the grid row
        ' index for the current cell.
        Dim newSO As Short = OSousOrdre

        GlobalFunctions.Pold.ExecuteQuery("UPDATE NOMENCLATURE SET SOUS_ORDRE += " & MoveDatarows.Count.ToString & " WHERE ARTICLE = '" & Article.Replace("'", "''") & "' AND SOUS_ORDRE > " & OSousOrdre.ToString)
        For Each dr In MoveDatarows
            OSousOrdre += 1
            dr.Item("ARTICLE") = Article
            dr.Item("SOUS_ORDRE") = OSousOrdre
            GlobalFunctions.Pold.SaveDatarow(dr)
        Next

        ' The tree is rebuilt for the article read from the current row through the
        ' "{ARTICLE.ARTICLE}" template before the grid refresh.
        Article = ReplaceAccodance(P.Pol, P.CurrentDr, "{ARTICLE.ARTICLE}")
        GlobalFunctions.Pold.ExecuteQuery("EXEC Arbo_Chargement '" & Article.Replace("'", "''") & "'")


        P.CurrentCell = GlobalPolymorphe.GetCellByRowColum(P, newSO, P.CurrentCell.Column)
        P.Pol.RefreshDatas()
        P.Pol.DontSaveNewValue = True
    End Sub

    ''' <summary>
    ''' Client-side move for LG_GLOBALE: it shifts the later lines of the same ID_ET, then renumbers
    ''' the moved rows one after another.
    ''' </summary>
    Private Sub ObsoleteDragDropLG_GLOBALE(P As PolyGrid, MoveDatarows As List(Of DataRow), TargetDatarow As DataRow, TargetDestination As Short)
        Dim OLigne As Integer
        ' Destination 1 inserts before the target and every other value inserts after it; IIf
        ' gives -1 or 0.
        OLigne = TargetDatarow.Item("LIGNE") + IIf(TargetDestination = 1, -1, 0)
        GlobalFunctions.Pold.ExecuteQuery("UPDATE LG_GLOBALE SET LIGNE += " & MoveDatarows.Count.ToString & " WHERE ID_ET = '" & TargetDatarow.Item("ID_ET").ToString.Replace("'", "''") & "' AND LIGNE > " & OLigne.ToString)
        For Each dr In MoveDatarows
            OLigne += 1
            dr.Item("LIGNE") = OLigne
            GlobalFunctions.Pold.SaveDatarow(dr)
        Next
        P.CurrentCell = GlobalPolymorphe.GetCellByRowColum(P, OLigne, P.CurrentCell.Column)

        P.Pol.RefreshDatas()
    End Sub

    ''' <summary>
    ''' Menu actions go to the custom code by name; an empty name is ignored, and a dummy value
    ''' stands in for the ByRef argument.
    ''' </summary>
    Private Sub P_ExecPersoFunction(Name As String) Handles P.ExecPersoFunction
        If Name = "" Then Exit Sub
        Dim X As Object = Nothing
        ExecutePersoDLL(Name, X, "Action", P.CurrentDatarow)
    End Sub


    ''' <summary>
    ''' Each call builds a new instance of the loaded type and calls its members late-bound, so the
    ''' customization assembly only needs the members it actually uses.
    ''' </summary>
    Public Sub ExecutePersoDLL(IdAction As String, ByRef NewValue As Object, TypeAction As String, Dr As DataRow, Optional ByRef Err As Boolean = False, Optional Cfg As Config = Nothing)
        If TPerso Is Nothing Then Return
        ' InvokeMember with CreateInstance calls the type's parameterless constructor; the member
        ' name is not used for construction.
        Dim Isoca = TPerso.InvokeMember("New", BindingFlags.CreateInstance, Nothing, Nothing, Nothing)

        Try
            Isoca.Init(GlobalFunctions.Pols)
            ' "Action", "BeforeFieldValidating" and "FieldValidating" each call the member of the
            ' same name; any other TypeAction calls Config, which also receives Err and Cfg.
            Select Case TypeAction
                Case "Action"
                    Isoca.action(IdAction)
                Case "BeforeFieldValidating"
                    Isoca.BeforeFieldValidating(IdAction, NewValue, Dr, GlobalFunctions.Pols.CurrentPol.DontSaveNewValue)
                Case "FieldValidating"
                    Isoca.FieldValidating(IdAction, NewValue, Dr, GlobalFunctions.Pols.CurrentPol.DontSaveNewValue)
                Case Else
                    Isoca.Config(IdAction, NewValue, Dr, Err, Cfg)
            End Select
            Isoca = Nothing
        Catch ex As Exception
            ' A message starting with this text is how the French-language late binder reports a
            ' missing public member, so absent hooks stay silent while other errors go to the
            ' status label.
            If Not ex.Message.StartsWith("Le membre public") Then
                SSt_Infos.Text = "Erreur sur Fonction Personnalisée : " & ex.Message
            End If
        End Try

    End Sub


    ''' <summary>
    ''' The customization assembly is copied into the startup folder when the shared copy is newer
    ''' or no local copy exists, and the local copy is then loaded.
    ''' </summary>
    Private Sub GetPerso()
        Dim FileDefaut As String = Application.StartupPath & "\Fonction Perso.DLL"
        Dim FileToLoad = GlobalFunctions.Pold.GetParameter("Répertoire Fonction Perso") & "\Fonction Perso.DLL"

        ' Newer means a later last-write time; an older or equal shared file leaves the local copy
        ' in place.
        If File.Exists(FileToLoad) Then
            If File.Exists(FileDefaut) Then
                If File.GetLastWriteTime(FileToLoad) > File.GetLastWriteTime(FileDefaut) Then
                    IO.File.Copy(FileToLoad, FileDefaut, True)
                End If
            Else
                IO.File.Copy(FileToLoad, FileDefaut)
            End If
        End If
        ' From here on only the local copy is used, so it is loaded even when the shared folder
        ' cannot be reached.
        FileToLoad = FileDefaut
        If Not File.Exists(FileToLoad) Then Exit Sub

        Try
            Dim assemblyLoaded = Assembly.LoadFrom(FileToLoad)
            Dim moda As System.Reflection.Module() = assemblyLoaded.GetModules
            Dim t As Type() = moda(0).GetTypes
            Dim tpPerso As Type = Nothing
            ' Only the first module is searched, for a type named "Perso" in any letter case; the
            ' first match is kept.
            For Each tp In t
                If tp.Name.ToUpper = "PERSO" Then tpPerso = tp : Exit For
            Next
            If tpPerso Is Nothing Then Exit Sub
            TPerso = tpPerso

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Stays Nothing until GetPerso finds a matching type; ExecutePersoDLL tests it first.
    ''' </summary>
    Private TPerso As Type
    Friend WithEvents Tps As Timer
    Friend WithEvents Ni As NotifyIcon

    ''' <summary>
    ''' Exports reference rows from the source database to an XML file named after the program
    ''' version and uploads it, for DownloadXmlDataForSequoia to import on other databases.
    ''' </summary>
    Private Sub UploadXmlDataForSequoia()
        If Not (Pold.DataBase = "SQPX_BASE" And (Pold.Server = "DEVSERVER\SQL2017" Or Pold.Server = "192.168.1.50\SQL2017")) Then
            GlobalFunctions.PolyMessage("Vous devez être sur devserver SQPX_BASE", "Séquoia PX", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        Dim ds As New DataSet
        Dim dt As DataTable

        ' Each block is "TABLENAME#query" followed by a GO line; the text before "#" names the
        ' DataTable and the text after it is the query run.
        Dim txt As String = "SYS_LISTE_ET#SELECT * FROM SYS_LISTE_ET WHERE SYS_LISTE_ET LIKE 'PolyQueryEditor%'" & vbCrLf &
            "GO" & vbCrLf &
            "SYS_LISTE#SELECT * FROM SYS_LISTE WHERE SYS_LISTE LIKE 'PolyQueryEditor%'" & vbCrLf &
            "GO" & vbCrLf &
            "SYS_COULEUR#SELECT * FROM SYS_COULEUR  WHERE UTILISATEUR LIKE '__MODELE__%'" & vbCrLf &
            "GO" & vbCrLf
        ' The loop stops when no separator is left; the text always ends with one, so the last
        ' block is read too.
        Do While txt.IndexOf(vbNewLine & "GO" & vbNewLine) > 0
            Dim query = txt.Substring(0, txt.IndexOf(vbNewLine & "GO" & vbNewLine)).Trim
            ' Skipping 4 characters drops the line break and "GO" but keeps the next line break,
            ' which Trim removes from the following block.
            txt = txt.Substring(txt.IndexOf(vbNewLine & "GO" & vbNewLine) + 4)
            If query <> "" Then
                dt = GlobalFunctions.Pold.GetDataQuery(query.Split("#")(1))
                dt.TableName = query.Split("#")(0)
                ds.Tables.Add(dt)

            End If
        Loop

        ' The schema is written with the data, so column types and keys come back when the file is
        ' read.
        ds.WriteXml(Application.StartupPath & "\Temp\UpdateDataForSequoia.xml", XmlWriteMode.WriteSchema)
        My.Computer.Network.UploadFile(Application.StartupPath & "\Temp\UpdateDataForSequoia.xml", "ftp://ftp.files.example/Sequoia_PX/UpdateDataForSequoia_" & Application.ProductVersion.Replace(".", "_") & ".xml", "FTP_USER", "FTP_PASSWORD")
        MsgBox("Fichier Transféré sur le site")
    End Sub

    ''' <summary>
    ''' Imports the XML exported for the current version once per database, matching rows on the
    ''' local table's primary key.
    ''' </summary>
    Private Sub DownloadXmlDataForSequoia()
        If GlobalFunctions.Pold.DataBase = "SQPX_BASE" And GlobalFunctions.Pold.Server = "DEVSERVER\SQL2017" Then Exit Sub
        ' The parameter set at the end records the imported version, so a later start skips the
        ' work; a start that fails before that line tries again.
        If GlobalFunctions.Pold.GetParameter("DownloadXmlDataForSequoia") = Application.ProductVersion Then Exit Sub
        Dim Filename As String = Application.StartupPath & "\Temp\UpdateDataForSequoia.xml"
        ' An older file is deleted first, so a failed download never leaves a stale file to
        ' import.
        If File.Exists(Filename) Then File.Delete(Filename)

        Try
            My.Computer.Network.DownloadFile(GlobalFunctions.FtpSequoia & "/UpdateDataForSequoia_" & Application.ProductVersion.Replace(".", "_") & ".xml", Filename, GlobalFunctions.FtpUser, "FTP_PASSWORD")
        Catch
            Return
        End Try

        Dim ds As New DataSet
        ' Rows read this way are in the Added state.
        ds.ReadXml(Filename, XmlReadMode.Auto)
        For Each dt As DataTable In ds.Tables
            Dim dtp = GlobalFunctions.Pold.GetDataQuery("SELECT * FROM " & dt.TableName, dt.TableName, False, True)
            ' The local table is attached to the imported table under the key "TableMain" before
            ' its rows are saved.
            dt.ExtendedProperties.Add("TableMain", dtp)
            ' Template colour rows are deleted first, so the file replaces them rather than
            ' merging with them.
            If dt.TableName = "SYS_COULEUR" Then GlobalFunctions.Pold.ExecuteQuery("DELETE SYS_COULEUR WHERE LEFT(UTILISATEUR,10) = '__MODELE__' ")
            For Each dr As DataRow In dt.Rows
                Dim PKValue As String = ""
                ' The key string joins the key values with ";", for example "PolyQueryEditorX;"
                ' for a one-column key.
                For Each Dc In dtp.PrimaryKey
                    PKValue &= dr(Dc.ColumnName).ToString & ";"
                Next
                Dim w As String = GlobalFunctions.Pold.GetPrimaryWhere(dr)
                ' The query selects that literal back only when a row matches the primary-key
                ' filter; a match marks the row Unchanged before it is saved with the extra
                ' arguments.
                If Isnull(GlobalFunctions.Pold.GetDataScalar("SELECT '" & PKValue.Replace("'", "''") & "' FROM " & dtp.TableName & w), "").ToString.ToLower = PKValue.ToLower Then
                    dr.AcceptChanges()
                    GlobalFunctions.Pold.SaveDatarow(dr, False, 0, "*")
                Else
                    ' Rows with no local match keep their Added state when saved.
                    GlobalFunctions.Pold.SaveDatarow(dr)
                End If
            Next
        Next
        GlobalFunctions.Pold.SetParameter("DownloadXmlDataForSequoia", Application.ProductVersion)

    End Sub

    Friend WithEvents Bg_Infocob As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Name of the parameter that holds the exchange file path.
    ''' </summary>
    Private Const ParFichierInfocob = "Infocob: Fichier Echange Infocob Sequoia"
    Friend WithEvents Tps_Infocob As Timer
    ''' <summary>
    ''' Resolved once on the first tick and reused afterwards.
    ''' </summary>
    Private _Filename_Infocob As String

    Private Sub Tps_Infocob_Tick(sender As Object, e As EventArgs) Handles Tps_Infocob.Tick
        ' The timer is stopped while a request is handled and started again at the end, so a slow
        ' load or a message box never overlaps another tick.
        Tps_Infocob.Stop()
        If _Filename_Infocob = "" Then
            _Filename_Infocob = GlobalFunctions.Pold.GetParameter(ParFichierInfocob, "Mes Documents\Transfert Infocob Sequoia.txt")
            ' "Mes Documents" or "My Documents", in any letter case, is replaced with the real
            ' Documents folder path.
            _Filename_Infocob = RegularExpressions.Regex.Replace(_Filename_Infocob, "(?i)m(es|y) documents", My.Computer.FileSystem.SpecialDirectories.MyDocuments)
        End If
        If File.Exists(_Filename_Infocob) Then
            Try
                ' The window is maximized and activated so the requested screen comes to the
                ' front.
                WindowState = FormWindowState.Maximized
                Activate()
                ' Each piece is stripped of any leftover CR or LF, so a line reads the same
                ' whichever way the split leaves the line breaks.
                Dim tb = My.Computer.FileSystem.ReadAllText(_Filename_Infocob).Split(vbNewLine)
                For cl As Integer = 0 To tb.Length - 1
                    tb(cl) = tb(cl).Replace(vbLf, "").Replace(vbCr, "").Replace(vbCrLf, "").Trim
                Next
                ' Blank lines and paths that do not exist are skipped; text is read with the
                ' system default encoding and quotes are doubled inside the literal.
                For cl As Integer = 3 To tb.Length - 1
                    If tb(cl) <> "" Then
                        If File.Exists(tb(cl)) Then
                            Dim c = My.Computer.FileSystem.ReadAllText(tb(cl), Encoding.Default)
                            GlobalFunctions.Pold.ExecuteQuery("EXEC Infocob_Fichier_Entree '" & c.Replace("'", "''") & "'")
                        End If
                    End If
                Next


                ' An unknown screen id only raises an alert; the request file is still deleted.
                If GlobalFunctions.Pold.GetDataScalar("SELECT COUNT(*) FROM POLYMORPHE3 WHERE ID = '" & tb(0).Replace("'", "''") & "'") = 0 Then
                    GlobalFunctions.PolyStatusAlert("Attention le polymorphe demandé par Infocob " & tb(0) & ", n'existe pas")
                Else
                    GlobalFunctions.Pols.LoadPolymorphe(tb(0), tb(1), Nothing, If(tb.Length > 2, tb(2), Nothing))
                End If
                ' The file is deleted after success and in the Catch too, so the same request is
                ' not handled again on the next tick.
                File.Delete(_Filename_Infocob)
            Catch ex As Exception
                ' A file with fewer than two lines fails on tb(1) and ends here with an alert.
                GlobalFunctions.PolyStatusAlert(ex.Message)
                File.Delete(_Filename_Infocob)
            End Try
        End If
        ' Polling starts again two seconds later.
        Tps_Infocob.Start()
    End Sub

    ''' <summary>
    ''' Only tests on the worker thread whether the exchange file exists.
    ''' </summary>
    Private Sub Bg_Infocob_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles Bg_Infocob.DoWork
        If File.Exists(_Filename_Infocob) Then e.Result = "OK"
    End Sub

    ''' <summary>
    ''' Handles a request the same way as the timer tick, except that errors are ignored silently,
    ''' then restarts the timer.
    ''' </summary>
    Private Sub Bg_Infocob_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Bg_Infocob.RunWorkerCompleted
        If e.Result = "OK" Then
            Try
                WindowState = FormWindowState.Maximized
                Activate()
                Dim tb = My.Computer.FileSystem.ReadAllText(_Filename_Infocob).Split(vbNewLine)
                For cl As Integer = 0 To tb.Length - 1
                    tb(cl) = tb(cl).Replace(vbLf, "").Replace(vbCr, "").Replace(vbCrLf, "").Trim
                Next
                For cl As Integer = 3 To tb.Length - 1
                    If tb(cl) <> "" Then
                        If File.Exists(tb(cl)) Then
                            Dim c = My.Computer.FileSystem.ReadAllText(tb(cl), Encoding.Default)
                            GlobalFunctions.Pold.ExecuteQuery("EXEC Infocob_Fichier_Entree '" & c.Replace("'", "''") & "'")
                        End If
                    End If
                Next


                If GlobalFunctions.Pold.GetDataScalar("SELECT COUNT(*) FROM POLYMORPHE3 WHERE ID = '" & tb(0).Replace("'", "''") & "'") = 0 Then
                    GlobalFunctions.PolyStatusAlert("Attention le polymorphe demandé par Infocob " & tb(0) & ", n'existe pas")
                Else
                    GlobalFunctions.Pols.LoadPolymorphe(tb(0), tb(1), Nothing, If(tb.Length > 2, tb(2), Nothing))
                End If
                File.Delete(_Filename_Infocob)

            Catch
            End Try
        End If
        Tps_Infocob.Start()
    End Sub

    ''' <summary>
    ''' When an extra desktop window is activated, its first control becomes the shared Pols, so
    ''' global actions apply to that window.
    ''' </summary>
    Private Sub DeskTopActivated(sender As Object, e As EventArgs) Handles Me.Activated
        If sender.Controls(0) IsNot Nothing Then
            GlobalFunctions.Pols = CType(sender.controls(0), Polymorphes)
        End If
    End Sub

    ''' <summary>
    ''' Opens an extra window with its own Polymorphes control and registers it in LPols beside the
    ''' main one.
    ''' </summary>
    Private Sub NewDeskTop()
        Dim D As New Form With {.Text = "Séquoia, Polymomrphic'Xpérience"}
        Dim P As New Polymorphes
        P.Init()
        P.Dock = DockStyle.Fill
        D.Controls.Add(P)
        D.Show()
        ' With more than one screen, the window is first moved just past the first screen's width
        ' and then maximized on that screen.
        If Screen.AllScreens.Length > 1 Then
            D.Left = Screen.AllScreens(0).Bounds.Width + 10
        End If
        D.WindowState = FormWindowState.Maximized
        ' The handler is attached after Show, so Pols changes the next time this window is
        ' activated.
        AddHandler D.Activated, AddressOf DeskTopActivated
        GlobalPolymorphe.LPols.Add(P)
    End Sub

    Private Sub SSt_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles SSt.MouseDoubleClick
        If GlobalFunctions._GED Is Nothing Then Return
        Dim _defaultButton = CType(GlobalFunctions._GED, Form).AcceptButton.ToString
    End Sub
End Class
