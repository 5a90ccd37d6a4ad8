<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.Label_version = New System.Windows.Forms.Label()
        Me.Status = New System.Windows.Forms.Label()
        Me.Status_fehler = New System.Windows.Forms.Label()
        Me.einstellungen_btn = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Timer_Abbruch = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Label_version
        '
        Me.Label_version.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_version.Location = New System.Drawing.Point(420, 9)
        Me.Label_version.Name = "Label_version"
        Me.Label_version.Size = New System.Drawing.Size(80, 18)
        Me.Label_version.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Status
        '
        Me.Status.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Status.ForeColor = System.Drawing.Color.Navy
        Me.Status.Location = New System.Drawing.Point(14, 35)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(486, 40)
        '
        'Status_fehler
        '
        Me.Status_fehler.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Status_fehler.ForeColor = System.Drawing.Color.Red
        Me.Status_fehler.Location = New System.Drawing.Point(14, 80)
        Me.Status_fehler.Name = "Status_fehler"
        Me.Status_fehler.Size = New System.Drawing.Size(486, 60)
        '
        'einstellungen_btn
        '
        Me.einstellungen_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.einstellungen_btn.Location = New System.Drawing.Point(14, 150)
        Me.einstellungen_btn.Name = "einstellungen_btn"
        Me.einstellungen_btn.Size = New System.Drawing.Size(156, 40)
        Me.einstellungen_btn.TabIndex = 1
        Me.einstellungen_btn.Text = "Einstellungen"
        Me.einstellungen_btn.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Location = New System.Drawing.Point(344, 150)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(156, 40)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Abbrechen"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Timer_Abbruch
        '
        Me.Timer_Abbruch.Interval = 1000
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(514, 204)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.einstellungen_btn)
        Me.Controls.Add(Me.Status_fehler)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.Label_version)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SQL Backup"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label_version As Label
    Friend WithEvents Status As Label
    Friend WithEvents Status_fehler As Label
    Friend WithEvents einstellungen_btn As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Timer_Abbruch As Timer
End Class
