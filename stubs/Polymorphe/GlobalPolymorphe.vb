' Stand-in for the maker's GlobalPolymorphe (shared state of the running Polymorphes controls) and
' for the small framework controls the main window names (PolyHelp, PolyReportDesign, PolyPrint2),
' written from their callers in src/Samarkand.vb.
Namespace Polymorphe3
    Public Class GlobalPolymorphe
        Public Shared LPols As New List(Of PolymorpheRévolution.Polymorphes)
        Public Shared PHelp As PolyHelp

        ''' <summary>Empties the Temp folder of the program.</summary>
        Public Shared Sub ClearTemp()
            Dim D = IO.Path.Combine(Application.StartupPath, "Temp")
            If Not IO.Directory.Exists(D) Then Return
            For Each F In IO.Directory.GetFiles(D)
                Try
                    IO.File.Delete(F)
                Catch
                End Try
            Next
        End Sub

        Public Shared Function GetCellByRowColum(P As PolymorpheRévolution.PolyGrid, Row As Integer, Column As Integer) As PolymorpheRévolution.PolyCell
            Return New PolymorpheRévolution.PolyCell With {.Row = Row, .Column = Column, .FieldName = P.Dg.Columns(Column).DataPropertyName}
        End Function

        ''' <summary>Makes the current cell the selection.</summary>
        Public Shared Sub BuildSelectedZoneByCurrentCell(P As PolymorpheRévolution.PolyGrid)
            Dim C = P.CurrentCell
            If C Is Nothing Then Return
            P.SelectedZones.Add(New Rectangle(C.Column, C.Row, 1, 1))
            P.Dg.ClearSelection()
            P.Dg(C.Column, C.Row).Selected = True
        End Sub

        ''' <summary>Runs a query whose values are given as parameters @p0, @p1…</summary>
        Friend Shared Function Query(Sql As String, TableName As String, ParamArray Values() As Object) As DataTable
            Return PolymorpheRévolution.GlobalFunctions.Pold.GetDataQuery(Sql, TableName, True, True, False, Nothing, Values)
        End Function
    End Class

    ''' <summary>The news panel: News.rtf of the program's folder.</summary>
    Public Class PolyHelp
        Inherits UserControl
        Public Sp As New SplitContainer With {.Dock = DockStyle.Fill}
        Private Rtb As New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True}

        Public Sub New()
            Sp.Panel2.Controls.Add(Rtb)
            Controls.Add(Sp)
        End Sub

        Public Sub LoadDataNews()
            Rtb.LoadFile(IO.Path.Combine(Application.StartupPath, "News.rtf"))
        End Sub
    End Class

    ''' <summary>The report designer: nothing opens one here, the main window only tests for it.</summary>
    Public Class PolyReportDesign
        Inherits UserControl
    End Class

    ''' <summary>The print preview: keys typed in the main window reach it.</summary>
    Public Class PolyPrint2
        Inherits UserControl
        Public Sub PolyPrint_KeyDown(e As KeyEventArgs)
            OnKeyDown(e)
        End Sub
    End Class
End Namespace
