' A stand-in for the Crystal Reports shared types (CrystalDecisions.Shared), written from their callers
' in src/ (Gutemberg*.vb) and the engine stand-in beside this file.
Namespace CrystalDecisions.Shared

    Public Class ParameterDiscreteValue
        Public Property Value As Object
    End Class

    Public Class ParameterValues
        Inherits List(Of ParameterDiscreteValue)

        Public Sub New()
        End Sub

        Friend Sub New(ByVal Values As IEnumerable(Of ParameterDiscreteValue))
            MyBase.New(Values)
        End Sub

        Friend Function Joined() As String
            Return String.Join("|", ConvertAll(Function(v) Convert.ToString(v.Value)))
        End Function
    End Class

    ''' <summary>
    ''' Only discrete values exist here, while the real enum also has RangeValue and
    ''' DiscreteAndRangeValue.
    ''' </summary>
    Public Enum DiscreteOrRangeKind
        DiscreteValue
    End Enum

    ''' <summary>
    ''' Only four value types, while the real enum also has NumberField, CurrencyField and
    ''' TimeField.
    ''' </summary>
    Public Enum FieldValueType
        StringField
        DateField
        DateTimeField
        BooleanField
    End Enum

    Public Enum OpenReportMethod
        OpenReportByDefault
        OpenReportByTempCopy
    End Enum

    ''' <summary>
    ''' Only four export formats, fewer than the real enum offers.
    ''' </summary>
    Public Enum ExportFormatType
        PortableDocFormat
        Excel
        WordForWindows
        HTML40
    End Enum

    Public Enum ReportFileFormat
        CrystalReport
    End Enum

    Public Enum ConnectionInfoType
        SQL
    End Enum

    ''' <summary>The report's SQL connection; its tables share it through their TableLogOnInfo.</summary>
    Public Class ConnectionInfo
        Public Property Type As ConnectionInfoType = ConnectionInfoType.SQL
        Public Property ServerName As String = ""
        Public Property DatabaseName As String = ""
        Public Property UserID As String = ""
        Public Property Password As String = ""
        Public Property IntegratedSecurity As Boolean

        Public Sub SetConnection(ByVal Server As String, ByVal Database As String, ByVal IntegratedSecurity As Boolean)
            ServerName = Server
            DatabaseName = Database
            Me.IntegratedSecurity = IntegratedSecurity
        End Sub

        Public Sub SetConnection(ByVal Server As String, ByVal Database As String, ByVal User As String, ByVal Password As String)
            SetConnection(Server, Database, False)
            SetLogon(User, Password)
        End Sub

        Public Sub SetLogon(ByVal User As String, ByVal Password As String)
            UserID = User
            Me.Password = Password
        End Sub
    End Class

    Public Class TableLogOnInfo
        Friend Sub New(ByVal ConnectionInfo As ConnectionInfo)
            Me.ConnectionInfo = ConnectionInfo
        End Sub

        Public ReadOnly Property ConnectionInfo As ConnectionInfo
    End Class

End Namespace
