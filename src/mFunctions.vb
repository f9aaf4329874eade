' These helpers keep per-user settings in the registry, read and write one value under a
' per-version FixedFormat key, and provide version strings, a random number, null-safe conversion,
' popup menu placement and tree view copying. Both setting routines build the same path under
' HKEY_CURRENT_USER and then hand the actual access to WriteToRegistry and ReadFromRegistry. The
' FixedFormat pair depends on intOutlookVersion being set before either is called, because that
' value picks the key. CopyTreeNodes and CopyChildren work as a pair: the first copies the top
' level and the second walks each subtree recursively.
Imports Microsoft.Win32
Imports System.Reflection
Imports Microsoft.Win32.SafeHandles
Imports System.Runtime.InteropServices

Public Module mFunctions

    ''' <summary>
    ''' Stores a string under HKCU\Software\PeldeNor\PTPC, either in the subkey named by strSection
    ''' or at the root. On Error Resume Next means a failed write is never reported.
    ''' </summary>
    Public Sub WriteSettingToRegistry(strSection As String, strFieldName As String, strValue As String)
        '///////////////////////////////////////////////////////////////////////////////
        '// Writes Program settings to Registry                                       //
        '// Created:   20/10/2009                                                     ///
        '///////////////////////////////////////////////////////////////////////////////

        On Error Resume Next

        Dim strreg As String

        ' An empty section name stores the value directly under the program's root key rather than
        ' in a subkey.
        If strSection = "" Then
            strreg = "Software\PeldeNor\PTPC"
        Else
            strreg = "Software\PeldeNor\PTPC\" & strSection
        End If

        WriteToRegistry(RegistryHive.CurrentUser, strreg, strFieldName, strValue)

        Err.Clear()

        Exit Sub

Error_Handler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "WriteSettingToRegistry")
    End Sub

    ''' <summary>
    ''' Uses the same path rule as WriteSettingToRegistry, so a value written with a given section
    ''' and field name is read back from the same key.
    ''' </summary>
    Public Function ReadSettingFromRegistry(strSection As String, strFieldName As String, Optional byDefaultVal As String = "") As String
        '///////////////////////////////////////////////////////////////////////////////
        '// Reads Program settings to Registry                                        //
        '// Created:   20/10/2009                                                     ///
        '///////////////////////////////////////////////////////////////////////////////

        Dim strReturnValue As String
        Dim strreg As String

        If strSection = "" Then
            strreg = "Software\PeldeNor\PTPC"
        Else
            strreg = "Software\PeldeNor\PTPC\" & strSection
        End If


        On Error Resume Next

        strReturnValue = ReadFromRegistry(RegistryHive.CurrentUser, strreg, strFieldName)


        ' An empty result falls back to byDefaultVal, so a value stored as an empty string reads
        ' the same as one that is missing.
        If strReturnValue = "" Then
            strReturnValue = byDefaultVal
        End If

        Err.Clear()

        Return strReturnValue

        Exit Function

Error_Handler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "ReadSettingFromRegistry")
    End Function

    Public Function GetLastISO19005Setting() As Integer
        '///////////////////////////////////////////////////////////////////////////////
        '// Gets Last isod setting used in Outlook                                    //
        '// Created:   20/10/2009                                                     ///
        '///////////////////////////////////////////////////////////////////////////////


        Dim strreg As String
        Dim mTmpVal As Integer
        Dim mTmpOutB As String

        On Error GoTo Error_Handler

        ' The version number becomes the key segment, so a version of 16 gives "16.0".
        mTmpOutB = CStr(intOutlookVersion) + ".0"
        strreg = "Software\Microsoft\Office\" & mTmpOutB & "\Common\FixedFormat"

        ' fNZ with its default type turns a DBNull into an empty string before CInt converts the
        ' text to a number.
        mTmpVal = CInt(fNZ(ReadFromRegistry(RegistryHive.CurrentUser, strreg, "LastISO19005-1")))
        GetLastISO19005Setting = mTmpVal

        Exit Function

Error_Handler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "GetLastISO19005Setting")

    End Function

    Public Sub SetLastISO19005Setting(intValue As Integer)
        '///////////////////////////////////////////////////////////////////////////////
        '// Sets Last iso setting used in Outlook                                    //
        '// Created:   20/10/2009                                                     ///
        '///////////////////////////////////////////////////////////////////////////////
        On Error GoTo Error_Handler

        Dim strreg As String
        Dim mTmpOutB As String

        mTmpOutB = CStr(intOutlookVersion) + ".0"
        strreg = "Software\Microsoft\Office\" & mTmpOutB & "\Common\FixedFormat"

        ' The value goes to the same LastISO19005-1 entry that GetLastISO19005Setting reads.
        WriteToRegistry(RegistryHive.CurrentUser, strreg, "LastISO19005-1", intValue)

        Exit Sub
