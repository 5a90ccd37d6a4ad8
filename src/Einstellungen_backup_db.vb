Public Class Einstellungen_backup_db
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Übernehmen: the chosen database into the job editor, as a single database
        f_einstellungen_backup.Database.Text = Database_cbo.Text
        f_einstellungen_backup.Database_rb.Checked = True

        Dim cl_e As New Class_einstellungen
        cl_e.einstellungen_backup_view()

        Me.Close()

    End Sub
End Class
