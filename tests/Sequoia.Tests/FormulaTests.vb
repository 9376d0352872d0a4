Imports PolymorpheRévolution

''' <summary>GlobalFunctions.CompileFunction on each form of formula and on errors; ReplaceAccodance on a row.</summary>
Public Class FormulaTests
    Private Shared Function Run(Code As String, Optional Name As String = "Calcul") As Object
        ' Runs the code with no screen and calls the function Name, "Calcul" unless given.
        Return GlobalFunctions.CompileFunction(Nothing, Code, False, Name)
    End Function

    Public Sub BareExpressionWithMathAndStringCalls()
        ' Max(3, 7) + Round(2.6) is 7 + 3 = 10, expected as the Double 10.0.
        Same(10.0, Run("Max(3, 7) + Round(2.6)"))
        Same("Oui", Run("Iif(""A"" = ""A"", ""Oui"", ""Non"")"))
        Same("BC", Run("""abc"".ToUpper.Substring(1)"))
    End Sub

    Public Sub IfReturn()
        ' The statement lines are joined by vbLf; {V} is replaced before the run, so the formula
        ' compares two literal strings.
        Dim F = "IF ""{V}"" = ""Rouge"" THEN" & vbLf & vbTab & "RETURN 1000" & vbLf & "ELSE" & vbLf & vbTab & "RETURN 2000" & vbLf & "END IF"
        Same(1000, Run(F.Replace("{V}", "Rouge")))
        Same(2000, Run(F.Replace("{V}", "Vert")))
    End Sub

    Public Sub SelectCase()
        Dim F = "SELECT CASE {V}" & vbLf & "CASE 1000" & vbLf & "RETURN ""A""" & vbLf & "CASE 1500, 1600" & vbLf & "RETURN ""B""" & vbLf & "CASE ELSE" & vbLf & "RETURN ""C""" & vbLf & "END SELECT"
        Same("A", Run(F.Replace("{V}", "1000")))
        ' 1600 matches "CASE 1500, 1600" and gives "B"; 7 matches no case and falls to CASE ELSE.
        Same("B", Run(F.Replace("{V}", "1600")))
        Same("C", Run(F.Replace("{V}", "7")))
    End Sub

    Public Sub PublicFunctionOfItsOwn()
        Dim F = "Public Function Surface()" & vbLf & "Return Aire(2) * 3" & vbLf & "End Function" & vbLf & "Public Function Aire(X)" & vbLf & "Return X * X" & vbLf & "End Function"
        ' Surface returns Aire(2) * 3 = 4 * 3 = 12.
        Same(12, Run(F, "Surface"))
        ' No function is named Aire2, so Surface runs; it now returns Aire(2) = 4.
        Same(4, Run(F.Replace("Aire(2) * 3", "Aire(2)"), "Aire2"), "an undeclared name runs the first function")
    End Sub

    Public Sub ErrorGivesItsMessageInMsgAndAsResult()
        Dim Msg As String = Nothing
        ' For each kind of error, the result equals Msg and Msg is not empty: a compile error, an
        ' IF without END IF, and a run-time failure of CInt("x").
        Check(GlobalFunctions.CompileFunction(Nothing, "1 +", False, "Calcul", Msg) = Msg AndAlso Msg <> "", "compile error in msg")
        Msg = Nothing
        Check(GlobalFunctions.CompileFunction(Nothing, "IF 1 THEN" & vbLf & "RETURN 1", False, "Calcul", Msg) = Msg AndAlso Msg <> "", "statement error in msg")
        Msg = Nothing
        Check(GlobalFunctions.CompileFunction(Nothing, "CInt(""x"")", False, "Calcul", Msg) = Msg AndAlso Msg <> "", "run-time error in msg")
    End Sub

    Public Sub ReplaceAccodanceOnARow()
        Dim Dt As New DataTable("ARTICLE")
        Dt.Columns.Add("ARTICLE")
        Dt.Columns.Add("QTE", GetType(Integer))
        Dt.Columns.Add("NOTE")
        Dim Dr = Dt.Rows.Add("A'1", 12, DBNull.Value)
        Same("A'1 12 [] {ARTICLE.NOTE2} {INCONNU} {LG_GLOBALE.QTE}",
             GlobalFunctions.ReplaceAccodance(Nothing, Dr, "{ARTICLE} {article.QTE} [{NOTE}] {ARTICLE.NOTE2} {INCONNU} {LG_GLOBALE.QTE}"))
        Dim S = "{ARTICLE}"
        ' Called with no screen and no row, the string is left as it is.
        GlobalFunctions.ReplaceAccodance(Nothing, S)
        Same("{ARTICLE}", S, "no screen, nothing replaced")
    End Sub

    Public Sub TheCodeEditorOffersTheCountOfTheCurrentLink()
        Dim E As New Sequoia.CodeEditor(New PolyData.PolyData(Nothing), Nothing)
        E.LoadData()
        Dim Names = E.TRV.Nodes(2).Nodes.Cast(Of TreeNode).Select(Function(N) N.Text).ToList
        ' The third node of the tree must list NOMBRE_BRUT_SP, and no name may appear twice.
        Check(Names.Contains("NOMBRE_BRUT_SP") AndAlso Names.Distinct.Count = Names.Count, String.Join(" ", Names))
    End Sub
End Class
