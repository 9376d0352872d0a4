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
End Module
