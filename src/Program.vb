' Runs the Samarkand form as the Windows Forms application and appends error reports to a file
' next to the executable. UI-thread exceptions go to Sequoia_HandledException and other unhandled
' ones go to Sequoia_UnhandledException, and both log through WriteErrorEvent.
Imports System.Threading
Imports System.Windows.Forms
Module Program
    Private Declare Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Int32, ByVal nYDest As Int32, ByVal nWidth As Int32, ByVal nHeight As Int32, ByVal hdcSrc As IntPtr, ByVal nXSrc As Int32, ByVal nYSrc As Int32, ByVal dwRop As Int32) As Long

    Private Skd As Samarkand
    <STAThread()>
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(True)
        ' This must be set before any window is created, so that UI-thread exceptions raise
        ' ThreadException instead of ending the process.
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        AddHandler Application.ThreadException, AddressOf Sequoia_HandledException
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf Sequoia_UnhandledException
        Try
            Skd = Samarkand
            Application.Run(Skd)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erreur grave, 'l'application va redémarrer", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' An exception escaping Application.Run is shown to the user and then the application
            ' starts again.
            Application.Restart()
        End Try

    End Sub
    Public Sub Sequoia_HandledException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        If (e.Exception Is Nothing) Then
            WriteErrorEvent("Erreur d'application", "Pas d'objet dans l'erreur")
        Else
            WriteErrorEvent("Erreur d'application", e.Exception.Message)
        End If
    End Sub
    Public Sub Sequoia_UnhandledException(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)

        If (e.ExceptionObject Is Nothing) Then
            WriteErrorEvent("Erreur Non Gérée", "Pas d'objet dans l'erreur")
        Else
            ' ToString carries the exception type and stack trace, which Message alone would not.
            WriteErrorEvent("Erreur Non Gérée", e.ExceptionObject.ToString())
        End If
    End Sub

    Private Sub WriteErrorEvent(ByVal ErrType As String, ByVal ErrMsg As String)

        Try
            ' The True argument appends rather than overwrites. If this write fails, the entry and
            ' the failure's message go to err.log instead, and a second failure is swallowed so
            ' that logging never throws from inside a handler.
            My.Computer.FileSystem.WriteAllText(Application.StartupPath + "\Erreur.txt", ErrType + "-" + ErrMsg + vbCrLf, True)
        Catch ex As Exception
            Try
                My.Computer.FileSystem.WriteAllText(Application.StartupPath + "\err.log", ErrType + vbCrLf + ErrMsg + vbCrLf + ex.Message + vbCrLf, True)
            Catch
            End Try

        End Try

    End Sub
End Module
