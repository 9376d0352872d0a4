' Stand-in for the maker's ParamAction, the base of an action's settings panel (src/Etat,
' src/ParamSequoiaFunction), written from its callers: the framework loads it with LoadData(id) and
' saves it with SaveData.
Namespace PolymorpheRévolution
    Public Class ParamAction
        Inherits UserControl

        Private _Pold As PolyData.PolyData

        Public Property Pold As PolyData.PolyData
            Get
                Return If(_Pold, GlobalFunctions.Pold)
            End Get
            Set(Value As PolyData.PolyData)
                _Pold = Value
            End Set
        End Property

        Public Overridable Sub Clear()
        End Sub

        Public Overridable Sub LoadData(G As Guid)
        End Sub

        Public Overridable Sub SaveData()
        End Sub
    End Class
End Namespace
