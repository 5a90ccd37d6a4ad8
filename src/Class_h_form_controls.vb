Public Class Class_h_form_controls
    ''' <summary>
    ''' The control named xname anywhere on xform, also inside group boxes (ignoring case); Nothing
    ''' when there is none.
    ''' </summary>
    Public Shared Function control_get_by_name(ByVal xform As Form, ByVal xname As String) As Control
        Dim v_results As Control = Nothing
        Try
            Dim v_found() As Control = xform.Controls.Find(xname, True)
            If v_found.Length > 0 Then v_results = v_found(0)
        Catch ex As Exception
        End Try
        Return v_results
    End Function

    ''' <summary>
    ''' The text of the control, xdefault when it is empty or there is no control.
    ''' </summary>
    Public Shared Function textbox_nz(ByVal xctrl As Control, ByVal xdefault As Object) As Object
        Dim v_results As Object = xdefault
        Try
            If xctrl.Text <> "" Then v_results = xctrl.Text
        Catch ex As Exception
        End Try
        Return v_results
    End Function
End Class
