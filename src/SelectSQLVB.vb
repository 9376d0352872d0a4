''' <summary>
''' Each button's click handler does nothing except close the form.
''' </summary>
Public Class SelectSQLVB
    Private Sub BtnSQL_Click(sender As Object, e As EventArgs) Handles BtnSQL.Click
        Close()
    End Sub

    Private Sub BtnVB_Click(sender As Object, e As EventArgs) Handles BtnVB.Click
        Close()
    End Sub

End Class
