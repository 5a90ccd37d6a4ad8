Public Class Class_h_log
    ''' <summary>
    ''' Writes "module - function: text" to the event log and/or appends it to vlog_file_name, as the
    ''' flags say. A failure to log is ignored.
    ''' </summary>
    Public Shared Sub write_log(ByVal xeventlog As Boolean, ByVal xfile As Boolean, ByVal xtable As Boolean, ByVal xerror As Boolean, ByVal xmodul As String, ByVal xfunktion As String, ByVal xtext As String)
        Dim vtext As String = xmodul & " - " & xfunktion & ": " & xtext
        Try
            If xeventlog Then h.write_eventlog(vtext, xerror)
            If xfile Then IO.File.AppendAllText(vlog_file_name, Format(Now, "dd.MM.yyyy HH:mm:ss") & " " & vtext & vbNewLine)
        Catch ex As Exception
        End Try
    End Sub
End Class
