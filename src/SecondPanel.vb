''' <summary>
''' Layout is set in the designer: the menu docks on top and Pnl_Tc fills the rest.
''' </summary>
Public Class SecondPanel
End Class
