' Wraps System.IO.Directory checks, creation and deletion so that each returns True or False
' instead of throwing.
Imports System.IO
Public Class class_h_directory
    Public Shared Function exists(ByVal xverz As String) As Boolean
        Dim result As Boolean = False
        Try
            If Directory.Exists(xverz) Then result = True
        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns True also when the directory already exists, because CreateDirectory does not fail
    ''' in that case.
    ''' </summary>
    Public Shared Function create(ByVal xverz As String) As Boolean
        Dim result As Boolean = False
        Try
            Directory.CreateDirectory(xverz)
            result = True
        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' With xrecursive False, a directory that still holds entries is not deleted and the method
    ''' returns False.
    ''' </summary>
    Public Shared Function delete(ByVal xverz As String, ByVal xrecursive As Boolean) As Boolean
        Dim result As Boolean = False
        Try
            Directory.Delete(xverz, xrecursive)
            result = True
        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function


End Class
