' Reads, writes, tests for and deletes registry keys and values under a hive chosen by a
' RegistryHive value. Each function maps the enum to the matching Registry root key itself, and
' only the six hives listed are mapped. WriteToRegistry and ReadFromRegistry report failures
' through subGlobalErrorHandler, while KeyExists and DeleteKey have no error handler, so their
' exceptions reach the caller.
Option Explicit On

Imports Microsoft.Win32
Public Module mRegistry
    
    ''' <summary>
    ''' Opens the subkey for writing, creating it when absent, then sets the value. An unmapped hive
    ''' returns False. Because SetValue runs under Resume Next, True means the key was opened or
    ''' created rather than that the value was written; an error before that point goes to PROC_ERR
    ''' and yields False.
    ''' </summary>
    Public Function WriteToRegistry(ParentKeyHive As RegistryHive, SubKeyName As String, ValueName As String, Value As Object) As Boolean
    
        Dim blnWrite As Boolean
        Dim objKey As RegistryKey
        Dim objParentKey As RegistryKey = Nothing
        Dim strError As String = ""
        
        On Error GoTo PROC_ERR
        
        Select Case ParentKeyHive
            Case RegistryHive.ClassesRoot
                objParentKey = Registry.ClassesRoot
            Case RegistryHive.CurrentConfig
                objParentKey = Registry.CurrentConfig
            Case RegistryHive.CurrentUser
                objParentKey = Registry.CurrentUser
            Case RegistryHive.LocalMachine
                objParentKey = Registry.LocalMachine
            Case RegistryHive.PerformanceData
                objParentKey = Registry.PerformanceData
            Case RegistryHive.Users
                objParentKey = Registry.Users
        End Select

        If Not objParentKey Is Nothing Then
            objKey = objParentKey.OpenSubKey(SubKeyName, True) ' TRUE as we are setting a writable key
            ' Nb: If using the "OpenSubKey" function, deatils that follow the desired SubKey are ignored in the Registry.
    
            If objKey Is Nothing Then
                ' Subkey doesn't exist so create it
                objKey = objParentKey.CreateSubKey(SubKeyName)
            End If
            
            On Error Resume Next
            
            ' A DBNull value is stored as an empty string.
            If IsDBNull(Value) Then Value = ""
            objKey.SetValue(ValueName, Value)
            objKey.Close()
            Err.Clear()
            blnWrite = True
        End If
        WriteToRegistry = blnWrite
    
        Exit Function
        
PROC_ERR:
        blnWrite = False
        
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "WriteToRegistry")
        Return Nothing
    End Function
   
    ''' <summary>
    ''' Returns the value converted to String. An unmapped hive leaves objKey1 Nothing, so
    ''' OpenSubKey raises an error and the function returns Nothing; ErrInfo is filled only if the
    ''' caller passed it empty.
    ''' </summary>
    Public Function ReadFromRegistry(Hive As RegistryHive, Key As String, ValueName As String, Optional ByRef ErrInfo As String = "") As String
       
        On Error GoTo PROC_ERR
        
        Dim objKey1 As RegistryKey = Nothing
        Dim objKey2 As RegistryKey = Nothing
        Dim strResult As String = ""
    
        Select Case Hive
            Case RegistryHive.ClassesRoot
                objKey1 = Registry.ClassesRoot
            Case RegistryHive.CurrentConfig
                objKey1 = Registry.CurrentConfig
            Case RegistryHive.CurrentUser
                objKey1 = Registry.CurrentUser
            Case RegistryHive.LocalMachine
                objKey1 = Registry.LocalMachine
            Case RegistryHive.PerformanceData
                objKey1 = Registry.PerformanceData
            Case RegistryHive.Users
                objKey1 = Registry.Users
        End Select
    
        objKey2 = objKey1.OpenSubKey(Key) ' Does NOT uses path format (though the entire subkey value CAN use path format separated by forward slashes)
        If Not objKey2 Is Nothing Then
            ' GetValue returns Nothing for a missing value name, so the result is then Nothing
            ' rather than text.
            strResult = objKey2.GetValue(ValueName)
            objKey2.Close()
        End If
    
        Return strResult
    
        Exit Function
PROC_ERR:
        If ErrInfo = "" And strResult = "" Then
            ErrInfo = "No value found for requested registry key"
        End If
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ReadFromRegistry")
    
        Return Nothing
    End Function
   
    ''' <summary>
    ''' True only when the subkey can be opened read-only, and the opened key is closed again. With
    ''' no error handler, an unmapped hive or a denied open throws to the caller.
    ''' </summary>
    Public Function KeyExists(Hive As RegistryHive, Key As String) As Boolean
        
        Dim objKey1 As RegistryKey = Nothing
        Dim objKey2 As RegistryKey = Nothing
        Dim strResult As String = ""
    
        Select Case Hive
            Case RegistryHive.ClassesRoot
                objKey1 = Registry.ClassesRoot
            Case RegistryHive.CurrentConfig
                objKey1 = Registry.CurrentConfig
            Case RegistryHive.CurrentUser
                objKey1 = Registry.CurrentUser
            Case RegistryHive.LocalMachine
                objKey1 = Registry.LocalMachine
            Case RegistryHive.PerformanceData
                objKey1 = Registry.PerformanceData
            Case RegistryHive.Users
                objKey1 = Registry.Users
        End Select
        
        objKey2 = objKey1.OpenSubKey(Key) ' Does NOT uses path format (though the entire subkey value CAN use path format separated by forward slashes)
        If Not objKey2 Is Nothing Then
            objKey2.Close()
            Return True
        Else
            Return False
        End If
    
    End Function
   
    ''' <summary>
    ''' Deletes the subkey if it exists, then reopens it to confirm, returning True only when the
    ''' reopen finds nothing. A missing key returns False.
    ''' </summary>
    Public Function DeleteKey(Hive As RegistryHive, Key As String) As Boolean
        Dim blnSuccess As Boolean = False
        
        Dim objKey1 As RegistryKey = Nothing
        Dim objKey2 As RegistryKey = Nothing
        Dim strResult As String = ""
    
        Select Case Hive
            Case RegistryHive.ClassesRoot
                objKey1 = Registry.ClassesRoot
            Case RegistryHive.CurrentConfig
                objKey1 = Registry.CurrentConfig
            Case RegistryHive.CurrentUser
                objKey1 = Registry.CurrentUser
            Case RegistryHive.LocalMachine
                objKey1 = Registry.LocalMachine
            Case RegistryHive.PerformanceData
                objKey1 = Registry.PerformanceData
            Case RegistryHive.Users
                objKey1 = Registry.Users
        End Select
        
        objKey2 = objKey1.OpenSubKey(Key) ' Does NOT uses path format (though the entire subkey value CAN use path format separated by forward slashes)
        If Not objKey2 Is Nothing Then
            ' DeleteSubKey throws when the key still has subkeys, and with no handler that reaches
            ' the caller.
            objKey1.DeleteSubKey(Key)
            objKey2 = objKey1.OpenSubKey(Key)
            If Not objKey2 Is Nothing Then
                blnSuccess = False
            Else
                blnSuccess = True
            End If
        End If
        DeleteKey = blnSuccess
    End Function
   
End Module
