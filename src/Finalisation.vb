' Installs the SEQUOIA_PR database into a folder the user picks. Start copies SEQUOIA_PR.MDF from
' the AppDomain DataDirectory into that folder and attaches it on the chosen SQL Server instance.
' CopyFichier then writes every SYS_FICHIERS row out as a file under the folder, points three
' SYS_PARAMETRE paths at it, and writes Config.txt beside the executable. Most failures show a
' message and call Application.Exit. Option Compare Text makes VB's = and <> string operators here
' case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports System.IO

Public Class Finalisation

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Dlg As New FolderBrowserDialog
        Dlg.Description = "Veuillez renseigner le dossier dans lequel vous souhaitez installer la base de données" & vbCrLf & _
            "ATTENTION : Vous ne devez pas choisir un dossier se trouvant dans Documents and Settings (Bureau, Mes Documents ...)"
        Dlg.RootFolder = Environment.SpecialFolder.MyComputer
        Dlg.ShowNewFolderButton = True
        ' The dialog reopens after each rejected choice, until the user picks an allowed folder or
        ' cancels; cancelling leaves TxtPath unchanged.
        While Dlg.ShowDialog = Windows.Forms.DialogResult.OK
            ' The forbidden prefix is the parent of My Documents, so "C:\Documents and
            ' Settings\User\My Documents" gives "C:\Documents and Settings\User", and any folder
            ' in that profile is refused.
            If Dlg.SelectedPath.StartsWith(My.Computer.FileSystem.SpecialDirectories.MyDocuments.Substring(0, My.Computer.FileSystem.SpecialDirectories.MyDocuments.LastIndexOf("\"))) = True Then
                MsgBox("Vous avez sélectionné un chemin se trouvant dans le dossier de l'utilisateur windows. Ceci n'est pas autorisé ici." & vbCrLf & _
                    "Veuillez indiquer un autre chemin.")
            Else
                'c'est le bon chemin
                TxtPath.Text = Dlg.SelectedPath
                Exit While
            End If
        End While
        Dlg.Dispose()
    End Sub

    Private Sub Finalisation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'valeurs proposées par défaut
        TxtPath.Text = "C:\Base SQL 2005"
        TxtInstanceSQL.Text = ".\SQLEXPRESS"

    End Sub

    Private Sub BtnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStart.Click
        ' GetData returns an Object, converted to String here. When DataDirectory is not set,
        ' execution reaches the else branch's message and exit.
        Dim DossierBase As String = AppDomain.CurrentDomain.GetData("DataDirectory")
        'vérification du chemin de destination
        If IO.Directory.Exists(TxtPath.Text) = False Then IO.Directory.CreateDirectory(TxtPath.Text)

        If DossierBase <> "" Then
            Dim FInfoSource As New IO.FileInfo(DossierBase & "\SEQUOIA_PR.MDF")
            Dim FInfoDest As New IO.FileInfo(TxtPath.Text & "\SEQUOIA_PR.MDF")
            ' The copy runs only when the source exists and the destination does not, so an MDF
            ' already at the destination is never overwritten.
            If FInfoSource.Exists() And FInfoDest.Exists = False Then
                TsInfo.Text = "Recopie des Informations de la base de données, Veuillez patientez..."
                ' This copy is outside the Try blocks, so an IO failure here is not caught by
                ' their handlers.
                FInfoSource.CopyTo(FInfoDest.FullName, False)
                Try
                    'attachement des fichiers de la base de données
                    TsInfo.Text = "Attachement de la base de données"
                    ' The connection uses master with Windows authentication to run sp_attach_db.
                    ' The database is attached as SEQUOIA_PR, the catalog CopyFichier later
                    ' connects to.
                    Dim MaConnection As New SqlConnection("Data Source=" & TxtInstanceSQL.Text & ";Initial Catalog=master;Integrated Security=True;Connect Timeout=30")
                    MaConnection.Open()
                    Try
                        Dim MaCommandSQL As SqlCommand = MaConnection.CreateCommand
                        MaCommandSQL.CommandText = "EXEC sp_attach_db 'SEQUOIA_PR', @Fichier"
                        MaCommandSQL.Parameters.AddWithValue("@Fichier", FInfoDest.FullName)
                        MaCommandSQL.ExecuteNonQuery()
                        ' DialogResult becomes OK only when both the attach and CopyFichier
                        ' complete. CopyFichier either returns True or throws into the handler
                        ' below.
                        If CopyFichier() Then
                            DialogResult = Windows.Forms.DialogResult.OK
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message)
                        Application.Exit()
                    End Try
                    ' Application.Exit returns to its caller, so after a failure this Close and
                    ' the final Me.Close still run.
                    MaConnection.Close()
                Catch ex As Exception
                    MsgBox(ex.Message & "L'application va se fermer")
                    Application.Exit()
                End Try

            Else
                MsgBox("Problème de Recopie de Fichier" & vbCrLf & _
                       "soit le fichier de destination existe déjà, soit le fichier d'origine n'a pas été télécharger correctement, l'application va se fermer")
                Application.Exit()
            End If
        Else
            MsgBox("Problème d'instanciation, l'application va se fermer")
            Application.Exit()
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs only after the attach succeeds, because it reads and updates tables inside the newly
    ''' attached SEQUOIA_PR.
    ''' </summary>
    Private Function CopyFichier() As Boolean
        'Cette fonction recopie tous les fichiers joints (bases access, fichier pdf, etc...)
        TSPb.Style = ProgressBarStyle.Marquee
        TsInfo.Text = "Recopie des fichiers de Bases"
        Dim MaConnexionSql As New SqlClient.SqlConnection("Integrated Security=SSPI;data source=" & TxtInstanceSQL.Text & ";initial catalog=SEQUOIA_PR;persist security info=True;user id=;workstation id=" & My.Computer.Name & ";packet size=4096")
        Dim MySQLC As New SqlClient.SqlCommand("SELECT * FROM SYS_FICHIERS", MaConnexionSql)
        Dim MyDA As New SqlClient.SqlDataAdapter(MySQLC)
        Dim MyDT As New DataTable("Fichiers")
        MaConnexionSql.Open()
        ' Every row, including the CONTENU contents, is loaded into memory before any file is
        ' written.
        MyDA.Fill(MyDT)
        MaConnexionSql.Close()
        Dim Dr As DataRow
        Dim Str As String
        For Each Dr In MyDT.Rows
            Str = Dr("FICHIER")
            Dim CheminUnitaire As String = TxtPath.Text
            ' For a FICHIER of "Etats\Doc\a.pdf" under "C:\Base SQL 2005", the loop creates
            ' "C:\Base SQL 2005\Etats" and then "...\Etats\Doc", stopping when only "a.pdf"
            ' remains. A name starting with "\" creates no folders.
            Do While Str.IndexOf("\") > 0
                CheminUnitaire &= "\" & Str.Substring(0, Str.IndexOf("\"))
                If IO.Directory.Exists(CheminUnitaire) = False Then IO.Directory.CreateDirectory(CheminUnitaire)
                Str = Str.Substring(Str.IndexOf("\") + 1)
            Loop
            LoadFileFromDB(Dr, "CONTENU", TxtPath.Text + "\" + Dr("FICHIER"))
        Next
        ' One command and one parameter serve all three updates: only CommandText and the value
        ' change, and the connection is reopened for each.
        MySQLC.CommandText = "UPDATE SYS_PARAMETRE SET VALEUR = @Valeur WHERE SYS_PARAMETRE = 'chemin_Etat'"
        MySQLC.Parameters.AddWithValue("@Valeur", TxtPath.Text & "\Etats")
        MaConnexionSql.Open()
        MySQLC.ExecuteNonQuery()
        MaConnexionSql.Close()
        MySQLC.CommandText = "UPDATE SYS_PARAMETRE SET VALEUR = @Valeur WHERE SYS_PARAMETRE = 'chemin_Aide'"
        MySQLC.Parameters("@Valeur").Value = TxtPath.Text & "\Aide"
        MaConnexionSql.Open()
        MySQLC.ExecuteNonQuery()
        MaConnexionSql.Close()
        MySQLC.CommandText = "UPDATE SYS_PARAMETRE SET VALEUR = @Valeur WHERE SYS_PARAMETRE = 'chemin_Sauvegarde'"
        MySQLC.Parameters("@Valeur").Value = TxtPath.Text
        MaConnexionSql.Open()
        MySQLC.ExecuteNonQuery()
        MaConnexionSql.Close()
        TSPb.Style = ProgressBarStyle.Blocks

        ' Config.txt is replaced each time: two empty lines, then "instance/SEQUOIA_PR" with no
        ' trailing newline, e.g. ".\SQLEXPRESS/SEQUOIA_PR".
        Dim Ecriture As New IO.StreamWriter(Application.StartupPath & "\Config.txt")
        Ecriture.WriteLine()
        Ecriture.WriteLine()
        Ecriture.Write(TxtInstanceSQL.Text & "/SEQUOIA_PR")
        Ecriture.Flush()
        Ecriture.Close()

        ' Any failure above surfaces as an exception caught in BtnStart_Click, not as a False
        ' result.
        Return True
    End Function
    ''' <summary>
    ''' Bytes go straight to the writer's BaseStream, so they are stored unchanged with no text
    ''' encoding, and any existing file is overwritten.
    ''' </summary>
    Private Function LoadFileFromDB(ByVal Dr As DataRow, ByVal FieldName As String, ByVal Filename As String) As Boolean
        ' Prepare a file stream to write the file taken from the database
        Dim fsOutPut As New System.IO.StreamWriter(Filename)
        ' The field must hold a byte array; a null CONTENU makes this conversion throw, and the
        ' exception reaches BtnStart_Click's handler.
        Dim cBytes() As Byte = Dr(FieldName)
        fsOutPut.BaseStream.Write(cBytes, 0, cBytes.Length)
        fsOutPut.Flush()
        ' Make sure it is closed properly, in case of further queries/load
        fsOutPut.Close()
    End Function

End Class
