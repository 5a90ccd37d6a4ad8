' Stand-in for the COM object Scripting.FileSystemObject (no COM under Mono): CreateObject finds
' this class by its ProgId. Only GetFolder(path).Files (each with .Name) and DeleteFile.
Imports System.Runtime.InteropServices

<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject
    Public Function GetFolder(ByVal xpath As String) As Folder
        Return New Folder With {.Files = New IO.DirectoryInfo(xpath).GetFiles()}
    End Function

    Public Sub DeleteFile(ByVal xpath As String)
        IO.File.Delete(xpath)
    End Sub

    Public Class Folder
        Public Files As IO.FileInfo()
    End Class
End Class
