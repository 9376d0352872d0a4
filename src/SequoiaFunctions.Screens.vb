Partial Public Class SequoiaFunctions

    ''' <summary>Duplicates the article of the current row, then reloads the screen.</summary>
    Public Sub Sq_Duplique_Article()
        Dim Pols = Polymorphe3.GlobalFunctions.Pols
        Dim Dr As DataRow = Pols.CurrentDatarow
        If Dr Is Nothing OrElse Not Dr.Table.Columns.Contains("ARTICLE") OrElse IsDBNull(Dr("ARTICLE")) Then Return
        Using F As New Duplique_Article
            F.LoadData(_Pold, Dr("ARTICLE"))
            If F.ShowDialog() = DialogResult.OK Then Pols.CurrentPolymorphe.RefreshDatas()
        End Using
    End Sub

    ''' <summary>
    ''' Creates an event from the current row in the agenda of each chosen user: a row of
    ''' GOOGLE_AGENDA for the user's Google account, that table standing in for Google's agenda.
    ''' </summary>
    Public Sub Sq_GA_Events()
        Using F As New GA_Events
            F.LoadData(_Pold, Polymorphe3.GlobalFunctions.Pols)
            If F.ShowDialog() <> DialogResult.OK Then Return
            Dim Accounts = _Pold.GetDataQuery("SELECT UTILISATEUR, GOOGLE_COMPTE FROM UTILISATEUR_RENSEIGNEMENTS").Rows.Cast(Of DataRow)
            Dim Agenda = _Pold.GetDataQuery("SELECT * FROM GOOGLE_AGENDA WHERE 1 = 0", "GOOGLE_AGENDA")
            For Each U As String In F.LbUser.SelectedItems
                Dim Dr = Agenda.Rows.Add()
                Dr("COMPTE") = Accounts.First(Function(A) A("UTILISATEUR") = U)("GOOGLE_COMPTE")
                Dr("OBJET") = F.TxtSubject.Text
                Dr("LIEU") = F.TxtWhere.Text
                Dr("DESCRIPTION") = F.TxtDescription.Text
                Dr("DEBUT") = If(F.CbAllDay.Checked, F.DPStart.Value.Date, F.DPStart.Value)
                Dr("FIN") = If(F.CbAllDay.Checked, F.DPEnd.Value.Date, F.DPEnd.Value)
                Dr("JOURNEE") = If(F.CbAllDay.Checked, 1S, 0S)
                _Pold.SaveDatarow(Dr)
            Next
        End Using
    End Sub

    ''' <summary>Adds or deletes time sheet entries for the staff or workshops selected on the current screen.</summary>
    Public Sub Sq_Generateur_Saisie()
        Dim P = Polymorphe3.GlobalFunctions.Pols.CurrentPolymorphe
        If P Is Nothing Then Return
        Using F As New Generateur_Saisie
            F.LoadData(_Pold, P)
            If Not F.IsDisposed Then F.ShowDialog()
        End Using
    End Sub

    ''' <summary>Edits the stock selection criteria (saved as "Gestion_Stock:Parametres Selection").</summary>
    Public Sub Sq_Gestion_Stock()
        Using F As New Gestion_Stock
            F.Init(_Pold)
            F.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Installs the database of SEQUOIA_PR.MDF found in DataDirectory, the folder that ClickOnce
    ''' gives a deployed program (unset otherwise).
    ''' </summary>
    Public Sub Sq_Finalisation(Optional DataDirectory As String = "")
        If DataDirectory <> "" Then AppDomain.CurrentDomain.SetData("DataDirectory", DataDirectory)
        Dim Main = Polymorphe3.GlobalFunctions.SequoiaForm
        Dim Running = Main IsNot Nothing AndAlso Not Main.IsDisposed
        Using F As New Finalisation
            F.ShowDialog()
        End Using
        ' Its errors end the program with Application.Exit, which under Mono closes every window but
        ' posts its quit to the destroyed main window, leaving the process running: it is ended here.
        If Running AndAlso Main.IsDisposed Then Environment.Exit(0)
    End Sub
End Class
