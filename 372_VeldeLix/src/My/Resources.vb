Namespace My.Resources
    ''' <summary>
    ''' The library's resources (Resources.resx): the picture of a download or upload under way, which
    ''' PanelWorker and WorkerItem show.
    ''' </summary>
    Friend Module Resources
        Private ReadOnly resourceMan As New Global.System.Resources.ResourceManager("VeldeLix.Resources", GetType(Resources).Assembly)

        Friend ReadOnly Property loading() As Global.System.Drawing.Bitmap
            Get
                Return CType(resourceMan.GetObject("loading"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
