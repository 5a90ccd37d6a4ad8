''' <summary>
''' Reachable as Class_h.internet; the program calls no internet helper.
''' </summary>
Public Class Class_h_internet
End Class
