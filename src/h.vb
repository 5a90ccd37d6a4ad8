Imports System.Net.Mail
''' <summary>
''' Event log, folder check and mail for the backup run. Failures go to Class_h.error_description.
''' </summary>
Public Class h
    Public Shared Sub write_eventlog(ByVal xtext As String, ByVal xerror As Boolean)
        Try
            If xerror Then
                EventLog.WriteEntry("SQL Backup", xtext, EventLogEntryType.Error)
            Else
                EventLog.WriteEntry("SQL Backup", xtext, EventLogEntryType.Information)
            End If
        Catch ex As Exception
            Class_h.error_description = Err.Description
        End Try
    End Sub

    Public Shared Function h_existiert_ordner(ByVal xdir As String) As Boolean
        Return class_h_directory.exists(xdir)
    End Function

    Public Shared Function h_current_dir() As String
        Return CurDir()
    End Function

    ''' <summary>
    ''' Sends through the SMTP server of dt_einstellungen. Empty sender and recipients are taken from
    ''' the settings (SMTP_from, SMTP_to, SMTP_cc, several separated by ";"). xerror sends with high
    ''' priority. Returns whether the mail was sent.
    ''' </summary>
    Public Shared Function send_mail(ByVal xfrom As String, ByVal xto As String, ByVal xcc As String, ByVal xattachment As String, ByVal xsubject As String, ByVal xhtml As Boolean, ByVal xbody As String, ByVal xerror As Boolean) As Boolean
        Dim v_results As Boolean = False
        Try
            If xfrom = "" Then xfrom = h_db.nz(dt_einstellungen, 0, "SMTP_from", "")
            If xto = "" Then xto = h_db.nz(dt_einstellungen, 0, "SMTP_to", "")
            If xcc = "" Then xcc = h_db.nz(dt_einstellungen, 0, "SMTP_cc", "")

            Dim mail As New MailMessage
            mail.From = New MailAddress(xfrom)
            mail.To.Add(Replace(xto, ";", ","))
            If Trim(xcc) <> "" Then mail.CC.Add(Replace(xcc, ";", ","))
            If xattachment <> "" Then mail.Attachments.Add(New Attachment(xattachment))
            mail.Subject = xsubject
            mail.IsBodyHtml = xhtml
            mail.Body = xbody
            ' UTF-8 goes out base64-encoded, in short lines: the HTML report is one long line
            mail.BodyEncoding = Text.Encoding.UTF8
            If xerror Then mail.Priority = MailPriority.High

            Dim smtp As New SmtpClient(CStr(h_db.nz(dt_einstellungen, 0, "SMTP_Server", "")), CInt(h_db.nz(dt_einstellungen, 0, "SMTP_Server_Port", 25)))
            smtp.EnableSsl = h_db.nz(dt_einstellungen, 0, "SMTP_SSL", False)
            If h_db.nz(dt_einstellungen, 0, "mail_user", "") <> "" Then
                smtp.Credentials = New Net.NetworkCredential(CStr(h_db.nz(dt_einstellungen, 0, "mail_user", "")), CStr(h_db.nz(dt_einstellungen, 0, "mail_pwd", "")))
            End If
            smtp.Send(mail)
            v_results = True
        Catch ex As Exception
            Class_h.error_description = Err.Description
        End Try
        Return v_results
    End Function
End Class
