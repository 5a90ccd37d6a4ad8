Public Class Form1
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Abbrechen: das Programm endet ohne Backup
        Me.Close()

    End Sub

    Private Sub einstellungen_btn_Click(sender As Object, e As EventArgs) Handles einstellungen_btn.Click

        ' Stops the countdown; the program then ends when this window is closed.
        Dim cl_e As New Class_einstellungen
        cl_e.einstellungen_öffnen()

    End Sub

    ''' <summary>
    ''' One tick a second after Class_sql_backup.start. Without a usable settings file (v_db_name is
    ''' empty) the program ends after vcounter_beenden ticks; otherwise the backup of all active jobs
    ''' runs after vbackup_start_time_akt ticks, then the mail when send_mail is on, then the program
    ''' ends.
    ''' </summary>
    Private Sub Timer_Abbruch_Tick(sender As Object, e As EventArgs) Handles Timer_Abbruch.Tick

        Dim x_sql_backup As New Class_sql_backup

        vcounter = vcounter + 1

        If v_db_name = "" Then
            If vcounter >= vcounter_beenden Then Me.Close()
            Exit Sub
        End If

        If vcounter < vbackup_start_time_akt Then
            x_sql_backup.status_show("Backup startet in " & (vbackup_start_time_akt - vcounter) & " Sekunden ...", False)
            Exit Sub
        End If

        Timer_Abbruch.Enabled = False

        start_backup()

        If h_db.nz(dt_einstellungen, 0, "send_mail", False) = True Then
            x_sql_backup.status_show("Mail senden ...", False)
            create_mail()
        End If

        x_sql_backup.status_show("Backup beendet.", False)
        Me.Close()

    End Sub
End Class
