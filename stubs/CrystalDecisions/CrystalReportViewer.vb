' A stand-in for the Crystal Reports viewer (CrystalDecisions.Windows.Forms and its page object model),
' written from its callers in src/ (Gutemberg*.vb). The viewer holds a PageView, which holds a tab
' control whose one page shows the report's text (its name and parameter values) in a text box. A
' report is one A4 page.
Namespace CrystalDecisions.Windows.Forms

    Public Enum ToolPanelViewType
        None
        GroupTree
    End Enum

    Public Class CrystalReportViewer
        Inherits UserControl

        Private ReadOnly Pv As New PageView
        Private _ReportSource As Object

        Public Sub New()
            Pv.Dock = DockStyle.Fill
            Controls.Add(Pv)
        End Sub

        Public Property DisplayToolbar As Boolean = True
        Public Property EnableToolTips As Boolean = True
        Public Property EnableDrillDown As Boolean = True
        Public Property ToolPanelView As ToolPanelViewType = ToolPanelViewType.GroupTree
        Public Property SelectionFormula As String = ""

        Public Property ReportSource As Object
            Get
                Return _ReportSource
            End Get
            Set(ByVal Value As Object)
                _ReportSource = Value
                Pv.Display(CType(Value, ReportDocument))
            End Set
        End Property

        Public Sub RefreshReport()
            Pv.Display(CType(_ReportSource, ReportDocument))
        End Sub

        ''' <summary>
        ''' Every level is read here as a percentage of a 9-point font, so 150 gives 13.5 points,
        ''' while the Crystal viewer reads 1 as page width and 2 as whole page instead.
        ''' </summary>
        Public Sub Zoom(ByVal ZoomLevel As Integer)
            Pv.Zoom(ZoomLevel)
        End Sub

        ''' <summary>Prints one copy of the whole report, as the print dialog's defaults would.</summary>
        Public Sub PrintReport()
            ' No print dialog is shown: the report goes straight to PrintToPrinter, whereas the
            ' Crystal viewer's PrintReport first asks the user.
            If _ReportSource IsNot Nothing Then CType(_ReportSource, ReportDocument).PrintToPrinter(1, False, 0, 0)
        End Sub

        Public Function SearchForText(ByVal Text As String) As Boolean
            Return Pv.Find(Text)
        End Function

        Public Function GetCurrentPageNumber() As Integer
            Return Pv.GetCurrentPageNumber
        End Function

        Public Sub ShowNthPage(ByVal PageNumber As Integer)
            Pv.ShowPage(PageNumber)
        End Sub

        Public Sub ShowFirstPage()
            Pv.ShowPage(1)
        End Sub

        Public Sub ShowLastPage()
            Pv.ShowPage(Pv.GetLastPageNumber)
        End Sub

        Public Sub ShowNextPage()
            Pv.ShowPage(Pv.GetCurrentPageNumber + 1)
        End Sub

        Public Sub ShowPreviousPage()
            Pv.ShowPage(Pv.GetCurrentPageNumber - 1)
        End Sub
    End Class

    Public Class PageView
        Inherits UserControl

        Private ReadOnly Tabs As New TabControl
        Private ReadOnly Txt As New TextBox
        Private _Manager As DocumentManager
        Private _Page As Integer

        Public Sub New()
            Txt.Multiline = True
            Txt.ReadOnly = True
            Txt.HideSelection = False
            Txt.ScrollBars = ScrollBars.Both
            Txt.Dock = DockStyle.Fill
            Tabs.Dock = DockStyle.Fill
            Tabs.TabPages.Add("")
            Tabs.TabPages(0).Controls.Add(Txt)
            Controls.Add(Tabs)
        End Sub

        Friend Sub Display(ByVal Rp As ReportDocument)
            If Rp Is Nothing Then
                _Manager = Nothing
                _Page = 0
                Txt.Text = ""
                Tabs.TabPages(0).Text = ""
            Else
                _Manager = New DocumentManager(New ReportDocumentBase)
                _Page = 1
                Txt.Text = Rp.Text
                Tabs.TabPages(0).Text = Rp.Name
            End If
        End Sub

        Friend Sub Zoom(ByVal ZoomLevel As Integer)
            If ZoomLevel <= 0 Then Return
            Txt.Font = New Font(Txt.Font.FontFamily, 9.0F * ZoomLevel / 100)
            ' Mono gives the box one line's height for its new font: it fills the page again.
            Tabs.TabPages(0).PerformLayout()
        End Sub

        ''' <summary>Selects the next occurrence after the current selection, ignoring case.</summary>
        Friend Function Find(ByVal Text As String) As Boolean
            Dim I As Integer = Txt.Text.IndexOf(Text, Txt.SelectionStart + Txt.SelectionLength, StringComparison.OrdinalIgnoreCase)
            If I < 0 Then Return False
            Txt.Select(I, Text.Length)
            Return True
        End Function

        Friend Sub ShowPage(ByVal PageNumber As Integer)
            _Page = Math.Max(Math.Min(PageNumber, GetLastPageNumber), Math.Min(1, GetLastPageNumber))
        End Sub

        Public Function GetCurrentPageNumber() As Integer
            Return _Page
        End Function

        Public Function GetLastPageNumber() As Integer
            Return If(_Manager Is Nothing, 0, 1)
        End Function

        ''' <summary>Nothing while no report is shown.</summary>
        Public ReadOnly Property ReportDocumentManager As DocumentManager
            Get
                Return _Manager
            End Get
        End Property
    End Class

    Public Class DocumentManager
        Private ReadOnly Main As ReportDocumentBase

        Friend Sub New(ByVal Main As ReportDocumentBase)
            Me.Main = Main
        End Sub

        Public Function GetActiveMainDocument() As Object
            Return Main
        End Function
    End Class

    Public Class ReportDocumentBase
        ''' <summary>An A4 page, in twips.</summary>
        Private Shared ReadOnly A4 As New Size(11906, 16838)

        Public Function GetPage(ByVal PageNumber As Integer) As CrystalReports.ViewerObjectModel.PageObject
            If PageNumber <> 1 Then Return Nothing
            Return New CrystalReports.ViewerObjectModel.PageObject(A4)
        End Function
    End Class

    Public Class ExceptionEventArgs
        Inherits EventArgs

        Public Sub New(ByVal Exception As Exception)
            Me.Exception = Exception
        End Sub

        Public ReadOnly Property Exception As Exception
    End Class

    Public Class NavigateEventArgs
        Inherits EventArgs

        Public Sub New(ByVal NewPageNumber As Integer)
            Me.NewPageNumber = NewPageNumber
        End Sub

        Public ReadOnly Property NewPageNumber As Integer
    End Class

End Namespace

Namespace CrystalDecisions.CrystalReports.ViewerObjectModel

    Public Class PageObject
        Friend Sub New(ByVal Size As Size)
            Me.Size = Size
        End Sub

        Public ReadOnly Property Size As Size
    End Class

End Namespace
