' Stand-in for PolyData, the data layer of Séquoia's maker, written from its callers in src/.
' It reaches the PostgreSQL stand-in of SQL Server (stubs/sqlserver) through Npgsql; TSql rewrites the
' T-SQL forms of the program's own statements before they are sent.
Namespace PolyData
    Public Class PolyData

        ' The role of the cluster that an integrated-security connection logs in as (owner of the databases).
        Private Const IntegratedRole As String = "sequoia"
        Private Const DefaultPort As Integer = 54329

        Private Class TableInfo
            Public Columns As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Public Keys As New List(Of String)
        End Class
        Private Shared ReadOnly Tables As New Collections.Concurrent.ConcurrentDictionary(Of String, TableInfo)(StringComparer.OrdinalIgnoreCase)

        Private ReadOnly _Cs As String
        Private _User As String

        Public ReadOnly Property ConnnectionString As String
        Public ReadOnly Property Server As String
        Public ReadOnly Property DataBase As String
        Public ReadOnly Property PassWord As String
        Public ReadOnly Property WinCnx As Boolean
        Public Property Demo As Boolean

        ''' <summary>
        ''' A SQL Server connection string (Data Source=host,port[\INSTANCE];Initial Catalog=base;
        ''' Integrated Security=True, or User ID=…;Password=…). Nothing reads the third line of Config.txt
        ''' in the startup folder: server/base, with integrated security.
        ''' </summary>
        Public Sub New(ConnectionString As String)
            If String.IsNullOrEmpty(ConnectionString) Then
                Dim Sd = IO.File.ReadAllLines(IO.Path.Combine(Application.StartupPath, "Config.txt"))(2).Trim.Split("/"c)
                ConnectionString = "Data Source=" & Sd(0) & ";Initial Catalog=" & Sd(1) & ";Integrated Security=True"
            End If
            ConnnectionString = ConnectionString
            Dim B As New Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Server = Key(B, "Data Source", "Server", "Address", "Addr")
            DataBase = Key(B, "Initial Catalog", "Database")
            Dim Login As String = Key(B, "User ID", "UID", "User")
            PassWord = Key(B, "Password", "PWD")
            WinCnx = Login = "" OrElse {"true", "sspi", "yes"}.Contains(Key(B, "Integrated Security", "Trusted_Connection").ToLower)

            Dim Host As String = Server.Split(","c)(0).Split("\"c)(0).Trim
            If Host = "." OrElse Host.ToLower = "(local)" OrElse Host = "" Then Host = "127.0.0.1"
            Dim Port As Integer = DefaultPort
            If Server.Contains(",") Then Port = CInt(Server.Split(","c)(1).Trim)
            Dim N As New Npgsql.NpgsqlConnectionStringBuilder With {.Host = Host, .Port = Port, .Database = DataBase,
                .Username = If(WinCnx, IntegratedRole, Login), .Password = If(WinCnx, Nothing, PassWord)}
            _Cs = N.ConnectionString
        End Sub

        Private Shared Function Key(B As Common.DbConnectionStringBuilder, ParamArray Names() As String) As String
            For Each Name In Names
                If B.ContainsKey(Name) Then Return CStr(B(Name))
            Next
            Return ""
        End Function

        ''' <summary>The database user, as USER_NAME() gives it ('dbo' for the owner of the database).</summary>
        Public ReadOnly Property User As String
            Get
                If _User Is Nothing Then _User = CStr(GetDataScalar("SELECT user_name()"))
                Return _User
            End Get
        End Property

        Private Function Open() As NpgsqlConnection
            Dim Cn As New NpgsqlConnection(_Cs)
            Cn.Open()
            ' Dates written as text in the program's culture are read in its day/month order.
            If Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.ToLower.StartsWith("d") Then
                Using Cmd As New NpgsqlCommand("SET DateStyle = 'ISO, DMY'", Cn)
                    Cmd.ExecuteNonQuery()
                End Using
            End If
            Return Cn
        End Function

        ''' <summary>
        ''' Runs a query and returns its rows; TableName names the table (by default the single table
        ''' of the query), WithSchema sets its primary key, NothingIfEmpty gives Nothing for no row, Dt
        ''' receives the rows. With ShowError False a failure gives Nothing instead of an exception.
        ''' </summary>
        Public Function GetDataQuery(Query As String, Optional TableName As String = Nothing, Optional ShowError As Boolean = True,
                                     Optional WithSchema As Boolean = False, Optional NothingIfEmpty As Boolean = False,
                                     Optional Dt As DataTable = Nothing, Optional Values() As Object = Nothing) As DataTable
            Try
                Dim Result As New DataTable
                Using Cn = Open(), Da As New NpgsqlDataAdapter(TSql(Query), Cn)
                    Bind(Da.SelectCommand, If(Values, {}))
                    Da.Fill(Result)
                End Using
                For Each C As DataColumn In Result.Columns
                    C.ColumnName = Upper(C.ColumnName)
                Next
                If String.IsNullOrEmpty(TableName) Then
                    Dim M = Regex.Match(Query, "^\s*SELECT\b(?:(?!\bFROM\b).)*\bFROM\s+(?:dbo\.)?\[?(\w+)\]?(?:\s+(?:AS\s+)?(?!WHERE\b|ORDER\b|GROUP\b)\w+)?\s*(?:$|WHERE\b|ORDER\b|GROUP\b)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    If M.Success Then TableName = M.Groups(1).Value
                End If
                If Not String.IsNullOrEmpty(TableName) Then
                    Result.TableName = TableName
                    If WithSchema Then
                        Dim Keys = Info(TableName).Keys
                        If Keys.Count > 0 AndAlso Keys.All(Function(K) Result.Columns.Contains(K)) Then
                            Result.PrimaryKey = Keys.Select(Function(K) Result.Columns(K)).ToArray
                            ' A new row gets its uniqueidentifier key at once, as NEWID() defaults give it.
                            For Each K In Result.PrimaryKey.Where(Function(C) C.DataType Is GetType(Guid))
                                AddHandler Result.TableNewRow, Sub(o, e) e.Row(K) = Guid.NewGuid
                            Next
                        End If
                    End If
                End If
                If Dt IsNot Nothing Then
                    Dt.Merge(Result, False, MissingSchemaAction.Add)
                    Result = Dt
                End If
                If NothingIfEmpty AndAlso Result.Rows.Count = 0 Then Return Nothing
                Return Result
            Catch When Not ShowError
                Return Nothing
            End Try
        End Function

        ''' <summary>SELECT [TOP n] * FROM Table [WHERE Where] [ORDER BY OrderBy]; Top 0 reads every row.</summary>
        Public Function GetData(Table As String, Optional Where As String = Nothing, Optional OrderBy As String = Nothing,
                                Optional Top As Integer = 0, Optional ShowError As Boolean = True,
                                Optional WithSchema As Boolean = False) As DataTable
            Return GetDataQuery("SELECT " & If(Top > 0, "TOP " & Top & " ", "") & "* FROM " & Table &
                                If(String.IsNullOrEmpty(Where), "", " WHERE " & Where) &
                                If(String.IsNullOrEmpty(OrderBy), "", " ORDER BY " & OrderBy), Table, ShowError, WithSchema)
        End Function

        ''' <summary>
        ''' The first column of the first row, Nothing when there is no row or the value is NULL.
        ''' With ShowError False a failure gives Nothing, unless RaiseError.
        ''' </summary>
        Public Function GetDataScalar(Query As String, Optional ShowError As Boolean = True, Optional RaiseError As Boolean = False) As Object
            Try
                Using Cn = Open(), Cmd As New NpgsqlCommand(TSql(Query), Cn)
                    Dim V = Cmd.ExecuteScalar()
                    Return If(IsDBNull(V), Nothing, V)
                End Using
            Catch When Not ShowError AndAlso Not RaiseError
                Return Nothing
            End Try
        End Function

        ''' <summary>Runs a statement; TimeOut in seconds, 0 for none; LogMod traces the statement.</summary>
        Public Sub ExecuteQuery(Query As String, Optional ShowError As Boolean = True, Optional TimeOut As Integer = 30, Optional LogMod As Boolean = False)
            Try
                Dim Sql = TSql(Query)
                If LogMod Then Trace.WriteLine(Now.ToString("s") & " " & DataBase & " : " & Sql, "PolyData")
                Using Cn = Open(), Cmd As New NpgsqlCommand(Sql, Cn) With {.CommandTimeout = TimeOut}
                    Cmd.ExecuteNonQuery()
                End Using
            Catch When Not ShowError
            End Try
        End Sub

        ''' <summary>
        ''' Writes a row to the table named by its DataTable, by the table's primary key: an added row is
        ''' inserted, a deleted one deleted, a modified one updated in its changed columns. Columns "*"
        ''' writes every column, even of an unchanged row. The row then accepts its changes.
        ''' </summary>
        Public Sub SaveDatarow(Dr As DataRow, Optional ShowError As Boolean = True, Optional TimeOut As Integer = 30, Optional Columns As String = "")
            Try
                Dim Table As String = Dr.Table.TableName
                Dim T = Info(Table)
                If T.Columns.Count = 0 Then Throw New DataException("Table inconnue : " & Table)
                Using Cn = Open(), Cmd As New NpgsqlCommand With {.Connection = Cn, .CommandTimeout = TimeOut}
                    Dim Names = Dr.Table.Columns.Cast(Of DataColumn).Where(Function(C) T.Columns.Contains(C.ColumnName)).Select(Function(C) C.ColumnName).ToList
                    Select Case Dr.RowState
                        Case DataRowState.Added
                            Names = Names.Where(Function(C) Not IsDBNull(Dr(C))).ToList
                            Cmd.CommandText = "INSERT INTO " & Q(Table) & " (" & String.Join(", ", Names.Select(AddressOf Q)) & ") VALUES (" &
                                String.Join(", ", Names.Select(Function(C) Param(Cmd, Dr(C)))) & ")"
                        Case DataRowState.Deleted
                            Cmd.CommandText = "DELETE FROM " & Q(Table) & KeyWhere(Cmd, Dr, T)
                        Case Else
                            If Columns <> "*" Then
                                If Dr.RowState <> DataRowState.Modified Then Return
                                Names = Names.Where(Function(C) Not Dr(C, DataRowVersion.Original).Equals(Dr(C, DataRowVersion.Current))).ToList
                            Else
                                Names = Names.Where(Function(C) Not T.Keys.Contains(C, StringComparer.OrdinalIgnoreCase)).ToList
                            End If
                            If Names.Count = 0 Then
                                Dr.AcceptChanges()
                                Return
                            End If
                            Cmd.CommandText = "UPDATE " & Q(Table) & " SET " & String.Join(", ", Names.Select(Function(C) Q(C) & " = " & Param(Cmd, Dr(C)))) & KeyWhere(Cmd, Dr, T)
                    End Select
                    Cmd.ExecuteNonQuery()
                End Using
                Dr.AcceptChanges()
            Catch When Not ShowError
            End Try
        End Sub

        Private Function KeyWhere(Cmd As NpgsqlCommand, Dr As DataRow, T As TableInfo) As String
            If T.Keys.Count = 0 Then Throw New DataException("Pas de clé primaire : " & Dr.Table.TableName)
            Return " WHERE " & String.Join(" AND ", T.Keys.Select(Function(K) Q(K) & " = " & Param(Cmd, Dr(K, KeyVersion(Dr)))))
        End Function

        Private Shared Function KeyVersion(Dr As DataRow) As DataRowVersion
            Return If(Dr.HasVersion(DataRowVersion.Original), DataRowVersion.Original, DataRowVersion.Current)
        End Function

        Private Shared Function Param(Cmd As NpgsqlCommand, Value As Object) As String
            If Value Is Nothing OrElse IsDBNull(Value) Then Return "NULL"
            Return "@" & Add(Cmd, Value).ParameterName
        End Function

        ''' <summary>Binds the values as @p0, @p1… in order.</summary>
        Private Shared Sub Bind(Cmd As NpgsqlCommand, Values As IEnumerable(Of Object))
            For Each Value In Values
                Add(Cmd, If(Value, DBNull.Value))
            Next
        End Sub

        Private Shared Function Add(Cmd As NpgsqlCommand, Value As Object) As NpgsqlParameter
            Dim P = Cmd.Parameters.AddWithValue("p" & Cmd.Parameters.Count, Value)
            ' A text value takes the type of its column, as a literal would (uuid, timestamp, citext…).
            If TypeOf Value Is String Then P.NpgsqlDbType = NpgsqlTypes.NpgsqlDbType.Unknown
            Return P
        End Function

        ''' <summary>" WHERE KEY = value AND …" on the primary key of the row's table, values written as literals.</summary>
        Public Function GetPrimaryWhere(Dr As DataRow) As String
            Dim T = Info(Dr.Table.TableName)
            Return " WHERE " & String.Join(" AND ", T.Keys.Select(Function(K) Literal(K, Dr(K, KeyVersion(Dr)))))
        End Function

        Private Shared Function Literal(Column As String, Value As Object) As String
            If IsDBNull(Value) Then Return Column & " IS NULL"
            Select Case True
                Case TypeOf Value Is Boolean : Return Column & " = " & If(CBool(Value), "1", "0")
                Case TypeOf Value Is Date : Return Column & " = '" & CDate(Value).ToString("yyyy-MM-dd HH:mm:ss.fff") & "'"
                Case TypeOf Value Is String OrElse TypeOf Value Is Guid : Return Column & " = '" & Value.ToString.Replace("'", "''") & "'"
                Case Else : Return Column & " = " & Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture)
            End Select
        End Function

        Public Function IsNull(Value As Object, Defaut As Object) As Object
            Return If(Value Is Nothing OrElse IsDBNull(Value), Defaut, Value)
        End Function

        Public Function GetDate() As Date
            Return CDate(GetDataScalar("SELECT getdate()"))
        End Function

        ''' <summary>The user's setting in SYS_CONFIG2, Nothing when absent.</summary>
        Public Function GetConfig(Parametre As String) As String
            Return CStr(Scalar("SELECT VALEUR FROM SYS_CONFIG2 WHERE UTILISATEUR = user_name() AND PARAMETRE = @p0", Parametre))
        End Function

        Public Sub SaveConfig(Parametre As String, Valeur As String)
            Scalar("INSERT INTO SYS_CONFIG2 (UTILISATEUR, PARAMETRE, VALEUR) VALUES (user_name(), @p0, @p1) " &
                   "ON CONFLICT (UTILISATEUR, PARAMETRE) DO UPDATE SET VALEUR = EXCLUDED.VALEUR", Parametre, Valeur)
        End Sub

        Public Sub SetConfig(Parametre As String, Valeur As String)
            SaveConfig(Parametre, Valeur)
        End Sub

        ''' <summary>The value of SYS_PARAMETRE, Defaut when absent or NULL.</summary>
        Public Function GetParameter(Parametre As String, Optional Defaut As String = Nothing) As String
            Return If(CStr(Scalar("SELECT VALEUR FROM SYS_PARAMETRE WHERE SYS_PARAMETRE = @p0", Parametre)), Defaut)
        End Function

        Public Sub SetParameter(Parametre As String, Valeur As String)
            Scalar("INSERT INTO SYS_PARAMETRE (SYS_PARAMETRE, VALEUR) VALUES (@p0, @p1) " &
                   "ON CONFLICT (SYS_PARAMETRE) DO UPDATE SET VALEUR = EXCLUDED.VALEUR", Parametre, Valeur)
        End Sub

        ''' <summary>Gives a database user the use of the schema: reading and writing every table.</summary>
        Public Sub AuthorizationForUser(UserName As String)
            ' A plain name folds to lower case, as the [name] of CREATE USER does.
            If Regex.IsMatch(UserName, "^\w+$") Then UserName = UserName.ToLower
            Dim U As String = """" & UserName.Replace("""", """""") & """"
            Using Cn = Open(), Cmd As New NpgsqlCommand("GRANT SELECT, INSERT, UPDATE, DELETE ON ALL TABLES IN SCHEMA public TO " & U, Cn)
                Cmd.ExecuteNonQuery()
            End Using
        End Sub

        Private Function Scalar(Sql As String, ParamArray Values() As Object) As Object
            Using Cn = Open(), Cmd As New NpgsqlCommand(Sql, Cn)
                Bind(Cmd, Values)
                Dim V = Cmd.ExecuteScalar()
                Return If(IsDBNull(V), Nothing, V)
            End Using
        End Function

        ''' <summary>The columns and primary key of a table, from the catalogue, read once per database.</summary>
        Private Function Info(Table As String) As TableInfo
            Table = Table.Replace("[", "").Replace("]", "")
            If Table.ToLower.StartsWith("dbo.") Then Table = Table.Substring(4)
            Return Tables.GetOrAdd(_Cs & "|" & Table, Function()
                Dim T As New TableInfo
                Using Cn = Open(), Cmd As New NpgsqlCommand(
                    "SELECT a.attname::text, array_position(i.indkey::smallint[], a.attnum) FROM pg_attribute a " &
                    "LEFT JOIN pg_index i ON i.indrelid = a.attrelid AND i.indisprimary " &
                    "WHERE a.attrelid = to_regclass(@p0) AND a.attnum > 0 AND NOT a.attisdropped ORDER BY 2, a.attnum", Cn)
                    Cmd.Parameters.AddWithValue("p0", Table)
                    Using R = Cmd.ExecuteReader()
                        While R.Read()
                            T.Columns.Add(Upper(R.GetString(0)))
                            If Not R.IsDBNull(1) Then T.Keys.Add(Upper(R.GetString(0)))
                        End While
                    End Using
                End Using
                Return T
            End Function)
        End Function

        ' PostgreSQL folds unquoted names to lower case (ASCII letters only); the program writes them in upper case.
        Private Shared Function Upper(Name As String) As String
            If Name.Any(Function(c) c >= "A"c AndAlso c <= "Z"c) Then Return Name
            Return New String(Name.Select(Function(c) If(c >= "a"c AndAlso c <= "z"c, Char.ToUpperInvariant(c), c)).ToArray)
        End Function

        Private Shared Function Q(Name As String) As String
            Return """" & New String(Name.Select(Function(c) If(c >= "A"c AndAlso c <= "Z"c, Char.ToLowerInvariant(c), c)).ToArray).Replace("""", """""") & """"
        End Function

        ''' <summary>
        ''' Rewrites the T-SQL forms that the program's statements use into PostgreSQL; ISNULL, GETDATE,
        ''' USER_NAME, NEWID, PATINDEX and text + text are functions and operators of the stand-in.
        ''' </summary>
        Private Shared Function TSql(Query As String) As String
            Const O As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
            ' String literals are set aside as \x01n\x02 while the statement is rewritten.
            Dim Lits As New List(Of String)
            Dim S As String = Regex.Replace(Query, "'(?:[^']|'')*'", Function(M)
                                                                          Lits.Add(M.Value)
                                                                          Return ChrW(1) & (Lits.Count - 1) & ChrW(2)
                                                                      End Function)
            ' [name]
            S = Regex.Replace(S, "\[((?:[^\]]|\]\])*)\]", Function(M)
                                                              Dim N = M.Groups(1).Value.Replace("]]", "]")
                                                              Return If(Regex.IsMatch(N, "^\w+$"), N, """" & N.Replace("""", """""") & """")
                                                          End Function)
            ' DROP USER x: its table rights go first, as SQL Server drops them with the user
            S = Regex.Replace(S, "^\s*DROP\s+USER\s+(""(?:[^""]|"""")*""|\S+)", "REVOKE ALL ON ALL TABLES IN SCHEMA public FROM $1; DROP ROLE $1", O)
            ' ALTER AUTHORIZATION ON SCHEMA::s TO p → ALTER SCHEMA s OWNER TO p, dbo standing for the database's owner
            S = Regex.Replace(S, "^\s*ALTER\s+AUTHORIZATION\s+ON\s+SCHEMA::(\S+)\s+TO\s+(\S+?)[\s;]*$", Function(M) If(M.Groups(2).Value.ToLower <> "dbo", "ALTER SCHEMA " & M.Groups(1).Value & " OWNER TO " & M.Groups(2).Value,
                "DO $o$ BEGIN EXECUTE 'ALTER SCHEMA " & M.Groups(1).Value.Replace("'", "''") & " OWNER TO ' || quote_ident((SELECT pg_get_userbyid(datdba) FROM pg_database WHERE datname = current_database())); END $o$"), O)
            ' ALTER VIEW → CREATE OR REPLACE VIEW
            S = Regex.Replace(S, "^\s*ALTER\s+VIEW\b", "CREATE OR REPLACE VIEW", O)
            ' dbo.name, sysobjects
            S = Regex.Replace(S, "\bdbo\.", "", O)
            S = Regex.Replace(S, "\bsysobjects\b", "dbo.sysobjects", O)
            ' CONVERT(type, x[, style]) → CAST(x AS type)
            Dim C = Regex.Match(S, "\bCONVERT\s*\(", O)
            While C.Success
                Dim Parts As New List(Of String), Depth = 0, Start = C.Index + C.Length, i = Start
                Do
                    Dim ch = S(i)
                    If ch = "("c Then Depth += 1
                    If (ch = ","c OrElse ch = ")"c) AndAlso Depth = 0 Then
                        Parts.Add(S.Substring(Start, i - Start).Trim)
                        Start = i + 1
                        If ch = ")"c Then Exit Do
                    End If
                    If ch = ")"c Then Depth -= 1
                    i += 1
                Loop
                Dim Type = Regex.Replace(Regex.Replace(Parts(0), "\bnvarchar\b", "varchar", O), "\bdatetime\b", "timestamp", O)
                S = S.Substring(0, C.Index) & "CAST(" & Parts(1) & " AS " & Type & ")" & S.Substring(i + 1)
                C = Regex.Match(S, "\bCONVERT\s*\(", O)
            End While
            ' EXEC proc args, @NAME = value → SELECT * FROM proc(args, NAME => value)
            S = Regex.Replace(S, "^\s*EXEC(?:UTE)?\s+([\w.]+)\s*(.*?)[\s;]*$", Function(M) "SELECT * FROM " & M.Groups(1).Value & "(" &
                                  Regex.Replace(M.Groups(2).Value, "@(\w+)\s*=", "$1 =>") & ")", O)
            ' SELECT TOP n … → SELECT … LIMIT n
            S = Regex.Replace(S, "^(\s*SELECT\s+(?:DISTINCT\s+)?)TOP\s+(\d+)\s+(.*?)[\s;]*$", "$1$3 LIMIT $2", O)
            ' INSERT T ( → INSERT INTO T (
            S = Regex.Replace(S, "^\s*INSERT\s+(?!INTO\b)", "INSERT INTO ", O)
            ' DELETE A FROM T A JOIN U B ON c WHERE w → DELETE FROM T A USING U B WHERE (c) AND (w); DELETE T → DELETE FROM T
            S = Regex.Replace(S, "^\s*DELETE\s+(\w+)\s+FROM\s+(\w+)\s+(?:AS\s+)?\1\s+(?:INNER\s+)?JOIN\s+(\w+)\s+(?:AS\s+)?(\w+)\s+ON\s+(.*?)\s+WHERE\s+(.*)$",
                              "DELETE FROM $2 $1 USING $3 $4 WHERE ($5) AND ($6)", O)
            S = Regex.Replace(S, "^\s*DELETE\s+(?!FROM\b)", "DELETE FROM ", O)
            ' UPDATE A SET A.x = … FROM T A JOIN U B ON c WHERE w → UPDATE T A SET x = … FROM U B WHERE (c) AND (w)
            S = Regex.Replace(S, "^\s*UPDATE\s+(\w+)\s+SET\s+(.*?)\s+FROM\s+(\w+)\s+(?:AS\s+)?\1\s+(?:INNER\s+)?JOIN\s+(\w+)\s+(?:AS\s+)?(\w+)\s+ON\s+(.*?)\s+WHERE\s+(.*)$",
                              Function(M) "UPDATE " & M.Groups(3).Value & " " & M.Groups(1).Value & " SET " &
                                  Regex.Replace(M.Groups(2).Value, "(^|,)\s*" & M.Groups(1).Value & "\.(\w+)(?=\s*=)", "$1 $2", O) &
                                  " FROM " & M.Groups(4).Value & " " & M.Groups(5).Value & " WHERE (" & M.Groups(6).Value & ") AND (" & M.Groups(7).Value & ")", O)
            ' x += n → x = x + n
            S = Regex.Replace(S, "(\w+)\s*\+=\s*", "$1 = $1 + ")
            ' expr 'alias' → expr "alias"
            Dim Words As String() = {"SELECT", "DISTINCT", "WHEN", "THEN", "ELSE", "LIKE", "IN", "AND", "OR", "NOT", "IS", "WHERE", "ON", "BY", "SET", "VALUES", "BETWEEN", "ESCAPE", "CASE", "RETURN", "UNION", "ALL"}
            S = Regex.Replace(S, "([\w)]+)(\s+)(AS\s+)?\x01(\d+)\x02(?=\s*(?:,|\bFROM\b))", Function(M)
                                  If Words.Contains(M.Groups(1).Value.ToUpper) Then Return M.Value
                                  Dim L = Lits(CInt(M.Groups(4).Value))
                                  Return M.Groups(1).Value & M.Groups(2).Value & M.Groups(3).Value & """" & L.Substring(1, L.Length - 2).Replace("''", "'").Replace("""", """""") & """"
                              End Function, O)
            Return Regex.Replace(S, "\x01(\d+)\x02", Function(M) Lits(CInt(M.Groups(1).Value)))
        End Function

    End Class
End Namespace
