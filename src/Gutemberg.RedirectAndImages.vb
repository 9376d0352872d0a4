' Option Compare Text makes string = and <> in this file ignore case. The code repoints Crystal
' Reports documents at the server and database of a PolyData connection and fills an IMAGE table
' with picture bytes for reports to show. RedirReport either refreshes only the credentials of SQL
' connections or, when the first table points elsewhere or Force is set, rewrites server and
' database and hands the document to Save_Report. Save_Report rewrites the file and reloads it.
' LoadImage turns each row of a query into IMAGE rows, from image files via ConvertImage or from a
' QR code via GetBarCode2D, GetImg2D and TestBarCode2D. Progress goes to status text throughout.
Option Compare Text

Imports CrystalDecisions.Shared
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms
Imports PolyData
Imports PolymorpheRévolution

' ReSharper disable once CheckNamespace
Partial Public Class Gutemberg
    Inherits System.Windows.Forms.UserControl

#Region "Delegates"
    Public Delegate Sub FunctionPersoEventHandler(ByVal Cr As CrystalReportViewer, ByVal Rp As ReportDocument)
    ''' <summary>
    ''' The value is passed ByRef so a handler can overwrite it in place for the caller to read
    ''' back.
    ''' </summary>
    Public Delegate Sub GetValueEventHandler(ByRef Value As String)
    Public Delegate Sub PrintEventHandler()

#End Region

#Region "Enumerators"
    ' ReSharper disable InconsistentNaming
    Public Enum _ListZoom
        Largeur
        Page
        Manuel
    End Enum

    ' ReSharper restore InconsistentNaming
