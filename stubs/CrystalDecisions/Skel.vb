Namespace CrystalDecisions.CrystalReports.Engine
    Public Class ReportDocument
    End Class
    Public Class Table
    End Class
End Namespace
Namespace CrystalDecisions.Shared
    Public Class ParameterDiscreteValue
    End Class
    Public Class ParameterValues
    End Class
End Namespace
Namespace CrystalDecisions.ReportSource
    Public Class ReportSourceSkel
    End Class
End Namespace
Namespace CrystalDecisions.Windows.Forms
    Public Class CrystalReportViewer
        Inherits UserControl
    End Class
    Public Enum ToolPanelViewType
        None
        GroupTree
        ParameterPanel
    End Enum
    Public Class ExceptionEventArgs
        Inherits EventArgs
    End Class
    Public Class NavigateEventArgs
        Inherits EventArgs
    End Class
End Namespace
