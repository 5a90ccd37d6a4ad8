''' <summary>
''' Settings window: saving copies its controls into the single row of dt_einstellungen and writes
''' that row back to the settings file, and the mail test sends with the values copied from the
''' controls before they are saved. The job list opens the job editor for a new job or for the
''' double-clicked row, the send_mail box switches the mail settings view, and a timer fades the
''' status text out.
''' </summary>
Public Class einstellungen
    Private Sub save_btn_Click(sender As Object, e As EventArgs) Handles save_btn.Click

        Dim cl_e As New Class_einstellungen
        Dim error_txt As String = ""

        ' Row -1 means row 0, the one settings row; the version column is left out, so its value
        ' is never taken from a control.
        If Not dt_save(Me, dt_einstellungen, -1, "version", False, "Speichern", error_txt) Then
            cl_e.status_show(Me, error_txt, True)
            Exit Sub
        End If

        ' dt_to_db reports a failure only through error_description, so it is cleared first.
        error_description = ""
        If Not dt_to_db(dt_einstellungen, "einstellungen", "ID") Then
            cl_e.status_show(Me, error_description, True)
            Exit Sub
        End If

        cl_e.status_show(Me, "Einstellungen wurden gespeichert.", False)
        cl_e.status_save_ausblenden(1)

    End Sub

    Private Sub Mail_test_btn_Click(sender As Object, e As EventArgs) Handles Mail_test_btn.Click

        Dim cl_e As New Class_einstellungen
        Dim error_txt As String = ""

        ' The test mail uses the values shown, also before they are saved.
        If Not dt_save(Me, dt_einstellungen, -1, "version", False, "Testmail", error_txt) Then
            ' dt_save has already shown its own message box here, because xsilent is False.
            Exit Sub
        End If

        cl_e.status_show(Me, "Testmail senden ...", False)
        error_description = ""
        ' The empty sender and recipients make send_mail read them, like the SMTP server, from row
        ' 0 of dt_einstellungen.
        If h.send_mail("", "", "", "", "SQL Backup: Testmail", False, "Testmail von SQL Backup " & vversion & " (" & Class_h_environment.computer & ").", False) Then
            cl_e.status_show(Me, "Die Testmail wurde gesendet.", False)
            cl_e.status_save_ausblenden(1)
        Else
            cl_e.status_show(Me, "Die Testmail konnte nicht gesendet werden (" & error_description & ").", True)
        End If

    End Sub

    Private Sub backup_new_btn_Click(sender As Object, e As EventArgs) Handles backup_new_btn.Click

        Dim cl_e As New Class_einstellungen
        cl_e.backup_bearbeiten(0, 0)

    End Sub

    Private Sub backups_datagridview_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles backups_datagridview.CellDoubleClick

        ' A double-click on the header row opens nothing.
        If e.RowIndex < 0 Then Exit Sub

        Dim cl_e As New Class_einstellungen
        cl_e.backup_bearbeiten(backups_datagridview.Item("ID", e.RowIndex).Value, e.RowIndex)

    End Sub

    Private Sub send_mail_CheckedChanged(sender As Object, e As EventArgs) Handles send_mail.CheckedChanged

        Dim cl_e As New Class_einstellungen
        cl_e.einstellungen_mail_view()

    End Sub

    ''' <summary>
    ''' Fades the status text towards white in steps of 5, then clears it and stops.
    ''' </summary>
    Private Sub Timer_status_ausblenden_Tick(sender As Object, e As EventArgs) Handles Timer_status_ausblenden.Tick

        ' Every tick after the first comes 15 ms later, whatever interval the timer was started
        ' with.
        Timer_status_ausblenden.Interval = 15

        Dim c As Color = status.ForeColor
        ' Example: a text colour of (0, 0, 128) reaches 250 in all three parts after 50 ticks,
        ' about 0.75 s at 15 ms.
        If c.R >= 250 And c.G >= 250 And c.B >= 250 Then
            Timer_status_ausblenden.Enabled = False
            status.Text = ""
        Else
            ' Math.Min keeps each part within 255, above which Color.FromArgb throws.
            status.ForeColor = Color.FromArgb(Math.Min(c.R + 5, 255), Math.Min(c.G + 5, 255), Math.Min(c.B + 5, 255))
        End If

    End Sub
End Class