#End Region

    ''' <summary>
    ''' Returns True when the report needed nothing or was repointed, False after showing an error.
    ''' With User set, only the credentials of SQL connections are refreshed. Otherwise a report
    ''' without tables is returned unchanged, and table 0 alone decides between full repointing plus
    ''' saving and a credential refresh.
    ''' </summary>
    Public Function RedirReport(ByRef Rp As ReportDocument, Optional ByRef SaveReport As Boolean = False, Optional ByVal User As Boolean = False, Optional ByVal ConnectionString As String = "", Optional ByVal Force As Boolean = False) As Boolean

        ' A new PolyData is built from ConnectionString on each call; its User, PassWord, Server,
        ' DataBase and WinCnx supply every connection setting below.
        Dim _Pold As PolyData.PolyData = New PolyData.PolyData(ConnectionString)
        _Pols.StatusInformation.Text = "Redirection de l'état " & Rp.Name

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Dim I As Integer

        Dim User_Name As String = _Pold.User
        ' A session user reported as dbo, in any case, logs on as sa instead.
        If User_Name.ToLower = "dbo" Then User_Name = "sa"
        Try
            If User Then
                For I = 0 To Rp.DataSourceConnections.Count - 1
                    If Rp.DataSourceConnections(I).Type = ConnectionInfoType.SQL Then

                        ' WinCnx selects Windows integrated security; otherwise a SQL login with
                        ' the PolyData user and password is applied.
                        If _Pold.WinCnx Then
                            Rp.DataSourceConnections(I).IntegratedSecurity = True
                        Else
                            Rp.DataSourceConnections(I).IntegratedSecurity = False
                            Rp.DataSourceConnections(I).SetLogon(User_Name, _Pold.PassWord)
                        End If
                    End If

                Next I
                ' This early return skips the final status update, so the status keeps its
                ' redirect message.
                RedirReport = True
                Exit Function

            End If

            ' A report with no tables has no connection to redirect and counts as success.
            If Rp.Database.Tables.Count = 0 Then 'Rapport sans tables
                RedirReport = True
                Exit Function
            Else
                ' Or evaluates all three operands, so table 0's LogOnInfo is read even when Force
                ' is True. Names compare case-insensitively: a report built on SRV1/BASE against
                ' target srv1/base goes to the credential-only branch.
                If Force Or Rp.Database.Tables.Item(0).LogOnInfo.ConnectionInfo.DatabaseName.ToUpper <> _Pold.DataBase.ToUpper Or
                    Rp.Database.Tables.Item(0).LogOnInfo.ConnectionInfo.ServerName.ToUpper <> _Pold.Server.ToUpper Then
                    For I = 0 To Rp.DataSourceConnections.Count - 1
                        If Rp.DataSourceConnections(I).Type = ConnectionInfoType.SQL Then
                            If _Pold.WinCnx Then
                                ' The True argument asks for integrated security, so no user or
                                ' password is passed.
                                Rp.DataSourceConnections(I).SetConnection(_Pold.Server, _Pold.DataBase, True)
                            Else
                                Rp.DataSourceConnections(I).IntegratedSecurity = False
                                Rp.DataSourceConnections(I).SetConnection(_Pold.Server, _Pold.DataBase, User_Name, _Pold.PassWord)
                            End If
                        End If

                    Next I

                    ' Only this branch writes the file, so reports already pointing at the target
                    ' are never saved again.
                    Save_Report(Rp, _Pold)

                Else
                    ' Server and database already match, so only the logon of each SQL connection
                    ' is set.
                    For I = 0 To Rp.DataSourceConnections.Count - 1
                        If Rp.DataSourceConnections(I).Type = ConnectionInfoType.SQL Then
                            If _Pold.WinCnx Then
                                Rp.DataSourceConnections(I).IntegratedSecurity = True
                            Else
                                Rp.DataSourceConnections(I).IntegratedSecurity = False
                                Rp.DataSourceConnections(I).SetLogon(User_Name, _Pold.PassWord)
                            End If
                        End If

                    Next I
                End If
            End If
        Catch ex As Exception
            ' Any failure while setting connections is shown to the user and reported as False.
            Windows.Forms.MessageBox.Show("Erreur dans la redirection de l'état " & Rp.Name & vbNewLine & ex.Message)
            RedirReport = False
            Exit Function
        End Try
        _Pols.StatusInformation.Text = "Terminé"
        RedirReport = True
        _Pold = Nothing
    End Function

    ''' <summary>
    ''' Writes the redirected report to a sibling "_Sv" file and then copies it over the original.
    ''' Close comes first to release the document before its file is overwritten. When the copy
    ''' fails, the "_Sv" file, redirected, is loaded in its place.
    ''' </summary>
    Private Sub Save_Report(ByRef Rp As ReportDocument, ByVal _Pold As PolyData.PolyData)

        ' Sauvegarde du fichier .rpt 20/03/2018
        Try
            ' FilePath is where the document was loaded from; it is both the copy target and the
            ' base of the _Sv name.
            Dim S As String = Rp.FilePath
            ' The extension is matched whatever its case: "ETAT.RPT" gives "ETAT_Sv.rpt".
            Dim Sv As String = Replace(S, ".rpt", "_Sv.rpt", , , CompareMethod.Text)

            ' Saving writes the connection settings made by RedirReport into the new file.
            Rp.SaveAs(Sv, ReportFileFormat.CrystalReport)
            Rp.Close()

            Try
                File.Copy(Sv, S, True)
                ' The _Sv file is deleted only after the copy succeeds, so a failed copy leaves it
                ' on disk to be loaded.
                File.Delete(Sv)
            Catch ex As Exception
                S = Sv
                _Pols.StatusInformation.Text = "Problème de recopie de l'état " & Rp.Name & " vérifiez vos droits sur le dossier Séquoia"
            End Try
            ' The reloaded document is a fresh instance of the file, so credentials are applied to
            ' it again below.
            Rp.Load(S)
            Dim I As Integer
            For I = 0 To Rp.DataSourceConnections.Count - 1
                If Rp.DataSourceConnections(I).Type = ConnectionInfoType.SQL Then
                    If _Pold.WinCnx Then
                        Rp.DataSourceConnections(I).IntegratedSecurity = True
                    Else
                        Rp.DataSourceConnections(I).IntegratedSecurity = False
                        ' SetDatabaseLogon acts on the whole report, so it runs once per SQL
                        ' connection with the same values; dbo maps to sa, compared
                        ' case-insensitively under Option Compare Text.
                        Rp.SetDatabaseLogon(CType(IIf(_Pold.User = "dbo", "sa", _Pold.User), String), _Pold.PassWord)
                    End If
                End If
            Next
        Catch ex As Exception
            ' A failure in saving, reloading or setting logons only changes the status text;
            ' RedirReport still goes on to report success.
            _Pols.StatusInformation.Text = "Problème de recopie de l'état " & Rp.Name & " vérifiez vos droits sur le dossier Séquoia"

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the IMAGE rows for the current user from SQLString's results. Column 0 is the ID
    ''' written to each IMAGE row. A non-null column 1 containing a backslash is a folder plus file
    ''' pattern; a null column 1 yields a QR code row. Columns from index 2 on are copied into
    ''' same-named IMAGE columns, and columns 2 and 3 also give width and height in centimetres.
    ''' </summary>
    Public Sub LoadImage(ByVal SQLString As String, ByVal _Pold As PolyData.PolyData, ByVal Pols As Polymorphes)


        ' Earlier rows whose UTILISATEUR matches the SQL Server session user, given by
        ' USER_NAME(), are removed before new ones are written.
        _Pold.ExecuteQuery("DELETE IMAGE WHERE UTILISATEUR = USER_NAME()", False, 0)
        Dim Dt As DataTable = _Pold.GetDataQuery(SQLString, Nothing, True, False, True)
        ' A failed query ends the call before any status text changes.
        If Dt Is Nothing Then Exit Sub

        Pols.StatusInformation.Text = "Copie des Fichiers Image"
        ' The IMAGE table supplies the column layout for NewRow and receives each added row.
        Dim DtImage As DataTable = _Pold.GetData("IMAGE", Nothing, Nothing, 0, True, True)
        If DtImage Is Nothing Then Exit Sub

        Dim I As Integer
        Dim J As Integer
        Dim Im() As Byte
        Dim N_R As DataRow
        Dim Rot As String = ""
        Dim RV, RH As Integer
        Dim WI, HE As Integer


        For I = 0 To Dt.Rows.Count - 1


            Pols.StatusInformation.Text = "Copie des Fichiers Image"

            ' Example: row I = 3 of 8 gives CInt(37.5) = 38; inside the loop the value never
            ' reaches 100.
            Pols.StatusProgression.Value = CInt(I / Dt.Rows.Count * 100)
            If IsDBNull(Dt.Rows(I).Item(1)) = False Then
                ' A non-null column 1 without a backslash produces no row at all.
                If Dt.Rows(I).Item(1).ToString.Contains("\") = True Then

                    ' WI and HE are declared outside the loop; with two or fewer columns they keep
                    ' their initial 0, so ConvertImage leaves the size unchanged.
                    If Dt.Columns.Count > 2 Then
                        If IsNumeric(Dt.Rows(I).Item(2)) Then WI = CInt(Dt.Rows(I).Item(2)) Else WI = 0
                    End If
                    If Dt.Columns.Count > 3 Then
                        If IsNumeric(Dt.Rows(I).Item(3)) Then HE = CInt(Dt.Rows(I).Item(3)) Else HE = 0
                    End If

                    ' Missing optional columns fall back to no rotation and resolution 0, which
                    ' ConvertImage reads as 150.
                    If Dt.Columns.Contains("ROTATION") Then
                        Rot = _Pold.IsNull(Dt.Rows(I).Item("ROTATION"), "")
                    Else
                        Rot = ""
                    End If

                    If Dt.Columns.Contains("RESOLUTION_VERTICALE") Then
                        RV = _Pold.IsNull(Dt.Rows(I).Item("RESOLUTION_VERTICALE"), 0)
                    Else
                        RV = 0
                    End If
                    If Dt.Columns.Contains("RESOLUTION_HORIZONTALE") Then
                        RH = _Pold.IsNull(Dt.Rows(I).Item("RESOLUTION_HORIZONTALE"), 0)
                    Else
                        RH = 0
                    End If
                    ' Example: C:\Img\A12*.jpg splits into folder C:\Img and pattern A12*.jpg.
                    Dim rSource As String = Dt.Rows(I).Item(1).ToString.Substring(0, Dt.Rows(I).Item(1).ToString.LastIndexOf("\"))
                    Dim rPattern As String = Dt.Rows(I).Item(1).ToString.Substring(Dt.Rows(I).Item(1).ToString.LastIndexOf("\") + 1)
                    If Directory.Exists(rSource) Then
                        ' Each matching file becomes its own IMAGE row sharing the same ID; a
                        ' folder with no match adds nothing.
                        For Each Fichier As String In Directory.GetFiles(rSource, rPattern)
                            ' ConvertImage returns Nothing for unreadable files; the IMAGE column
                            ' is then left unset rather than cleared.
                            Im = ConvertImage(Fichier, WI, HE, Rot, RV, RH)
                            N_R = DtImage.NewRow
                            N_R.Item("ID") = Dt.Rows(I).Item(0)
                            N_R.Item("UTILISATEUR") = _Pold.User

                            If N_R.Table.Columns.Contains("ID_IMAGE") = True Then
                                ' Each file row gets its own new Guid when the IMAGE table has
                                ' that column.
                                N_R.Item("ID_IMAGE") = Guid.NewGuid
                            End If

                            If Dt.Columns.Count > 2 Then
                                For J = 2 To Dt.Columns.Count - 1
                                    ' Only columns also present in IMAGE are copied; a value that
                                    ' cannot be stored is shown in a message and the rest still
                                    ' copy.
                                    If N_R.Table.Columns.Contains(Dt.Columns(J).ColumnName) = True Then
                                        Try
                                            N_R.Item(Dt.Columns(J).ColumnName) = Dt.Rows(I).Item(Dt.Columns(J).ColumnName)
                                        Catch ex As Exception
                                            PolyMessage(ex.Message, "Polymorphe 2.0", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                        End Try

                                    End If

                                Next
                            End If
                            If (Im IsNot Nothing) = True Then
                                N_R.Item("IMAGE") = Im
                            End If

                            Try
                                ' The row is added locally and then saved; errors here only reach
                                ' the debug output, and the loop continues.
                                DtImage.Rows.Add(N_R)
                                _Pold.SaveDatarow(N_R, True, 0, "")
                            Catch ex As Exception
                                Debug.Print(ex.Message)

                            End Try


                        Next

                    End If
                End If
            Else
                ' A null column 1 means the picture is a QR code built from CODE_BARRE_2D.
                Dim Bmp As System.Drawing.Bitmap

                Try
                    N_R = DtImage.NewRow
                    N_R.Item("ID") = Dt.Rows(I).Item(0)
                    ' Without a CODE_BARRE_2D column the row is saved with a null IMAGE; with the
                    ' column but no valid code, IMAGE keeps its default.
                    If Dt.Columns.Contains("CODE_BARRE_2D") Then
                        Bmp = GetBarCode2D(_Pold.IsNull(Dt.Rows(I)("CODE_BARRE_2D"), ""))
                        If Bmp IsNot Nothing Then
                            ' The code round-trips through CB2D.Bmp in the startup folder,
                            ' overwritten for each row, then is read back at 150 dpi with its
                            ' pixel size kept.
                            Bmp.Save(IO.Path.Combine(Application.StartupPath, "CB2D.Bmp"))

                            Im = ConvertImage(IO.Path.Combine(Application.StartupPath, "CB2D.Bmp"), 0, 0, "", 150, 150)

                            N_R.Item("IMAGE") = Im
                            Bmp.Dispose()
                            Bmp = Nothing
                        End If

                    Else
                        N_R.Item("IMAGE") = DBNull.Value
                    End If

                    N_R.Item("UTILISATEUR") = _Pold.User

                    ' A failed add or save here is ignored without any message.
                    Try
                        DtImage.Rows.Add(N_R)
                        _Pold.SaveDatarow(N_R, True, 0, "")

                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' Errors in building the QR row are shown and the loop moves on to the next
                    ' row.
                    MsgBox("Err 2D - " & ex.Message)

                End Try
            End If
        Next

        DtImage.Dispose()
        DtImage = Nothing
        Dt.Dispose()
        Dt = Nothing
        Im = Nothing
        Pols.StatusInformation.Text = "Copie des Fichiers Terminée"
    End Sub


    ''' <summary>
    ''' An empty Data, in any case, returns Nothing. Otherwise the code is rendered repeatedly until
    ''' TestBarCode2D accepts it; rejected bitmaps are disposed, and the call returns Nothing once
    ''' the attempt count reaches 25.
    ''' </summary>
    Public Function GetBarCode2D(ByVal Data As String) As Bitmap
        Dim B As Bitmap = Nothing
        Dim OK As Boolean = False
        Dim QTy As Integer
        If Data = "" Then Return Nothing
        Do Until OK
            B = CType(GetImg2D(Data), Bitmap)
            OK = TestBarCode2D(B)
            If Not OK Then B.Dispose()
            QTy = QTy + 1
            If QTy = 25 Then Return Nothing
        Loop


        Return B
    End Function

    Public Function GetImg2D(ByVal Data As String) As Image

        Dim q As OnBarcode.Barcode.QRCode = New OnBarcode.Barcode.QRCode
        ' QR alphanumeric mode encodes only upper-case letters, digits and a few symbols, so the
        ' text is upper-cased first.
        q.Data = UCase(Data)
        q.DataMode = OnBarcode.Barcode.QRCodeDataMode.AlphaNumeric
        q.Version = OnBarcode.Barcode.QRCodeVersion.V1
        ' Level H is the highest QR error-correction level.
        q.ECL = OnBarcode.Barcode.QRCodeECL.H
        q.ProcessTilde = True
        q.UOM = OnBarcode.Barcode.UnitOfMeasure.PIXEL
        ' With pixels as the unit and zero margins, each module is 3 pixels and the image holds
        ' only the symbol.
        q.X = 3.0
        q.LeftMargin = 0.0
        q.RightMargin = 0.0
        q.TopMargin = 0.0
        q.BottomMargin = 0.0
        q.Resolution = 96
        q.Rotate = OnBarcode.Barcode.Rotate.Rotate0

        Return q.drawBarcode()


    End Function

    ''' <summary>
    ''' Accepts the bitmap only when every pixel is opaque pure black or pure white, checked through
    ''' each colour's text form; any other shade rejects it. An exception while scanning is
    ''' swallowed and counted as acceptance.
    ''' </summary>
    Public Function TestBarCode2D(ByVal Bmp As Bitmap) As Boolean
        Dim C As Color

        Try

            For J As Integer = 0 To Bmp.Width - 1
                For i As Integer = 0 To Bmp.Height - 1
                    C = Bmp.GetPixel(J, i)
                    If C.ToString <> "Color [A=255, R=0, G=0, B=0]" And C.ToString <> "Color [A=255, R=255, G=255, B=255]" Then
                        Return False
                    End If
                Next
            Next
        Catch
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Loads an image file, optionally resizes and rotates it, and returns encoded bytes, or
    ''' Nothing if the file is missing or a step fails. Width and Height are centimetres turned into
    ''' pixels at the image's resolution capped by the requested one; 0 keeps the original size.
    ''' Example: a 300 dpi file, resolution 0 and Width 10 gives CInt(10 / 2.54 * 150) = 591 pixels.
    ''' </summary>
    Public Function ConvertImage(ByVal FileName As String, _
                                 Optional ByVal Width As Integer = 0, _
                                 Optional ByVal Height As Integer = 0,
                                 Optional ByVal RotationType As String = "",
                                 Optional ByVal VerticalResolution As Integer = 150,
                                 Optional ByVal HorizontalResolution As Integer = 150) As Byte()

        Dim BMS As MemoryStream

        If File.Exists(FileName) = False Then Return Nothing
        ' A resolution of 0 stands for the default of 150.
        If VerticalResolution = 0 Then VerticalResolution = 150
        If HorizontalResolution = 0 Then HorizontalResolution = 150
        Dim B, C As Bitmap
        Try


            B = New Bitmap(FileName)
            Dim RV As Single = B.VerticalResolution
            Dim RH As Single = B.HorizontalResolution
            ' The file's own resolution is used when lower, so low-resolution images are not
            ' scaled up.
            If RV > VerticalResolution Then RV = VerticalResolution
            If RH > HorizontalResolution Then RH = HorizontalResolution


            If Width = 0 Then
                Width = B.Width
            Else
                Width = CInt(Width / 2.54 * RH)
            End If
            If Height = 0 Then
                Height = B.Height
            Else
                Height = CInt(Height / 2.54 * RV)
            End If

            ' GetThumbnailImage requires this callback; Abort always returns False.
            Dim F As Image.GetThumbnailImageAbort
            F = New Image.GetThumbnailImageAbort(AddressOf Abort)


            BMS = New MemoryStream

            Try
                ' The thumbnail is copied into a new Bitmap before Th is disposed; if resizing
                ' fails, C becomes B itself.
                Using Th As Image = B.GetThumbnailImage(Width, Height, F, IntPtr.Zero)
                    C = New Bitmap(Th)
                End Using

            Catch ex As Exception
                C = B
            End Try

            ' Unknown rotation values leave the image as it is; WH90 and WH270 rotate only
            ' landscape images, turning them upright.
            Select Case RotationType.ToUpper
                Case "90"
                    C.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case "180"
                    C.RotateFlip(RotateFlipType.Rotate180FlipNone)

                Case "270"
                    C.RotateFlip(RotateFlipType.Rotate270FlipNone)

                Case "WH90"
                    'Si l'image est plus large que haute alors tourner à 90
                    If C.Width > C.Height Then C.RotateFlip(RotateFlipType.Rotate90FlipNone)

                Case "WH270"
                    'Si l'image est plus large que haute alors tourner à 270
                    If C.Width > C.Height Then C.RotateFlip(RotateFlipType.Rotate270FlipNone)

            End Select
            Try

                ' The last three characters choose the encoding: epg covers .jpeg, iff covers
                ' .tiff, and wmf is re-encoded as BMP. Other extensions keep the bitmap's
                ' RawFormat.
                Select Case FileName.Substring(FileName.Length - 3).ToLower
                    Case "wmf"
                        C.Save(BMS, System.Drawing.Imaging.ImageFormat.Bmp)
                    Case "jpg"
                        C.Save(BMS, System.Drawing.Imaging.ImageFormat.Jpeg)
                    Case "epg"
                        C.Save(BMS, System.Drawing.Imaging.ImageFormat.Jpeg)
                    Case "bmp"
                        C.Save(BMS, System.Drawing.Imaging.ImageFormat.Bmp)
                    Case "gif"
                        C.Save(BMS, System.Drawing.Imaging.ImageFormat.Gif)
                    Case "ico"
                        C.Save(BMS, System.Drawing.Imaging.ImageFormat.Icon)
                    Case "png"
                        C.Save(BMS, System.Drawing.Imaging.ImageFormat.Png)

                    Case "tif"
                        C.Save(BMS, System.Drawing.Imaging.ImageFormat.Tiff)
                    Case "iff"
                        C.Save(BMS, System.Drawing.Imaging.ImageFormat.Tiff)
                    Case "emf" 'Meta Fichier
                        C.Save(BMS, System.Drawing.Imaging.ImageFormat.Emf)
                    Case Else
                        C.Save(BMS, C.RawFormat)
                End Select

            Catch ex As Exception
                Debug.Print(ex.Message & vbNewLine & "Fichier : " & FileName)
                BMS.Dispose()
                B.Dispose()
                C.Dispose()
                Return Nothing
            End Try


            ' GetBuffer returns the stream's whole internal array, whose length can exceed the
            ' stream's Length.
            Dim Bff() As Byte = BMS.GetBuffer
            BMS.Close()
            BMS.Dispose()
            BMS = Nothing

            B.Dispose()
            B = Nothing
            C.Dispose()
            C = Nothing

            Return Bff

        Catch ex As Exception
            Debug.Print(ex.Message & vbNewLine & "Fichier : " & FileName)
            Return Nothing
        End Try


    End Function


    ''' <summary>
    ''' Callback handed to GetThumbnailImage; returning False never cancels.
    ''' </summary>
    Public Function Abort() As Boolean


        Return False

    End Function

