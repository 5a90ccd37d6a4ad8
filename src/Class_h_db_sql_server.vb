' Reads metadata from a SQL Server instance over OLE DB: the database list, log size, recovery
' model, version label, per-database details and files, and tables with their data and index
' sizes. Every query method builds its connection string through Class_h_db.ConnectionString with
' 2 as the first argument. Each one opens its own connection, runs its command and closes the
' connection again, so no connection is kept between calls. On failure each query method writes to
' the log through Class_h_log.write_log, stores the message in the shared
' Class_h.error_description and returns a marker value (Nothing, -1 or an empty string) instead of
' throwing. server_version_text does no I/O and only turns text into a readable label, and
' list_tables_with_size combines list_tables with one table_size call per table.
Imports System.Data.OleDb
Public Class Class_h_db_sql_server
    ''' <summary>
    ''' Returns the result of sp_databases, with one row per database listed by the server, as a
    ''' DataTable, or Nothing after an error. The xdb argument only chooses the database the
    ''' connection opens in.
    ''' </summary>
    Public Shared Function list_db(ByVal xserver As String, xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As DataTable
        Dim oledb_command As New System.Data.OleDb.OleDbCommand
        Dim sql_result As DataTable = Nothing

        Dim oleDb_Con As OleDbConnection = New OleDbConnection()
        Try
            Dim xtable As New DataTable

            oleDb_Con.ConnectionString = Class_h_db.ConnectionString(2, xserver, xinstance, xdb, xuser, xpwd)
            oleDb_Con.Open()

            oledb_command.Connection = oleDb_Con
            oledb_command.CommandType = CommandType.StoredProcedure
            oledb_command.CommandText = "sp_databases"
            Dim oleDbDataReader As OleDbDataReader = oledb_command.ExecuteReader()
            ' Load reads the reader into xtable before the connection is closed, so the returned
            ' table no longer depends on the connection.
            xtable.Load(oleDbDataReader)
            sql_result = xtable
            oleDb_Con.Close()
        Catch ex As Exception
            ' vlog_eventlog, vlog_file and vlog_table come from outside this class and are passed
            ' on unchanged; the other query methods repeat this log, store and return pattern.
            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "SQL_Server", "list_db()", Err.Description)
            Class_h.error_description = Err.Description
            sql_result = Nothing
            ' Close is also reached when Open itself failed; closing a connection that is not open
            ' does nothing.
            oleDb_Con.Close()
        End Try

        Return sql_result

    End Function

    ''' <summary>
    ''' Returns the transaction log size of database xdb, taken from DBCC SQLPERF(LOGSPACE). It
    ''' returns -1 when the database is not matched exactly once or an error occurs.
    ''' </summary>
    Public Shared Function log_size(ByVal xserver As String, xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As Double
        Dim oledb_command As New System.Data.OleDb.OleDbCommand
        Dim sql_result As Double = -1


        Dim oleDb_Con As OleDbConnection = New OleDbConnection()
        Try
            Dim xtable As New DataTable
            Dim xview As DataView

            oleDb_Con.ConnectionString = Class_h_db.ConnectionString(2, xserver, xinstance, xdb, xuser, xpwd)
            oleDb_Con.Open()

            oledb_command.Connection = oleDb_Con
            ' The DBCC command returns one row per database on the server, so the wanted row is
            ' picked afterwards with a DataView rather than in SQL.
            oledb_command.CommandText = "dbcc sqlperf(logspace)"
            Dim oleDbDataReader As OleDbDataReader = oledb_command.ExecuteReader()

            xtable.Load(oleDbDataReader)
            xtable.TableName = "Table_Log_Size"
            xview = New DataView()
            xview.Table = xtable

            ' Single quotes are doubled for the filter expression, so a database named O'Hara
            ' gives [Database Name] ='O''Hara'.
            xview.RowFilter = "[Database Name] ='" & Replace(xdb, "'", "''") & "'"
            If xview.Count = 1 Then
                ' Column 1 of the DBCC result is the log size in megabytes; it is converted to
                ' Double on assignment.
                sql_result = xview(0).Item(1)
            End If

            oleDb_Con.Close()
        Catch ex As Exception
            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "SQL_Server", "log_size()", Err.Description)
            Class_h.error_description = Err.Description
            sql_result = -1
            oleDb_Con.Close()
        End Try

        Return sql_result
    End Function
    ''' <summary>
    ''' Returns the recovery model text of database xdb from sys.databases, such as SIMPLE or FULL.
    ''' It returns an empty string when no such database exists or an error occurs.
    ''' </summary>
    Public Shared Function RecoveryModel(ByVal xserver As String, xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As String
        Dim oledb_command As New System.Data.OleDb.OleDbCommand
        Dim sql_result As String = ""


        Dim oleDb_Con As OleDbConnection = New OleDbConnection()
        Try
            Dim xtable As New DataTable

            ' The connection always opens master, and xdb only appears as the parameter value, so
            ' the connection itself does not depend on xdb.
            oleDb_Con.ConnectionString = Class_h_db.ConnectionString(2, xserver, xinstance, "master", xuser, xpwd)
            oleDb_Con.Open()

            oledb_command.Connection = oleDb_Con
            oledb_command.CommandText = "SELECT recovery_model_desc FROM sys.databases where name = ?"
            ' OLE DB binds parameters by position to the ? marker; the name @name is not matched
            ' against the command text.
            oledb_command.Parameters.AddWithValue("@name", xdb)
            Dim oleDbDataReader As OleDbDataReader = oledb_command.ExecuteReader()
            ' With no rows the result stays an empty string; otherwise only the first cell of the
            ' first row is used.
            If oleDbDataReader.HasRows Then
                xtable.Load(oleDbDataReader)
                sql_result = xtable.Rows(0).Item(0)
            End If
            oleDb_Con.Close()
        Catch ex As Exception
            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "SQL_Server", "RecoveryModel()", Err.Description)
            Class_h.error_description = Err.Description
            sql_result = ""
            oleDb_Con.Close()
        End Try

        Return sql_result
    End Function

    Public Shared Function server_productname(ByVal xserver As String, xinstance As String, ByVal xuser As String, ByVal xpwd As String) As String
        Dim oledb_command As New System.Data.OleDb.OleDbCommand
        server_productname = ""
        Dim oleDb_Con As OleDbConnection = New OleDbConnection()
        Try
            oleDb_Con.ConnectionString = Class_h_db.ConnectionString(2, xserver, xinstance, "", xuser, xpwd)
            oleDb_Con.Open()
            oledb_command.CommandText = "Select @@Version"
            oledb_command.Connection = oleDb_Con
            ' ExecuteScalar runs once for the DBNull check and again for the value, so the server
            ' is queried twice.
            If IsDBNull(oledb_command.ExecuteScalar) Then
                server_productname = ""
            Else
                server_productname = Trim(oledb_command.ExecuteScalar)
            End If
            oleDb_Con.Close()
        Catch ex As Exception
            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "SQL_Server", "server_productname()", Err.Description)
            Class_h.error_description = Err.Description
            server_productname = ""
            oleDb_Con.Close()
        End Try


    End Function

    ''' <summary>
    ''' Builds a label from a dotted version string such as 10.50.4000.0 and the text in
    ''' xproductname, which is searched for the edition and platform. Only the substrings Express,
    ''' (Intel X86) and (X64) are recognised, and when no platform matches, xplatform stays a single
    ''' space.
    ''' </summary>
    Public Shared Function server_version_text(ByVal xversion_sql_server As String, xproductname As String) As String
        Dim xedition As String = ""
        Dim xplatform As String = " "
        Dim xversion As String = ""
        If xproductname <> "" Then
            If InStr(xproductname, "Express") > 0 Then
                xedition = "Express "
            End If
            If InStr(xproductname, "(Intel X86)") > 0 Then
                xplatform = "x86 "
            End If
            If InStr(xproductname, "(X64)") > 0 Then
                xplatform = "x64 "
            End If

            ' xversion keeps the text up to and including the first hyphen, with Microsoft
            ' removed, and only the Case Else branch uses it; without a hyphen InStr gives 0 and
            ' xversion becomes empty.
            xversion = Trim(Left(xproductname, InStr(xproductname, "-")))
            xversion = Trim(Replace(xversion, "Microsoft", ""))
        End If

        Dim xtemp()

        Try
            ' The major part must match exactly, so 08 and 09 are recognised while 8 or 9, like
            ' any major above 13, fall to Case Else.
            xtemp = Split(xversion_sql_server, ".")
            Select Case xtemp(0)
                Case "08"
                    server_version_text = " (SQL Server 2000 / Ver. " & xversion_sql_server & ")"
                Case "09"
                    server_version_text = " (SQL Server 2005 " & xedition & xplatform
                    Try
                        ' Only build 5000 gets the SP4 tag; a version without a third part raises
                        ' an error inside the inner Try, which then only leaves out the tag.
                        If xtemp(2) = "5000" Then
                            server_version_text = server_version_text & "SP4 "
                        End If
                    Catch ex As Exception

                    End Try
                    server_version_text = server_version_text & "/ Ver. " & xversion_sql_server & ")"
                Case "10"
                    If xtemp(1) = "50" Then
                        server_version_text = " (SQL Server 2008 R2 " & xedition & xplatform
                        Try
                            ' xtemp holds strings, so comparing with a number converts the build
                            ' part to a number. For example, 10.50.4000.0 is R2 with build 4000,
                            ' which is at least 2500, not below 4000 but below 6000, so the label
                            ' becomes ' (SQL Server 2008 R2 ' plus edition, platform and 'SP2 /
                            ' Ver. 10.50.4000.0)'.
                            If xtemp(2) >= 2500 Then
                                If xtemp(2) < 4000 Then
                                    server_version_text = server_version_text & "SP1 "
                                Else
                                    If xtemp(2) < 6000 Then
                                        server_version_text = server_version_text & "SP2 "
                                    Else
                                        server_version_text = server_version_text & "SP3 "
                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                        server_version_text = server_version_text & "/ Ver. " & xversion_sql_server & ")"
                    Else
                        ' Plain 2008, with a minor part other than 50, gets neither a platform nor
                        ' a service pack tag.
                        server_version_text = " (SQL Server 2008 " & xedition & "/ Ver. " & xversion_sql_server & ")"
                    End If
                Case "11"
                    server_version_text = " (SQL Server 2012 " & xedition & xplatform
                    Try
                        If xtemp(2) >= 3000 Then
                            If xtemp(2) < 5058 Then
                                server_version_text = server_version_text & "SP1 "
                            Else
                                If xtemp(2) < 6020 Then
                                    server_version_text = server_version_text & "SP2 "
                                Else
                                    server_version_text = server_version_text & "SP3 "
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                    server_version_text = server_version_text & "/ Ver. " & xversion_sql_server & ")"
                Case "12"
                    server_version_text = " (SQL Server 2014 " & xedition & xplatform
                    ' The 2014 and 2016 checks have no inner Try, so a missing or non-numeric
                    ' build part ends in the outer Catch and yields only ' (Ver. ...)'.
                    If xtemp(2) >= 4100 Then
                        If xtemp(2) < 5000 Then
                            server_version_text = server_version_text & "SP1 "
                        Else
                            server_version_text = server_version_text & "SP2 "
                        End If
                    End If
                    server_version_text = server_version_text & "/ Ver. " & xversion_sql_server & ")"
                Case "13"
                    server_version_text = " (SQL Server 2016 " & xedition & xplatform
                    If xtemp(2) >= 4001 Then
                        server_version_text = server_version_text & "SP1 "
                    End If
                    server_version_text = server_version_text & "/ Ver. " & xversion_sql_server & ")"
            Case Else
                    ' For majors not listed, the text cut from xproductname is used, followed by
                    ' edition, platform and the raw version.
                    server_version_text = xversion & xedition & xplatform & " (Ver. " & xversion_sql_server & ")"
            End Select

        Catch ex As Exception
            ' Any error outside the inner Try blocks falls back to the raw version alone.
            server_version_text = " (Ver. " & xversion_sql_server & ")"
        End Try
    End Function
    Public Shared Function list_db_info(ByVal xserver As String, xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As DataTable
        Dim oledb_command As New System.Data.OleDb.OleDbCommand
        Dim sql_result As DataTable = Nothing

        Dim oleDb_Con As OleDbConnection = New OleDbConnection()
        Try
            Dim xtable As New DataTable

            oleDb_Con.ConnectionString = Class_h_db.ConnectionString(2, xserver, xinstance, "", xuser, xpwd)
            oleDb_Con.Open()

            oledb_command.Connection = oleDb_Con
            oledb_command.CommandType = CommandType.StoredProcedure
            oledb_command.Parameters.AddWithValue("@objname", xdb)
            oledb_command.CommandText = "sp_helpdb"
            Dim oleDbDataReader As OleDbDataReader = oledb_command.ExecuteReader()
            xtable.Load(oleDbDataReader)
            sql_result = xtable
            oleDb_Con.Close()
        Catch ex As Exception
            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "SQL_Server", "list_db_info()", Err.Description)
            Class_h.error_description = Err.Description
            sql_result = Nothing
            oleDb_Con.Close()
        End Try

        Return sql_result

    End Function


    ''' <summary>
    ''' Makes the same sp_helpdb call as list_db_info but returns its second result set, with one
    ''' row per data or log file of the database.
    ''' </summary>
    Public Shared Function list_db_info_files(ByVal xserver As String, xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As DataTable
        Dim oledb_command As New System.Data.OleDb.OleDbCommand
        Dim sql_result As DataTable = Nothing

        Dim oleDb_Con As OleDbConnection = New OleDbConnection()
        Try
            Dim xtable As New DataTable

            oleDb_Con.ConnectionString = Class_h_db.ConnectionString(2, xserver, xinstance, "", xuser, xpwd)
            oleDb_Con.Open()

            oledb_command.Connection = oleDb_Con
            oledb_command.CommandType = CommandType.StoredProcedure

            oledb_command.Parameters.AddWithValue("@objname", xdb)
            oledb_command.CommandText = "sp_helpdb"
            Dim oleDbDataReader As OleDbDataReader = oledb_command.ExecuteReader()
            ' NextResult skips the database description, so Load reads the file list instead.
            oleDbDataReader.NextResult()
            xtable.Load(oleDbDataReader)
            sql_result = xtable
            oleDb_Con.Close()
        Catch ex As Exception
            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "SQL_Server", "list_db_info_files()", Err.Description)
            Class_h.error_description = Err.Description
            sql_result = Nothing
            oleDb_Con.Close()
        End Try

        Return sql_result

    End Function


    ''' <summary>
    ''' Returns sp_tables for the database named in the connection, or Nothing after an error. Each
    ''' row is a table or view with TABLE_OWNER, TABLE_NAME and TABLE_TYPE among its columns, and
    ''' list_tables_with_size relies on these three.
    ''' </summary>
    Public Shared Function list_tables(ByVal xserver As String, xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As DataTable
        Dim oledb_command As New System.Data.OleDb.OleDbCommand
        Dim sql_result As DataTable = Nothing

        Dim oleDb_Con As OleDbConnection = New OleDbConnection()
        Try
            Dim xtable As New DataTable

            oleDb_Con.ConnectionString = Class_h_db.ConnectionString(2, xserver, xinstance, xdb, xuser, xpwd)
            oleDb_Con.Open()

            oledb_command.Connection = oleDb_Con
            oledb_command.CommandType = CommandType.StoredProcedure
            oledb_command.CommandText = "sp_tables"
            Dim oleDbDataReader As OleDbDataReader = oledb_command.ExecuteReader()
            xtable.Load(oleDbDataReader)
            sql_result = xtable
            oleDb_Con.Close()
        Catch ex As Exception
            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "SQL_Server", "list_tables()", Err.Description)
            Class_h.error_description = Err.Description
            sql_result = Nothing
            oleDb_Con.Close()
        End Try

        Return sql_result

    End Function

    ''' <summary>
    ''' Runs sp_spaceused for one object in database xdb and returns its result row, whose size
    ''' columns are text such as '1234 KB', or Nothing after an error. list_tables_with_size passes
    ''' the name already bracketed.
    ''' </summary>
    Public Shared Function table_size(ByVal xserver As String, xinstance As String, ByVal xdb As String, ByVal xtable As String, ByVal xuser As String, ByVal xpwd As String) As DataTable
        Dim oledb_command As New System.Data.OleDb.OleDbCommand
        Dim sql_result As DataTable = Nothing

        Dim oleDb_Con As OleDbConnection = New OleDbConnection()
        Try
            Dim xtable_result As New DataTable

            oleDb_Con.ConnectionString = Class_h_db.ConnectionString(2, xserver, xinstance, xdb, xuser, xpwd)
            oleDb_Con.Open()

            oledb_command.Connection = oleDb_Con
            oledb_command.CommandType = CommandType.StoredProcedure

            oledb_command.Parameters.AddWithValue("@objname", xtable)
            oledb_command.CommandText = "sp_spaceused"
            Dim oleDbDataReader As OleDbDataReader = oledb_command.ExecuteReader()
            xtable_result.Load(oleDbDataReader)
            sql_result = xtable_result
            oleDb_Con.Close()
        Catch ex As Exception
            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "SQL_Server", "list_tables()", Err.Description)
            Class_h.error_description = Err.Description
            sql_result = Nothing
            oleDb_Con.Close()
        End Try

        Return sql_result
    End Function

    ''' <summary>
    ''' Returns the list_tables result with Server, Datenbank, Data and Index_size added, filled
    ''' only for base tables not owned by sys, with sizes in KB as Double. Other rows keep DBNull in
    ''' those columns. Each sized table opens a separate connection through table_size.
    ''' </summary>
    Public Shared Function list_tables_with_size(ByVal xserver As String, xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As DataTable
        Dim sql_result As DataTable = Nothing

        Try
            Dim xtable_source As DataTable
            Dim xtable_result As DataTable
            Dim xcolumn As DataColumn

            ' If list_tables returned Nothing, the first Columns.Add throws and the method returns
            ' Nothing.
            xtable_source = list_tables(xserver, xinstance, xdb, xuser, xpwd)

            xcolumn = New DataColumn()
            xcolumn.ColumnName = "Server"
            xcolumn.DataType = System.Type.GetType("System.String")
            xtable_source.Columns.Add(xcolumn)
            xcolumn = New DataColumn()
            xcolumn.ColumnName = "Datenbank"
            xcolumn.DataType = System.Type.GetType("System.String")
            xtable_source.Columns.Add(xcolumn)
            xcolumn = New DataColumn()
            xcolumn.ColumnName = "Data"
            xcolumn.DataType = System.Type.GetType("System.Double")
            xtable_source.Columns.Add(xcolumn)
            xcolumn = New DataColumn()
            xcolumn.ColumnName = "Index_size"
            xcolumn.DataType = System.Type.GetType("System.Double")
            xtable_source.Columns.Add(xcolumn)

            For i = 0 To xtable_source.Rows.Count - 1
                ' Only base tables not owned by sys are sized, each by its name with its schema,
                ' such as [dbo].[Kunden].
                If xtable_source.Rows(i).Item("TABLE_TYPE") = "TABLE" AndAlso xtable_source.Rows(i).Item("TABLE_OWNER") <> "sys" Then
                    ' Closing brackets inside owner and table names are doubled, so a table a]b
                    ' owned by dbo becomes [dbo].[a]]b].
                    xtable_result = table_size(xserver, xinstance, xdb, "[" & Replace(xtable_source.Rows(i).Item("TABLE_OWNER"), "]", "]]") & "].[" & Replace(xtable_source.Rows(i).Item("TABLE_NAME"), "]", "]]") & "]", xuser, xpwd)
                    ' Column lookup ignores case when the name is unique, so 'server' reaches the
                    ' added Server column.
                    xtable_source.Rows(i).Item("server") = xserver
                    xtable_source.Rows(i).Item("Datenbank") = xdb
                    ' Text such as '1234 KB' becomes 1234 after KB is removed and the rest
                    ' trimmed; if table_size returned Nothing, reading Rows fails and the whole
                    ' method returns Nothing.
                    xtable_source.Rows(i).Item("Data") = CDbl(Trim(Replace(xtable_result.Rows(0).Item("Data"), "KB", "")))
                    xtable_source.Rows(i).Item("Index_size") = CDbl(Trim(Replace(xtable_result.Rows(0).Item("Index_size"), "KB", "")))
                End If
            Next
            sql_result = xtable_source
        Catch ex As Exception
            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "SQL_Server", "list_tables_with_size()", Err.Description)
            Class_h.error_description = Err.Description
            sql_result = Nothing
        End Try

        Return sql_result
    End Function


End Class
