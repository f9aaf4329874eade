''' <summary>
''' Holds user-facing text for progress, overwrite prompts and licensing. Only the progress title is
''' a constant; the other strings are public variables that can be reassigned at run time.
''' </summary>
Public Module mLanguages

    Public Const LANG_PROGRESS_STATUS As String = "Progress Status"

    'Application Constants Starts
    Public LANG_OVERWRITE_CONFIRMATION As String = "'[X]' already exists! Do you want to overwrite it?"
    ''' <summary>
    ''' Like the overwrite prompt and the next line, this text carries an [X] token marking where a
    ''' day count belongs.
    ''' </summary>
    Public LANG_LICENSE_DESC As String = "This product can be evaluated for [X] days before you decide if the application meets your requirements. To use the application further, you need a valid license."
    Public LANG_DAYS_LEFT As String = "You have [X] days left to evaluate the product."
    Public LANG_REGISTER As String = "Register"
    Public LANG_LICENSE_INFORMATION As String = "License Information"
    Public LANG_LICENSE_ENTER_AGAIN As String = "Registered Email and license key are required fields!"
    Public LANG_LICENSE_INVALID As String = "Invalid License Information!"
    Public LANG_LICENSE_FAILED_POSSIBLE_REASON As String = "Possible Reason: Please check your internet connection!"
    Public LANG_TRAIL_EXTENDED As String = "The trial of this product is successfully extended for use for 15 more days"
    Public LANG_LICENSE_APPLIED_SUCCESSFULLY As String = "License succesfully applied for all users of this product"
    'Application Constants Ends

    Public CONST_TEMPORARY_LICENSE_ALREADY_USED As String = "Sorry, the temporary license has already been used!"
End Module
