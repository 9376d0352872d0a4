''' <summary>
''' Layout is set in the designer: the menu docks on top and Pnl_Tc fills the rest.
''' </summary>
Public Class SecondPanel

    ''' <summary>
    ''' A report action adds its Gutemberg here once Pols and Pold are set: its saved zoom, group tree
    ''' and PDF/A choice are restored, and its toolbar shows under the menu whenever it has focus.
    ''' </summary>
    Private Sub Pnl_Tc_ControlAdded(sender As Object, e As ControlEventArgs) Handles Pnl_Tc.ControlAdded
        Dim G As Gutemberg = TryCast(e.Control, Gutemberg)
        If G Is Nothing Then Exit Sub
        G.Init()
        PolyMenu.LoadExternalToolStrip(G.GetTS)
        AddHandler G.Enter, Sub() PolyMenu.LoadExternalToolStrip(G.GetTS)
    End Sub
End Class
