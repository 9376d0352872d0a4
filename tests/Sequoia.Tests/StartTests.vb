Imports System.Threading

Public Class StartTests
    ''' <summary>The main window opens on the base of Config.txt and restores the bounds it saved on closing.</summary>
    Public Sub SamarkandOpensOnTheBaseAndRestoresItsBounds()
        Dim S As New Sequoia.Samarkand
        S.Show()
        ' Pumps pending window messages so the shown form has settled before its title and status
        ' text are checked.
        Application.DoEvents()
        Check(S.Text.StartsWith("Séquoia PX TEST, serveur : 127.0.0.1,54329, utilisateur : dbo - Version "), S.Text)
        Same("Bienvenue dans Séquoia", S.SSt_Infos.Text)
        ' Set to Normal first so the bounds set next are the window's own rather than those of a
        ' maximized state.
        S.WindowState = FormWindowState.Normal
        S.SetDesktopBounds(40, 50, 700, 500)
        S.Close()
        ' A fresh instance must come back at 40, 50, 700 by 500, the bounds saved when the
        ' previous one closed.
        S = New Sequoia.Samarkand
        S.Show()
        Application.DoEvents()
        Same(New Rectangle(40, 50, 700, 500), S.DesktopBounds)
        S.Close()
    End Sub

    Public Sub AnErrorWhileRunningIsWrittenToErreurTxt()
        Dim F = Path.Combine(Application.StartupPath, "Erreur.txt")
        ' Removing an earlier file lets the exact-text comparison below see only this exception's
        ' output.
        If File.Exists(F) Then File.Delete(F)
        ' The handler is called directly with a null sender, as the thread exception event would
        ' pass it.
        Sequoia.Program.Sequoia_HandledException(Nothing, New ThreadExceptionEventArgs(New Exception("panne")))
        Same("Erreur d'application-panne" & vbCrLf, File.ReadAllText(F))
    End Sub
End Class
