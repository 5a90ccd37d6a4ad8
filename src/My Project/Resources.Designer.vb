Namespace My.Resources

    '''<summary>
    '''  The program's images (blank placeholders in Resources\).
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("sql_backup.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property delete2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delete2"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property disk_blue() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("disk_blue"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property document_view() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("document_view"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property folder1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("folder1"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
