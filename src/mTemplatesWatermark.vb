Option Explicit On
Option Compare Binary

Imports GemBox.Pdf.Content

''' <summary>
''' Maps a numeric font-colour index to a GemBox PdfColor, sending any runtime error to the shared
''' error handler instead of raising it to the caller.
''' </summary>
Public Module mTemplatesWatermark
    ''' <summary>
    ''' Index 0 to 12 picks a named colour; any other value, including negative, gives black. Only
    ''' R, G and B are copied, so alpha is dropped. DarkGray (169) is lighter than Gray (128).
    ''' </summary>
    Public Function GetFontColorObjectFromIndexGembox(intFontColor As Integer) As PdfColor
        ' After a failure, control ends at PROC_EXIT without an assignment, so the caller gets the
        ' function's default return value rather than an exception.
        On Error GoTo PROC_ERR
        
        ' Starting at black means Case 0 and Case Else only restate this default.
        Dim objColor As Drawing.Color = Drawing.Color.Black
    
        Select Case intFontColor
            Case 0
                objColor = Drawing.Color.Black
            Case 1
                objColor = Drawing.Color.Blue
            Case 2
                objColor = Drawing.Color.Cyan
            Case 3
                objColor = Drawing.Color.DarkGray
            Case 4
                objColor = Drawing.Color.Gray
            Case 5
                objColor = Drawing.Color.Green
            Case 6
                objColor = Drawing.Color.LightGreen
            Case 7
                objColor = Drawing.Color.Magenta
            Case 8
                objColor = Drawing.Color.Orange
            Case 9
                objColor = Drawing.Color.Pink
            Case 10
                objColor = Drawing.Color.Red
            Case 11
                objColor = Drawing.Color.White
            Case 12
                objColor = Drawing.Color.Yellow
            Case Else
                objColor = Drawing.Color.Black
        End Select
        ' For example, index 8 picks Orange, which is copied as R 255, G 165, B 0.
        GetFontColorObjectFromIndexGembox = PdfColor.FromRgb(objColor.R, objColor.G, objColor.B)
PROC_EXIT:
        Exit Function
            
PROC_ERR:
        ' Resume PROC_EXIT clears the error state and leaves through the normal exit.
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "adxTicketForm.GetWatermarkFontColorObjectFromIndex")
        Resume PROC_EXIT
    End Function
End Module
