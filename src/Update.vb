''' <summary>
''' Brings a settings file of an older version to the columns this version reads.
''' </summary>
Public Class Update
    Public Shared Sub update_tables(ByVal xversion As String)
        Try
            ' 20221201: Port fuer SQL Server, die nicht auf 1433 hoeren
            If Not h_db.db_to_dt("select * from backup where ID = 0", True, "").Columns.Contains("Port") Then
                h_db.db_execute("alter table backup add column Port integer", True)
            End If

            ' Version merken
            If xversion <> vversion Then
                Dim dt As DataTable = h_db.db_to_dt("select * from einstellungen", True, "")
                dt.Rows(0)("version") = vversion
                h_db.dt_to_db(dt, "einstellungen", "ID")
            End If
        Catch ex As Exception
            Class_h.error_description = Err.Description
        End Try
    End Sub
End Class
