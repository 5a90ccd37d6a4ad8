<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Einstellungen_backup
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Einstellungen_backup))
        Me.status = New System.Windows.Forms.Label()
        Me.Server = New System.Windows.Forms.TextBox()
        Me.Server_text = New System.Windows.Forms.Label()
        Me.Database = New System.Windows.Forms.TextBox()
        Me.Database_groupbox = New System.Windows.Forms.GroupBox()
        Me.Database_Determine = New System.Windows.Forms.Button()
        Me.Database_rb = New System.Windows.Forms.RadioButton()
        Me.Database_all_rb = New System.Windows.Forms.RadioButton()
        Me.Anmeldung_groupbox = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SQL_pwd = New System.Windows.Forms.TextBox()
        Me.Anmeldung_user_rb = New System.Windows.Forms.RadioButton()
        Me.SQL_User = New System.Windows.Forms.TextBox()
        Me.Anmeldung_windows_rb = New System.Windows.Forms.RadioButton()
        Me.Backup_Folder = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Backup_Filename_date_time = New System.Windows.Forms.CheckBox()
        Me.Connection_Timeout_text = New System.Windows.Forms.Label()
        Me.Backup_Filename_delete_after_hours = New System.Windows.Forms.NumericUpDown()
        Me.Instance = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ID = New System.Windows.Forms.TextBox()
        Me.Backup_Filename = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Timer_status_ausblenden = New System.Windows.Forms.Timer(Me.components)
        Me.active = New System.Windows.Forms.CheckBox()
        Me.Backup_Folder_btn = New System.Windows.Forms.Button()
        Me.delete_btn = New System.Windows.Forms.Button()
        Me.save_btn = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.delete_day_rb = New System.Windows.Forms.RadioButton()
        Me.delete_hour_rb = New System.Windows.Forms.RadioButton()
        Me.Database_groupbox.SuspendLayout()
        Me.Anmeldung_groupbox.SuspendLayout()
        CType(Me.Backup_Filename_delete_after_hours, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'status
        '
        Me.status.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.status.ForeColor = System.Drawing.Color.Red
        Me.status.Location = New System.Drawing.Point(230, 406)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(485, 46)
        Me.status.TabIndex = 18
        Me.status.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Server
        '
        Me.Server.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Server.Location = New System.Drawing.Point(14, 76)
        Me.Server.Name = "Server"
        Me.Server.Size = New System.Drawing.Size(160, 23)
        Me.Server.TabIndex = 0
        '
        'Server_text
        '
        Me.Server_text.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Server_text.Location = New System.Drawing.Point(14, 55)
        Me.Server_text.Name = "Server_text"
        Me.Server_text.Size = New System.Drawing.Size(160, 18)
        Me.Server_text.TabIndex = 20
        Me.Server_text.Text = "SQL Server"
        '
        'Database
        '
        Me.Database.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Database.Location = New System.Drawing.Point(39, 85)
        Me.Database.Name = "Database"
        Me.Database.Size = New System.Drawing.Size(239, 23)
        Me.Database.TabIndex = 5
        '
        'Database_groupbox
        '
        Me.Database_groupbox.Controls.Add(Me.Database_Determine)
        Me.Database_groupbox.Controls.Add(Me.Database_rb)
        Me.Database_groupbox.Controls.Add(Me.Database)
        Me.Database_groupbox.Controls.Add(Me.Database_all_rb)
        Me.Database_groupbox.Location = New System.Drawing.Point(14, 115)
        Me.Database_groupbox.Name = "Database_groupbox"
        Me.Database_groupbox.Size = New System.Drawing.Size(334, 125)
        Me.Database_groupbox.TabIndex = 2
        Me.Database_groupbox.TabStop = False
        Me.Database_groupbox.Text = "Datenbank"
        '
        'Database_Determine
        '
        Me.Database_Determine.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Database_Determine.Image = Global.sql_backup.My.Resources.Resources.document_view
        Me.Database_Determine.Location = New System.Drawing.Point(284, 84)
        Me.Database_Determine.Name = "Database_Determine"
        Me.Database_Determine.Size = New System.Drawing.Size(34, 24)
        Me.Database_Determine.TabIndex = 6
        Me.Database_Determine.UseVisualStyleBackColor = True
        '
        'Database_rb
        '
        Me.Database_rb.AutoSize = True
        Me.Database_rb.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Database_rb.Location = New System.Drawing.Point(22, 62)
        Me.Database_rb.Name = "Database_rb"
        Me.Database_rb.Size = New System.Drawing.Size(138, 17)
        Me.Database_rb.TabIndex = 4
        Me.Database_rb.Text = "einzelne Datenbank"
        Me.Database_rb.UseVisualStyleBackColor = True
        '
        'Database_all_rb
        '
        Me.Database_all_rb.AutoSize = True
        Me.Database_all_rb.Checked = True
        Me.Database_all_rb.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Database_all_rb.Location = New System.Drawing.Point(22, 27)
        Me.Database_all_rb.Name = "Database_all_rb"
        Me.Database_all_rb.Size = New System.Drawing.Size(125, 17)
        Me.Database_all_rb.TabIndex = 3
        Me.Database_all_rb.TabStop = True
        Me.Database_all_rb.Text = "alle Datenbanken"
        Me.Database_all_rb.UseVisualStyleBackColor = True
        '
        'Anmeldung_groupbox
        '
        Me.Anmeldung_groupbox.Controls.Add(Me.Label3)
        Me.Anmeldung_groupbox.Controls.Add(Me.SQL_pwd)
        Me.Anmeldung_groupbox.Controls.Add(Me.Anmeldung_user_rb)
        Me.Anmeldung_groupbox.Controls.Add(Me.SQL_User)
        Me.Anmeldung_groupbox.Controls.Add(Me.Anmeldung_windows_rb)
        Me.Anmeldung_groupbox.Location = New System.Drawing.Point(373, 69)
        Me.Anmeldung_groupbox.Name = "Anmeldung_groupbox"
        Me.Anmeldung_groupbox.Size = New System.Drawing.Size(342, 171)
        Me.Anmeldung_groupbox.TabIndex = 6
        Me.Anmeldung_groupbox.TabStop = False
        Me.Anmeldung_groupbox.Text = "Anmeldung"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(41, 111)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(146, 17)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Kennwort (SQL-Server)"
        '
        'SQL_pwd
        '
        Me.SQL_pwd.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SQL_pwd.Location = New System.Drawing.Point(44, 131)
        Me.SQL_pwd.Name = "SQL_pwd"
        Me.SQL_pwd.Size = New System.Drawing.Size(279, 23)
        Me.SQL_pwd.TabIndex = 10
        '
        'Anmeldung_user_rb
        '
        Me.Anmeldung_user_rb.AutoSize = True
        Me.Anmeldung_user_rb.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Anmeldung_user_rb.Location = New System.Drawing.Point(22, 62)
        Me.Anmeldung_user_rb.Name = "Anmeldung_user_rb"
        Me.Anmeldung_user_rb.Size = New System.Drawing.Size(189, 17)
        Me.Anmeldung_user_rb.TabIndex = 8
        Me.Anmeldung_user_rb.Text = "Benutzername (SQL-Server)"
        Me.Anmeldung_user_rb.UseVisualStyleBackColor = True
        '
        'SQL_User
        '
        Me.SQL_User.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SQL_User.Location = New System.Drawing.Point(44, 85)
        Me.SQL_User.Name = "SQL_User"
        Me.SQL_User.Size = New System.Drawing.Size(279, 23)
        Me.SQL_User.TabIndex = 9
        '
        'Anmeldung_windows_rb
        '
        Me.Anmeldung_windows_rb.AutoSize = True
        Me.Anmeldung_windows_rb.Checked = True
        Me.Anmeldung_windows_rb.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Anmeldung_windows_rb.Location = New System.Drawing.Point(22, 27)
        Me.Anmeldung_windows_rb.Name = "Anmeldung_windows_rb"
        Me.Anmeldung_windows_rb.Size = New System.Drawing.Size(175, 17)
        Me.Anmeldung_windows_rb.TabIndex = 7
        Me.Anmeldung_windows_rb.TabStop = True
        Me.Anmeldung_windows_rb.Text = "Windows Authentifizierung"
        Me.Anmeldung_windows_rb.UseVisualStyleBackColor = True
        '
        'Backup_Folder
        '
        Me.Backup_Folder.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Backup_Folder.Location = New System.Drawing.Point(14, 295)
        Me.Backup_Folder.Name = "Backup_Folder"
        Me.Backup_Folder.Size = New System.Drawing.Size(294, 23)
        Me.Backup_Folder.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(14, 274)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(205, 21)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Verzeichnis (Backup)"
        '
        'Backup_Filename_date_time
        '
        Me.Backup_Filename_date_time.AutoSize = True
        Me.Backup_Filename_date_time.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Backup_Filename_date_time.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Backup_Filename_date_time.Location = New System.Drawing.Point(562, 301)
        Me.Backup_Filename_date_time.Name = "Backup_Filename_date_time"
        Me.Backup_Filename_date_time.Size = New System.Drawing.Size(153, 17)
        Me.Backup_Filename_date_time.TabIndex = 14
        Me.Backup_Filename_date_time.Text = "Zeitstempel anhängen"
        Me.Backup_Filename_date_time.UseVisualStyleBackColor = True
        '
        'Connection_Timeout_text
        '
        Me.Connection_Timeout_text.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Connection_Timeout_text.Location = New System.Drawing.Point(14, 343)
        Me.Connection_Timeout_text.Name = "Connection_Timeout_text"
        Me.Connection_Timeout_text.Size = New System.Drawing.Size(147, 21)
        Me.Connection_Timeout_text.TabIndex = 29
        Me.Connection_Timeout_text.Text = "Backups löschen nach"
        '
        'Backup_Filename_delete_after_hours
        '
        Me.Backup_Filename_delete_after_hours.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Backup_Filename_delete_after_hours.Increment = New Decimal(New Integer() {24, 0, 0, 0})
        Me.Backup_Filename_delete_after_hours.Location = New System.Drawing.Point(163, 339)
        Me.Backup_Filename_delete_after_hours.Maximum = New Decimal(New Integer() {2400, 0, 0, 0})
        Me.Backup_Filename_delete_after_hours.Name = "Backup_Filename_delete_after_hours"
        Me.Backup_Filename_delete_after_hours.Size = New System.Drawing.Size(71, 23)
        Me.Backup_Filename_delete_after_hours.TabIndex = 15
        '
        'Instance
        '
        Me.Instance.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Instance.Location = New System.Drawing.Point(194, 76)
        Me.Instance.Name = "Instance"
        Me.Instance.Size = New System.Drawing.Size(154, 23)
        Me.Instance.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(194, 55)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(154, 18)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Instanz (optional)"
        '
        'ID
        '
        Me.ID.Location = New System.Drawing.Point(8, 2)
        Me.ID.Name = "ID"
        Me.ID.Size = New System.Drawing.Size(19, 21)
        Me.ID.TabIndex = 34
        Me.ID.Visible = False
        '
        'Backup_Filename
        '
        Me.Backup_Filename.Enabled = False
        Me.Backup_Filename.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Backup_Filename.Location = New System.Drawing.Point(370, 295)
        Me.Backup_Filename.Name = "Backup_Filename"
        Me.Backup_Filename.Size = New System.Drawing.Size(177, 23)
        Me.Backup_Filename.TabIndex = 13
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(370, 274)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(214, 21)
        Me.Label5.TabIndex = 36
        Me.Label5.Text = "Dateiname (optional)"
        '
        'Timer_status_ausblenden
        '
        '
        'active
        '
        Me.active.AutoSize = True
        Me.active.Cursor = System.Windows.Forms.Cursors.Hand
        Me.active.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.active.Location = New System.Drawing.Point(14, 12)
        Me.active.Name = "active"
        Me.active.Size = New System.Drawing.Size(59, 17)
        Me.active.TabIndex = 37
        Me.active.Text = "aktiv"
        Me.active.UseVisualStyleBackColor = True
        '
        'Backup_Folder_btn
        '
        Me.Backup_Folder_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Backup_Folder_btn.Image = Global.sql_backup.My.Resources.Resources.folder1
        Me.Backup_Folder_btn.Location = New System.Drawing.Point(314, 295)
        Me.Backup_Folder_btn.Name = "Backup_Folder_btn"
        Me.Backup_Folder_btn.Size = New System.Drawing.Size(34, 23)
        Me.Backup_Folder_btn.TabIndex = 12
        Me.Backup_Folder_btn.UseVisualStyleBackColor = True
        '
        'delete_btn
        '
        Me.delete_btn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.delete_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.delete_btn.Image = Global.sql_backup.My.Resources.Resources.delete2
        Me.delete_btn.Location = New System.Drawing.Point(174, 405)
        Me.delete_btn.Name = "delete_btn"
        Me.delete_btn.Size = New System.Drawing.Size(50, 46)
        Me.delete_btn.TabIndex = 17
        Me.delete_btn.TabStop = False
        Me.delete_btn.UseVisualStyleBackColor = True
        '
        'save_btn
        '
        Me.save_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.save_btn.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.save_btn.Image = Global.sql_backup.My.Resources.Resources.disk_blue
        Me.save_btn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.save_btn.Location = New System.Drawing.Point(12, 405)
        Me.save_btn.Name = "save_btn"
        Me.save_btn.Padding = New System.Windows.Forms.Padding(12, 0, 12, 0)
        Me.save_btn.Size = New System.Drawing.Size(156, 47)
        Me.save_btn.TabIndex = 16
        Me.save_btn.Text = "Speichern"
        Me.save_btn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.save_btn.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.delete_day_rb)
        Me.GroupBox1.Controls.Add(Me.delete_hour_rb)
        Me.GroupBox1.Location = New System.Drawing.Point(240, 324)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(190, 46)
        Me.GroupBox1.TabIndex = 38
        Me.GroupBox1.TabStop = False
        '
        'delete_day_rb
        '
        Me.delete_day_rb.AutoSize = True
        Me.delete_day_rb.Checked = True
        Me.delete_day_rb.Cursor = System.Windows.Forms.Cursors.Hand
        Me.delete_day_rb.Location = New System.Drawing.Point(108, 17)
        Me.delete_day_rb.Name = "delete_day_rb"
        Me.delete_day_rb.Size = New System.Drawing.Size(53, 17)
        Me.delete_day_rb.TabIndex = 1
        Me.delete_day_rb.TabStop = True
        Me.delete_day_rb.Text = "Tage"
        Me.delete_day_rb.UseVisualStyleBackColor = True
        '
        'delete_hour_rb
        '
        Me.delete_hour_rb.AutoSize = True
        Me.delete_hour_rb.Cursor = System.Windows.Forms.Cursors.Hand
        Me.delete_hour_rb.Location = New System.Drawing.Point(16, 17)
        Me.delete_hour_rb.Name = "delete_hour_rb"
        Me.delete_hour_rb.Size = New System.Drawing.Size(72, 17)
        Me.delete_hour_rb.TabIndex = 0
        Me.delete_hour_rb.Text = "Stunden"
        Me.delete_hour_rb.UseVisualStyleBackColor = True
        '
        'Einstellungen_backup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(736, 465)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.active)
        Me.Controls.Add(Me.Backup_Folder_btn)
        Me.Controls.Add(Me.Backup_Filename)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ID)
        Me.Controls.Add(Me.Instance)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.delete_btn)
        Me.Controls.Add(Me.Backup_Filename_date_time)
        Me.Controls.Add(Me.Connection_Timeout_text)
        Me.Controls.Add(Me.Backup_Filename_delete_after_hours)
        Me.Controls.Add(Me.Backup_Folder)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Anmeldung_groupbox)
        Me.Controls.Add(Me.Database_groupbox)
        Me.Controls.Add(Me.Server)
        Me.Controls.Add(Me.Server_text)
        Me.Controls.Add(Me.status)
        Me.Controls.Add(Me.save_btn)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Einstellungen_backup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Einstellungen_backup"
        Me.Database_groupbox.ResumeLayout(False)
        Me.Database_groupbox.PerformLayout()
        Me.Anmeldung_groupbox.ResumeLayout(False)
        Me.Anmeldung_groupbox.PerformLayout()
        CType(Me.Backup_Filename_delete_after_hours, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents status As Label
    Friend WithEvents save_btn As Button
    Friend WithEvents Server As TextBox
    Friend WithEvents Server_text As Label
    Friend WithEvents Database As TextBox
    Friend WithEvents Database_groupbox As GroupBox
    Friend WithEvents Database_rb As RadioButton
    Friend WithEvents Database_all_rb As RadioButton
    Friend WithEvents Anmeldung_groupbox As GroupBox
    Friend WithEvents Anmeldung_user_rb As RadioButton
    Friend WithEvents SQL_User As TextBox
    Friend WithEvents Anmeldung_windows_rb As RadioButton
    Friend WithEvents Backup_Folder As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents SQL_pwd As TextBox
    Friend WithEvents Backup_Filename_date_time As CheckBox
    Friend WithEvents Connection_Timeout_text As Label
    Friend WithEvents Backup_Filename_delete_after_hours As NumericUpDown
    Friend WithEvents Label3 As Label
    Friend WithEvents delete_btn As Button
    Friend WithEvents Instance As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents ID As TextBox
    Friend WithEvents Backup_Filename As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Backup_Folder_btn As Button
    Friend WithEvents Timer_status_ausblenden As Timer
    Friend WithEvents active As CheckBox
    Friend WithEvents Database_Determine As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents delete_day_rb As RadioButton
    Friend WithEvents delete_hour_rb As RadioButton
End Class
