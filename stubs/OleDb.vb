' Stand-in for System.Data.OleDb, which Mono does not implement ("OleDb is not implemented").
' Only the members the program calls. The provider in the connection string picks the backend:
' - Jet/ACE (the settings file .mdb): an SQLite file through Mono.Data.Sqlite, ? parameters by position.
' - SQLOLEDB (SQL Server): a MariaDB server through MySqlConnector. The T-SQL the program sends is
'   answered from the server's own state with SQL Server's column names; BACKUP DATABASE writes a
'   mariadb-dump of the database into the file.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite
Imports MySqlConnector

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String
        Friend lite As SqliteConnection
        Friend maria As MySqlConnection
        Friend maria_cs As MySqlConnectionStringBuilder
        ' Anmeldung und Server fuer mariadb-dump
        Friend dump_args As String

        Public ReadOnly Property ServerVersion As String
            Get
                ' MariaDB meldet sich mit "5.5.5-" vor der eigenen Version
                If maria IsNot Nothing Then Return Regex.Replace(maria.ServerVersion, "^5\.5\.5-", "")
                Return lite.ServerVersion
            End Get
        End Property

        ''' <summary>
        ''' Unlike OleDbConnection, which throws when Open is called on a connection that is already
        ''' open, this Open builds and opens a new backend connection each time.
        ''' </summary>
        Public Sub Open()
            Dim cs As New DbConnectionStringBuilder
            cs.ConnectionString = ConnectionString
            Dim source As String = wert(cs, "Data Source")
            If LCase(wert(cs, "Provider")).StartsWith("sqloledb") Then
                ' Data Source server oder server\instanz; MariaDB kennt keine Instanzen
                Dim server As String = Split(source, "\")(0)
                maria_cs = New MySqlConnectionStringBuilder
                If {"localhost", ".", "(local)", LCase(Environment.MachineName)}.Contains(LCase(server)) Then
                    maria_cs.Server = "/run/mysqld/mysqld.sock"
                    maria_cs.ConnectionProtocol = MySqlConnectionProtocol.UnixSocket
                    dump_args = "--socket=/run/mysqld/mysqld.sock"
                Else
                    maria_cs.Server = server
                    dump_args = "--host=""" & server & """"
                End If
                ' Windows-Authentifizierung: der angemeldete Benutzer ohne Kennwort (unix_socket)
                If LCase(wert(cs, "Integrated Security")) = "sspi" Then
                    maria_cs.UserID = Environment.UserName
                Else
                    maria_cs.UserID = wert(cs, "User ID")
                    maria_cs.Password = wert(cs, "Password")
                End If
                dump_args = dump_args & " --user=""" & maria_cs.UserID & """"
                ' master ist die Systemdatenbank: ohne aktuelle Datenbank verbinden
                If LCase(wert(cs, "Initial Catalog")) <> "master" Then maria_cs.Database = wert(cs, "Initial Catalog")
                maria = New MySqlConnection(maria_cs.ConnectionString)
                maria.Open()
            Else
                ' Jet legt keine Datei an und weist eine Datei ab, die keine Datenbank ist
                If Not IO.File.Exists(source) Then Throw New IO.FileNotFoundException("Die Datei '" & source & "' wurde nicht gefunden.")
                lite = New SqliteConnection("Data Source=" & source)
                lite.Open()
                Using c As New SqliteCommand("select count(*) from sqlite_master", lite)
                    c.ExecuteScalar()
                End Using
            End If
        End Sub

        Private Shared Function wert(ByVal xcs As DbConnectionStringBuilder, ByVal xkey As String) As String
            Dim v_result As Object = ""
            xcs.TryGetValue(xkey, v_result)
            Return CStr(v_result)
        End Function

        Public Sub Close()
            If lite IsNot Nothing Then lite.Close()
            If maria IsNot Nothing Then maria.Close()
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Inherits List(Of KeyValuePair(Of String, Object))

        ''' <summary>
        ''' Unlike the library's AddWithValue, this returns no OleDbParameter; the collection keeps
        ''' plain name and value pairs.
        ''' </summary>
        Public Sub AddWithValue(ByVal xname As String, ByVal xvalue As Object)
            Add(New KeyValuePair(Of String, Object)(xname, xvalue))
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property Connection As OleDbConnection
        ''' <summary>
        ''' CommandType is stored but never read in this stub, so StoredProcedure has no effect,
        ''' unlike the library, where it makes the provider run the text as a procedure call.
        ''' </summary>
        Public Property CommandType As CommandType
        Public Property CommandText As String
        Public Property CommandTimeout As Integer = 30
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        ' T-SQL (Text in Kleinbuchstaben, dann die Namen der Parameter) und die Abfrage an MariaDB
        Private Const v_groesse As String = "FROM information_schema.SCHEMATA s LEFT JOIN information_schema.TABLES t ON t.TABLE_SCHEMA = s.SCHEMA_NAME WHERE s.SCHEMA_NAME NOT IN ('information_schema', 'performance_schema')"
        Private Const v_helpdb As String = "SELECT s.SCHEMA_NAME AS name, CONCAT(CAST(COALESCE(SUM(t.DATA_LENGTH + t.INDEX_LENGTH), 0) / 1048576 AS DECIMAL(12,2)), ' MB') AS db_size " & v_groesse
        Private Shared ReadOnly tsql As New Dictionary(Of String, String) From {
            {"sp_databases", "SELECT s.SCHEMA_NAME AS DATABASE_NAME, CAST(COALESCE(SUM(t.DATA_LENGTH + t.INDEX_LENGTH), 0) / 1024 AS SIGNED) AS DATABASE_SIZE, CAST(NULL AS CHAR) AS REMARKS " & v_groesse & " GROUP BY s.SCHEMA_NAME ORDER BY 1"},
            {"sp_helpdb", v_helpdb & " GROUP BY s.SCHEMA_NAME ORDER BY 1"},
            {"sp_helpdb @objname", v_helpdb & " AND s.SCHEMA_NAME = @objname GROUP BY s.SCHEMA_NAME;" &
                "SELECT @objname AS name, 1 AS fileid, CONCAT(@@datadir, @objname) AS filename, 'PRIMARY' AS filegroup, CONCAT(COALESCE(SUM(DATA_LENGTH + INDEX_LENGTH), 0) DIV 1024, ' KB') AS size, 'Unlimited' AS maxsize, '0 KB' AS growth, 'data only' AS `usage` FROM information_schema.TABLES WHERE TABLE_SCHEMA = @objname " &
                "UNION ALL SELECT CONCAT(@objname, '_log'), 2, CONCAT(@@datadir, 'ib_logfile0'), NULL, CONCAT(@@innodb_log_file_size DIV 1024, ' KB'), 'Unlimited', '0 KB', 'log only' FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = @objname"},
            {"sp_tables", "SELECT TABLE_SCHEMA AS TABLE_QUALIFIER, 'dbo' AS TABLE_OWNER, TABLE_NAME, CASE TABLE_TYPE WHEN 'BASE TABLE' THEN 'TABLE' WHEN 'VIEW' THEN 'VIEW' ELSE 'SYSTEM TABLE' END AS TABLE_TYPE, CAST(NULL AS CHAR) AS REMARKS FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() ORDER BY 4, 3"},
            {"sp_spaceused @objname", "SELECT TABLE_NAME AS name, CAST(TABLE_ROWS AS CHAR) AS `rows`, CONCAT((DATA_LENGTH + INDEX_LENGTH + DATA_FREE) DIV 1024, ' KB') AS reserved, CONCAT(DATA_LENGTH DIV 1024, ' KB') AS data, CONCAT(INDEX_LENGTH DIV 1024, ' KB') AS index_size, CONCAT(DATA_FREE DIV 1024, ' KB') AS unused FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = @objname"},
            {"dbcc sqlperf(logspace)", "SELECT SCHEMA_NAME AS `Database Name`, CAST(@@innodb_log_file_size / 1048576 AS DOUBLE) AS `Log Size (MB)`, CAST((SELECT VARIABLE_VALUE FROM information_schema.GLOBAL_STATUS WHERE VARIABLE_NAME = 'INNODB_CHECKPOINT_AGE') * 100 / @@innodb_log_file_size AS DOUBLE) AS `Log Space Used (%)`, 0 AS Status FROM information_schema.SCHEMATA WHERE SCHEMA_NAME NOT IN ('information_schema', 'performance_schema')"},
            {"select recovery_model_desc from sys.databases where name = ? @name", "SELECT IF(@@log_bin, 'FULL', 'SIMPLE') AS recovery_model_desc FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = @name"}
        }

        ''' <summary>
        ''' Unlike the library's reader, which reads from the provider row by row, every result set
        ''' is read into a DataSet before the reader is returned, so all rows are in memory.
        ''' </summary>
        Public Function ExecuteReader() As OleDbDataReader
            Dim ds As New DataSet
            Dim m As Match = Regex.Match(CommandText, "^\s*backup\s+database\s+\[((?:[^\]]|\]\])+)\]\s+to\s+disk\s*=\s*N'((?:[^']|'')*)'", RegexOptions.IgnoreCase)
            If m.Success AndAlso Connection.maria IsNot Nothing Then
                dump(m.Groups(1).Value.Replace("]]", "]"), m.Groups(2).Value.Replace("''", "'"))
            Else
                Using r As DbDataReader = backend_command().ExecuteReader()
                    Do
                        ds.Tables.Add().Load(r)
                    Loop Until r.IsClosed
                End Using
            End If
            If ds.Tables.Count = 0 Then ds.Tables.Add()
            Return New OleDbDataReader(ds.CreateDataReader())
        End Function

        Public Function ExecuteScalar() As Object
            Dim r As OleDbDataReader = ExecuteReader()
            If r.Read() Then Return r(0)
            Return Nothing
        End Function

        Public Function ExecuteNonQuery() As Integer
            ' BACKUP DATABASE is recognised only by ExecuteReader and ExecuteScalar; through
            ' ExecuteNonQuery its text goes to the backend unchanged.
            Return backend_command().ExecuteNonQuery()
        End Function

        Private Function backend_command() As DbCommand
            Dim c As DbCommand
            Dim sql As String = CommandText
            If Connection.lite IsNot Nothing Then
                c = Connection.lite.CreateCommand()
                ' Jet: "delete * from ..."
                sql = Regex.Replace(sql, "^\s*delete\s+\*\s+from\b", "delete from", RegexOptions.IgnoreCase)
            Else
                c = Connection.maria.CreateCommand()
                Dim key As String = LCase(Trim(sql))
                For Each p In Parameters
                    key = key & " " & LCase(p.Key)
                Next
                ' A text is rewritten only when its trimmed, lowercased form plus the lowercased
                ' parameter names equals a key: "sp_helpdb" with the parameter "@objname" gives
                ' "sp_helpdb @objname". Any other T-SQL reaches MariaDB as written.
                If tsql.ContainsKey(key) Then sql = tsql(key)
            End If
            c.CommandText = sql
            c.CommandTimeout = CommandTimeout
            For Each p In Parameters
                Dim dp As DbParameter = c.CreateParameter()
                ' SQLite bindet namenlose Parameter in ihrer Reihenfolge an die ?
                If Connection.maria IsNot Nothing Then dp.ParameterName = p.Key
                dp.Value = p.Value
                ' sp_spaceused: von [schema].[tabelle] zaehlt die Tabelle, MariaDB kennt nur das Schema der Datenbank
                If Connection.maria IsNot Nothing AndAlso LCase(Trim(CommandText)) = "sp_spaceused" Then
                    ' Only the last part of a dotted name is kept: "[dbo].[a]]b]" gives "a]b" and
                    ' "dbo.t" gives "t".
                    Dim m As Match = Regex.Match(CStr(p.Value), "(?:^|\.)(?:\[((?:[^\]]|\]\])*)\]|([^.]*))$")
                    dp.Value = If(m.Groups(1).Success, m.Groups(1).Value.Replace("]]", "]"), m.Groups(2).Value)
                End If
                c.Parameters.Add(dp)
            Next
            Return c
        End Function

        ' BACKUP DATABASE ... WITH INIT: die Datei wird mit dem Dump ueberschrieben
        Private Sub dump(ByVal xdb As String, ByVal xfile As String)
            Dim si As New ProcessStartInfo("mariadb-dump", Connection.dump_args & " --single-transaction --routines --events --databases """ & xdb.Replace("""", "\""") & """")
            si.UseShellExecute = False
            si.RedirectStandardOutput = True
            si.RedirectStandardError = True
            If Connection.maria_cs.Password <> "" Then si.EnvironmentVariables("MYSQL_PWD") = Connection.maria_cs.Password
            Using fs As New IO.FileStream(xfile, IO.FileMode.Create), p As Process = Process.Start(si)
                Dim fehler = p.StandardError.ReadToEndAsync()
                ' A CommandTimeout of 0 waits without limit, as in the library; when the time runs
                ' out, the dump process is killed and the file keeps whatever was written so far.
                If Not p.StandardOutput.BaseStream.CopyToAsync(fs).Wait(If(CommandTimeout > 0, CommandTimeout * 1000, -1)) Then
                    p.Kill()
                    Throw New TimeoutException("Timeout abgelaufen (" & CommandTimeout & " Sekunden).")
                End If
                p.WaitForExit()
                If p.ExitCode <> 0 Then Throw New Exception(Trim(fehler.Result))
            End Using
        End Sub
    End Class

    ' Alle Ergebnismengen liegen schon gelesen in einem DataSet
    Public Class OleDbDataReader
        Inherits DbDataReader
        Private ReadOnly r As DataTableReader

        Friend Sub New(ByVal xreader As DataTableReader)
            r = xreader
        End Sub

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return r.Depth
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return r.FieldCount
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return r.HasRows
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return r.IsClosed
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return r.RecordsAffected
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return r(ordinal)
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return r(name)
            End Get
        End Property
        Public Overrides Sub Close()
            r.Close()
        End Sub
        Public Overrides Function GetSchemaTable() As DataTable
            Return r.GetSchemaTable()
        End Function
        Public Overrides Function NextResult() As Boolean
            Return r.NextResult()
        End Function
        Public Overrides Function Read() As Boolean
            Return r.Read()
        End Function
        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return r.GetBoolean(ordinal)
        End Function
        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return r.GetByte(ordinal)
        End Function
        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return r.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return r.GetChar(ordinal)
        End Function
        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return r.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return r.GetDataTypeName(ordinal)
        End Function
        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
            Return r.GetDateTime(ordinal)
        End Function
        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return r.GetDecimal(ordinal)
        End Function
        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return r.GetDouble(ordinal)
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return r.GetEnumerator()
        End Function
        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Return r.GetFieldType(ordinal)
        End Function
        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return r.GetFloat(ordinal)
        End Function
        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return r.GetGuid(ordinal)
        End Function
        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return r.GetInt16(ordinal)
        End Function
        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return r.GetInt32(ordinal)
        End Function
        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return r.GetInt64(ordinal)
        End Function
        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return r.GetName(ordinal)
        End Function
        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return r.GetOrdinal(name)
        End Function
        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return r.GetString(ordinal)
        End Function
        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Return r.GetValue(ordinal)
        End Function
        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Return r.GetValues(values)
        End Function
        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return r.IsDBNull(ordinal)
        End Function
    End Class

End Namespace
