Namespace My.Resources

    ''' <summary>
    ''' Strongly typed access to Resource1.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resource1
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Footprint.Pst2Pdf.Resource1", GetType(Resource1).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The blank 16x16 image used where no file icon can be had.
        ''' </summary>
        Friend ReadOnly Property blank() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("blank"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
