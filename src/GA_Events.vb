' Prefills an appointment form: LoadData lists users who have a Google account and builds the
' subject and location from the current record's columns, and Ctrl+Enter presses OK. Option
' Compare Text makes string comparisons case-insensitive.
Option Compare Text

Public Class GA_Events

    Dim _Pold As PolyData.PolyData
    Dim _Pols As PolymorpheRévolution.Polymorphes

    Public Sub LoadData(Pold As PolyData.PolyData,Pols As PolymorpheRévolution.Polymorphes)
        _Pold = Pold
        _Pols = Pols

        ' Only users whose GOOGLE_COMPTE is neither null nor empty are returned, and the first
        ' column of each row fills the list.
        Dim dt As DataTable = Pold.GetDataQuery("SELECT UTILISATEUR FROM UTILISATEUR_RENSEIGNEMENTS WHERE ISNULL(GOOGLE_COMPTE,'') <> ''", Nothing, True, False, False)

        For Each DR As DataRow In dt.Rows
            LbUser.Items.Add(DR(0))
        Next


        If _Pols IsNot Nothing Then
            If _Pols.CurrentDatarow IsNot Nothing Then
                With _Pols.CurrentDatarow
                    If .Table.Columns.Contains("DESIGNATION") Then
                        TxtSubject.Text = "Rendez-vous avec " + _Pold.IsNull(.Item("DESIGNATION"), "")
                    End If
                    If .Table.Columns.Contains("CONTACT") Then
                        ' CONTACT is appended after a space, giving "Rendez-vous avec X Y".
                        ' Without a DESIGNATION column, the subject is the contact alone.
                        TxtSubject.Text = IIf(TxtSubject.Text = "", "", TxtSubject.Text + " ") + _Pold.IsNull(.Item("CONTACT"), "")
                    End If
                    If .Table.Columns.Contains("ADRESSE") Then
                        ' Line breaks in the address become spaces, so the location stays on one
                        ' line.
                        TxtWhere.Text = _Pold.IsNull(.Item("ADRESSE"), "").ToString.Replace(vbCrLf, " ")
                    End If
                    If .Table.Columns.Contains("VILLE") Then
                        TxtWhere.Text = IIf(TxtWhere.Text = "", "", TxtWhere.Text + " ") + _Pold.IsNull(.Item("VILLE"), "")
                    End If
                End With
            End If
        End If

    End Sub

    Private Sub GA_Events_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Ctrl+Enter submits the form by raising the OK button's click.
        If e.Control And e.KeyCode = Keys.Return Then
            BtnOk.PerformClick
        End If
    End Sub
End Class
