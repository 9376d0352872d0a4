Namespace PolymorpheRévolution
    Public Module GlobalFunctions
    End Module
    Public Class Polymorphes
        Inherits UserControl
    End Class
    Public Class Polymorphe
        Inherits UserControl
    End Class
    Public Class PolyGrid
        Inherits UserControl
    End Class
    Public Class ParamAction
        Inherits UserControl
        Public Overridable Sub Clear()
        End Sub
        Public Overridable Sub LoadData(G As Guid)
        End Sub
        Public Overridable Sub SaveData()
        End Sub
    End Class
    Public Class PolyMenu2
        Inherits UserControl
    End Class
    Public Class CodeEditor
        Inherits RichTextBox
    End Class
    Public Class PolyQueryEditor
        Inherits Form
    End Class
    Public Class PolyComboBox
        Inherits Form
    End Class
    Public Class PolyCalendar
        Inherits UserControl
    End Class
End Namespace
Namespace Polymorphe3
    Public Module GlobalFunctions
    End Module
    Public Class Polymorphes
        Inherits PolymorpheRévolution.Polymorphes
        Public Event PolymorpheBeforeLoadData(P As Polymorphe)
        Public Event PolymorpheBeforeValueValidate(P As PolyGrid, ByRef NewValue As Object)
        Public Event PolymorpheValueValidate(P As PolyGrid, NewValue As Object)
        Public Event PolymorpheBeforeDeletedDataRow(P As PolyGrid)
        Public Event PolymorpheDeleteDatarow(P As PolyGrid, Dr As DataRow)
        Public Event DragDropRow(P As PolyGrid, MoveDatarows As List(Of DataRow), TargetDatarow As DataRow, TargetDestination As Short, ByRef DontRefreshCurrentcell As Boolean)
        Public Event ExecPersoFunction(Name As String)
    End Class
    Public Class Polymorphe
        Inherits PolymorpheRévolution.Polymorphe
    End Class
    Public Class PolyGrid
        Inherits PolymorpheRévolution.PolyGrid
    End Class
    Public Class GlobalPolymorphe
    End Class
    Public Class PolyReportDesign
        Inherits UserControl
    End Class
    Public Class PolyPrint2
        Inherits UserControl
    End Class
    Public Class PolyHelp
        Inherits UserControl
    End Class
    Public Class Disconnect
    End Class
    Public Class StandardFunctions
    End Class
End Namespace
