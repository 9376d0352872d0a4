Partial Public Class SequoiaFunctions

    ''' <summary>
    ''' Configures the order line of the current row (its LG_GLOBALE column), or its need when the row
    ''' has a BESOIN column, then reloads the screen.
    ''' </summary>
    Public Sub Sq_Config()
        Dim Pols = Polymorphe3.GlobalFunctions.Pols
        Dim Dr As DataRow = Pols.CurrentDatarow
        If Dr Is Nothing OrElse Not Dr.Table.Columns.Contains("LG_GLOBALE") Then Return
        Dim Cfg As New Config(_Pold.ConnnectionString, Pols)
        If Dr.Table.Columns.Contains("BESOIN") Then
            Cfg.Loaddata(Dr("LG_GLOBALE"), Dr("BESOIN"))
        Else
            Cfg.Loaddata(Dr("LG_GLOBALE"))
        End If
        If Cfg.ShowDialog() = DialogResult.OK Then Pols.CurrentPolymorphe.RefreshDatas()
    End Sub

    ''' <summary>
    ''' Edits the formula of the current cell of the current screen in the editor chosen in SelectSQLVB
    ''' (Yes: SQL, No: Visual Basic), and saves it on OK.
    ''' </summary>
    Public Sub Sq_Formule()
        Dim Pols = Polymorphe3.GlobalFunctions.Pols
        Dim Dr As DataRow = Pols.CurrentDatarow
        Dim Dg As DataGridView = Pols.CurrentPolyGrid?.Dg
        If Dr Is Nothing OrElse Dg.CurrentCell Is Nothing Then Return
        Dim Field As String = Dg.Columns(Dg.CurrentCell.ColumnIndex).DataPropertyName
        Dim Text As String = Dr(Field).ToString
        Dim S As New SelectSQLVB
        S.Txt.Text = Text
        Select Case S.ShowDialog()
            Case DialogResult.Yes
                Dim Q As New PolymorpheRévolution.PolyQueryEditor(_Pold, Text, True)
                If Q.ShowDialog() <> DialogResult.OK Then Return
                Text = Q.Result
            Case DialogResult.No
                Dim E As New CodeEditor(_Pold, Pols)
                E.LoadData()
                E.Result = Text
                If E.ShowDialog() <> DialogResult.OK Then Return
                Text = E.Result
            Case Else
                Return
        End Select
        Dr(Field) = Text
        _Pold.SaveDatarow(Dr)
        Pols.CurrentPolymorphe.RefreshDatas()
    End Sub
End Class
