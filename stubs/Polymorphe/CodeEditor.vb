' Stand-in for the maker's CodeEditor, the text box of the formula editor, written from its callers
' in src/CodeEditor*.vb: ColorAll colours the Visual Basic keywords, strings and comments, and sets
' the tab stops to TabSize characters.
Namespace PolymorpheRévolution
    Public Class CodeEditor
        Inherits RichTextBox

        Private Const Keywords As String = "AddressOf|And|AndAlso|As|Boolean|ByRef|ByVal|Case|CBool|CDate|CDbl|CInt|CStr|Date|Decimal|Dim|Do|Double|Each|Else|ElseIf|End|False|For|Function|If|Iif|In|Integer|Is|IsNot|Like|Long|Loop|Mod|New|Next|Not|Nothing|Object|Or|OrElse|Private|Public|Return|Select|Short|Single|Step|String|Sub|Then|To|True|Until|While|With|Xor"

        Public Property TabSize As Integer = 4

        ''' <summary>Colours set before the window existed are lost with it.</summary>
        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            ColorAll()
        End Sub

        Public Sub ColorAll()
            Dim Start As Integer = SelectionStart
            Dim Length As Integer = SelectionLength
            SelectAll()
            SelectionColor = ForeColor
            Dim W As Integer = TextRenderer.MeasureText("0", Font, System.Drawing.Size.Empty, TextFormatFlags.NoPadding).Width * TabSize
            SelectionTabs = Enumerable.Range(1, 32).Select(Function(i) i * W).ToArray
            For Each M As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(Text, "(""[^""\n]*"")|('[^\n]*)|\b(" & Keywords & ")\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                [Select](M.Index, M.Length)
                SelectionColor = If(M.Groups(1).Success, Color.Brown, If(M.Groups(2).Success, Color.Green, Color.Blue))
            Next
            [Select](Start, Length)
        End Sub
    End Class
End Namespace
