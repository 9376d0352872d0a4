' Stand-in for GlobalFunctions of the maker's Polymorphe framework, written from its callers in src/.
' In PolymorpheRévolution it is a class of shared members (Gutemberg creates instances of it), with a
' module for the files that call its functions unqualified; the Polymorphe3 module forwards to it, so
' both generations share one state.
Namespace PolymorpheRévolution
    Public Class GlobalFunctions
        Public Shared Pold As PolyData.PolyData
        Public Shared Pols As Polymorphes
        Public Shared StInfos As ToolStripStatusLabel
        Public Shared StOperations As ToolStripStatusLabel
        Public Shared StAlert As ToolStripStatusLabel
        Public Shared StProgress As ToolStripProgressBar
        Public Shared SequoiaForm As Form
        Public Shared ApplicationCultureInfo As Globalization.CultureInfo
        Public Shared LoiAntiFraudeDesactive As Boolean
        Public Shared DefaultBackColorAction As Color = Color.White
        Public Shared SpeakerCorner As Form
        Public Shared SqServices As Form
        Public Shared _GED As Object

        Private Shared _Settings As Dictionary(Of String, String)
        Private Shared _PendingAttachments As New List(Of String)

        Public Shared Function Isnull(Value As Object, Optional DefaultValue As Object = Nothing) As Object
            If Value Is Nothing OrElse IsDBNull(Value) Then Return DefaultValue
            Return Value
        End Function

        Public Shared Function PolyMessage(Text As String, Optional Title As String = "Polymorphe 2.0", Optional Buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional Icon As MessageBoxIcon = MessageBoxIcon.None, Optional DefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
            If Not [Enum].IsDefined(GetType(MessageBoxButtons), Buttons) Then Buttons = MessageBoxButtons.OK
            If Not [Enum].IsDefined(GetType(MessageBoxIcon), Icon) Then Icon = MessageBoxIcon.None
            ' A message asked from a background task (the needs calculation) is shown on the window's thread.
            If SequoiaForm IsNot Nothing AndAlso SequoiaForm.InvokeRequired Then Return SequoiaForm.Invoke(Function() MessageBox.Show(Text, Title, Buttons, Icon, DefaultButton))
            Return MessageBox.Show(Text, Title, Buttons, Icon, DefaultButton)
        End Function

        Public Shared Sub PolyStatusInfos(Text As String, Optional Couleur As Color = Nothing)
            If StInfos Is Nothing Then Return
            StInfos.Text = Text
            StInfos.ForeColor = If(Couleur.IsEmpty, SystemColors.ControlText, Couleur)
        End Sub

        Public Shared Sub PolyStatusAlert(Text As String)
            If StAlert Is Nothing Then Return
            StAlert.Text = Text
            StAlert.ForeColor = Color.Red
        End Sub

        ''' <summary>Shows an operation on the status bar; a progression above 0 shows the progress bar.</summary>
        Public Shared Sub Affiche_Message(Text As String, Optional Progression As Integer = 0)
            If StProgress IsNot Nothing Then
                StProgress.Value = Math.Max(StProgress.Minimum, Math.Min(StProgress.Maximum, Progression))
                StProgress.Visible = Progression > 0
            End If
            If StOperations Is Nothing Then Return
            StOperations.Text = Text
            If StOperations.Owner IsNot Nothing Then StOperations.Owner.Refresh()
        End Sub

        ''' <summary>
        ''' Replaces each {FIELD} or {TABLE.FIELD} by the value of the current row of P, then of its
        ''' parents. A table name must match the screen's main table. Unknown names stay in the text.
        ''' </summary>
        Public Shared Function ReplaceAccodance(P As Polymorphe, ByRef Text As String, Optional ShowError As Boolean = True) As String
            Try
                Text = Accodance(P, If(P Is Nothing, Nothing, P.CurrentDr), Text)
            Catch ex As Exception
                If ShowError Then PolyMessage(ex.Message)
            End Try
            Return Text
        End Function

        Public Shared Function ReplaceAccodance(P As Polymorphe, Dr As DataRow, Text As String) As String
            Return Accodance(P, Dr, Text)
        End Function

        Private Shared Function Accodance(P As Polymorphe, Dr As DataRow, Text As String) As String
            If Text Is Nothing OrElse Text.IndexOf("{") < 0 Then Return Text
            Return System.Text.RegularExpressions.Regex.Replace(Text, "\{([^{}\r\n]+)\}",
                Function(M)
                    Dim Name As String = M.Groups(1).Value.Trim
                    Dim Table As String = Nothing
                    If Name.Contains(".") Then
                        Table = Name.Substring(0, Name.IndexOf("."))
                        Name = Name.Substring(Name.IndexOf(".") + 1)
                    End If
                    Dim Pol As Polymorphe = P
                    Dim Row As DataRow = Dr
                    Do
                        If Row IsNot Nothing AndAlso Row.Table.Columns.Contains(Name) AndAlso
                            (Table Is Nothing OrElse String.Equals(Table, Row.Table.TableName, StringComparison.OrdinalIgnoreCase) OrElse
                             (Pol IsNot Nothing AndAlso String.Equals(Table, Pol.TableMain, StringComparison.OrdinalIgnoreCase))) Then
                            Return Isnull(Row(Name), "").ToString
                        End If
                        If Pol Is Nothing Then Exit Do
                        Pol = Pol.ParentPolymorphe
                        If Pol Is Nothing Then Exit Do
                        Row = Pol.CurrentDr
                    Loop
                    Return M.Value
                End Function)
        End Function

        Public Shared Function LoadParameter(Pold As PolyData.PolyData, Name As String, DefaultValue As Object) As Object
            Return Pold.GetParameter(Name, DefaultValue)
        End Function

        Public Shared Function GetParam(Sl As Collection, Key As String) As Object
            If Sl Is Nothing OrElse Not Sl.Contains(Key) Then Return Nothing
            Return Sl(Key)
        End Function

        Public Shared Sub FollowHyperLink(Link As String)
            Process.Start(New ProcessStartInfo(Link) With {.UseShellExecute = True})
        End Sub

        ''' <summary>Sends through the SMTP server of parameter "Serveur SMTP" (host or host:port).</summary>
        Public Shared Sub SendMail(MailTo As String, Subject As String, Body As String, Files() As String, MailFrom As String, Direct As Boolean, Optional CC As String = "", Optional CCI As String = "", Optional Account As String = Nothing)
            If Not Direct AndAlso PolyMessage("Envoyer le mail à " & MailTo & " ?" & vbCrLf & Subject, "Polymorphe 2.0", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            Dim Server() As String = CStr(LoadParameter(Pold, "Serveur SMTP", "127.0.0.1")).Split(":"c)
            Using M As New Net.Mail.MailMessage()
                M.From = New Net.Mail.MailAddress(If(String.IsNullOrEmpty(MailFrom), Environment.UserName & "@" & Environment.MachineName, MailFrom))
                AddAddresses(M.To, MailTo)
                AddAddresses(M.CC, CC)
                AddAddresses(M.Bcc, CCI)
                M.Subject = If(Subject, "")
                M.Body = If(Body, "")
                For Each F As String In If(Files, {}).Concat(_PendingAttachments)
                    If Not String.IsNullOrEmpty(F) AndAlso IO.File.Exists(F) Then M.Attachments.Add(New Net.Mail.Attachment(F))
                Next
                Using C As New Net.Mail.SmtpClient(Server(0), If(Server.Length > 1, CInt(Server(1)), 25))
                    C.Send(M)
                End Using
            End Using
            _PendingAttachments.Clear()
        End Sub

        Private Shared Sub AddAddresses(L As Net.Mail.MailAddressCollection, Addresses As String)
            For Each A As String In If(Addresses, "").Split({";"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                If A.Trim <> "" Then L.Add(A.Trim)
            Next
        End Sub

        ''' <summary>Keeps a copy of the files for the next mail sent, as the open mail takes them: the next export clears its PDFs.</summary>
        Public Shared Sub AddMail(Files() As String)
            For Each F In Files.Where(Function(X) IO.File.Exists(X))
                Dim Copy = IO.Path.Combine(IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString("N"))).FullName, IO.Path.GetFileName(F))
                IO.File.Copy(F, Copy)
                _PendingAttachments.Add(Copy)
            Next
        End Sub

        Private Shared Function Settings() As Dictionary(Of String, String)
            If _Settings Is Nothing Then
                _Settings = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                If IO.File.Exists(SettingsFile) Then
                    For Each L As String In IO.File.ReadAllLines(SettingsFile)
                        If L.IndexOf("="c) > 0 Then _Settings(L.Substring(0, L.IndexOf("="c))) = L.Substring(L.IndexOf("="c) + 1)
                    Next
                End If
            End If
            Return _Settings
        End Function

        Private Shared Function SettingsFile() As String
            Return IO.Path.Combine(Application.StartupPath, "Polymorphe.ini")
        End Function

        Public Shared Function GetConfigElement(Key As String) As String
            Dim Value As String = Nothing
            Settings.TryGetValue(Key, Value)
            Return If(Value, "")
        End Function

        Public Shared Sub SetConfigElement(Key As String, Value As String)
            Settings()(Key) = Value
        End Sub

        Public Shared Sub SaveConfig()
            IO.File.WriteAllLines(SettingsFile, Settings.Select(Function(K) K.Key & "=" & K.Value))
        End Sub

        Public Shared ReadOnly Property FtpSequoia As String
            Get
                Return If(GetConfigElement("FtpSequoia") = "", "http://127.0.0.1:8026", GetConfigElement("FtpSequoia"))
            End Get
        End Property

        Public Shared ReadOnly Property FtpUser As String
            Get
                Return If(GetConfigElement("FtpUser") = "", "anonymous", GetConfigElement("FtpUser"))
            End Get
        End Property

        Public Shared Sub FormSetBounds(F As Form, X As Integer, Y As Integer, Width As Integer, Height As Integer, Maximized As Boolean)
            F.StartPosition = FormStartPosition.Manual
            F.SetBounds(X, Y, Width, Height)
            If Maximized Then F.WindowState = FormWindowState.Maximized
        End Sub

        Public Shared Function TopLeftIsInAllScreens(X As Integer, Y As Integer) As Boolean
            Return Screen.AllScreens.Any(Function(S) S.Bounds.Contains(X, Y))
        End Function

        ''' <summary>
        ''' Here it always returns True and ignores hWnd, so no window ever stops redrawing. The
        ''' Windows API function LockWindowUpdate of user32 behaves differently: it disables drawing
        ''' in the given window, a zero handle turns drawing back on, and it returns False when it
        ''' fails, for instance while another window is already locked.
        ''' </summary>
        Public Shared Function LockWindowUpdate(hWnd As IntPtr) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Compiles Code as Visual Basic and returns the value of function Name: a bare expression,
        ''' statements that RETURN, or functions of their own (the first one stands in when Name is
        ''' not declared). An error leaves its text in Msg and gives it as the result too (Config marks a
        ''' test with it), or Nothing once ShowError has shown it.
        ''' </summary>
        Public Shared Function CompileFunction(Pold As PolyData.PolyData, Code As String, Optional ShowError As Boolean = False, Optional Name As String = "Calcul", Optional ByRef Msg As String = Nothing) As Object
            If String.IsNullOrEmpty(Name) Then Name = "Calcul"
            Dim Body As String
            If System.Text.RegularExpressions.Regex.IsMatch(Code, "^\s*((Public|Private|Friend|Shared)\s+)*Function\s+\w+", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Multiline) Then
                Body = Code
            Else
                Body = "Public Function " & Name & "() As Object" & vbLf & "Return (" & Code & vbLf & ")" & vbLf & "End Function"
                Dim Statements As String = "Public Function " & Name & "() As Object" & vbLf & Code & vbLf & "End Function"
                If HasErrors(Body) AndAlso (Code.Contains(vbLf) OrElse Not HasErrors(Statements)) Then Body = Statements
            End If
            Try
                Dim M As Reflection.MethodInfo = Nothing
                SyncLock _Compiled
                    If Not _Compiled.TryGetValue(Name & vbNullChar & Body, M) Then
                        M = Compile(Body, Name)
                        _Compiled(Name & vbNullChar & Body) = M
                    End If
                End SyncLock
                Return M.Invoke(Nothing, Nothing)
            Catch ex As Exception
                Msg = If(TypeOf ex Is Reflection.TargetInvocationException AndAlso ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message)
                If ShowError Then PolyMessage(Msg, "Polymorphe 2.0", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return If(ShowError, Nothing, Msg)
            End Try
        End Function

        Private Shared ReadOnly _Compiled As New Dictionary(Of String, Reflection.MethodInfo)

        Private Shared Function Compile(Body As String, Name As String) As Reflection.MethodInfo
            Dim Compilation = Microsoft.CodeAnalysis.VisualBasic.VisualBasicCompilation.Create("Formule" & Guid.NewGuid.ToString("N"), {FormulaTree(Body)}, FormulaReferences,
                New Microsoft.CodeAnalysis.VisualBasic.VisualBasicCompilationOptions(Microsoft.CodeAnalysis.OutputKind.DynamicallyLinkedLibrary, optionStrict:=Microsoft.CodeAnalysis.VisualBasic.OptionStrict.Off))
            Using Ms As New IO.MemoryStream
                Dim R = Compilation.Emit(Ms)
                If Not R.Success Then
                    Throw New Exception(String.Join(vbCrLf, R.Diagnostics.Where(Function(D) D.Severity = Microsoft.CodeAnalysis.DiagnosticSeverity.Error).Select(Function(D) D.GetMessage)))
                End If
                Dim T As Type = Reflection.Assembly.Load(Ms.ToArray).GetType("Formule")
                Dim M As Reflection.MethodInfo = T.GetMethod(Name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.IgnoreCase)
                If M Is Nothing Then M = T.GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.DeclaredOnly).FirstOrDefault
                If M Is Nothing Then Throw New Exception("Fonction " & Name & " introuvable")
                Return M
            End Using
        End Function

        Private Shared Function HasErrors(Body As String) As Boolean
            Return FormulaTree(Body).GetDiagnostics.Any(Function(D) D.Severity = Microsoft.CodeAnalysis.DiagnosticSeverity.Error)
        End Function

        Private Shared Function FormulaTree(Body As String) As Microsoft.CodeAnalysis.SyntaxTree
            Return Microsoft.CodeAnalysis.VisualBasic.VisualBasicSyntaxTree.ParseText("Imports System" & vbLf & "Imports System.Math" & vbLf & "Imports Microsoft.VisualBasic" & vbLf & "Public Module Formule" & vbLf & Body & vbLf & "End Module")
        End Function

        Private Shared _FormulaReferences As Microsoft.CodeAnalysis.MetadataReference()
        Private Shared Function FormulaReferences() As Microsoft.CodeAnalysis.MetadataReference()
            If _FormulaReferences Is Nothing Then
                _FormulaReferences = {GetType(Object), GetType(Uri), GetType(Enumerable), GetType(Microsoft.VisualBasic.Constants)}.
                    Select(Function(T) CType(Microsoft.CodeAnalysis.MetadataReference.CreateFromFile(T.Assembly.Location), Microsoft.CodeAnalysis.MetadataReference)).ToArray
            End If
            Return _FormulaReferences
        End Function
    End Class

    ''' <summary>The functions that the files importing only this namespace call unqualified.</summary>
    Public Module GlobalModule
        Public Function Isnull(Value As Object, Optional DefaultValue As Object = Nothing) As Object
            Return GlobalFunctions.Isnull(Value, DefaultValue)
        End Function

        Public Function PolyMessage(Text As String, Optional Title As String = "Polymorphe 2.0", Optional Buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional Icon As MessageBoxIcon = MessageBoxIcon.None, Optional DefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
            Return GlobalFunctions.PolyMessage(Text, Title, Buttons, Icon, DefaultButton)
        End Function

        Public Sub Affiche_Message(Text As String, Optional Progression As Integer = 0)
            GlobalFunctions.Affiche_Message(Text, Progression)
        End Sub

        Public Function ReplaceAccodance(P As Polymorphe, ByRef Text As String, Optional ShowError As Boolean = True) As String
            Return GlobalFunctions.ReplaceAccodance(P, Text, ShowError)
        End Function

        Public Function LoadParameter(Pold As PolyData.PolyData, Name As String, DefaultValue As Object) As Object
            Return GlobalFunctions.LoadParameter(Pold, Name, DefaultValue)
        End Function

        Public Function GetParam(Sl As Collection, Key As String) As Object
            Return GlobalFunctions.GetParam(Sl, Key)
        End Function

        Public Sub SendMail(MailTo As String, Subject As String, Body As String, Files() As String, MailFrom As String, Direct As Boolean, Optional CC As String = "", Optional CCI As String = "", Optional Account As String = Nothing)
            GlobalFunctions.SendMail(MailTo, Subject, Body, Files, MailFrom, Direct, CC, CCI, Account)
        End Sub
    End Module
End Namespace

Namespace Polymorphe3
    ''' <summary>The newer generation's name for the shared state and helpers: the same members.</summary>
    Public Class GlobalFunctions
        Inherits PolymorpheRévolution.GlobalFunctions
    End Class

    ''' <summary>The members that the main window calls unqualified.</summary>
    Public Module GlobalModule
        Public ReadOnly Property Pold As PolyData.PolyData
            Get
                Return GlobalFunctions.Pold
            End Get
        End Property

        Public ReadOnly Property Pols As PolymorpheRévolution.Polymorphes
            Get
                Return GlobalFunctions.Pols
            End Get
        End Property

        Public Function Isnull(Value As Object, Optional DefaultValue As Object = Nothing) As Object
            Return GlobalFunctions.Isnull(Value, DefaultValue)
        End Function

        Public Function PolyMessage(Text As String, Optional Title As String = "Polymorphe 2.0", Optional Buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional Icon As MessageBoxIcon = MessageBoxIcon.None, Optional DefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
            Return GlobalFunctions.PolyMessage(Text, Title, Buttons, Icon, DefaultButton)
        End Function

        Public Sub PolyStatusInfos(Text As String, Optional Couleur As Color = Nothing)
            GlobalFunctions.PolyStatusInfos(Text, Couleur)
        End Sub

        Public Function ReplaceAccodance(P As PolymorpheRévolution.Polymorphe, Dr As DataRow, Text As String) As String
            Return GlobalFunctions.ReplaceAccodance(P, Dr, Text)
        End Function

        Public Sub SetConfigElement(Key As String, Value As String)
            GlobalFunctions.SetConfigElement(Key, Value)
        End Sub

        Public Function LockWindowUpdate(hWnd As IntPtr) As Boolean
            Return GlobalFunctions.LockWindowUpdate(hWnd)
        End Function
    End Module
End Namespace
