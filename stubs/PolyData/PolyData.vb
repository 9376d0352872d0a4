Namespace PolyData
    Public Class PolyData
    End Class
End Namespace
