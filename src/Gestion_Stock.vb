' Edits a set of stock-selection filters that persist as one comma-separated config string, with
' Option Compare Text making string tests such as the Select Case on control names ignore case.
' Init must run first: it keeps the data object every handler uses, bounds the date picker and
' refills the fields from the saved string. Each link label opens a lookup dialog filled by a
' query and copies the chosen value into its text box. BtnOk writes the fields back under the same
' key, in the order Init reads them.
Option Compare Text
Imports PolymorpheRévolution

Public Class Gestion_Stock
    ''' <summary>
    ''' Assigned only in Init, so the link and OK handlers rely on Init having been called.
    ''' </summary>
    Private _Pold As PolyData.PolyData
    Public Sub Init(ByVal Pold As PolyData.PolyData)

        _Pold = Pold
        ' Setting Dtp.Value below this minimum raises an exception, which the Try around the saved
        ' date catches.
        Dtp.MinDate = _Pold.GetDate

        Dim CSV As String = _Pold.GetConfig("Gestion_Stock:Parametres Selection")
        If CSV <> "" Then
            ' OK doubles the quotes of each field; they are made single again here.
            Dim S() As String = CSV.Replace("''", "'").Split(","c)
            ' Fields 8 and 9 are optional, so only 8 are required; their reads sit in their own
            ' Try blocks, so a saved string of 8 fields fills the first eight controls and leaves
            ' the location box and net-requirement checkbox as they are.
            If S.Length >= 8 Then
                TxtTypeArticle.Text = S(0)
                TxtFamille.Text = S(1)
                TxtSousFamille.Text = S(2)
                TxtArticle.Text = S(3)
                TxtCommande.Text = S(4)
                TxtFournisseur.Text = S(5)
                Try
                    ' A date that fails to parse or falls before MinDate ends up in the Catch.
                    Dtp.Value = Date.ParseExact(S(6), "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
                Catch
                    Dtp.Value = Today.AddYears(10)
                End Try
                Try
                    ' Reads the "True"/"False" text written by ChMvt.Checked.ToString; an
                    ' unreadable value leaves the checkbox unchanged.
                    ChMvt.Checked = CBool(S(7))
                Catch

                End Try

                Try
                    TxtLocalisation.Text = S(8)
                Catch

                End Try

                Try
                    ChCalcBesNet.Checked = CBool(S(9))
                Catch

                End Try
            End If
        End If

    End Sub

    Private Sub LINK_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ARTICLE.LinkClicked, COMMANDE.LinkClicked, FAMILLE.LinkClicked, SOUS_FAMILLE.LinkClicked, FOURNISSEUR.LinkClicked, TYPE_ARTICLE.LinkClicked, LOCALISATION.LinkClicked
        Dim SQL_ST As String = ""
        ' The clicked link's control name picks both the lookup query here and the target text box
        ' below.
        Select Case sender.name
            Case "TYPE_ARTICLE"
                SQL_ST = "SELECT " &
"ARTICLE_TYPE Type " &
"FROM " &
"ARTICLE_TYPE"
            Case "FAMILLE"
                SQL_ST = "SELECT " &
"FAMILLE, " &
"DESIGNATION " &
"FROM " &
"FAMILLE"
            Case "SOUS_FAMILLE"
                ' The {FAMILLE} placeholder is filled from TxtFamille after the query is resolved.
                SQL_ST = "SELECT " &
"SOUS_FAMILLE, " &
"DESIGNATION " &
"FROM " &
"SOUS_FAMILLE " &
"WHERE " &
"FAMILLE IN ('{FAMILLE}')"
            Case "ARTICLE"
                SQL_ST = "SELECT " &
"ARTICLE, " &
"DESIGNATION " &
"FROM " &
"ARTICLE"
            Case "COMMANDE"
                SQL_ST = "SELECT " &
"E.REF_INTERNE, " &
"E.DESIGNATION_AD1, " &
"E.TYPE " &
"FROM " &
"ET_GLOBAL E " &
"INNER JOIN " &
"FLUX_TYPE F " &
"ON " &
"E.TYPE = F.FLUX_TYPE " &
"WHERE " &
"F.INFLUENCE_RESERVATION = -1"
            Case "FOURNISSEUR"
                SQL_ST = "SELECT " &
"TIERS, " &
"DESIGNATION " &
"FROM " &
"TIERS " &
"WHERE " &
"TYPE = 'Fournisseur'"
            Case "LOCALISATION"
                SQL_ST = "SELECT " &
"LOCALISATION, " &
"DESIGNATION " &
"FROM " &
"LOCALISATION " &
"ORDER BY LOCALISATION"

        End Select
        ' The built query is passed as the default under a key made from the link name, and the
        ' returned text is used in its place.
        SQL_ST = GlobalFunctions.LoadParameter(_Pold, "Gestion_Stock_" + sender.name, SQL_ST)
        Dim Cb As PolyComboBox = New PolyComboBox(_Pold.ConnnectionString)
        ' This runs after LoadParameter, so a returned query can use the placeholder too; quotes
        ' are doubled and each "|" becomes "','", so "A|B" gives FAMILLE IN ('A','B').
        If sender.name = "SOUS_FAMILLE" Then SQL_ST = SQL_ST.Replace("{FAMILLE}", TxtFamille.Text.Replace("'", "''").Replace("|", "','"))
        Cb.LoadData(SQL_ST)
        ' The text boxes change only when the dialog closes with OK.
        If Cb.ShowDialog = DialogResult.OK Then
            Select Case sender.name
                Case "TYPE_ARTICLE"
                    TxtTypeArticle.Text = Cb.Result
                Case "FAMILLE"
                    TxtFamille.Text = Cb.Result
                Case "SOUS_FAMILLE"
                    TxtSousFamille.Text = Cb.Result
                Case "ARTICLE"
                    TxtArticle.Text = Cb.Result
                Case "COMMANDE"
                    TxtCommande.Text = Cb.Result
                Case "FOURNISSEUR"
                    TxtFournisseur.Text = Cb.Result
                Case "LOCALISATION"
                    TxtLocalisation.Text = CStr(Cb.Result)
            End Select
        End If
        ' Disposed whether or not a value was chosen.
        Cb.Dispose()
    End Sub
    Private Sub BtnOk_Click(sender As System.Object, e As System.EventArgs) Handles BtnOk.Click

        ' The field order must match the indices read in Init, from 0 for type through 9 for net
        ' requirements. The date is written as dd/MM/yyyy and read back in that form. Quotes are
        ' doubled here and made single again when read back.
        Dim S As String = TxtTypeArticle.Text.Replace("'", "''") & "," &
                          TxtFamille.Text.Replace("'", "''") & "," &
                          TxtSousFamille.Text.Replace("'", "''") & "," &
                          TxtArticle.Text.Replace("'", "''") & "," &
                          TxtCommande.Text.Replace("'", "''") & "," &
                          TxtFournisseur.Text.Replace("'", "''") & "," &
                          Dtp.Value.ToString("dd/MM/yyyy") & "," &
                          ChMvt.Checked.ToString & "," &
                          TxtLocalisation.Text.Replace("'", "''") & "," &
                          ChCalcBesNet.Checked.ToString

        ' Same key that Init reads, so the next Init restores these values.
        _Pold.SaveConfig("Gestion_Stock:Parametres Selection", S)

    End Sub

    ''' <summary>
    ''' Setting Text to Nothing leaves the box empty, so the field is saved as an empty entry
    ''' between commas.
    ''' </summary>
    Private Sub BtnClearTypeArticle_Click(sender As System.Object, e As System.EventArgs) Handles BtnClearTypeArticle.Click
        TxtTypeArticle.Text = Nothing
    End Sub

    Private Sub BtnClearFamille_Click(sender As System.Object, e As System.EventArgs) Handles BtnClearFamille.Click
        TxtFamille.Text = Nothing
    End Sub

    Private Sub BtnClearSousFamille_Click(sender As System.Object, e As System.EventArgs) Handles BtnClearSousFamille.Click
        TxtSousFamille.Text = Nothing
    End Sub

    Private Sub BtnClearArticle_Click(sender As System.Object, e As System.EventArgs) Handles BtnClearArticle.Click
        TxtArticle.Text = Nothing
    End Sub

    Private Sub BtnClearCommande_Click(sender As System.Object, e As System.EventArgs) Handles BtnClearCommande.Click
        TxtCommande.Text = Nothing
    End Sub

    Private Sub BtnClearFournisseur_Click(sender As System.Object, e As System.EventArgs) Handles BtnClearFournisseur.Click
        TxtFournisseur.Text = Nothing
    End Sub

    Private Sub BtnClearLocalisation_Click(sender As Object, e As EventArgs) Handles BtnClearLocalisation.Click
        TxtLocalisation.Text = ""
    End Sub
End Class
