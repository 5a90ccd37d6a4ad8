' Stand-in for the COM object WScript.Network (no COM under Mono): CreateObject finds this class by
' its ProgId. Only ComputerName.
Imports System.Runtime.InteropServices

<ProgId("WScript.Network")>
Public Class WshNetwork
    Public ReadOnly Property ComputerName As String
        Get
            Return Environment.MachineName
        End Get
    End Property
End Class
