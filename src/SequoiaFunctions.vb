Public Class SequoiaFunctions
    Private _Pold As PolyData.PolyData
    Public Sub New(Pold As PolyData.PolyData)
        _Pold = Pold
    End Sub
End Class
