Imports PolyData

''' <summary>
''' PolyData against the database stand-in (stubs/sqlserver/start.sh, base SQPX_TEST): reading,
''' saving rows, settings, and the T-SQL forms of the program's statements. Keys start with "PDT:".
''' </summary>
Public Class PolyDataTests
    Private ReadOnly P As New PolyData.PolyData("Data Source=127.0.0.1,54329;Initial Catalog=SQPX_TEST;Integrated Security=True")
    ''' <summary>
    ''' Unique key prefix for each instance, so rows from this class never clash; every test deletes
    ''' what it wrote by K.
    ''' </summary>
    Private ReadOnly K As String = "PDT:" & Guid.NewGuid.ToString

    Private Function Count(Where As String) As Integer
        Return CInt(P.GetDataScalar("SELECT COUNT(*) FROM SYS_PARAMETRE WHERE " & Where))
    End Function

    Public Sub ConfigTxtGivesServerBaseAndDboUser()
        ' Two empty lines, then server and base separated by "/"; PolyData(Nothing) must read that
        ' line, use Windows authentication and take dbo as user.
        IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "Config.txt"), vbCrLf & vbCrLf & "127.0.0.1,54329/SQPX_TEST")
        Dim D As New PolyData.PolyData(Nothing)
        Same("127.0.0.1,54329", D.Server)
        Same("SQPX_TEST", D.DataBase)
        Check(D.WinCnx)
        Same("dbo", D.User)
        ' A PolyData built from the resulting connection string must give the same user.
        Same("dbo", New PolyData.PolyData(D.ConnnectionString).User)
    End Sub

    Public Sub QueryReturnsUpperCaseColumnsAndPrimaryKey()
        P.SetParameter(K, "1")
        ' With the table name and these flags the result carries the SYS_PARAMETRE key, while the
        ' plain call at the next check has none.
        Dim Dt = P.GetDataQuery("SELECT * FROM SYS_PARAMETRE WHERE SYS_PARAMETRE = '" & K & "'", "SYS_PARAMETRE", False, True)
        Same(1, Dt.Rows.Count)
        Same("VALEUR", Dt.Columns(1).ColumnName)
        Same("SYS_PARAMETRE", Dt.PrimaryKey.Single.ColumnName)
        Same(0, P.GetDataQuery("SELECT * FROM SYS_PARAMETRE WHERE SYS_PARAMETRE = '" & K & "'").PrimaryKey.Length)
        ' With the fifth argument True, an empty result gives Nothing instead of an empty table.
        Check(P.GetDataQuery("SELECT * FROM SYS_PARAMETRE WHERE 1 = 0", , , , True) Is Nothing, "empty → Nothing")
        Dim Target = P.GetDataQuery("SELECT * FROM SYS_PARAMETRE WHERE 1 = 0")
        ' When a table is passed as the sixth argument, its rows are filled in and that same
        ' instance is returned.
        Check(P.GetDataQuery("SELECT * FROM SYS_PARAMETRE WHERE SYS_PARAMETRE = '" & K & "'", , , , , Target) Is Target)
        Same(1, Target.Rows.Count)
        P.ExecuteQuery("DELETE SYS_PARAMETRE WHERE SYS_PARAMETRE = '" & K & "'")
    End Sub

    Public Sub SaveDatarowInsertsUpdatesAndDeletesByKey()
        ' "1 = 0" gives an empty table with the schema, so the new row can be inserted.
        Dim Dt = P.GetData("SYS_PARAMETRE", "1 = 0", Nothing, 0, True, True)
        Dim Dr = Dt.NewRow
        Dr("SYS_PARAMETRE") = K
        Dr("VALEUR") = "a"
        Dt.Rows.Add(Dr)
        P.SaveDatarow(Dr)
        Same("a", P.GetParameter(K))
        ' After the save the row is Unchanged, so a second save without edits writes nothing.
        Same(DataRowState.Unchanged, Dr.RowState)
        Dr("VALEUR") = "b"
        P.SaveDatarow(Dr, False, 0, "")
        Same("b", P.GetParameter(K))
        P.ExecuteQuery("UPDATE SYS_PARAMETRE SET VALEUR = 'c' WHERE SYS_PARAMETRE = '" & K & "'")
        ' The row is Unchanged, so the 'c' written behind its back stays in the base.
        P.SaveDatarow(Dr)
        Same("c", P.GetParameter(K), "an unchanged row is not written")
        ' "*" writes every column, even unchanged ones, so 'b' overwrites 'c'.
        P.SaveDatarow(Dr, False, 0, "*")
        Same("b", P.GetParameter(K), "* writes every column")
        ' GetPrimaryWhere gives a WHERE clause on the row's key that can be appended directly to a
        ' query.
        Same("b", P.GetDataScalar("SELECT VALEUR FROM SYS_PARAMETRE" & P.GetPrimaryWhere(Dr)))
        Dr.Delete()
        P.SaveDatarow(Dr)
        Same(0, Count("SYS_PARAMETRE = '" & K & "'"))
    End Sub

    Public Sub SaveDatarowFindsTheKeyOfATableReadWithoutSchema()
        P.SetParameter(K, "a")
        ' The table is read from a query with an extra column EXTRA; the save must still find the
        ' SYS_PARAMETRE key and store VALEUR.
        Dim Dt = P.GetDataQuery("SELECT P.*, 'x' AS EXTRA FROM SYS_PARAMETRE P WHERE SYS_PARAMETRE = '" & K & "'", "SYS_PARAMETRE")
        Dt.Rows(0)("VALEUR") = "b"
        Dt.Rows(0)("EXTRA") = "y"
        P.SaveDatarow(Dt.Rows(0))
        Same("b", P.GetParameter(K))
        Dim Nk = P.GetData("SYS_PARAMETRE", "1 = 0")
        Nk.TableName = "NO_SUCH_TABLE"
        Nk.Rows.Add(K, "z")
        Dim Failed = False
        Try
            P.SaveDatarow(Nk.Rows(0))
        Catch
            Failed = True
        End Try
        Check(Failed, "unknown table raises")
        ' With these arguments the same unknown-table save must not raise.
        P.SaveDatarow(Nk.Rows(0), False, 0, "")
        P.ExecuteQuery("DELETE SYS_PARAMETRE WHERE SYS_PARAMETRE = '" & K & "'")
    End Sub

    Public Sub ScalarGivesNothingForNoRowOrNull()
        ' COUNT is expected as the Long 0L.
        Same(0L, P.GetDataScalar("SELECT COUNT(*) FROM SYS_PARAMETRE WHERE SYS_PARAMETRE = '" & K & "'"))
        Check(P.GetDataScalar("SELECT VALEUR FROM SYS_PARAMETRE WHERE SYS_PARAMETRE = '" & K & "'") Is Nothing)
        Check(P.GetDataScalar("SELECT NULL") Is Nothing)
        ' The server date must fall within the last day.
        Check(P.GetDate > Now.AddDays(-1))
    End Sub

    Public Sub ErrorsRaiseUnlessShowErrorIsFalse()
        Dim Raised = 0
        ' Each of the three calls raises by default, which gives Raised = 3.
        Try : P.ExecuteQuery("DELETE NO_SUCH_TABLE WHERE 1 = 1") : Catch : Raised += 1 : End Try
        Try : P.GetDataQuery("SELECT * FROM NO_SUCH_TABLE") : Catch : Raised += 1 : End Try
        Try : P.GetDataScalar("SELECT X FROM NO_SUCH_TABLE", False, True) : Catch : Raised += 1 : End Try
        Same(3, Raised)
        ' With ShowError False, the statements neither raise nor return data: the queries give
        ' Nothing.
        P.ExecuteQuery("DELETE NO_SUCH_TABLE WHERE 1 = 1", False, 0)
        Check(P.GetDataQuery("SELECT * FROM NO_SUCH_TABLE", Nothing, False) Is Nothing)
        Check(P.GetDataScalar("SELECT X FROM NO_SUCH_TABLE", False, False) Is Nothing)
    End Sub

    Public Sub SettingsArePerUserAndParametersIgnoreCase()
        Same("défaut", P.GetParameter(K, "défaut"))
        ' Reading with a default does not store it.
        Same(0, Count("SYS_PARAMETRE = '" & K & "'"), "the default is not written")
        P.SetParameter(K, "v1")
        P.SetParameter(K, "v2")
        ' The second SetParameter replaces the first, and the lower-case key still finds it.
        Same("v2", P.GetParameter(K.ToLower, "défaut"))
        Check(P.GetConfig(K) Is Nothing)
        P.SaveConfig(K, 3)
        ' 3 + 1 = 4, read back as the text "4"; the row is stored for user dbo.
        P.SetConfig(K, P.GetConfig(K) + 1)
        Same("4", P.GetConfig(K))
        Same("dbo", P.GetDataScalar("SELECT UTILISATEUR FROM SYS_CONFIG2 WHERE PARAMETRE = '" & K & "'"))
        P.ExecuteQuery("DELETE SYS_CONFIG2 WHERE PARAMETRE = '" & K & "'")
        P.ExecuteQuery("DELETE SYS_PARAMETRE WHERE SYS_PARAMETRE = '" & K & "'")
    End Sub

    Public Sub TSqlInsertTopDeleteAndBrackets()
        P.ExecuteQuery("INSERT SYS_PARAMETRE (SYS_PARAMETRE, VALEUR) VALUES ('" & K & ":1', 'a')")
        ' INSERT works without INTO, and with or without a space before the column list.
        P.ExecuteQuery("INSERT SYS_PARAMETRE(SYS_PARAMETRE, VALEUR) SELECT '" & K & ":2', 'b'")
        Same(2, Count("SYS_PARAMETRE LIKE '" & K & "%'"))
        ' TOP, bracketed names, dbo prefix and a trailing semicolon are accepted; DESC puts 'b'
        ' before 'a'.
        Dim Dt = P.GetDataQuery("SELECT TOP 1 [VALEUR] FROM [SYS_PARAMETRE] WHERE SYS_PARAMETRE LIKE '" & K & "%' ORDER BY VALEUR DESC")
        Same(1, Dt.Rows.Count)
        Same("b", Dt.Rows(0)("VALEUR"))
        Same("b", P.GetDataScalar("SELECT TOP 1 VALEUR FROM dbo.SYS_PARAMETRE WHERE SYS_PARAMETRE LIKE '" & K & "%' ORDER BY VALEUR DESC;"))
        P.ExecuteQuery("DELETE SYS_PARAMETRE WHERE SYS_PARAMETRE LIKE '" & K & "%'")
        Same(0, Count("SYS_PARAMETRE LIKE '" & K & "%'"))
    End Sub

    Public Sub TSqlUpdateAndDeleteThroughAJoin()
        P.SetParameter(K, "from parameter")
        P.SaveConfig(K, "old")
        ' UPDATE through an alias with FROM and a join copies the parameter's value into the
        ' config row.
        P.ExecuteQuery("UPDATE C SET C.VALEUR = P.VALEUR FROM SYS_CONFIG2 C INNER JOIN SYS_PARAMETRE P ON C.PARAMETRE = P.SYS_PARAMETRE WHERE C.UTILISATEUR = USER_NAME() AND P.SYS_PARAMETRE = '" & K & "'")
        Same("from parameter", P.GetConfig(K))
        P.ExecuteQuery("DELETE C FROM SYS_CONFIG2 C INNER JOIN SYS_PARAMETRE P ON C.PARAMETRE = P.SYS_PARAMETRE WHERE P.SYS_PARAMETRE = '" & K & "'")
        Check(P.GetConfig(K) Is Nothing)
        P.ExecuteQuery("DELETE SYS_PARAMETRE WHERE SYS_PARAMETRE = '" & K & "'")
    End Sub

    Public Sub TSqlPlusEqualsAndFunctions()
        P.ExecuteQuery("INSERT UTILISATEUR_RENSEIGNEMENTS (UTILISATEUR, PB_IMP_WIN7) VALUES ('" & K & "', 1)")
        ' 1 += 2 gives 3.
        P.ExecuteQuery("UPDATE UTILISATEUR_RENSEIGNEMENTS SET PB_IMP_WIN7 += 2 WHERE UTILISATEUR = '" & K & "'")
        Same(3, P.GetDataScalar("SELECT ISNULL(PB_IMP_WIN7, 0) FROM UTILISATEUR_RENSEIGNEMENTS WHERE UTILISATEUR = '" & K & "'"))
        P.ExecuteQuery("DELETE UTILISATEUR_RENSEIGNEMENTS WHERE UTILISATEUR = '" & K & "'")
        ' NEWID as text has 36 characters: 32 hex digits and 4 dashes.
        Same(36, CStr(P.GetDataScalar("SELECT CONVERT(nvarchar(50), NEWID())")).Length)
        Same("x n° dbo", P.GetDataScalar("SELECT ISNULL(NULL, 'x') + ' n° ' + USER_NAME()"))
        Check(CDate(P.GetDataScalar("SELECT GETDATE()+1")) > Now.AddHours(12))
        ' The backslash is the 6th character of 'Cadre\Largeur' (C, a, d, r, e, then \).
        Same(6, P.GetDataScalar("SELECT PATINDEX('%\%', 'Cadre\Largeur')"))
        ' Keywords inside a string literal come back unchanged, and the doubled quote becomes a
        ' single one.
        Same("DELETE T WHERE [a] TOP 5 += 1 'b', EXEC", P.GetDataScalar("SELECT 'DELETE T WHERE [a] TOP 5 += 1 ''b'', EXEC'"))
    End Sub

    Public Sub TSqlLiteralAliasesKeepTheirName()
        P.SetParameter(K, "v")
        ' Quoted aliases become the column names, with their case and accent kept.
        Dim Dt = P.GetDataQuery("SELECT P.SYS_PARAMETRE 'Code', P.VALEUR 'Désignation' FROM SYS_PARAMETRE P WHERE P.SYS_PARAMETRE = '" & K & "'")
        Same("Code", Dt.Columns(0).ColumnName)
        Same("Désignation", Dt.Columns(1).ColumnName)
        Same("v", Dt.Rows(0)(1))
        P.ExecuteQuery("DELETE SYS_PARAMETRE WHERE SYS_PARAMETRE = '" & K & "'")
    End Sub

    Public Sub TSqlExecCallsTheProcedure()
        ' PDT_PROC inserts a parameter row, with 'défaut' as the default value; the Finally
        ' deletes its rows and drops it.
        P.ExecuteQuery("CREATE OR REPLACE FUNCTION PDT_PROC(P_NAME text, P_VALUE text DEFAULT 'défaut') RETURNS void LANGUAGE sql AS 'INSERT INTO SYS_PARAMETRE VALUES (P_NAME, P_VALUE)'")
        Try
            P.ExecuteQuery("EXEC PDT_PROC '" & K & ":1', 'v'")
            P.ExecuteQuery("EXEC dbo.PDT_PROC @P_NAME = '" & K & ":2'", False, 0)
            ' Called by position, by named @P_NAME so that P_VALUE takes its default, and with no
            ' space after the name.
            P.ExecuteQuery("EXEC PDT_PROC'" & K & ":3','w'")
            Same("v", P.GetParameter(K & ":1"))
            Same("défaut", P.GetParameter(K & ":2"))
            Same("w", P.GetParameter(K & ":3"))
            ' The sysobjects lookup ignores case ('PDT_Proc') and reports type "P".
            Same("pdt_proc", P.GetDataScalar("SELECT NAME FROM dbo.sysobjects WHERE NAME = 'PDT_Proc'").ToString.ToLower)
            Same("P", P.GetDataScalar("SELECT XTYPE FROM dbo.sysobjects WHERE NAME = 'PDT_PROC'"))
        Finally
            P.ExecuteQuery("DELETE SYS_PARAMETRE WHERE SYS_PARAMETRE LIKE '" & K & "%'")
            P.ExecuteQuery("DROP FUNCTION PDT_PROC")
        End Try
    End Sub
End Class
