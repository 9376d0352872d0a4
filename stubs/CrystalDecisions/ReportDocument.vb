' A stand-in for the Crystal Reports engine (CrystalDecisions.CrystalReports.Engine), written from its
' callers in src/ (Gutemberg*.vb, Etat.vb). It renders nothing: a report file is plain text, one
' "Key=Value" a line, other lines ignored, and SaveAs writes it back in the same form:
'   Server=127.0.0.1                           server of the report's SQL connection
'   Database=SQPX_DEMO                         its database
'   Table=ET_GLOBAL                            a table on that connection, one line each
'   Parameter=Debut;DateField;Date de début;01/01/2024|02/01/2024
'                                              name;value type;prompt text;default values split by "|"
'   Selection={ET_GLOBAL.ID} = 1               record selection formula
' The "output" of a report (viewer, export, print) is its name and parameter values as the same text.
Namespace CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Implements IDisposable

        ''' <summary>One entry per PrintToPrinter call: the report text, then copies, collation and printer.</summary>
        Public Shared ReadOnly Printed As New List(Of String)

        Private _FilePath As String = ""
        Private _IsLoaded As Boolean

        Public ReadOnly Property DataDefinition As New DataDefinition
        Public ReadOnly Property Database As New Database
        Public ReadOnly Property DataSourceConnections As New List(Of ConnectionInfo)
        Public ReadOnly Property PrintOptions As New PrintOptions
        Public Property RecordSelectionFormula As String = ""

        Public Sub Load(ByVal FileName As String, Optional ByVal OpenMethod As OpenReportMethod = OpenReportMethod.OpenReportByDefault)
            ' The file is read whole here, so opening by temporary copy and by default are the same.
            If Not IO.File.Exists(FileName) Then Throw New LoadSaveReportException("Load report failed: " & FileName)
            Dim Lines() As String = IO.File.ReadAllLines(FileName)
            DataSourceConnections.Clear()
            Database.Tables.Clear()
            DataDefinition.ParameterFields.Clear()
            RecordSelectionFormula = ""
            For Each Line As String In Lines
                Dim I As Integer = Line.IndexOf("="c)
                If I < 0 Then Continue For
                Dim Value As String = Line.Substring(I + 1).Trim
                Select Case Line.Substring(0, I).Trim
                    Case "Server" : Connection.ServerName = Value
                    Case "Database" : Connection.DatabaseName = Value
                    Case "Table" : Database.Tables.Add(New Table(Value, New TableLogOnInfo(Connection)))
                    Case "Selection" : RecordSelectionFormula = Value
                    Case "Parameter"
                        Dim Parts() As String = Value.Split(";"c)
                        Dim P As ParameterFieldDefinition = DataDefinition.ParameterFields(Parts(0).Trim)
                        If Parts.Length > 1 AndAlso Parts(1) <> "" Then P.ValueType = CType([Enum].Parse(GetType(FieldValueType), Parts(1)), FieldValueType)
                        If Parts.Length > 2 AndAlso Parts(2) <> "" Then P.PromptText = Parts(2)
                        If Parts.Length > 3 AndAlso Parts(3) <> "" Then
                            For Each V As String In Parts(3).Split("|"c)
                                P.DefaultValues.Add(New ParameterDiscreteValue With {.Value = V})
                            Next
                        End If
                End Select
            Next
            _FilePath = FileName
            _IsLoaded = True
        End Sub

        Private Function Connection() As ConnectionInfo
            If DataSourceConnections.Count = 0 Then DataSourceConnections.Add(New ConnectionInfo)
            Return DataSourceConnections(0)
        End Function

        Public ReadOnly Property IsLoaded As Boolean
            Get
                Return _IsLoaded
            End Get
        End Property

        Public ReadOnly Property FilePath As String
            Get
                Return _FilePath
            End Get
        End Property

        Public ReadOnly Property FileName As String
            Get
                Return _FilePath
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileNameWithoutExtension(_FilePath)
            End Get
        End Property

        ''' <summary>Like the real engine, a refresh discards the parameter values given so far.</summary>
        Public Sub Refresh()
            For Each P As ParameterFieldDefinition In DataDefinition.ParameterFields
                P.ApplyCurrentValues(New ParameterValues)
            Next
        End Sub

        Public Sub SetDatabaseLogon(ByVal User As String, ByVal Password As String)
            For Each C As ConnectionInfo In DataSourceConnections
                C.SetLogon(User, Password)
            Next
        End Sub

        Public Sub VerifyDatabase()
            If Not _IsLoaded Then Throw New LoadSaveReportException("No report loaded")
            For Each T As Table In Database.Tables
                If T.LogOnInfo.ConnectionInfo.ServerName = "" Or T.LogOnInfo.ConnectionInfo.DatabaseName = "" Then
                    Throw New LoadSaveReportException("Table " & T.Name & " has no database")
                End If
            Next
        End Sub

        Public Sub SaveAs(ByVal FileName As String, Optional ByVal Format As ReportFileFormat = ReportFileFormat.CrystalReport)
            Dim Sb As New System.Text.StringBuilder
            For Each C As ConnectionInfo In DataSourceConnections
                Sb.AppendLine("Server=" & C.ServerName)
                Sb.AppendLine("Database=" & C.DatabaseName)
            Next
            For Each T As Table In Database.Tables
                Sb.AppendLine("Table=" & T.Name)
            Next
            For Each P As ParameterFieldDefinition In DataDefinition.ParameterFields
                Sb.AppendLine("Parameter=" & P.Name & ";" & P.ValueType.ToString & ";" & P.PromptText & ";" & P.DefaultValues.Joined)
            Next
            If RecordSelectionFormula <> "" Then Sb.AppendLine("Selection=" & RecordSelectionFormula)
            IO.File.WriteAllText(FileName, Sb.ToString)
        End Sub

        ''' <summary>What the report shows: its name, then each parameter with its current values.</summary>
        Friend Function Text() As String
            Dim Sb As New System.Text.StringBuilder
            Sb.AppendLine("Report=" & Name)
            For Each P As ParameterFieldDefinition In DataDefinition.ParameterFields
                Sb.AppendLine(P.Name & "=" & P.CurrentValues.Joined)
            Next
            Return Sb.ToString
        End Function

        Public Sub ExportToDisk(ByVal FormatType As ExportFormatType, ByVal FileName As String)
            IO.File.WriteAllText(FileName, Text() & "Format=" & FormatType.ToString & Environment.NewLine)
        End Sub

        Public Sub PrintToPrinter(ByVal nCopies As Integer, ByVal Collated As Boolean, ByVal StartPageN As Integer, ByVal EndPageN As Integer)
            Printed.Add(Text() & "Copies=" & nCopies & Environment.NewLine & "Collated=" & Collated & Environment.NewLine & "Printer=" & PrintOptions.PrinterName & Environment.NewLine)
        End Sub

        Public Sub Close()
            _IsLoaded = False
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class DataDefinition
        Public ReadOnly Property ParameterFields As New ParameterFieldDefinitions
    End Class

    ''' <summary>Parameters by position or by name; a name not yet known is created on first use.</summary>
    Public Class ParameterFieldDefinitions
        Inherits List(Of ParameterFieldDefinition)

        Default Public Overloads ReadOnly Property Item(ByVal Name As String) As ParameterFieldDefinition
            Get
                Dim P As ParameterFieldDefinition = Find(Function(x) String.Equals(x.Name, Name, StringComparison.OrdinalIgnoreCase))
                If P Is Nothing Then
                    P = New ParameterFieldDefinition(Name)
                    Add(P)
                End If
                Return P
            End Get
        End Property
    End Class

    Public Class ParameterFieldDefinition
        Private _Current As New ParameterValues

        Friend Sub New(ByVal Name As String)
            Me.Name = Name
            PromptText = Name
        End Sub

        Public ReadOnly Property Name As String
        ''' <summary>Empty for a parameter of the main report; this stand-in has no subreports.</summary>
        Public ReadOnly Property ReportName As String = ""
        Public Property ValueType As FieldValueType = FieldValueType.StringField
        Public Property PromptText As String
        Public ReadOnly Property DiscreteOrRangeKind As DiscreteOrRangeKind = DiscreteOrRangeKind.DiscreteValue
        Public ReadOnly Property DefaultValues As New ParameterValues

        ''' <summary>A copy: values count only once given back to ApplyCurrentValues.</summary>
        Public ReadOnly Property CurrentValues As ParameterValues
            Get
                Return New ParameterValues(_Current)
            End Get
        End Property

        Public Sub ApplyCurrentValues(ByVal Values As ParameterValues)
            _Current = New ParameterValues(Values)
        End Sub
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New List(Of Table)
    End Class

    Public Class Table
        Friend Sub New(ByVal Name As String, ByVal LogOnInfo As TableLogOnInfo)
            Me.Name = Name
            Me.LogOnInfo = LogOnInfo
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property LogOnInfo As TableLogOnInfo
    End Class

    Public Class PrintOptions
        Public Property PrinterName As String = ""
    End Class

    Public Class LoadSaveReportException
        Inherits Exception

        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

End Namespace
