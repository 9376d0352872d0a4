Partial Public Class SequoiaFunctions

    ''' <summary>
    ''' Calculates the needs of the order headers of the rows selected on the current screen (its
    ''' ET_GLOBAL column), then reloads the screen.
    ''' </summary>
    Public Sub Sq_Calcul_Besoin()
        Dim Pols = Polymorphe3.GlobalFunctions.Pols
        Dim Ids As Object = "{$ET_GLOBAL}"
        Pols.GetValue(Ids, False)
        Dim Dt As New DataTable
        Dt.Columns.Add("ET_GLOBAL", GetType(Guid))
        Dim G As Guid
        For Each Id As String In CStr(Ids).Split(","c).Distinct
            If Guid.TryParse(Id.Trim("'"c), G) Then Dt.Rows.Add(G)
        Next
        If Dt.Rows.Count = 0 Then Return
        Dim B As New C_Besoin_Graphique(_Pold.ConnnectionString, Nothing, Nothing)
        B.Calcul(Dt)
        B.ShowDialog()
        Pols.CurrentPolymorphe.RefreshDatas()
    End Sub

    ''' <summary>
    ''' Explodes the article of the current row alone (on the user's system header), then shows the
    ''' needs found.
    ''' </summary>
    Public Sub Sq_Calcul_Besoin_Article()
        Dim Pols = Polymorphe3.GlobalFunctions.Pols
        Dim Dr As DataRow = Pols.CurrentDatarow
        If Dr Is Nothing OrElse Not Dr.Table.Columns.Contains("ARTICLE") Then Return
        Dim B As New C_Besoin_Graphique(_Pold.ConnnectionString, Nothing, Nothing)
        B.Calcul_Besoin_Systéme(Dr("ARTICLE").ToString, True)
        If Not B.Bg.IsBusy Then Return
        B.ShowDialog()
        Pols.LoadPolymorphe("BESOIN_EN_TETE", "TYPE = 'Système' AND CREATEUR = USER_NAME()")
    End Sub

    ''' <summary>Calculates the net needs: forecast manufacturing orders for each stock shortfall.</summary>
    Public Sub Sq_Calcul_Besoin_Net()
        Dim N As New C_Besoin_Net(_Pold)
        N.StartCalcul()
        N.ShowDialog()
        Polymorphe3.GlobalFunctions.Pols.LoadPolymorphe("BESOIN_EN_TETE", "TYPE = 'OF Prévisionnel' AND CREATEUR = USER_NAME()")
    End Sub
End Class
