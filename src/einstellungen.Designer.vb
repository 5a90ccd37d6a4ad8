<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class einstellungen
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.send_mail = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SMTP_Server = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SMTP_Server_Port = New System.Windows.Forms.NumericUpDown()
        Me.SMTP_SSL = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.mail_user = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.mail_pwd = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SMTP_from = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Connection_Timeout = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SMTP_to = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.SMTP_cc = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.backups_datagridview = New System.Windows.Forms.DataGridView()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.server = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.instance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Database = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Backup_Folder = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.active = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.save_btn = New System.Windows.Forms.Button()
        Me.Mail_test_btn = New System.Windows.Forms.Button()
        Me.backup_new_btn = New System.Windows.Forms.Button()
        Me.status = New System.Windows.Forms.Label()
        Me.Timer_status_ausblenden = New System.Windows.Forms.Timer(Me.components)
        CType(Me.SMTP_Server_Port, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Connection_Timeout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.backups_datagridview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'send_mail
        '
        Me.send_mail.AutoSize = True
        Me.send_mail.Cursor = System.Windows.Forms.Cursors.Hand
        Me.send_mail.Location = New System.Drawing.Point(14, 12)
        Me.send_mail.Name = "send_mail"
        Me.send_mail.Size = New System.Drawing.Size(170, 17)
        Me.send_mail.TabIndex = 0
        Me.send_mail.Text = "Bericht per Mail senden"
        Me.send_mail.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(14, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(300, 18)
        Me.Label1.Text = "SMTP Server"
        '
        'SMTP_Server
        '
        Me.SMTP_Server.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTP_Server.Location = New System.Drawing.Point(14, 64)
        Me.SMTP_Server.Name = "SMTP_Server"
        Me.SMTP_Server.Size = New System.Drawing.Size(300, 23)
        Me.SMTP_Server.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(330, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 18)
        Me.Label2.Text = "Port"
        '
        'SMTP_Server_Port
        '
        Me.SMTP_Server_Port.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTP_Server_Port.Location = New System.Drawing.Point(330, 64)
        Me.SMTP_Server_Port.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.SMTP_Server_Port.Name = "SMTP_Server_Port"
        Me.SMTP_Server_Port.Size = New System.Drawing.Size(80, 23)
        Me.SMTP_Server_Port.TabIndex = 2
        '
        'SMTP_SSL
        '
        Me.SMTP_SSL.AutoSize = True
        Me.SMTP_SSL.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SMTP_SSL.Location = New System.Drawing.Point(430, 67)
        Me.SMTP_SSL.Name = "SMTP_SSL"
        Me.SMTP_SSL.Size = New System.Drawing.Size(50, 17)
        Me.SMTP_SSL.TabIndex = 3
        Me.SMTP_SSL.Text = "SSL"
        Me.SMTP_SSL.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(14, 95)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(300, 18)
        Me.Label3.Text = "Benutzername (SMTP Server)"
        '
        'mail_user
        '
        Me.mail_user.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mail_user.Location = New System.Drawing.Point(14, 114)
        Me.mail_user.Name = "mail_user"
        Me.mail_user.Size = New System.Drawing.Size(300, 23)
        Me.mail_user.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(330, 95)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(300, 18)
        Me.Label4.Text = "Kennwort (SMTP Server)"
        '
        'mail_pwd
        '
        Me.mail_pwd.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mail_pwd.Location = New System.Drawing.Point(330, 114)
        Me.mail_pwd.Name = "mail_pwd"
        Me.mail_pwd.Size = New System.Drawing.Size(300, 23)
        Me.mail_pwd.TabIndex = 5
        Me.mail_pwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(14, 145)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(300, 18)
        Me.Label5.Text = "Absender"
        '
        'SMTP_from
        '
        Me.SMTP_from.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTP_from.Location = New System.Drawing.Point(14, 164)
        Me.SMTP_from.Name = "SMTP_from"
        Me.SMTP_from.Size = New System.Drawing.Size(300, 23)
        Me.SMTP_from.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(330, 145)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(300, 18)
        Me.Label6.Text = "Connection Timeout (Sekunden)"
        '
        'Connection_Timeout
        '
        Me.Connection_Timeout.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Connection_Timeout.Location = New System.Drawing.Point(330, 164)
        Me.Connection_Timeout.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.Connection_Timeout.Name = "Connection_Timeout"
        Me.Connection_Timeout.Size = New System.Drawing.Size(100, 23)
        Me.Connection_Timeout.TabIndex = 7
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(14, 195)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(340, 18)
        Me.Label7.Text = "Empfänger"
        '
        'SMTP_to
        '
        Me.SMTP_to.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTP_to.Location = New System.Drawing.Point(14, 214)
        Me.SMTP_to.Name = "SMTP_to"
        Me.SMTP_to.Size = New System.Drawing.Size(340, 23)
        Me.SMTP_to.TabIndex = 8
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(370, 195)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(340, 18)
        Me.Label8.Text = "Empfänger CC"
        '
        'SMTP_cc
        '
        Me.SMTP_cc.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTP_cc.Location = New System.Drawing.Point(370, 214)
        Me.SMTP_cc.Name = "SMTP_cc"
        Me.SMTP_cc.Size = New System.Drawing.Size(340, 23)
        Me.SMTP_cc.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(14, 250)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(300, 18)
        Me.Label9.Text = "Backups"
        '
        'backups_datagridview
        '
        Me.backups_datagridview.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.server, Me.instance, Me.Database, Me.Backup_Folder, Me.active})
        Me.backups_datagridview.Location = New System.Drawing.Point(14, 270)
        Me.backups_datagridview.Name = "backups_datagridview"
        Me.backups_datagridview.Size = New System.Drawing.Size(708, 200)
        Me.backups_datagridview.TabIndex = 10
        '
        'ID
        '
        Me.ID.DataPropertyName = "ID"
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        Me.ID.Width = 40
        '
        'server
        '
        Me.server.DataPropertyName = "server"
        Me.server.HeaderText = "Server"
        Me.server.Name = "server"
        Me.server.Width = 150
        '
        'instance
        '
        Me.instance.DataPropertyName = "instance"
        Me.instance.HeaderText = "Instanz"
        Me.instance.Name = "instance"
        Me.instance.Width = 100
        '
        'Database
        '
        Me.Database.DataPropertyName = "Database"
        Me.Database.HeaderText = "Datenbank"
        Me.Database.Name = "Database"
        Me.Database.Width = 150
        '
        'Backup_Folder
        '
        Me.Backup_Folder.DataPropertyName = "Backup_Folder"
        Me.Backup_Folder.HeaderText = "Verzeichnis"
        Me.Backup_Folder.Name = "Backup_Folder"
        Me.Backup_Folder.Width = 200
        '
        'active
        '
        Me.active.DataPropertyName = "active"
        Me.active.HeaderText = "aktiv"
        Me.active.Name = "active"
        Me.active.Width = 50
        '
        'save_btn
        '
        Me.save_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.save_btn.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.save_btn.Image = Global.sql_backup.My.Resources.Resources.disk_blue
        Me.save_btn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.save_btn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.save_btn.Location = New System.Drawing.Point(12, 485)
        Me.save_btn.Name = "save_btn"
        Me.save_btn.Size = New System.Drawing.Size(156, 47)
        Me.save_btn.TabIndex = 11
        Me.save_btn.Text = "Speichern"
        Me.save_btn.UseVisualStyleBackColor = True
        '
        'Mail_test_btn
        '
        Me.Mail_test_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Mail_test_btn.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Mail_test_btn.Location = New System.Drawing.Point(174, 485)
        Me.Mail_test_btn.Name = "Mail_test_btn"
        Me.Mail_test_btn.Size = New System.Drawing.Size(156, 47)
        Me.Mail_test_btn.TabIndex = 12
        Me.Mail_test_btn.Text = "Testmail"
        Me.Mail_test_btn.UseVisualStyleBackColor = True
        '
        'backup_new_btn
        '
        Me.backup_new_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.backup_new_btn.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.backup_new_btn.Location = New System.Drawing.Point(336, 485)
        Me.backup_new_btn.Name = "backup_new_btn"
        Me.backup_new_btn.Size = New System.Drawing.Size(156, 47)
        Me.backup_new_btn.TabIndex = 13
        Me.backup_new_btn.Text = "Backup hinzufügen"
        Me.backup_new_btn.UseVisualStyleBackColor = True
        '
        'status
        '
        Me.status.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.status.ForeColor = System.Drawing.Color.Red
        Me.status.Location = New System.Drawing.Point(500, 485)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(222, 46)
        Me.status.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Timer_status_ausblenden
        '
        '
        'einstellungen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(736, 545)
        Me.Controls.Add(Me.send_mail)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SMTP_Server)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.SMTP_Server_Port)
        Me.Controls.Add(Me.SMTP_SSL)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.mail_user)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.mail_pwd)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.SMTP_from)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Connection_Timeout)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.SMTP_to)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.SMTP_cc)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.backups_datagridview)
        Me.Controls.Add(Me.save_btn)
        Me.Controls.Add(Me.Mail_test_btn)
        Me.Controls.Add(Me.backup_new_btn)
        Me.Controls.Add(Me.status)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "einstellungen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Einstellungen"
        CType(Me.SMTP_Server_Port, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Connection_Timeout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.backups_datagridview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents send_mail As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents SMTP_Server As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents SMTP_Server_Port As NumericUpDown
    Friend WithEvents SMTP_SSL As CheckBox
    Friend WithEvents Label3 As Label
    Friend WithEvents mail_user As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents mail_pwd As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents SMTP_from As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Connection_Timeout As NumericUpDown
    Friend WithEvents Label7 As Label
    Friend WithEvents SMTP_to As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents SMTP_cc As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents backups_datagridview As DataGridView
    Friend WithEvents ID As DataGridViewTextBoxColumn
    Friend WithEvents server As DataGridViewTextBoxColumn
    Friend WithEvents instance As DataGridViewTextBoxColumn
    Friend WithEvents Database As DataGridViewTextBoxColumn
    Friend WithEvents Backup_Folder As DataGridViewTextBoxColumn
    Friend WithEvents active As DataGridViewCheckBoxColumn
    Friend WithEvents save_btn As Button
    Friend WithEvents Mail_test_btn As Button
    Friend WithEvents backup_new_btn As Button
    Friend WithEvents status As Label
    Friend WithEvents Timer_status_ausblenden As Timer
End Class
