''' <summary>
''' Reads the machine name, user name, OS version and domain, each falling back to an empty string
''' on error, and counts running processes by name.
''' </summary>
Public Class Class_h_environment
    Public Shared Function computer()
        Try
            computer = My.Computer.Name
        Catch ex As Exception
            computer = ""
        End Try
    End Function

        Public Shared Function User()
        Try
            User = Environment.UserName
        Catch ex As Exception
            User = ""
        End Try
    End Function
    Public Shared Function OSVersion()
        Try
            ' With no declared return type, this returns the OperatingSystem object itself rather
            ' than text, except on failure.
            OSVersion = Environment.OSVersion
        Catch ex As Exception
            OSVersion = ""
        End Try
    End Function

    Public Shared Function Domainname()
        Try
            Domainname = Environment.UserDomainName
            ' For a local account the domain equals the computer name, so only a real domain name
            ' is returned.
            If Domainname = computer() Then
                Domainname = ""
            End If
        Catch ex As Exception
            Domainname = ""
        End Try
    End Function

    ''' <summary>
    ''' Matches names case-insensitively; ProcessName carries no .exe, so xprocess_name must leave
    ''' it out as well.
    ''' </summary>
    Public Shared Function Process_is_running(ByVal xprocess_name As String) As Integer
        Process_is_running = 0
        Dim pList As Process() = System.Diagnostics.Process.GetProcesses()
        For i = 0 To pList.Count - 1
            If LCase(xprocess_name) = LCase(pList(i).ProcessName) Then
                Process_is_running = Process_is_running + 1
            End If
        Next
    End Function

End Class
