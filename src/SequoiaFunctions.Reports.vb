Partial Public Class SequoiaFunctions

    ''' <summary>Opens CB_2D: the QR code of a typed text, copied to the clipboard on OK.</summary>
    Public Sub Sq_CB_2D()
        Using F As New CB_2D
            F.ShowDialog()
        End Using
    End Sub
End Class
