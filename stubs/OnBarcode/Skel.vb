Namespace OnBarcode.Barcode
    Public Class QRCode
    End Class
End Namespace
Namespace OnBarcode.Barcode.WinForms.BarcodeProfessional
    Public Class Skel
    End Class
End Namespace
