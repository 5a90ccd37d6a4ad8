Public Class h_datum
    ''' <summary>
    ''' A duration in seconds as text: 45 gives "45 Sek.", 96 gives "1 Min. 36 Sek.", 3725 gives
    ''' "1 Std. 2 Min. 5 Sek.".
    ''' </summary>
    Public Shared Function sekunden_text(ByVal xsekunden As Long) As String
        Dim v_result As String = (xsekunden Mod 60) & " Sek."
        If xsekunden >= 60 Then v_result = ((xsekunden \ 60) Mod 60) & " Min. " & v_result
        If xsekunden >= 3600 Then v_result = (xsekunden \ 3600) & " Std. " & v_result
        Return v_result
    End Function
End Class
