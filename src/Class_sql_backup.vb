''' <summary>
''' Status lines of the main window, the table of the backup run and the countdown.
''' </summary>
Public Class Class_sql_backup
    Sub status_show(ByVal xtext As String, ByVal xerror As Boolean)
        Dim cl_e As New Class_einstellungen
        cl_e.status_show(f, xtext, xerror)
    End Sub

    Sub status_fehler_show(ByVal xtext As String, ByVal xerror As Boolean)
        If xerror = True Then
            f.Status_fehler.ForeColor = Color.Red
        Else
            f.Status_fehler.ForeColor = Color.Navy
        End If
        f.Status_fehler.Text = xtext
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The active jobs of table backup into dt_backup, with the columns the run fills. False, with
    ''' the error shown, when the table cannot be read.
    ''' </summary>
    Function dt_backup_create() As Boolean
        Dim v_results As Boolean = False
        Class_h.error_description = ""
        dt_backup = h_db.db_to_dt("select * from backup where active = true order by ID", True, "")
        If Class_h.error_description <> "" Then
            status_fehler_show("Auf die Tabelle 'backup' kann nicht zugegriffen werden (" & Class_h.error_description & ").", True)
        Else
            For Each vcolumn As String In Split("name;message;datei;Gestartet;version;productname;RecoveryModel;size", ";")
                dt_backup.Columns.Add(vcolumn, GetType(String))
            Next
            dt_backup.Columns.Add("error", GetType(Boolean))
            dt_backup.Columns.Add("dauer", GetType(Integer))
            dt_backup.Columns.Add("log_size", GetType(Double))
            v_results = True
        End If
        Return v_results
    End Function

    ''' <summary>
    ''' Starts the countdown of the main window (Timer_Abbruch, one tick a second): with a usable
    ''' settings file the backup starts after vbackup_start_time_akt seconds, without one the program
    ''' ends after vcounter_beenden seconds.
    ''' </summary>
    Sub start()
        vcounter = 0
        vbackup_start_time_akt = 10
        vcounter_beenden = 10
        vbackup_abbruch_tick = 1000
        f.Timer_Abbruch.Interval = vbackup_abbruch_tick
        f.Timer_Abbruch.Enabled = True
    End Sub
End Class
