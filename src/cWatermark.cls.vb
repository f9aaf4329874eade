''' <summary>
''' One watermark template: text lines or an image, with the font and placement used to stamp it.
''' A new object has WatermarkType None and no text, so it applies no watermark.
''' </summary>
Public Class cWatermark
    Public TemplateName As String
    Public WatermarkType As enWatermarkType
    Public WatermarkImagePath As String
    Public watermarkText As String()
    Public FontName As String
    Public blnBold As Boolean
    Public blnItalics As Boolean
    Public watermarkFontSize As Double
    Public intFontColor As Integer
    Public watermarkRotation As Double
    Public watermarkFontOpacity As Double
End Class
