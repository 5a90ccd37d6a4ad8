''' <summary>
''' Drives the settings window and its per-backup editor window, both held in shared variables
''' (f_einstellungen, f_einstellungen_backup) that are closed and rebuilt each time they open.
''' einstellungen_öffnen loads the einstellungen table, fills the form, syncs the mail controls and
''' binds the backup grid before showing it. backup_bearbeiten opens the editor over the settings
''' window, so f_einstellungen must already exist. Database calls report failure through
''' Class_h.error_description, which each caller here clears before the query and checks after it.
''' The view methods re-derive which controls are enabled from the current radio and checkbox
''' states, so they can run again after any change.
''' </summary>
Public Class Class_einstellungen
    Sub backup_bearbeiten(ByVal xid As Long, ByVal xzeile As Integer)
        Dim toolTip1 As New ToolTip()
        Try
            ' Any earlier editor window is closed first; when there is none the call throws and
            ' the exception is ignored.
            f_einstellungen_backup.Close()
        Catch ex As Exception

        End Try
        f_einstellungen_backup = New Einstellungen_backup
        With f_einstellungen_backup
            .Top = f_einstellungen.Top + 80
            .Left = f_einstellungen.Left + 10
            toolTip1.SetToolTip(.save_btn, "Speichern")
            toolTip1.SetToolTip(.delete_btn, "Eintrag löschen")
            toolTip1.SetToolTip(.Database_all_rb, "Alle Datenbanken (inklusive System-Datenbanken)")
            toolTip1.SetToolTip(.Database_rb, "Einzelne Datenbank")
            toolTip1.SetToolTip(.Database, "Einzelne Datenbank")
            toolTip1.SetToolTip(.Backup_Filename_date_time, "Zeitstempel an Dateinamen anhängen (*_yyyymmdd_hhnn.bak)")
            toolTip1.SetToolTip(.Database_Determine, "Datenbank wählen")
        End With

        ' A non-zero xid edits an existing row, while zero opens an empty editor for a new entry.
        If xid <> 0 Then
            Class_h.error_description = ""
            ' This replaces dt_backup_einstellungen, the same shared variable that
            ' backups_datagridview_view fills with the full list, while the grid keeps its
            ' reference to the table it was bound to.
            dt_backup_einstellungen = class_h_db.db_to_dt("select * from backup where id =" & xid, False, "")
            ' On a load error the message is shown and the newly created editor stays hidden.
            If Class_h.error_description <> "" Then
                MsgBox("Beim Laden des Backup-Eintrags ist ein Fehler aufgetreten (" & Class_h.error_description & ").", vbCritical, vcaption)
                Exit Sub
            End If
            Dim v_error As String = ""
            ' If dt_load returns False the editor is likewise left unshown.
            If Class_h_Form.dt_load(f_einstellungen_backup, dt_backup_einstellungen, -1,
            "Typ;WindowsAuthentication;Backup_Database;Backup_Logfiles;Port;", False, "Eintrag bearbeiten", v_error) = False Then
                Exit Sub
            End If
            ' The stored value is in hours. A value of 24 or more, or 0, is shown as days with the
            ' day option, so 48 becomes 2 days, while 12 stays as 12 hours.
            With f_einstellungen_backup.Backup_Filename_delete_after_hours
                If .Value >= 24 Or .Value = 0 Then
                    .Value = .Value / 24
                    f_einstellungen_backup.delete_day_rb.Checked = True
                Else
                    f_einstellungen_backup.delete_hour_rb.Checked = True
                End If
            End With
            If class_h_db.nz(dt_backup_einstellungen, 0, "WindowsAuthentication", False) = True Then
                f_einstellungen_backup.Anmeldung_windows_rb.Checked = True
            Else
                f_einstellungen_backup.Anmeldung_user_rb.Checked = True
            End If
            ' Matching "all" selects the all-databases option and blanks the name box.
            If class_h_db.nz(dt_backup_einstellungen, 0, "Database", "all") = "all" Then
                f_einstellungen_backup.Database_all_rb.Checked = True
                f_einstellungen_backup.Database.Text = ""
            Else
                f_einstellungen_backup.Database_rb.Checked = True
            End If
            With f_einstellungen_backup
                .Text = "Eintrag bearbeiten"
                .delete_btn.Visible = True
            End With
        Else
            ' New entries default to this computer as the server and to active. Only in this
            ' branch is delete_btn hidden and the status label moved and widened.
            With f_einstellungen_backup
                .Text = "Neuer Eintrag"
                .Server.Text = Class_h_environment.computer()
                .delete_btn.Visible = False
                .status.Left = 174
                .status.Width = 535
                .active.Checked = True
            End With
        End If
        ' Enablement and the delete-after limits are applied after every radio button is set,
        ' because einstellungen_backup_view reads them.
        einstellungen_backup_view()
        f_einstellungen_backup.Show()
    End Sub
    ''' <summary>
    ''' Re-derives control states from the editor's radio buttons: the SQL login fields are enabled
    ''' only for user login, and the database name and Backup_Filename only for a single database.
    ''' Errors, such as a missing editor window, are ignored.
    ''' </summary>
    Sub einstellungen_backup_view()
        Try
            If f_einstellungen_backup.Anmeldung_windows_rb.Checked = True Then
                f_einstellungen_backup.SQL_User.Enabled = False
                f_einstellungen_backup.SQL_pwd.Enabled = False
            Else
                f_einstellungen_backup.SQL_User.Enabled = True
                f_einstellungen_backup.SQL_pwd.Enabled = True
            End If
            If f_einstellungen_backup.Database_all_rb.Checked = True Then
                f_einstellungen_backup.Database.Enabled = False
            Else
                f_einstellungen_backup.Database.Enabled = True
            End If

            If f_einstellungen_backup.Database_all_rb.Checked = True Then
                f_einstellungen_backup.Backup_Filename.Enabled = False
            Else
                f_einstellungen_backup.Backup_Filename.Enabled = True
            End If
            ' Both units cap at 100 days: hour mode allows up to 2400 in steps of 24, and day mode
            ' up to 100 in steps of 1.
            If f_einstellungen_backup.delete_hour_rb.Checked = True Then
                With f_einstellungen_backup.Backup_Filename_delete_after_hours
                    .Maximum = 100 * 24
                    .Increment = 24
                End With
            Else
                With f_einstellungen_backup.Backup_Filename_delete_after_hours
                    .Maximum = 100
                    .Increment = 1
                End With
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while v_db_name is empty. Each step can end the method early, and the window is
    ''' shown only after the settings load, dt_load succeeds and the grid binds.
    ''' </summary>
    Sub einstellungen_öffnen()
        Dim c As New Class_sql_backup
        If v_db_name <> "" Then
            c.status_fehler_show("", True)
            Class_h.error_description = ""
            dt_einstellungen = class_h_db.db_to_dt("select * from einstellungen", True, "")
            If Class_h.error_description <> "" Then
                c.status_fehler_show(Class_h.error_description, True)
                Exit Sub
            End If
            f.Timer_Abbruch.Enabled = False
            Dim toolTip1 As New ToolTip()
            Try
                f_einstellungen.Close()
            Catch ex As Exception
            End Try
            f_einstellungen = New einstellungen
            With f_einstellungen
                toolTip1.SetToolTip(.SMTP_Server, "SMTP Server")
                toolTip1.SetToolTip(.SMTP_Server_Port, "Port (25)")
                toolTip1.SetToolTip(.SMTP_SSL, "SSL Verschlüsselung")
                toolTip1.SetToolTip(.save_btn, "Speichern")
                toolTip1.SetToolTip(.Mail_test_btn, "Testmail senden")
                toolTip1.SetToolTip(.mail_user, "Benutzername (SMTP Server)")
                toolTip1.SetToolTip(.mail_pwd, "Kennwort (SMTP Server)")
                toolTip1.SetToolTip(.SMTP_from, "eMail Adresse (Sender)")
                toolTip1.SetToolTip(.SMTP_to, "eMail Empfänger (mehrere Empfänger mit ; trennen")
                toolTip1.SetToolTip(.SMTP_cc, "eMail Empfänger CC (mehrere Empfänger mit ; trennen")
                toolTip1.SetToolTip(.Connection_Timeout, "Connection Timeout (Abbruch eines SQL-Befehls (Backup) nach x Sekunden")
                toolTip1.SetToolTip(.backup_new_btn, "Backup hinzufügen")
            End With
            Dim v_ignore As String = ""
            If Class_h_Form.dt_load(f_einstellungen, dt_einstellungen, -1, "version", False, "Einstellungen", v_ignore) = False Then
                Exit Sub
            End If
            ' The mail controls are synced after dt_load, so their enablement reflects the
            ' checkbox state that dt_load left.
            einstellungen_mail_view()
            ' Passing 0 binds the grid without selecting a row.
            If backups_datagridview_view(0) = False Then
                Exit Sub
            End If

            f_einstellungen.Show()
        End If
    End Sub
    ''' <summary>
    ''' Reloads all backup rows ordered by server, instance and database and binds them read-only,
    ''' with one full row selectable at a time. Returns False only when the query reports an error;
    ''' exceptions during grid setup are swallowed and still yield True.
    ''' </summary>
    Function backups_datagridview_view(ByVal xid As Long) As Boolean
        Dim v_results As Boolean = False
        Try
            Dim c As New Class_sql_backup
            Class_h.error_description = ""

            dt_backup_einstellungen = class_h_db.db_to_dt("select * from backup order by server, instance, database", False, "")
            If Class_h.error_description <> "" Then
                c.status_fehler_show("Beim Laden der Einstellungen (Backups) ist ein Fehler aufgetreten (" & Class_h.error_description & ").", True)
                Exit Function
            End If
            With f_einstellungen.backups_datagridview
                ' With auto-generation off, only the columns defined on the grid appear, each
                ' bound through its DataPropertyName.
                .AutoGenerateColumns = False
                .DataSource = dt_backup_einstellungen
                .MultiSelect = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .ReadOnly = True
                .AllowDrop = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .RowHeadersVisible = False
                .ColumnHeadersVisible = True
                .AllowUserToResizeRows = False
                .BorderStyle = BorderStyle.None

                .GridColor = Color.LightSteelBlue
                .BackgroundColor = Color.White
                .ForeColor = Color.Black
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .DefaultCellStyle.SelectionBackColor = Color.LightSteelBlue


                .ColumnHeadersDefaultCellStyle.Font = New Font("Verdana", 10, FontStyle.Regular, GraphicsUnit.Pixel)

                Try
                    Dim xcolumn As DataGridViewColumn
                    ' Columns returns Nothing when no such column exists, so the next line throws
                    ' and the catch skips hiding it.
                    xcolumn = .Columns("HeaderDescription")
                    xcolumn.Width = 0
                    xcolumn.Visible = False
                Catch ex As Exception

                End Try
                ' A non-zero xid selects the first row whose ID equals it; rows whose ID can't be
                ' converted are skipped.
                If xid <> 0 Then
                    For i = 0 To .Rows.Count - 1
                        Try
                            If CInt(.Item("ID", i).Value) = xid Then
                                .Rows(i).Selected = True
                                Exit For
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                End If
            End With
        Catch ex As Exception

        End Try
        v_results = True
        Return v_results
    End Function
    ''' <summary>
    ''' Every SMTP text field follows the send_mail checkbox, while SMTP_Server_Port and SMTP_SSL
    ''' are not in the list and keep their state. If send_mail isn't found, cb is Nothing, the next
    ''' line throws and nothing changes.
    ''' </summary>
    Sub einstellungen_mail_view()
        Try
            'Senden aktiv
            Dim cb As CheckBox = Class_h_form_controls.control_get_by_name(f_einstellungen, "send_mail")

            Class_h_form_controls.control_get_by_name(f_einstellungen, "SMTP_Server").Enabled = cb.Checked
            Class_h_form_controls.control_get_by_name(f_einstellungen, "SMTP_to").Enabled = cb.Checked
            Class_h_form_controls.control_get_by_name(f_einstellungen, "SMTP_cc").Enabled = cb.Checked
            Class_h_form_controls.control_get_by_name(f_einstellungen, "SMTP_from").Enabled = cb.Checked
            Class_h_form_controls.control_get_by_name(f_einstellungen, "mail_user").Enabled = cb.Checked
            Class_h_form_controls.control_get_by_name(f_einstellungen, "mail_pwd").Enabled = cb.Checked
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Arms the settings window's hide timer, so 3 seconds gives an Interval of 3000 ms. Zero or
    ''' negative seconds make Interval throw, and that is not caught here.
    ''' </summary>
    Sub status_save_ausblenden(ByVal xsekunden As Integer)
        f_einstellungen.Timer_status_ausblenden.Interval = xsekunden * 1000
        f_einstellungen.Timer_status_ausblenden.Enabled = True
    End Sub
    ''' <summary>
    ''' Writes xtext to the control named status on any form, in red for errors and navy otherwise;
    ''' DoEvents lets the label repaint while the caller keeps working. A form without such a
    ''' control is ignored.
    ''' </summary>
    Sub status_show(ByVal f1 As Form, ByVal xtext As String, ByVal xerror As Boolean)
        Try
            Dim lb As Control = Class_h_form_controls.control_get_by_name(f1, "status")

            If xerror = True Then
                lb.ForeColor = Color.Red
            Else
                lb.ForeColor = Color.Navy
            End If
            lb.Text = xtext
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works the same as status_save_ausblenden, but for the backup editor window.
    ''' </summary>
    Sub backup_status_ausblenden(ByVal xsekunden As Integer)
        f_einstellungen_backup.Timer_status_ausblenden.Interval = xsekunden * 1000
        f_einstellungen_backup.Timer_status_ausblenden.Enabled = True
    End Sub
    ''' <summary>
    ''' Unlike status_show this has no catch, so it throws when the editor window doesn't exist.
    ''' </summary>
    Sub backup_status_show(ByVal xtext As String, ByVal xerror As Boolean)
        If xerror = True Then
            f_einstellungen_backup.status.ForeColor = Color.Red
        Else
            f_einstellungen_backup.status.ForeColor = Color.Navy
        End If
        f_einstellungen_backup.status.Text = xtext
        Application.DoEvents()
    End Sub

End Class
