Imports System.Collections.Concurrent
Imports System.Threading
Imports Mono.Data.Sqlite

''' <summary>
''' Test helpers: one thread for all forms, settings files from the shipped schema, MariaDB test
''' databases, the program as a process, and the mails the SMTP server of .ci/run stores.
''' </summary>
Module Hilfe
    Private ReadOnly auftraege As New BlockingCollection(Of Action)
    Private ReadOnly ui_thread As Thread = ui_starten()
    Public ReadOnly mail_ordner As String = If(Environment.GetEnvironmentVariable("SQLBACKUP_MAILDIR"), "/tmp/sqlbackup-mail")

    Private Function ui_starten() As Thread
        Dim t As New Thread(Sub()
                                For Each a In auftraege.GetConsumingEnumerable()
                                    a()
                                Next
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Return t
    End Function

    ''' <summary>
    ''' Runs xaction on the thread that owns the program's forms.
    ''' </summary>
    Sub Ui(ByVal xaction As Action)
        Dim fehler As Exception = Nothing
        Using fertig As New ManualResetEventSlim
            auftraege.Add(Sub()
                              Try
                                  xaction()
                              Catch ex As Exception
                                  fehler = ex
                              End Try
                              fertig.Set()
                          End Sub)
            fertig.Wait()
        End Using
        If fehler IsNot Nothing Then Throw New Exception(fehler.ToString)
    End Sub

    Function ordner_neu() As String
        Dim v_dir As String = Path.Combine(Path.GetTempPath(), "sqlbackup-test-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(v_dir)
        Return v_dir
    End Function

    ''' <summary>
    ''' A settings file sqlbackup.mdb from the shipped schema in a new folder, then xsql on it ({dir}
    ''' stands for the folder).
    ''' </summary>
    Function einstellungen_neu(ByVal xsql As String) As String
        Dim v_datei As String = Path.Combine(ordner_neu(), "sqlbackup.mdb")
        Using cn As New SqliteConnection("Data Source=" & v_datei)
            cn.Open()
            Using cmd As New SqliteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sqlbackup.sql")) & ";" & xsql.Replace("{dir}", Path.GetDirectoryName(v_datei)), cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Return v_datei
    End Function

    ''' <summary>
    ''' Opens xdatei as the program's settings file, as start_02/start_03 do.
    ''' </summary>
    Sub verbinden(ByVal xdatei As String)
        v_db_name = xdatei
        Assert.True(h_db.db_connect(1, "", ""), Class_h.error_description)
        dt_einstellungen = h_db.db_to_dt("select * from einstellungen", True, "")
    End Sub

    Function mail_einstellungen(ByVal xempfaenger As String) As String
        Return "update einstellungen set send_mail = 1, SMTP_Server = 'localhost', SMTP_Server_Port = 8025, SMTP_from = 'sqlbackup@localhost', SMTP_to = '" & xempfaenger & "';"
    End Function

    Function ausfuehren(ByVal xprogramm As String, ByVal xargumente As String, ByVal xordner As String, ByVal xsekunden As Integer) As Integer
        Dim si As New ProcessStartInfo(xprogramm, xargumente)
        si.UseShellExecute = False
        si.WorkingDirectory = xordner
        si.EnvironmentVariables("MONO_EVENTLOG_TYPE") = "local:" & Path.Combine(xordner, "eventlog")
        si.EnvironmentVariables("MONO_IOMAP") = "all"
        si.RedirectStandardError = True
        Using p As Process = Process.Start(si)
            Dim v_fehler = p.StandardError.ReadToEndAsync()
            Assert.True(p.WaitForExit(xsekunden * 1000), xprogramm & " endet nicht")
            Assert.True(p.ExitCode = 0, v_fehler.Result)
            Return p.ExitCode
        End Using
    End Function

    ''' <summary>
    ''' The test databases sqlb_shop (sqlb_kunden, artikel with an index) and sqlb_lager (bestand).
    ''' </summary>
    Sub mariadb_testdaten()
        Assert.Equal(0, ausfuehren("mariadb", "-e ""create database if not exists sqlb_shop; create table if not exists sqlb_shop.sqlb_kunden (id int primary key, name varchar(50)); replace into sqlb_shop.sqlb_kunden values (1, 'Meier'), (2, 'Huber'); create table if not exists sqlb_shop.artikel (id int primary key, text varchar(200), key (text)); create database if not exists sqlb_lager; create table if not exists sqlb_lager.bestand (id int, menge int);""", Path.GetTempPath(), 60))
    End Sub

    ''' <summary>
    ''' Headers and decoded body of the mail to xempfaenger, waiting up to 20 seconds for it.
    ''' </summary>
    Function mail_lesen(ByVal xempfaenger As String) As String
        For i As Integer = 1 To 40
            If Directory.Exists(Path.Combine(mail_ordner, "new")) Then
                For Each v_datei In Directory.GetFiles(Path.Combine(mail_ordner, "new"))
                    Dim v_text As String = File.ReadAllText(v_datei)
                    If v_text.Contains("To: " & xempfaenger) Then
                        Dim v_teile() As String = Split(v_text.Replace(vbCrLf, vbLf), vbLf & vbLf, 2)
                        If v_teile(0).Contains("base64") Then v_teile(1) = Text.Encoding.UTF8.GetString(Convert.FromBase64String(v_teile(1)))
                        Return v_teile(0) & vbLf & vbLf & v_teile(1)
                    End If
                Next
            End If
            Thread.Sleep(500)
        Next
        Return ""
    End Function
End Module
