' Duplicates an article through a dialog. LoadData must run first, because it stores the data
' layer and source code that the Valider handler reuses. It suggests a new code, shows the source
' designation and restores each checkbox from a configuration entry keyed by "Duplique_Article_"
' plus the control name. Validation refuses an existing code, saves the checkboxes under the same
' keys, runs the duplication procedure and closes with OK.
Option Compare Text

Imports PolyData.PolyData

Public Class Duplique_Article

    Dim _Pold As PolyData.PolyData
    Dim _Article As String

    Friend Sub LoadData(Pold As PolyData.PolyData, Article As String)

        _Pold = Pold
        _Article = Article

        LblTitre.Text = "Duplication à partir de l'article : " & _Article

        Try
            ' Doubling single quotes keeps the code inside the SQL literal. If the suggestion
            ' fails, the source code is shown instead, and validation rejects it until the user
            ' changes it.
            TxtArticle.Text = _Pold.GetDataScalar("SELECT dbo.Duplique_Article_New_Code('" & _Article.Replace("'", "''") & "')", False, True)
        Catch ex As Exception
            TxtArticle.Text = _Article
        End Try
        ' A missing setting counts as "True", so every option starts checked on first use.
        ChkArticle.Checked = _Pold.IsNull(_Pold.GetConfig("Duplique_Article_" & ChkArticle.Name), "True")
        ChkTarif.Checked = _Pold.IsNull(_Pold.GetConfig("Duplique_Article_" & ChkTarif.Name), "True")
        ChkNomenclature.Checked = _Pold.IsNull(_Pold.GetConfig("Duplique_Article_" & ChkNomenclature.Name), "True")
        ChkConfig.Checked = _Pold.IsNull(_Pold.GetConfig("Duplique_Article_" & ChkConfig.Name), "True")
        ChkIndice.Checked = _Pold.IsNull(_Pold.GetConfig("Duplique_Article_" & ChkIndice.Name), "True")
        TxtDésignation.Text = _Pold.GetDataScalar("SELECT DESIGNATION FROM ARTICLE WHERE ARTICLE = '" & _Article.Replace("'", "''") & "'", False, False)

    End Sub

    Private Sub BtnValider_Click(sender As Object, e As EventArgs) Handles BtnValider.Click

        If _Pold.GetDataScalar("SELECT Count(*) FROM ARTICLE WHERE ARTICLE = '" & TxtArticle.Text.Replace("'", "''") & "'", False, False) > 0 Then
            MsgBox("Ce Code Article existe déjà")
        Else
            _Pold.SaveConfig("Duplique_Article_" & ChkArticle.Name, ChkArticle.Checked.ToString)
            _Pold.SaveConfig("Duplique_Article_" & ChkTarif.Name, ChkTarif.Checked.ToString)
            _Pold.SaveConfig("Duplique_Article_" & ChkNomenclature.Name, ChkNomenclature.Checked.ToString)
            _Pold.SaveConfig("Duplique_Article_" & ChkConfig.Name, ChkConfig.Checked.ToString)
            _Pold.SaveConfig("Duplique_Article_" & ChkIndice.Name, ChkIndice.Checked.ToString)
            ' Each checked option is sent as 1 and each unchecked one as 0. The designation is
            ' whatever the user left in the text box.
            _Pold.ExecuteQuery("EXEC Duplique_Article @ARTICLE_BASE = '" & _Article.Replace("'", "''") & "', @ARTICLE = '" & TxtArticle.Text.Replace("'", "''") & "', @TARIF = " + IIf(ChkTarif.Checked, "1", "0") + ", @NOMENCLATURE = " + IIf(ChkNomenclature.Checked, "1", "0") + ", @DESIGNATION = '" + TxtDésignation.Text.Replace("'", "''") + "', @CONFIG = " + IIf(ChkConfig.Checked, "1", "0") + ", @INDICE = " + IIf(ChkIndice.Checked, "1", "0"), False, 0)
            Me.DialogResult = DialogResult.OK
        End If

    End Sub

End Class
