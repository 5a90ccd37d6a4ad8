''' <summary>
''' Reachable as Class_h.printer; the program calls no printer helper.
''' </summary>
Public Class Class_h_print
End Class
