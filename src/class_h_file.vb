' Wraps System.IO file operations: existence checks, copying, path parts and size as text.
' Failures come back as False, 0 or an empty string rather than exceptions. copy can also report
' the error in a message box, in the log and in Class_h.error_description. directory_get, size_get
' and size_get_to_text are instance members and need a class_h_file object, while the others are
' Shared.
Imports System.IO
Public Class class_h_file
    Public Shared Function exists(ByVal xdatei As String) As Boolean
        Dim result As Boolean = False
        Try
            If File.Exists(xdatei) Then result = True
        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' xsilent suppresses the message box and xlog controls logging, but Class_h.error_description
    ''' is set on every failure; without xoverwrite an existing destination makes the copy fail.
    ''' </summary>
    Public Shared Function copy(ByVal xdatei_source As String, ByVal xdatei_destination As String, ByVal xoverwrite As Boolean, ByVal xsilent As Boolean, ByVal xcaption As String, ByVal xlog As Boolean) As Boolean
        Dim result As Boolean = False
        Try
            File.Copy(xdatei_source, xdatei_destination, xoverwrite)
            result = True
        Catch ex As Exception
            result = False
            Class_h.error_description = Err.Description
            If xsilent = False Then
                MsgBox("Beim Kopieren der Datei '" & xdatei_source & "' nach '" & xdatei_destination & "' ist ein Fehler aufgetreten (" & Err.Description & ").", vbCritical + vbOKOnly + vbDefaultButton1, xcaption)
            End If
            If xlog Then
                Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "file.copy()", xdatei_source & " -> " & xdatei_destination, Err.Description)
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' An existing directory path is returned unchanged; otherwise the part before the last path
    ''' segment is returned, so C:\a\b.txt gives C:\a. An error leaves an empty string.
    ''' </summary>
    Public Function directory_get(ByVal xdatei As String) As String
        directory_get = ""
        Try
            If class_h_directory.exists(xdatei) Then
                directory_get = xdatei
                Exit Function
            End If
        Catch ex As Exception

        End Try

        Try
            directory_get = System.IO.Path.GetDirectoryName(xdatei)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Example: 512,000 bytes gives "500 kB", 300 bytes "1 kB" (kB are rounded up) and 5,242,880
    ''' bytes gives "5.0 MB". A zero size, which includes unreadable files, gives "".
    ''' </summary>
    Public Function size_get_to_text(ByVal xdatei As String) As String
        Dim xsize_get As Double = size_get(xdatei)
        xsize_get = xsize_get / 1024
        If xsize_get < 1024 Then
            If xsize_get = 0 Then
                size_get_to_text = ""
            Else
                size_get_to_text = Math.Ceiling(xsize_get) & " kB"
            End If
        Else
            ' Format follows the current culture, so the decimal separator may be a comma.
            size_get_to_text = Format(xsize_get / 1024, "0.0") & " MB"
        End If

    End Function

    ''' <summary>
    ''' FileInfo.Length throws for a missing file or a directory path, so those cases give 0 like
    ''' any other error.
    ''' </summary>
    Public Function size_get(ByVal xdatei As String) As Long
        Try
            Dim xfileinfo As FileInfo = New FileInfo(xdatei)
            size_get = xfileinfo.Length
        Catch ex As Exception
            size_get = 0
        End Try

    End Function

    ''' <summary>
    ''' GetExtension keeps the dot, so report.txt gives .txt, and a name without an extension gives
    ''' an empty string.
    ''' </summary>
    Public Shared Function extension_get(ByVal xdatei As String) As String
        extension_get = ""
        Try
            extension_get = System.IO.Path.GetExtension(xdatei)
        Catch ex As Exception
            extension_get = ""
        End Try
    End Function
    Public Shared Function filename_get(ByVal xdatei As String) As String
        filename_get = ""
        Try
            filename_get = System.IO.Path.GetFileName(xdatei)
        Catch ex As Exception
            filename_get = ""
        End Try
    End Function

    Public Shared Function filename_without_extension_get(ByVal xdatei As String) As String
        filename_without_extension_get = ""
        Try
            filename_without_extension_get = System.IO.Path.GetFileNameWithoutExtension(xdatei)
        Catch ex As Exception
            filename_without_extension_get = ""
        End Try
    End Function

End Class
