Public Class Class_h_Form
    ''' <summary>
    ''' Each column of the row (-1: the first row) into the control of the same name on xform, also
    ''' inside group boxes: TextBox, CheckBox or NumericUpDown. Columns in the ";"-list xausnahmen and
    ''' columns without a control are left out. On failure xerror holds the text and a message box
    ''' shows unless xsilent is True.
    ''' </summary>
    Public Shared Function dt_load(ByVal xform As Form, ByVal xdt As DataTable, ByVal xrow As Integer, ByVal xausnahmen As String, ByVal xsilent As Boolean, ByVal xcaption As String, ByRef xerror As String) As Boolean
        Return dt_form(xform, xdt, xrow, xausnahmen, xsilent, xcaption, xerror, True)
    End Function

    ''' <summary>
    ''' The reverse of dt_load: the controls into the row. An empty TextBox empties a text cell and
    ''' leaves any other cell (such as the ID of a new row) as it is.
    ''' </summary>
    Public Shared Function dt_save(ByVal xform As Form, ByVal xdt As DataTable, ByVal xrow As Integer, ByVal xausnahmen As String, ByVal xsilent As Boolean, ByVal xcaption As String, ByRef xerror As String) As Boolean
        Return dt_form(xform, xdt, xrow, xausnahmen, xsilent, xcaption, xerror, False)
    End Function

    Private Shared Function dt_form(ByVal xform As Form, ByVal xdt As DataTable, ByVal xrow As Integer, ByVal xausnahmen As String, ByVal xsilent As Boolean, ByVal xcaption As String, ByRef xerror As String, ByVal xladen As Boolean) As Boolean
        Dim v_results As Boolean = False
        Try
            If xrow < 0 Then xrow = 0
            Dim row As DataRow = xdt.Rows(xrow)
            For Each col As DataColumn In xdt.Columns
                Dim ctrl As Object = Class_h_form_controls.control_get_by_name(xform, col.ColumnName)
                If Not ctrl Is Nothing AndAlso InStr(";" & LCase(xausnahmen) & ";", ";" & LCase(col.ColumnName) & ";") = 0 Then
                    If TypeOf ctrl Is CheckBox Then
                        If xladen Then ctrl.Checked = h_db.nz(xdt, xrow, col.ColumnName, False) Else row(col) = ctrl.Checked
                    ElseIf TypeOf ctrl Is NumericUpDown Then
                        If xladen Then ctrl.Value = h_db.nz(xdt, xrow, col.ColumnName, 0) Else row(col) = ctrl.Value
                    ElseIf TypeOf ctrl Is TextBox Then
                        If xladen Then
                            ctrl.Text = h_db.nz(xdt, xrow, col.ColumnName, "").ToString
                        ElseIf ctrl.Text <> "" Then
                            row(col) = ctrl.Text
                        ElseIf col.DataType Is GetType(String) Then
                            row(col) = DBNull.Value
                        End If
                    End If
                End If
            Next
            v_results = True
        Catch ex As Exception
            xerror = Err.Description
            If xsilent = False Then
                MsgBox(xerror, vbCritical, xcaption)
            End If
        End Try
        Return v_results
    End Function
End Class
