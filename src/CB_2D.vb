''' <summary>
''' Shows the image that Gutemberg.GetBarCode2D returns for the typed text. Validating copies that
''' image to the clipboard and closes the dialog, and cancelling just closes it.
''' </summary>
Public Class CB_2D

    Private Sub Btn_Genere_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Genere.Click
        Dim G As New Gutemberg
        ' Each click replaces the shown image, and releases the one it replaces.
        Dim Old As Image = PBox.Image
        PBox.Image = G.GetBarCode2D(Txt_CB.Text)
        If Old IsNot Nothing Then Old.Dispose()
        G.Dispose()
    End Sub

    Private Sub BtnValider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnValider.Click
        ' With no image generated yet, validating closes the dialog and leaves the clipboard
        ' untouched.
        If PBox.Image IsNot Nothing Then My.Computer.Clipboard.SetImage(PBox.Image)
        Me.Close()
    End Sub

    Private Sub BtnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAnnuler.Click
        Me.Close()
    End Sub
End Class