Error_Handler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SetLastISO19005Setting")
    End Sub

    Public Function GetRandom(Lowerbound As Integer, Upperbound As Integer)
        Randomize()
        ' Rnd returns a value from 0 up to but not including 1, so the result runs from Lowerbound
        ' to Upperbound minus one; for example, bounds 1 and 6 give 1 through 5. Randomize reseeds
        ' the generator on every call.
        GetRandom = Int((Upperbound - Lowerbound) * Rnd() + Lowerbound)
    End Function

    Public Function fileVersionLong() As Long
        fileVersionLong = CLng(Replace(fncAppVersion(), ".", ""))
    End Function

    Public Function fncAppVersion() As String
        fncAppVersion = String.Format("{0}", My.Application.Info.Version.ToString())
    End Function

    Public Function fileVersion() As String
        fileVersion = String.Format("Version {0}", My.Application.Info.Version.ToString())
    End Function

    ''' <summary>
    ''' With no type given, the Char default applies and the result is a string. Any type not listed
    ''' in the Select returns Nothing.
    ''' </summary>
    Public Function fNZ(ByVal varValue As Object, Optional intDataType As VariantType = VariantType.Char) As Object
        '///////////////////////////////////////////////////////////////////////////////
        '// NZ() replacement function. The same, except need to specify data type.    //
        '// Created:   10/03/2008                                                     //
        '///////////////////////////////////////////////////////////////////////////////

        On Error GoTo Error_Handler

        Select Case intDataType
            Case VariantType.Char, VariantType.String
                If IsDBNull(varValue) Then
                    fNZ = ""
                Else

                    fNZ = CStr(varValue)

                End If
            ' Every numeric type comes back as a Decimal, so callers convert it to the type they
            ' need.
            Case VariantType.Byte, VariantType.Currency, VariantType.Double, VariantType.Integer, VariantType.Long, VariantType.Short, VariantType.Single, VariantType.Decimal
                If IsDBNull(varValue) Then
                    fNZ = 0
                Else
                    'Replace all types with 0
                    If IsNumeric(varValue) = False Then
                        ' Text that is not numeric, such as "abc", becomes 0 instead of raising a
                        ' conversion error.
                        varValue = 0
                    End If
                    fNZ = CDec(varValue)
                End If
            Case VariantType.Date
                Dim dtTmp As Date

                If IsDBNull(varValue) Then
                    ' dtTmp is never assigned, so a DBNull input returns the default Date value.
                    fNZ = dtTmp
                Else
                    If IsDate(varValue) = True Then
                        fNZ = CDate(varValue)
                    Else
                        ' Strings that IsDate rejects are passed to GetCuluturedDate for
                        ' culture-specific parsing.
                        fNZ = GetCuluturedDate(CStr(varValue))
                    End If
                End If
            Case VariantType.Boolean
                If IsDBNull(varValue) Then
                    fNZ = False
                Else
                    'cater for awkward strings:
                    On Error Resume Next
                    ' Error handling switches to Resume Next here so that a string CBool cannot
                    ' convert gives False instead of reaching the handler.
                    fNZ = CBool(varValue)
                    If Err.Number <> 0 Then

                        Err.Clear()
                        'Must be false
                        fNZ = False

                    End If
                End If
        End Select

        Exit Function

Error_Handler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "DB.NullSafeValue")
    End Function

    Public Sub ShowPopUpMenuButton(mnu As ContextMenuStrip, btn As Button)
        On Error GoTo Error_Handler

        ' Point (0, Height) in button coordinates is the button's bottom-left corner, so the menu
        ' opens just below the button and lines up with its left edge.
        mnu.Show(btn.PointToScreen(New Point(0, btn.Height)))
        Exit Sub

Error_Handler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(),
            "mGenericFunctions.ShowPopUpMenuButton")
    End Sub

    Public Sub ShowPopUpMenuButton2(mnu As ContextMenuStrip, ts As ToolStrip, btn As ToolStripButton)
        On Error GoTo Error_Handler

        ' A ToolStripButton has no PointToScreen of its own, and its Bounds are relative to the
        ' tool strip, so the strip converts them; the menu opens at the button's top-left corner.
        mnu.Show(ts.PointToScreen(btn.Bounds.Location))
        Exit Sub

Error_Handler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(),
        "mGenericFunctions.ShowPopUpMenuButton")
    End Sub

    ''' <summary>
    ''' The target is cleared first, so calling this again replaces the earlier copy instead of
    ''' adding duplicate nodes.
    ''' </summary>
    Public Sub CopyTreeNodes(sourceTreeView As System.Windows.Forms.TreeView, targetTreeView As System.Windows.Forms.TreeView)
        ' First, clear target treeview before copy
        targetTreeView.Nodes.Clear()
        ' Loop through nodes we want to copy
        For Each parentNode As System.Windows.Forms.TreeNode In sourceTreeView.Nodes
            ' Only Text, Name, Tag, Checked and ImageKey are carried across, and the same set is
            ' copied in CopyChildren; any other node property keeps its default.
            Dim newNode As New System.Windows.Forms.TreeNode(parentNode.Text)
            newNode.Name = parentNode.Name
            newNode.Tag = parentNode.Tag
            newNode.Checked = parentNode.Checked
            newNode.ImageKey = parentNode.ImageKey
            ' Embed the children of the node
            CopyChildren(newNode, parentNode)
            targetTreeView.Nodes.Add(newNode)
        Next
    End Sub

    ''' <summary>
    ''' Loops through the children of each node, recursively from the top node down, copying as you go.
    ''' </summary>
    ''' <param name="parentNode">The parent node for the childNode you are about to add</param>
    ''' <param name="originalNode">The Node you want to copy children from.   Nodes below this node will be copied.</param>
    ''' <remarks></remarks>
    Public Sub CopyChildren(parentNode As System.Windows.Forms.TreeNode, originalNode As System.Windows.Forms.TreeNode)
        ' Loop over children and copy them.
        For Each subNode As System.Windows.Forms.TreeNode In originalNode.Nodes
            Dim newNode As New System.Windows.Forms.TreeNode(subNode.Text)
            newNode.Name = subNode.Name
            newNode.Tag = subNode.Tag
            newNode.Checked = subNode.Checked
            newNode.ImageKey = subNode.ImageKey
            parentNode.Nodes.Add(newNode)
            ' Recursion goes as deep as the source tree, and each new node is attached to its
            ' parent before its own children are copied.
            CopyChildren(newNode, subNode)
        Next
    End Sub

End Module
