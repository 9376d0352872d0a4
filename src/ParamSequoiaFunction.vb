' Edits the stored parameters of one action that calls a function chosen by name. The combo lists
' the "Sq_" methods found by reflection on SequoiaFunctions, and choosing one fills the grid with
' each parameter's name and type. LoadData reads the action's rows from SYS_ACTION_PARAM2, selects
' the stored function and writes the saved values into the grid's third column. SaveData writes
' back an "Id" row and a "Parameter" row. The combo and grid Tags hold the loaded rows, so saving
' updates those rows instead of adding new ones.
Option Compare Text
Imports System.Reflection

Public Class ParamSequoiaFunction
    Inherits PolymorpheRévolution.ParamAction

    Private _G As Guid
    Private _Dt As DataTable
    Private _Sq As SequoiaFunctions

    Public Overrides Sub Clear()
        CbFunction.SelectedItem = Nothing
        Dg.Rows.Clear()
        ' The rows of the action loaded before are let go, so SaveData adds those of the next one.
        CbFunction.Tag = Nothing
        Dg.Tag = Nothing
    End Sub

    Public Overrides Sub LoadData(G As Guid)
        _Sq = New SequoiaFunctions(Pold)
        LoadList()

        _G = G
        _Dt = Pold.GetDataQuery("SELECT * FROM SYS_ACTION_PARAM2 WHERE ID_ACTION = '" & G.ToString & "'", "SYS_ACTION_PARAM2", True, False, False)

        ' "Id" sorts before "Parameter", so the grid rows exist when the values are written.
        For Each r As DataRow In _Dt.Select("", "PARAMETRE")
            Try
                Select Case r("PARAMETRE")
                    Case "Id"
                        CbFunction.SelectedItem = PolymorpheRévolution.GlobalFunctions.Isnull(r("VALEUR"), Nothing)
                        CbFunction.Tag = r
                        ' The handler is called directly so the grid is rebuilt for the stored
                        ' function even if setting SelectedItem raised no change event.
                        CbFunction_SelectedIndexChanged(CbFunction, New EventArgs)

                    Case "Parameter"
                        Try
                            Dim valeur As String = r("VALEUR")
                            ' Values are written in order, so "a¥¥b" fills rows 0 to 2 with "a",
                            ' "" and "b". An extra value with no grid row throws, and the inner
                            ' Catch keeps the earlier values while Dg.Tag is still set.
                            Dim listparam() As String = valeur.Split("¥"c)
                            Dim i As Short = 0
                            For Each valparamitem As String In listparam
                                Dg.Item(2, i).Value = valparamitem
                                i += 1
                            Next
                        Catch ex As Exception
                        End Try
                        Dg.Tag = r

                End Select
            Catch
            End Try
        Next
    End Sub

    Public Overrides Sub SaveData()
        Dim row As DataRow = CbFunction.Tag
        ' With nothing loaded, a new row is added, so the first save of an action creates it.
        If row Is Nothing Then row = AddParameters("Id")
        row("VALEUR") = PolymorpheRévolution.GlobalFunctions.Isnull(CbFunction.SelectedItem, "")
        Pold.SaveDatarow(row, False, 0, "")

        row = Dg.Tag
        If row Is Nothing Then row = AddParameters("Parameter")
        Dim lparam As String = Nothing
        ' Each row adds its value and a "¥", and an empty cell adds only the "¥". Values "a",
        ' empty, "b" give "a¥¥b¥", trimmed below to "a¥¥b", the form LoadData splits.
        For i = 0 To Dg.Rows.Count - 1
            If Dg.Item(2, i).Value IsNot Nothing Then
                lparam += Dg.Item(2, i).Value
            End If
            lparam += "¥"
        Next

        If lparam <> "" Then
            If lparam.EndsWith("¥") Then lparam = lparam.Remove(lparam.Length - 1, 1)
        End If

        row("VALEUR") = PolymorpheRévolution.GlobalFunctions.Isnull(lparam, "")
        Pold.SaveDatarow(row, False, 0, "")
    End Sub

    Public Function AddParameters(Parametre As String) As DataRow
        ' LoadData must have run first, since the row uses _Dt and _G.
        Dim r = _Dt.NewRow
        r.Item("ID_ACTION") = _G
        r.Item("PARAMETRE") = Parametre
        r.Item("VALEUR") = ""

        _Dt.Rows.Add(r)

        Return r
    End Function

    Private Sub LoadList()
        ' GetMethods returns public methods, inherited ones included.
        Dim listmeth = _Sq.GetType.GetMethods
        CbFunction.Items.Clear()
        For Each m As System.Reflection.MemberInfo In listmeth
            If m.Name.StartsWith("Sq_") Then CbFunction.Items.Add(m.Name)
        Next
    End Sub

    Private Sub CbFunction_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CbFunction.SelectedIndexChanged
        Try
            ' With no selection GetMethod throws before the grid is cleared, so the Catch leaves
            ' the old rows in place.
            Dim mi As MethodInfo = _Sq.GetType.GetMethod(CbFunction.SelectedItem)
            Dim lparam As ParameterInfo() = mi.GetParameters

            Dg.Rows.Clear()
            For Each param As ParameterInfo In lparam
                Dg.Rows.Add()
                Dg.Rows(Dg.Rows.Count - 1).Cells(0).Value = param.Name
                Dg.Rows(Dg.Rows.Count - 1).Cells(1).Value = param.ParameterType.ToString
            Next
        Catch
        End Try
    End Sub

    Private Sub BtnQuery_Click(sender As Object, e As EventArgs) Handles BtnQuery.Click
        Try
            ' If no cell is selected, SelectedCells(0) throws and the Catch ignores the click.
            Dim w As New PolymorpheRévolution.PolyQueryEditor(Me.Pold, Dg.Item(2, Dg.SelectedCells(0).RowIndex).Value, True)
            If w.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dg.Item(2, Dg.SelectedCells(0).RowIndex).Value = w.Result
            End If
            w.Dispose()
        Catch
        End Try
    End Sub
End Class