End Class

''' <summary>
''' Holds per-report export, mail and print settings in public fields, each copied one-to-one from
''' the constructor parameter of the same name.
''' </summary>
Public Class Cr_Tag
    Public _ExportNameOrigine As String '<Ch1 ExportName:
    Public _SubjectOrigine As String ' <Ch1 Subject: 
    Public _BodyOrigine As String '<Ch1 Body: 
    Public _ExportPDFName As String '<PrintPDF
    Public _SubjectMail As String '<MailSubject: 
    Public _BodyMail As String '<MailBody: 
    Public _MailTo As String '<MailTo: 
    Public _DocAssociates As String '<DocAssociate: 
    Public _ShortName As String '<ShortName: 
    Public _LongName As String '<LongName: 
    Public _Nombre_Copie As Integer
    Public _Assemblées As Boolean
    Public _TraceImprim As String
    Public _CC As String
    Public _CCi As String

    Public Sub New(
            ExportNameOrigine As String, '<Ch1 ExportName:
            SubjectOrigine As String, ' <Ch1 Subject: 
            BodyOrigine As String, '<Ch1 Body: 
            ExportPDFName As String, '<PrintPDF
            SubjectMail As String, '<MailSubject: 
            BodyMail As String, '<MailBody: 
            MailTo As String, '<MailTo: 
            DocAssociates As String, '<DocAssociate: 
            ShortName As String, '<ShortName: 
            LongName As String, '<LongName: 
            Nombre_Copie As Integer,
            Assemblées As Boolean,
            TraceImprim As String,
            CC As String,
            CCi As String)

        _ExportNameOrigine = ExportNameOrigine
        _SubjectOrigine = SubjectOrigine
        _BodyOrigine = BodyOrigine
        _ExportPDFName = ExportPDFName
        _SubjectMail = SubjectMail
        _BodyMail = BodyMail
        _MailTo = MailTo
        _DocAssociates = DocAssociates
        _ShortName = ShortName
        _LongName = LongName
        _Nombre_Copie = Nombre_Copie
        _Assemblées = Assemblées
        _TraceImprim = TraceImprim
        _CC = CC
        _CCi = CCi

    End Sub
End Class
