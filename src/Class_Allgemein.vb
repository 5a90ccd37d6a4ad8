''' <summary>
''' Gives a form a rounded outline with a drop shadow while it paints, and reads grid column names
''' without throwing. form_rounded_corners must run inside a Paint handler, since it draws through
''' e.Graphics and replaces the form's Region on each call; gridview_get_columname stands alone.
''' </summary>
Public Class Class_Allgemein
    Public Sub form_rounded_corners(ByVal f As Form, ByVal r As Integer, e As System.Windows.Forms.PaintEventArgs)
        Dim rect As Rectangle
        Dim pth As New Drawing2D.GraphicsPath
        Dim d As Integer = f.Height
        Dim w As Integer = f.Width
        Dim rounddiameter As Integer = r * 2

        ' The outline runs clockwise from the top edge, and each straight side ends where a
        ' quarter arc begins; with r = 10 and w = 200 the top line spans x 10 to 190 and the
        ' top-right arc sits in the box x 180 to 200.
        pth.AddLine(r, 0, w - r, 0)
        pth.AddArc(w - rounddiameter, 0, rounddiameter, rounddiameter, 270, 90)
        pth.AddLine(w, r, w, d - r)
        pth.AddArc(w - rounddiameter, d - rounddiameter, rounddiameter, rounddiameter, 0, 90)
        pth.AddLine(w - r, d, r, d)
        pth.AddArc(0, d - rounddiameter, rounddiameter, rounddiameter, 90, 90)'Links unten
        pth.AddLine(0, d - r, 0, r)
        pth.AddArc(0, 0, rounddiameter, rounddiameter, 180, 90)

        ' The path and the replaced region are released, as a new pair is made on each repaint.
        Dim xregion_alt As Region = f.Region
        f.Region = New Region(pth)
        If xregion_alt IsNot Nothing Then xregion_alt.Dispose()
        pth.Dispose()
        ' Pixels painted WhiteSmoke show through, so the two WhiteSmoke squares blank the
        ' bottom-left and top-right corners and the DarkGray bottom and right strips look like a
        ' shadow offset by voffset_schatten.
        f.TransparencyKey = Color.WhiteSmoke

        rect = New Rectangle(0, f.Height - voffset_schatten, voffset_schatten, f.Height)
        e.Graphics.FillRectangle(Brushes.WhiteSmoke, rect)
        rect = New Rectangle(f.Width - voffset_schatten, 0, f.Width, voffset_schatten)
        e.Graphics.FillRectangle(Brushes.WhiteSmoke, rect)
        '*****************************************************************************************************************
        '****************************************************unten********************************************************
        rect = New Rectangle(voffset_schatten, f.Height - voffset_schatten, f.Width, f.Height)
        e.Graphics.FillRectangle(Brushes.DarkGray, rect)
        '****************************************************rechts*******************************************************
        rect = New Rectangle(f.Width - voffset_schatten, voffset_schatten, f.Width, f.Height)
        e.Graphics.FillRectangle(Brushes.DarkGray, rect)

    End Sub
    ''' <summary>
    ''' Returns the Name of the column at index xcolumn, or an empty string when the index is out of
    ''' range or the grid is Nothing.
    ''' </summary>
    Function gridview_get_columname(ByVal xdatagridview As DataGridView, ByVal xcolumn As Integer) As String
        Dim v_results As String = ""
        Try
            v_results = xdatagridview.Columns(xcolumn).Name
        Catch ex As Exception
        End Try

        Return v_results
    End Function
End Class
