' Stand-in for the maker's PolyMenu2, the menu bar at the top of a SecondPanel window, written from
' src/SecondPanel*.vb. Its Menu button brings the main window forward; the tool bars of the content
' (LoadExternalToolStrip) show under it.
Namespace PolymorpheRévolution
    Public Class PolyMenu2
        Inherits UserControl

        Private Ts As New ToolStrip With {.Dock = DockStyle.Top}
        Private BtnMenu As New ToolStripButton("Menu")
        Private _External As ToolStrip()

        Public Property ActionList As String
        Public Property DVisible As Boolean
        Public Property ViewGeneralMenu As Boolean

        Public Sub New()
            Ts.Items.Add(BtnMenu)
            Controls.Add(Ts)
            AddHandler BtnMenu.Click, Sub() If GlobalFunctions.SequoiaForm IsNot Nothing Then GlobalFunctions.SequoiaForm.Activate()
        End Sub

        Public Property ShowMainMenu As Boolean
            Get
                Return BtnMenu.Available
            End Get
            Set(Value As Boolean)
                BtnMenu.Available = Value
            End Set
        End Property

        Public Sub LoadExternalToolStrip(Strips As ToolStrip())
            ShowStrips(Me, _External, Strips)
        End Sub

        ''' <summary>The panel that holds the menu takes the height of the menu and of the strips under it.</summary>
        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If Parent IsNot Nothing Then Parent.Height = Controls.Cast(Of Control).Sum(Function(C) C.Height)
        End Sub

        ''' <summary>Puts the tool strips of the loaded content under a menu, in place of the ones shown before.</summary>
        Friend Shared Sub ShowStrips(Host As Control, ByRef External As ToolStrip(), Strips As ToolStrip())
            If External IsNot Nothing Then
                For Each T In External
                    Host.Controls.Remove(T)
                Next
            End If
            External = Strips
            For Each T In Strips
                T.Dock = DockStyle.Top
                T.Visible = True
                Host.Controls.Add(T)
                T.BringToFront()
                RemoveHandler T.VisibleChanged, AddressOf LayOutShownStrip
                AddHandler T.VisibleChanged, AddressOf LayOutShownStrip
            Next
        End Sub

        ''' <summary>Lays a strip out again once shown: laid out in a hidden window, it put too many items in the overflow, and
        ''' Mono's layout on showing leaves the items it brings back at their bounds of the overflow drop-down.</summary>
        Private Shared Sub LayOutShownStrip(sender As Object, e As EventArgs)
            CType(sender, ToolStrip).PerformLayout()
        End Sub
    End Class
End Namespace
