Imports System.Reflection

''' <summary>
''' Runs every public parameterless Sub of the public classes whose name ends in "Tests", one at a
''' time on this STA thread (Windows Forms wants one), and closes on "N passed, N failed".
''' An argument filters the tests by class or method name.
''' </summary>
Public Module Runner
    <STAThread>
    Public Function Main(args As String()) As Integer
        Dim passed = 0, failed = 0
        For Each t In GetType(Runner).Assembly.GetTypes().Where(Function(x) x.IsClass AndAlso x.IsPublic AndAlso x.Name.EndsWith("Tests")).OrderBy(Function(x) x.Name)
            For Each m In t.GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly).Where(Function(x) x.GetParameters().Length = 0 AndAlso x.ReturnType Is GetType(Void)).OrderBy(Function(x) x.MetadataToken)
                Dim name = t.Name & "." & m.Name
                If args.Length > 0 AndAlso Not name.Contains(args(0)) Then Continue For
                Try
                    m.Invoke(Activator.CreateInstance(t), Nothing)
                    passed += 1
                    Console.WriteLine("PASS " & name)
                Catch ex As TargetInvocationException
                    failed += 1
                    Console.WriteLine("FAIL " & name & ": " & ex.InnerException.ToString())
                End Try
            Next
        Next
        Console.WriteLine(passed & " passed, " & failed & " failed")
        Return If(failed = 0 AndAlso passed > 0, 0, 1)
    End Function

    ''' <summary>Fails the running test with a message when the condition does not hold.</summary>
    Public Sub Check(condition As Boolean, Optional message As String = "check failed")
        If Not condition Then Throw New Exception(message)
    End Sub

    Public Sub Same(expected As Object, actual As Object, Optional message As String = "")
        If Not Object.Equals(expected, actual) AndAlso Not (expected IsNot Nothing AndAlso actual IsNot Nothing AndAlso expected.ToString() = actual.ToString()) Then
            Throw New Exception($"expected <{expected}> but was <{actual}> {message}")
        End If
    End Sub

    ''' <summary>
    ''' Runs Act and answers with Respond (by default, closes) the first message box shown while it runs, within
    ''' 30 s (on any thread); gives its title (Nothing when none). Mono may show a box asked for within a dialog
    ''' once the dialog has returned: the events are then pumped, and such a box answered, for up to 3 s more
    ''' and until no box is left open.
    ''' </summary>
    Public Function Answer(Act As Action, Optional Respond As Action(Of Form) = Nothing) As String
        If Respond Is Nothing Then Respond = Sub(F) F.Close()
        Dim Boxes = Function() Application.OpenForms.Cast(Of Form).Where(Function(X) X.GetType.Name.Contains("MessageBox") AndAlso X.Visible).ToList
        Dim Title As String = Nothing
        Dim Done As Boolean = False
        Dim Watch As New Threading.Thread(Sub()
                                              For i = 1 To 300
                                                  Threading.Thread.Sleep(100)
                                                  For Each F In Boxes()
                                                      Title = F.Text
                                                      F.BeginInvoke(Sub() Respond(F))
                                                  Next
                                                  If Title IsNot Nothing OrElse Done Then Exit For
                                              Next
                                          End Sub) With {.IsBackground = True}
        Watch.Start()
        Act()
        Dim Late As Date = Now.AddSeconds(3), Last As Date = Now.AddSeconds(30)
        While Now < Last AndAlso ((Title Is Nothing AndAlso Now < Late) OrElse Application.OpenForms.Cast(Of Form).Any(Function(X) X.GetType.Name.Contains("MessageBox")))
            For Each F In Boxes()
                If Title Is Nothing Then Title = F.Text
                Respond(F)
            Next
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Done = True
        Return Title
    End Function
End Module
