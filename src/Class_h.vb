''' <summary>
''' Collects shared helpers for running external programs, copying text to the clipboard, reading
''' and rewriting key=value settings files and locating the running executable. Nested classes
''' expose other helper classes under Class_h. Several helpers catch exceptions and store the
''' message in error_description, a single process-wide slot: callers clear it, make the call and
''' read it afterwards, and a later failure overwrites an earlier one. ini_einlesen and
''' ini_schreiben work on the same plain-text format of one key=value per line, with keys compared
''' case-insensitively.
''' </summary>
Public Class Class_h
    Public Shared error_description_value As String

    Public Shared Property error_description() As String
        Get
            Return error_description_value
        End Get
        Set(ByVal value As String)
            error_description_value = value
        End Set
    End Property

#Region "Class_h_Shell"
    ''' <summary>
    ''' Returns True once xprogramm has started, without waiting for it; on failure the message goes
    ''' to error_description.
    ''' </summary>
    Public Shared Function shell_run_short(ByVal xprogramm As String, ByVal xsilent As Boolean, ByVal xcaption As String) As Boolean
        Dim v_results As Boolean = False
        Try
            ' The file is opened through the shell, so documents or URLs start in their
            ' associated program.
            Process.Start(xprogramm)
            v_results = True
        Catch ex As Exception
            error_description = Err.Description
        End Try

        Return v_results
    End Function
    ''' <summary>
    ''' Clipboard.SetText rejects Nothing or an empty string, so such input leaves the clipboard
    ''' cleared and records the error. Clipboard calls also need an STA thread.
    ''' </summary>
    Public Shared Sub clipboard_copy_text(ByVal xtext As String)
        Try

            Clipboard.Clear()
            Clipboard.SetText(xtext)

        Catch ex As Exception
            error_description = Err.Description
        End Try
    End Sub


    ''' <summary>
    ''' Returns the exit code only when xWaitForExit is True; otherwise the process is usually still
    ''' running, ExitCode throws and 0 is returned. A start failure also returns 0, so callers need
    ''' error_description to tell the cases apart.
    ''' </summary>
    Public Shared Function shell_run(ByVal xprogramm As String, ByVal xarguments As String, ByVal xworkingdirectory As String, ByVal xWaitForExit As Boolean, ByVal xsilent As Boolean, ByVal xcaption As String) As Integer
        Dim v_results As Integer
        Try
            Dim ps As New System.Diagnostics.Process()
            ps.StartInfo.FileName = xprogramm
            ps.StartInfo.Arguments = xarguments
            ps.StartInfo.WorkingDirectory = xworkingdirectory
            ps.Start()
            If xWaitForExit = True Then
                ps.WaitForExit()
            End If
            Try
                v_results = ps.ExitCode
            Catch ex As Exception
                v_results = 0
            End Try
            ps.Dispose()
        Catch ex As Exception
            If xsilent = False Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, vcaption)
            End If

            error_description = Err.Description
        End Try

        Return v_results
    End Function


    ''' <summary>
    ''' Returns the value from the first line that starts with xeintrag, compared
    ''' case-insensitively. The "=" after the key is optional and spaces around it are trimmed, so
    ''' for "port" the line "Port = 1433" gives "1433". Returns an empty string when the file can't
    ''' be opened or no line matches.
    ''' </summary>
    Public Shared Function ini_einlesen(ByVal xdatei As String, ByVal xeintrag As String) As String
        Dim v_return As String = ""
        Try
            Dim v_zeile As String
            Dim my_filestream As New System.IO.FileStream(xdatei, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            Dim streamreader As New System.IO.StreamReader(my_filestream, System.Text.Encoding.Default)
            xeintrag = LCase(xeintrag)
            Do While streamreader.Peek <> -1
                v_zeile = streamreader.ReadLine
                'wenn Zeile mit Suchstring beginnt
                If LCase(Left(v_zeile, Len(xeintrag))) = xeintrag Then
                    v_zeile = Mid(v_zeile, Len(xeintrag) + 1)
                    v_zeile = Trim(v_zeile)
                    If Left(v_zeile, 1) = "=" Then
                        v_zeile = Mid(v_zeile, 2)
                    End If
                    v_zeile = Trim(v_zeile)
                    v_return = v_zeile
                    streamreader.Close()
                    my_filestream.Close()
                    ' Both streams are closed here because returning early skips the closes after
                    ' the loop.
                    Return v_return
                End If
            Loop
            streamreader.Close()
            my_filestream.Close()

        Catch ex As Exception
        End Try

        Return v_return
    End Function
    ''' <summary>
    ''' Keeps everything up to and including the last backslash, so C:\Tools\app.exe gives
    ''' C:\Tools\.
    ''' </summary>
    Public Shared Function programm_verzeichnis() As String
        Dim v_result As String
        Dim xexe As String = Application.ExecutablePath
        v_result = Left(xexe, InStrRev(xexe, "\"))
        Return v_result
    End Function
    ''' <summary>
    ''' Returns the executable's file name without its extension, or an empty string if the helper
    ''' throws.
    ''' </summary>
    Public Shared Function programm_datei() As String
        Dim v_result As String = ""
        Try
            v_result = class_h_file.filename_without_extension_get(Application.ExecutablePath)
        Catch ex As Exception

        End Try
        Return v_result
    End Function
    ''' <summary>
    ''' Rewrites the whole file with the xeintrag entry set to xwert_neu, adding it when absent.
    ''' Lines without "=" are dropped, and keys and values are written lowercase. True once the file
    ''' is written.
    ''' </summary>
    Public Shared Function ini_schreiben(ByVal xdatei As String, ByVal xeintrag As String, ByVal xwert_neu As String) As Boolean
        Dim v_results As Boolean = False
        Dim v_value As String = ""
        Dim my_filestream As System.IO.FileStream = Nothing
        Try
            Dim v_zeile As String
            ' The whole file is read into memory before it is reopened for writing, so a failure
            ' while reading leaves the file untouched and returns False.
            my_filestream = New System.IO.FileStream(xdatei, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            Dim streamreader As New System.IO.StreamReader(my_filestream, System.Text.Encoding.Default)
            xeintrag = LCase(xeintrag)
            Dim xdoc As New Xml.XmlDocument
            Dim xparent, xattrib As Xml.XmlNode
            Dim v_pos As Integer
            Dim v_gefunden As Boolean = False
            'baum root/parent
            xparent = xdoc.CreateNode(Xml.XmlNodeType.Element, "ScheissXML", "")

            Do While streamreader.Peek <> -1
                v_zeile = streamreader.ReadLine

                'position des = feststellen
                v_pos = InStr(v_zeile, "=")
                'ab position > 0 = kann eintrag sein
                If v_pos > 0 Then
                    'eintrag
                    v_value = LCase(Trim(Left(v_zeile, v_pos - 1)))
                    xattrib = xdoc.CreateNode(Xml.XmlNodeType.Attribute, v_value, "")
                    If v_value = xeintrag Then
                        v_value = xwert_neu
                        v_gefunden = True
                    Else
                        ' Every other value keeps everything after the first "=", untrimmed.
                        v_value = Mid(v_zeile, v_pos + 1)
                    End If

                    xattrib.Value = v_value
                    ' Appending a name that is already present removes the earlier attribute and
                    ' adds this one at the end, so for a duplicate key the last line wins and
                    ' moves down.
                    xparent.Attributes.Append(xattrib)
                End If
            Loop

            ' A missing key is appended as the last line.
            If v_gefunden = False Then
                xattrib = xdoc.CreateNode(Xml.XmlNodeType.Attribute, xeintrag, "")
                xattrib.Value = xwert_neu
                xparent.Attributes.Append(xattrib)
            End If
            xdoc.AppendChild(xparent)
            streamreader.Close()
            my_filestream.Close()

            ' FileMode.Create empties the existing file before the lines are written back.
            my_filestream = New System.IO.FileStream(xdatei, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Write)
            Dim v_streamwriter As New System.IO.StreamWriter(my_filestream, System.Text.Encoding.Default)
            'v_werte alle Attribute in neue ini_datei;
            Dim i As Integer

            For i = 0 To xdoc.FirstChild.Attributes.Count - 1
                v_zeile = LCase(xdoc.FirstChild.Attributes(i).Name.ToString)
                v_zeile = v_zeile & "="
                v_zeile = v_zeile & LCase(xdoc.FirstChild.Attributes(i).InnerText.ToString)
                v_streamwriter.WriteLine(v_zeile)
            Next
            v_streamwriter.Close()
            my_filestream.Close()
            v_results = True

        Catch ex As Exception
            If my_filestream IsNot Nothing Then my_filestream.Close()
        End Try

        Return v_results
    End Function
#End Region
#Region "Unterklasse"

    ''' <summary>
    ''' Each nested class only inherits its helper class, which makes those helpers reachable as
    ''' Class_h.file, Class_h.db and so on.
    ''' </summary>
    Public Class file
        Inherits class_h_file
    End Class

    Public Class directory
        Inherits class_h_directory
    End Class

    Public Class printer
        Inherits Class_h_print
    End Class

    Public Class Datum
        Inherits h_datum
    End Class
    Public Class Form
        Inherits Class_h_Form
    End Class

    Public Class internet
        Inherits Class_h_internet
    End Class

    Public Class environment
        Inherits Class_h_environment
    End Class


    Public Class log
        Inherits Class_h_log
    End Class
    Public Class db
        Inherits class_h_db

    End Class
#End Region

End Class
