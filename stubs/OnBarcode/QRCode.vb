' A stand-in for the OnBarcode QR code generator (OnBarcode.Barcode.QRCode), written from its caller in
' src/ (Gutemberg.GetImg2D). The symbol is encoded by ZXing.Net and drawn module by module in pure
' black on white, so that Gutemberg.TestBarCode2D accepts it.
Namespace OnBarcode.Barcode

    ''' <summary>Kept for the caller; ZXing picks the densest mode the data allows, alphanumeric for such data.</summary>
    Public Enum QRCodeDataMode
        AlphaNumeric
    End Enum

    ''' <summary>Values are the levels' two format bits in the QR standard.</summary>
    Public Enum QRCodeECL
        H = 2
    End Enum

    Public Enum QRCodeVersion
        V1 = 1
    End Enum

    Public Enum UnitOfMeasure
        PIXEL
    End Enum

    ''' <summary>Values match RotateFlipType.</summary>
    Public Enum Rotate
        Rotate0 = 0
    End Enum

    Public Class QRCode
        Public Property Data As String = ""
        Public Property DataMode As QRCodeDataMode = QRCodeDataMode.AlphaNumeric
        ''' <summary>The version asked for; data too long for it gets the smallest version that holds it.</summary>
        Public Property Version As QRCodeVersion = QRCodeVersion.V1
        Public Property ECL As QRCodeECL = QRCodeECL.H
        ''' <summary>"~ddd" stands for the character of decimal code ddd and "~~" for "~".</summary>
        Public Property ProcessTilde As Boolean
        ''' <summary>Unit of X and the margins; pixels.</summary>
        Public Property UOM As UnitOfMeasure = UnitOfMeasure.PIXEL
        ''' <summary>Width of one module.</summary>
        Public Property X As Single = 1
        Public Property LeftMargin As Single
        Public Property RightMargin As Single
        Public Property TopMargin As Single
        Public Property BottomMargin As Single
        Public Property Resolution As Integer = 96
        Public Property Rotate As Rotate = Rotate.Rotate0

        Public Function drawBarcode() As Bitmap
            Dim Content As String = Data
            If ProcessTilde Then Content = Regex.Replace(Content, "~(~|\d{3})", Function(T) If(T.Groups(1).Value = "~", "~", ChrW(CInt(T.Groups(1).Value)).ToString))
            Dim Level As ErrorCorrectionLevel = ErrorCorrectionLevel.forBits(ECL)
            Dim Code As ZXing.QrCode.Internal.QRCode
            Try
                Code = Encoder.encode(Content, Level, New Dictionary(Of EncodeHintType, Object) From {{EncodeHintType.QR_VERSION, CInt(Version)}})
            Catch ex As WriterException
                Code = Encoder.encode(Content, Level)
            End Try

            Dim M As ByteMatrix = Code.Matrix
            Dim Px As Integer = CInt(X)
            Dim Bmp As New Bitmap(CInt(LeftMargin + RightMargin) + M.Width * Px, CInt(TopMargin + BottomMargin) + M.Height * Px)
            Bmp.SetResolution(Resolution, Resolution)
            Using G As Graphics = Graphics.FromImage(Bmp)
                G.Clear(Color.White)
                For Row As Integer = 0 To M.Height - 1
                    For Col As Integer = 0 To M.Width - 1
                        If M(Col, Row) = 1 Then G.FillRectangle(Brushes.Black, CInt(LeftMargin) + Col * Px, CInt(TopMargin) + Row * Px, Px, Px)
                    Next
                Next
            End Using
            Bmp.RotateFlip(CType(Rotate, RotateFlipType))
            Return Bmp
        End Function
    End Class

End Namespace
