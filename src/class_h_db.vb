Imports System.Data.OleDb
''' <summary>
''' Access to the settings file through the shared connection v_db, and the connection strings for
''' SQL Server. Failures go to Class_h.error_description (callers clear it before and check it after)
''' and to Class_h_log.write_log; a message box shows unless xsilent is True.
''' </summary>
Public Class class_h_db
    ''' <summary>
    ''' The same value as Class_h.error_description, for callers that import this class.
    ''' </summary>
    Public Shared Property error_description() As String
        Get
            Return Class_h.error_description
        End Get
        Set(ByVal value As String)
            Class_h.error_description = value
        End Set
    End Property

    ''' <summary>
    ''' 1: the settings file v_db_name (Jet). 2: SQL Server, Data Source server or server\instance,
    ''' Windows authentication when no user is given.
    ''' </summary>
    Public Shared Function ConnectionString(ByVal xtyp As Integer, ByVal xserver As String, ByVal xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As String
        Dim v_result As String
        If xtyp = 1 Then
            v_result = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & v_db_name
        Else
            v_result = "Provider=SQLOLEDB;Data Source=" & xserver
            If xinstance <> "" Then v_result = v_result & "\" & xinstance
            If xdb <> "" Then v_result = v_result & ";Initial Catalog=" & xdb
            If xuser = "" Then
                v_result = v_result & ";Integrated Security=SSPI"
            Else
                v_result = v_result & ";User ID=" & xuser & ";Password=" & xpwd
            End If
        End If
        Return v_result
    End Function

    Public Shared Function db_connect(ByVal xtyp As Integer, ByVal xuser As String, ByVal xpwd As String) As Boolean
        Dim v_results As Boolean = False
        Try
            v_db.Close()
            v_db.ConnectionString = ConnectionString(xtyp, v_db_server, "", "", xuser, xpwd)
            v_db.Open()
            v_results = True
        Catch ex As Exception
            fehler(True, "", "db_connect()")
        End Try
        Return v_results
    End Function

    ''' <summary>
    ''' Returns Nothing on failure.
    ''' </summary>
    Public Shared Function db_to_dt(ByVal xsql As String, ByVal xsilent As Boolean, ByVal xcaption As String) As DataTable
        Dim v_results As DataTable = Nothing
        Try
            Dim cmd As New OleDbCommand
            cmd.Connection = v_db
            cmd.CommandText = xsql
            Dim xtable As New DataTable
            xtable.Load(cmd.ExecuteReader())
            v_results = xtable
        Catch ex As Exception
            fehler(xsilent, xcaption, "db_to_dt(" & xsql & ")")
        End Try
        Return v_results
    End Function

    Public Shared Function db_execute(ByVal xsql As String, ByVal xsilent As Boolean) As Boolean
        Dim v_results As Boolean = False
        Try
            Dim cmd As New OleDbCommand
            cmd.Connection = v_db
            cmd.CommandText = xsql
            cmd.ExecuteNonQuery()
            v_results = True
        Catch ex As Exception
            fehler(xsilent, "", "db_execute(" & xsql & ")")
        End Try
        Return v_results
    End Function

    ''' <summary>
    ''' The highest ID of xtable plus 1, 1 for an empty table.
    ''' </summary>
    Public Shared Function get_next_id(ByVal xtable As String) As Long
        Return nz(db_to_dt("select max(ID) as id_max from " & xtable, False, ""), 0, "id_max", 0) + 1
    End Function

    ''' <summary>
    ''' Writes the values of every row back into the row of xtable with the same xkey; the values go
    ''' in as parameters.
    ''' </summary>
    Public Shared Function dt_to_db(ByVal xdt As DataTable, ByVal xtable As String, ByVal xkey As String) As Boolean
        Dim v_results As Boolean = False
        Try
            For Each row As DataRow In xdt.Rows
                Dim cmd As New OleDbCommand
                Dim v_set As String = ""
                cmd.Connection = v_db
                For Each col As DataColumn In xdt.Columns
                    If LCase(col.ColumnName) <> LCase(xkey) Then
                        If v_set <> "" Then v_set = v_set & ", "
                        v_set = v_set & "[" & col.ColumnName & "] = ?"
                        cmd.Parameters.AddWithValue("@" & col.ColumnName, row(col))
                    End If
                Next
                cmd.Parameters.AddWithValue("@" & xkey, row(xkey))
                cmd.CommandText = "update " & xtable & " set " & v_set & " where [" & xkey & "] = ?"
                cmd.ExecuteNonQuery()
            Next
            v_results = True
        Catch ex As Exception
            fehler(True, "", "dt_to_db(" & xtable & ")")
        End Try
        Return v_results
    End Function

    ''' <summary>
    ''' The value of the cell, xdefault when it is empty or cannot be read.
    ''' </summary>
    Public Shared Function nz(ByVal xdt As DataTable, ByVal xrow As Integer, ByVal xcolumn As String, ByVal xdefault As Object) As Object
        Dim v_results As Object = xdefault
        Try
            If Not IsDBNull(xdt.Rows(xrow)(xcolumn)) Then v_results = xdt.Rows(xrow)(xcolumn)
        Catch ex As Exception
        End Try
        Return v_results
    End Function

    Private Shared Sub fehler(ByVal xsilent As Boolean, ByVal xcaption As String, ByVal xfunktion As String)
        error_description = Err.Description
        Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "DB", xfunktion, Err.Description)
        If xsilent = False Then
            MsgBox("Beim Datenbankzugriff ist ein Fehler aufgetreten (" & error_description & ").", vbCritical, xcaption)
        End If
    End Sub
End Class
