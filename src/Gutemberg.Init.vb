' Builds Crystal Reports viewers, hosts them in this user control and loads the control's display
' settings. NewCr creates a docked viewer that uses the shared tool-panel view and context menu.
' It then either adds the viewer as a new tab, first wrapping a lone existing viewer into a
' TabControl, or replaces whatever is shown. Init reads the zoom and group-tree options and the
' PDF/A setting. GetDefaultPath resolves the report folder, preferring a local copy when Init has
' set one.
Option Compare Text

Imports PolymorpheRévolution
Imports CrystalDecisions.Windows.Forms
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports PolyData.PolyData
Imports System.IO

Partial Public Class Gutemberg
    Inherits System.Windows.Forms.UserControl

    Private _PathExport As String = Application.StartupPath & "\Export Crystal"


    ' The preload worker adds to it while the window reads and removes: each call is synchronized.
    Private _Rps As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private Rep As New Hashtable


    ''' <summary>
    ''' Stays at 100 until Init reads a stored zoom.
    ''' </summary>
    Private _Zoom As Integer = 100
    ''' <summary>
    ''' NewCr applies this to every viewer it creates, so a change here only affects viewers created
    ''' afterwards.
    ''' </summary>
    Private Tv As ToolPanelViewType = ToolPanelViewType.None
    Private _SelectedZoom As _ListZoom = _ListZoom.Manuel

    Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    End Sub



    Private Function NewCr(ByVal NewTab As Boolean, ByVal Title As String) As CrystalReportViewer
        Title = ReplaceAccodance(_Pols.CurrentPolymorphe, Title)
        Dim m As New CrystalDecisions.Windows.Forms.CrystalReportViewer
        m.Dock = DockStyle.Fill
        m.DisplayToolbar = False
        m.EnableToolTips = True
        m.EnableDrillDown = False
        m.ToolPanelView = Tv
        m.ContextMenuStrip = Cmnu
        m.Name = Title
        If NewTab Then
            ' On an empty control the viewer is added directly, with no tabs, even when a new tab
            ' is requested.
            If Me.Controls.Count > 0 Then
                If Me.Controls(0).GetType Is GetType(TabControl) Then
                    Tc.TabPages.Add(Title)
                Else
                    ' The first tab request while a single viewer is shown moves that viewer into
                    ' a tab named after it, so both reports stay reachable.
                    Tc = New TabControl
                    Tc.ContextMenuStrip = CmnuTC
                    Tc.Dock = DockStyle.Fill
                    Tc.TabPages.Clear()
                    Tc.TabPages.Add(Me.Controls(0).Name)
                    Tc.TabPages(Tc.TabPages.Count - 1).Controls.Add(Me.Controls(0))
                    Me.Controls.Clear()
                    Me.Controls.Add(Tc)
                    Tc.TabPages.Add(Title)
                End If
                Tc.TabPages(Tc.TabPages.Count - 1).Controls.Add(m)
                Tc.SelectedTab = Tc.TabPages(Tc.TabPages.Count - 1)
            Else
                Me.Controls.Add(m)
            End If
        Else
            ' Controls.Clear does not dispose children, so the old viewer's report is released
            ' first.
            If Me.Controls.Count = 1 Then
                If Me.Controls(0).GetType Is GetType(TabControl) Then
                    ClearTabPage(True)
                Else
                    Dim c As CrystalReportViewer = CType(Me.Controls(0), CrystalReportViewer)
                    c.ReportSource = Nothing
                    c.Dispose()
                    c = Nothing
                End If
            End If
            Me.Controls.Clear()
            Me.Controls.Add(m)
            Me.Controls(0).Name = Title
        End If
        m.AutoScroll = False
        Return m
    End Function

    Private Sub GetDefaultPath()
        If _Pold.Demo Then
            If System.IO.Directory.Exists("c:\Clients SEQUOIA PR\" & _Pold.DataBase & "\Etats") Then _DefaultPath = "c:\Clients SEQUOIA PR\" & _Pold.DataBase & "\Etats"
        Else
            ' An already resolved path is kept. Otherwise the local copy folder wins over the
            ' stored "chemin_etat" parameter.
            If _DefaultPath = "" Then
                If _LocalPath = "" Then
                    _DefaultPath = LoadParameter(_Pold, "chemin_etat", "")
                Else
                    _DefaultPath = _LocalPath
                End If
            End If
        End If
    End Sub

    Friend Sub Init()
        Try
            ' Sets the local folder that GetDefaultPath will then prefer.
            If CBool(_Pold.GetDataScalar("SELECT COPIE_LOCAL_ETATS FROM UTILISATEUR_RENSEIGNEMENTS WHERE UTILISATEUR = USER_NAME()", False, False)) Then _LocalPath = Application.StartupPath & "\Etats"

            ' For example, "120;True" gives a zoom of 120 with the group tree shown. A bad or
            ' short value is swallowed by the Catch, and fields assigned before the failure keep
            ' their new values.
            Dim s() As String = Pold.GetConfig("Gutemberg_Zoom").Split(";"c)


            _Zoom = CInt(s(0))
            If CBool(s(1)) Then
                Tv = ToolPanelViewType.GroupTree
            Else
                Tv = ToolPanelViewType.None
            End If

        Catch ex As Exception
        End Try
        ' This separate Try lets the PDF/A setup run even when the zoom settings failed.
        Try
            If _Pold.GetParameter("Chemin_Logiciel_PDFA", "") = "" Then
                TSPDFA.Enabled = False
            Else
                Try
                    ' An unreadable stored value leaves the check state unchanged.
                    TSPDFA.Checked = CBool(PolymorpheRévolution.GlobalFunctions.Isnull(Pold.GetConfig("Gutemberg_PDFA"), False))
                Catch
                End Try
            End If

        Catch ex As Exception

        End Try
    End Sub


End Class
