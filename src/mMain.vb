' Drives the conversion of Outlook items read from PST stores into PDF files, and holds the shared
' state that conversion uses. Main allows only one instance, sets the GemBox licenses and hands
' its command line to the 32-bit executable when this process is 64-bit but Outlook is not;
' otherwise it shows the advanced or the batch form. Those forms fill the module collections and
' call one of the processing routines on a BackgroundWorker. Each routine fetches items through a
' session from objRdoSessionCollection, saves each item as MSG or HTML and converts it to PDF. It
' then applies the attachment mode and the password/watermark step, registering PDFs and files to
' embed in the mPDF dictionaries. With merging, those dictionaries collect entries across items
' until PerformPDFMerger runs; without it they are reset for each item.
Imports System.Threading
Imports Microsoft.VisualBasic.Logging
Imports System.IO
Imports System.IO.Compression
Imports GemBox.Document
Imports GemBox.Email
Imports GemBox.Spreadsheet
Imports GemBox.Presentation
Imports GemBox.Pdf
Imports System.ComponentModel


Public Module mMain
    ''' <summary>
    ''' Maps a message entry ID to its store ID. ProcesEmailsToPdfs reads each pair to call
    ''' GetMessageFromID. That routine works on this same instance, not a copy, so this dictionary
    ''' is empty once a run finishes.
    ''' </summary>
    Public colItems As New Dictionary(Of String, String)
    ''' <summary>
    ''' Uses the same mailbox key as colPSTs and objRdoSessionCollection. Each value maps a folder's
    ''' MAPI path to its pipe-separated folder tag. It is not created here, so it must be assigned
    ''' before ProcessMailboxToPdf runs, because that routine reads Count first.
    ''' </summary>
    Public colFoldersCollection As Dictionary(Of String, Dictionary(Of String, String))

    Public frmOutlookAlert As fProgress = Nothing
    ''' <summary>
    ''' Main sets these form references and subEnd clears them. Both main forms are shown with
    ''' ShowDialog, so Main blocks until the chosen form closes.
    ''' </summary>
    Public frmMain As fMain = Nothing
    Public frmbatch As frmBatchConvert = Nothing

    ''' <summary>
    ''' Maps each mailbox key to the tag of that PST's root folder. ProcessMailboxToPdf reads it
    ''' with Item, which raises an error when a key from colFoldersCollection is missing here.
    ''' </summary>
    Public colPSTs As New Dictionary(Of String, String)
    ''' <summary>
    ''' Basket entries are read only through Values, in insertion order, by ProcesBasketToPdf. The
    ''' keys are never used in this module.
    ''' </summary>
    Public colBasketItems As New Dictionary(Of String, sBasketItem)


    ''' <summary>
    ''' Late-bound item that ProcessEmailToPdf converts; that routine returns at once while this is
    ''' Nothing. subEnd releases the COM reference before setting it to Nothing.
    ''' </summary>
    Public objSelectedEmail As Object = Nothing
    ''' <summary>
    ''' Names looked up in the settings lists by InitializeWatermarkSecurity. An empty name, or one
    ''' not found in the list, leaves the new default object in place.
    ''' </summary>
    Public selectedWatermark As String = ""
    Public selectedSecurity As String = ""
    Public selectedBates As String = ""
    Public selectedOverwritePageSetup As Integer = 0
    Public selectedPaperSize As Integer = 0
    Public selectedPaperOrientation As Integer = 0

    ''' <summary>
    ''' Assigning Nothing to a structure gives it default values: strings Nothing, fIn zero and both
    ''' dates at the minimum date. Assigning it elsewhere copies the whole value.
    ''' </summary>
    Public enFilterData As structFilterData = Nothing
    Public Sql As String = ""

    ''' <summary>
    ''' Tears down process-wide state in a fixed order. Temp folders go first, while dicTempfolders
    ''' still lists them, then the selected item's COM reference, the form and settings references,
    ''' the module collections, each session, the shared session, and last the Excel, PowerPoint and
    ''' Word automation. Afterwards the collections are Nothing, so any later processing call needs
    ''' them created again. The first error jumps to the handler and skips every remaining step.
    ''' </summary>
    Public Sub subEnd()
        On Error GoTo L0
        ''Delete cache folders and files
        ClearDeleteCacheFolders()
        mRedemption.ReleaseCOM(objSelectedEmail, True)
        objSelectedEmail = Nothing
        frmMain = Nothing
        frmbatch = Nothing
        frmOutlookAlert = Nothing

        ''Release memory of belonging to settings modules
        objGlobalSettings = Nothing
        ' Each collection is cleared before its reference is dropped. The Nothing checks make a
        ' second call to subEnd pass these steps without raising.
        If colBasketItems IsNot Nothing Then
            colBasketItems.Clear()
            colBasketItems = Nothing
        End If

        If colItems IsNot Nothing Then
            colItems.Clear()
            colItems = Nothing
        End If
        If colPSTs IsNot Nothing Then
            colPSTs.Clear()
            colPSTs = Nothing
        End If
        ' objUISettings is cleared only inside this branch. When colFoldersCollection was never
        ' assigned, the UI settings object stays referenced.
        If colFoldersCollection IsNot Nothing Then
            colFoldersCollection.Clear()
            colFoldersCollection = Nothing
            objUISettings = Nothing
        End If

        RedemptionLoaded = Nothing
        ' Each session in the collection is released one by one before subShutdownRdoSession deals
        ' with the shared session. Setting objSession to Nothing only resets the loop variable;
        ' the collection keeps its entries.
        If objRdoSessionCollection IsNot Nothing Then
            For Each objSession As Object In objRdoSessionCollection
                mRedemption.ReleaseCOM(objSession, True)
                objSession = Nothing
            Next
        End If

        mRedemption.subShutdownRdoSession()

        objRdoSession = Nothing
        ' Office automation is shut down last, after every COM object taken from the sessions has
        ' been released.
        mExcelAutomation.ShutdownExcel()

        ShutdownPowerPoint()
        ShutdownWord()

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DocumentProcess.subEnd")
    End Sub

    ''' <summary>
    ''' Held from the start of Main to its end. The single-instance check only works while this
    ''' process owns the mutex, so the reference must live as long as Main runs.
    ''' </summary>
    Private m_Mutex As Threading.Mutex
    ''' <summary>
    ''' A named mutex is visible to other processes. A second launch that asks for this same name
    ''' gets mutexCreated = False.
    ''' </summary>
    Private Const UniqueMutexName As String = "FootprintPst2Pdf-f18ff4b4-2c9d-4574-9911-40c71266461d"
    <STAThread>
    Sub Main()
        On Error GoTo L1

        ' Visual styles and the text rendering default must be set before any form is created.
        ' Otherwise the first form fixes the settings and later calls raise.
        Call Application.EnableVisualStyles()
        Call Application.SetCompatibleTextRenderingDefault(False)

        Dim mutexCreated As Boolean
        ' initiallyOwned is True, so when this call creates the mutex this thread also owns it,
        ' which ReleaseMutex at the end requires. When another process created it first,
        ' mutexCreated comes back False and this launch shows a message and exits before touching
        ' any settings.
        m_Mutex = New Threading.Mutex(True, UniqueMutexName, mutexCreated)
        If Not mutexCreated Then
            Call MsgBox("Another instance of this application is already running.", MsgBoxStyle.Information, "PST 2 PDF Converter")
            Exit Sub
        End If


        ' Every GemBox component that the conversion helpers use gets its license here, before any
        ' form is shown or any document is opened.
        GemBox.Pdf.ComponentInfo.SetLicense("YOUR-GEMBOX-LICENSE-KEY")
        GemBox.Email.ComponentInfo.SetLicense("YOUR-GEMBOX-LICENSE-KEY")
        GemBox.Document.ComponentInfo.SetLicense("YOUR-GEMBOX-LICENSE-KEY")
        GemBox.Spreadsheet.SpreadsheetInfo.SetLicense("YOUR-GEMBOX-LICENSE-KEY")
        GemBox.Presentation.ComponentInfo.SetLicense("YOUR-GEMBOX-LICENSE-KEY")


        ' Bit64Office and Bit64App are shared flags. They are compared straight away and decide
        ' whether this process continues or hands off.
        Bit64Office = IsOutlook64Bit()
        Bit64App = IsCurrentAppRunningIn64Bit()

        Dim strMainCommand As String = ""
        ' Command() returns the raw argument string without the executable name. It is both passed
        ' on unchanged to the 32-bit executable and compared to choose the form.
        strMainCommand = Command()

        ' When this process is 64-bit and Outlook is not, the same command line goes to the 32-bit
        ' executable. This process then skips all settings and UI work and falls straight through
        ' to releasing the mutex.
        If Bit64App And Not Bit64Office Then
            Run32bitApp(strMainCommand)
        Else
            ' Settings must be read before the check that follows, which reads strLicenseXML from
            ' the loaded object. The UI settings and subGetLicense come after it.
            objGlobalSettings = New cSettings
            objGlobalSettings.ReadSettings()

            If objGlobalSettings.strLicenseXML = "" Then
                subMarkItem(False)
            End If

            objUISettings = New cUISettings
            objUISettings.ReadUICommon()
            subGetLicense()

            ' Compared with the whole command line, so "Advanced" followed by extra arguments
            ' opens the batch form instead.
            If strMainCommand = "Advanced" Then
                frmMain = New fMain
                ' subEnd runs only when the dialog returns Cancel. Any other result skips it here,
                ' and Main only releases the mutex.
                If frmMain.ShowDialog = DialogResult.Cancel Then
                    frmMain = Nothing
                    subEnd()
                End If
            Else
                frmbatch = New frmBatchConvert
                If frmbatch.ShowDialog = DialogResult.Cancel Then
                    frmbatch = Nothing
                    subEnd()
                End If
            End If
        End If

        ' From here on errors are ignored, so releasing and disposing the mutex cannot reach the
        ' global handler. Err.Clear means no pending error remains when Main returns.
        On Error Resume Next
        If m_Mutex IsNot Nothing Then
            m_Mutex.ReleaseMutex()
            m_Mutex.Dispose()
        End If
        Err.Clear()
        Exit Sub
L1:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DocumentProcess.Main")
    End Sub


    ''' <summary>
    ''' Starts the executable next to this one through the shell with the given arguments, and
    ''' returns without waiting for it. The first attempt uses the default verb. If it fails with
    ''' error number 5, blnRunAsAdmin is set and control jumps back to L0 for one more attempt with
    ''' the runas verb, which asks Windows for elevation. A second failure, or any other error, goes
    ''' to the global handler. The handler gets the path and whether that file exists, so a missing
    ''' file can be told apart from a refused launch.
    ''' </summary>
    Private Sub Run32bitApp(ByVal strCommand As String)
        On Error GoTo L1
        Dim strPath As String = ""

        Dim blnRunAsAdmin As Boolean = False


        Dim strAppFolderPath As String = GetAppFolderPath()

        ' Only the folder comes from GetAppFolderPath; the executable name is fixed.
        strPath = fncClearEndSlash(strAppFolderPath) & "\Footprint.Pst2Pdf.exe"

L0:
        Dim pProcess As New Process()
        pProcess.StartInfo.FileName = strPath
        pProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
        pProcess.StartInfo.Arguments = strCommand
        ' The working directory is the executable's own folder, so relative paths used by the
        ' child process resolve next to it.
        pProcess.StartInfo.WorkingDirectory = Path.GetDirectoryName(strPath)
        ' The Verb only takes effect with UseShellExecute True, and shell execution cannot
        ' redirect streams, so both redirect flags stay False.
        pProcess.StartInfo.UseShellExecute = True
        If blnRunAsAdmin Then
            pProcess.StartInfo.Verb = "runas"
        End If
        pProcess.StartInfo.RedirectStandardError = False
        pProcess.StartInfo.RedirectStandardOutput = False
        pProcess.Start()
        Exit Sub
L1:
        ' blnRunAsAdmin stops the retry from looping: after one elevated attempt, a second error 5
        ' goes to the handler like any other error.
        If Err.Number = 5 And Not blnRunAsAdmin Then
            Err.Clear()
            blnRunAsAdmin = True
            GoTo L0
        Else
            subGlobalErrorHandler(Err.Description & vbNewLine & "Path:" & strPath & vbNewLine & My.Computer.FileSystem.FileExists(strPath), Err.Number, Erl, "FileModule.subExecuteProcess")
        End If

    End Sub

    ''' <summary>
    ''' Converts every selected folder of every mailbox in colFoldersCollection. For each mailbox
    ''' key it first converts the PST root folder described by the colPSTs tag, then each folder in
    ''' the inner dictionary. Without blnMergeMailboxToOnePdf it builds an output folder tree from
    ''' the MAPI paths. With it, every PDF goes to one temp folder and the collected list is merged
    ''' at the end into one file named after the PST. Cancellation is checked between mailboxes,
    ''' between folders and after each folder.
    ''' </summary>
    Public Sub ProcessMailboxToPdf(ByRef BackgroundWorker1 As System.ComponentModel.BackgroundWorker, ByRef e As DoWorkEventArgs, Optional SQL As String = "")
        On Error GoTo L0

        Dim strPstFolderTag As String
        Dim strPstFilePath As String = ""
        Dim strPstFolderPath As String = ""
        Dim strPstFolderEntryID As String = ""
        Dim strPstFolderStoreID As String = ""
        Dim strDestinationFolder As String = ""
        Dim strMailboxFolderName As String = ""
        Dim strSubPathAfterMailboxFolderName As String = ""
        Dim WorkingStatusText As String = ""
        Dim C As Integer = 0
        Dim strMailboxRootPath As String = ""
        Dim strPdfFile As String = ""
        Dim strAttachmentsTempFolder As String = ""
        Dim strOutputEmailPdfFile As String = ""
        Dim strPstStatusText As String = ""
        Dim intFolderCount As Integer = 0
        Dim s As Integer = 0
        Dim strRootPSTMapiPath As String = ""
        Dim oVar As Dictionary(Of String, String) = Nothing
        Dim m As Integer = 0
        Dim strTriPane As String = ""
        Dim strPstFile As String = ""
        Dim X As Integer = 0

        ' s and m build the "m of s" mailbox counter in the status text. m is incremented before
        ' the text is built, so the first mailbox reads "1 of s".
        s = colFoldersCollection.Count
        For Each strMailboxRootPath In colFoldersCollection.Keys
            If (BackgroundWorker1.CancellationPending) Then
                e.Cancel = True
                Exit For
            Else

                m += 1

                strPstStatusText = "Processing PST (" & m & " of " & s & ") ... " & mFileHandling.fncGetFileName(strMailboxRootPath) & " ..."
                oVar = colFoldersCollection(strMailboxRootPath)
                strPstFile = colPSTs.Item(strMailboxRootPath)

                ' In mailbox-merge mode, all folders of this mailbox write their per-item PDFs to
                ' one temp folder. The final file takes field 1 of the root tag as its name, with
                ' ".pdf" appended, in strPdfDestinationFolder.
                If blnMergeMailboxToOnePdf Then
                    strAttachmentsTempFolder = mFileHandling.GetWindowsTempPTPCSubFolder()
                    strOutputEmailPdfFile = GetPstFolderNameFromTag(strPstFile)
                    If strOutputEmailPdfFile <> "" Then strPdfFile = fncClearEndSlash(strPdfDestinationFolder) & "\" & strOutputEmailPdfFile & ".pdf"
                End If

                ' Example: for a root tag whose field 1 is "Archive.pst" and field 2 is
                ' "\\Archive\Inbox", strMailboxFolderName is "Archive".
                ' strSubPathAfterMailboxFolderName becomes "\\Archive.pst\Inbox" for the output
                ' folder tree. The caption input is "Inbox", which gives strTriPane
                ' "Inbox.folder---".
                strRootPSTMapiPath = GetPstFolderPathFromTag(strPstFile)
                strPstFilePath = GetPstFolderNameFromTag(strPstFile)
                ' Replace removes ".pst" wherever it appears in the name, not only at the end.
                strMailboxFolderName = Replace(strPstFilePath, ".pst", "")
                strSubPathAfterMailboxFolderName = Replace(strRootPSTMapiPath, "\\" & strMailboxFolderName & "\", "\\" & strPstFilePath & "\")
                strTriPane = GetPstFolderCaption(Replace(strRootPSTMapiPath, "\\" & strMailboxFolderName & "\", ""))

                ' The store and entry IDs let ConvertRdoFolderToPdf fall back to GetFolderFromID
                ' when the lookup by path fails.
                strPstFolderStoreID = GetPstFolderStoreIDFromTag(strPstFile)
                strPstFolderEntryID = GetPstFolderEntryIDFromTag(strPstFile)

                If Not blnMergeMailboxToOnePdf Then
                    ' Without merging, each folder gets its own output subfolder below
                    ' strPdfDestinationFolder, created from the rewritten MAPI path.
                    strDestinationFolder = mOutlookCode.CreateFileFolderBasedOnMapiFolderPath(strSubPathAfterMailboxFolderName, fncClearEndSlash(strPdfDestinationFolder))
                Else
                    strDestinationFolder = strAttachmentsTempFolder
                End If

                ' The root folder is converted with blnCallFromAccount False. If it reaches the
                ' trial limit, ConvertRdoFolderToPdf shows its own notice, and its return value is
                ' not added to X.
                ConvertRdoFolderToPdf(SQL, BackgroundWorker1, e, strDestinationFolder, strPstFolderEntryID, strPstFolderStoreID, strRootPSTMapiPath, strMailboxRootPath, strPdfFile, strTriPane, "", False)

                C = 0
                intFolderCount = oVar.Count
                ' The inner loop reuses strRootPSTMapiPath as its loop variable. From here on it
                ' holds the current subfolder's MAPI path, which is also the key used to read that
                ' folder's tag.
                For Each strRootPSTMapiPath In oVar.Keys

                    If (BackgroundWorker1.CancellationPending) Then
                        e.Cancel = True
                        Exit For
                    End If

                    C += 1
                    strPstFolderTag = oVar(strRootPSTMapiPath)

                    strPstFolderPath = GetPstFolderNameFromTag(strPstFolderTag)
                    strPstFolderStoreID = GetPstFolderStoreIDFromTag(strPstFolderTag)
                    strPstFolderEntryID = GetPstFolderEntryIDFromTag(strPstFolderTag)

                    ' Same rewrite as for the root: only the "\\<name>\" segment changes. A path
                    ' without that segment passes through unchanged.
                    strSubPathAfterMailboxFolderName = Replace(strRootPSTMapiPath, "\\" & strMailboxFolderName & "\", "\\" & strPstFilePath & "\")
                    strTriPane = GetPstFolderCaption(Replace(strRootPSTMapiPath, "\\" & strMailboxFolderName & "\", ""))

                    If Not blnMergeMailboxToOnePdf Then
                        strDestinationFolder = mOutlookCode.CreateFileFolderBasedOnMapiFolderPath(strSubPathAfterMailboxFolderName, fncClearEndSlash(strPdfDestinationFolder))
                    Else
                        strDestinationFolder = strAttachmentsTempFolder
                    End If

                    WorkingStatusText = C & " of " & intFolderCount & " folders. Working on " & strRootPSTMapiPath
                    ' C goes in as the progress value and intFolderCount as the total inside
                    ' ControlWithText. The mailbox status line travels with every folder report.
                    BackgroundWorker1.ReportProgress(C, New mFileHandling.ControlWithText(WorkingStatusText, intFolderCount, ControlWithText.eStatusBar.eFolder, strPstStatusText, ""))

                    ' blnCallFromAccount True suppresses the per-folder trial message. A True
                    ' result adds to X instead, and one notice after all mailboxes replaces the
                    ' per-folder ones.
                    If ConvertRdoFolderToPdf(SQL, BackgroundWorker1, e, strDestinationFolder, strPstFolderEntryID, strPstFolderStoreID, strRootPSTMapiPath, strMailboxRootPath, strPdfFile, strTriPane, "", True) Then
                        X += 1
                    End If

                    If BackgroundWorker1.CancellationPending Then Exit For

                    ' Without merging, the bookmark, embed, PDF-list and item-count dictionaries
                    ' are reset after every folder, so no folder's entries reach the next. In
                    ' merge mode they keep growing until the mailbox-level merge below.
                    If Not blnMergeMailboxToOnePdf Then
                        mPDF.dicBookmarkNames.Clear()
                        mPDF.dicFilesToBeEmbeddedToPdf.Clear()
                        mPDF.dicPdfsList.Clear()
                        mPDF.dicFolderItemsCount.Clear()
                    End If

                Next

                ' The merge runs once per mailbox, and only when at least one PDF was registered
                ' and a target path exists. Embedding and the password/watermark step run only
                ' when PerformPDFMerger returns a path.
                If blnMergeMailboxToOnePdf Then
                    ''Code to do single file pdf merger
                    If mPDF.dicPdfsList.Count > 0 Then
                        If strPdfFile <> "" Then
                            Dim strFinalSafePdfFile As String = ""
                            strFinalSafePdfFile = PerformPDFMerger(strPdfFile)
                            If strFinalSafePdfFile <> "" Then
                                EmbedUnsupportedFilesToPdf(strFinalSafePdfFile)
                            End If
                            If strFinalSafePdfFile <> "" Then strFinalSafePdfFile = ProcessPasswordAction(strFinalSafePdfFile, False, "")
                        End If
                    End If
                End If

                ' Temp folders and all four dictionaries are cleared after each mailbox in every
                ' mode, so no mailbox carries bookmarks, PDFs or queued files into the next one.
                ClearDeleteCacheFolders()
                mPDF.dicFilesToBeEmbeddedToPdf.Clear()
                mPDF.dicBookmarkNames.Clear()
                mPDF.dicPdfsList.Clear()
                mPDF.dicFolderItemsCount.Clear()
            End If
        Next

        ' X counts subfolder conversions that stopped at the trial limit. One notice covers all of
        ' them, using the same limit of 100 that ConvertRdoFolderToPdf checks.
        If X > 0 Then
            MsgBox("Trial Mode: Only " & 100 & " emails per folder are supported for PDF export.", MsgBoxStyle.OkCancel, "PST 2 PDF Converter")
        End If
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DocumentProcess.ProcessMailboxToPdf")
    End Sub

    ''' <summary>
    ''' Converts the one folder chosen in the UI, described by the Chosen* shared values, directly
    ''' into strPdfDestinationFolder. The PST file path and the folder path must both be non-empty;
    ''' otherwise nothing happens and no progress is reported. The PST file path is also the key
    ''' into objRdoSessionCollection. strOnePdfName is passed as the one-PDF name, which
    ''' ConvertRdoFolderToPdf uses only under blnMergeFolderToOnePdf. blnCallFromAccount is False,
    ''' so ConvertRdoFolderToPdf shows the trial notice itself.
    ''' </summary>
    Public Sub ProcessFolderToPdfs(ByRef BackgroundWorker1 As System.ComponentModel.BackgroundWorker, ByRef e As DoWorkEventArgs, Optional SQL As String = "")
        On Error GoTo L0
        ' The shared values are copied once at the start. The values used for this run stay fixed
        ' even if the shared variables change while the worker runs.
        Dim strChosenPstFilePath As String = ChosenPstFilePath
        Dim strChosenPstFolderPath As String = ChosenPstFolderPath
        Dim strChosenPstFolderStoreID As String = ChosenPstFolderStoreID
        Dim strChosenPstFolderEntryID As String = ChosenPstFolderEntryID

        If strChosenPstFilePath <> "" And strChosenPstFolderPath <> "" Then
            Dim WorkingStatusText As String = ""
            Dim WorkingStatusPstText As String = ""

            WorkingStatusText = "Converting PST folder (" & strChosenPstFolderPath & ") to PDF ...."
            WorkingStatusPstText = "Processing PST (1 of 1) ... " & mFileHandling.fncGetFileName(strChosenPstFilePath) & " ..."
            ' A fixed "1 of 1" report sets the PST status line before ConvertRdoFolderToPdf
            ' reports progress for each email.
            BackgroundWorker1.ReportProgress(1, New mFileHandling.ControlWithText(WorkingStatusText, 1, ControlWithText.eStatusBar.eFolder, WorkingStatusPstText, ""))

            ConvertRdoFolderToPdf(SQL, BackgroundWorker1, e, strPdfDestinationFolder, strChosenPstFolderEntryID, strChosenPstFolderStoreID, strChosenPstFolderPath, strChosenPstFilePath, "", "", strOnePdfName, False)
        End If

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mMain.ProcessFolderToPdfs")
    End Sub

    ''' <summary>
    ''' Returns a bookmark name not yet used under the current PstFolderPrefix and records it in
    ''' dicBookmarkNames, so two calls with the same name give different results. The check key is
    ''' the prefix plus the name, but the returned value has no prefix. Example with an empty prefix
    ''' and "Report" already present: C=1 gives "Report- 001", and if that is taken too, "Report-
    ''' 002". Counts from 10 to 99 get one zero of padding ("Report- 010"). From 100 on, the digits
    ''' are appended with no separator ("Report100").
    ''' </summary>
    Public Function GetUniqueBookmarkName(ByVal strBookmarkName As String) As String
        On Error GoTo L0

        Dim newBookmark As String = strBookmarkName
        Dim newCompareBookmark As String = PstFolderPrefix & strBookmarkName
        Dim C As Integer = 0

        Do While dicBookmarkNames.ContainsKey(newCompareBookmark)
            C += 1
            Dim strSequence As String = C
            If Len(strSequence) = 1 Then
                strSequence = "- 00" & strSequence
            ElseIf Len(strSequence) = 2 Then
                strSequence = "- 0" & strSequence
            End If
            newBookmark = strBookmarkName & strSequence
            newCompareBookmark = PstFolderPrefix & newBookmark
        Loop

        ' The name is registered before returning, so the next caller with the same name sees it
        ' as taken. If Add raises, control goes to the handler and the function returns Nothing.
        dicBookmarkNames.Add(newCompareBookmark, newCompareBookmark)

        Return newBookmark
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileModule.GetUniqueBookmarkName")
    End Function


    ''' <summary>
    ''' Converts every item of one PST folder to PDF. It returns True only when the trial limit
    ''' stopped it. The folder is opened through the session stored under strPstFilePath, first by
    ''' MAPI path and then by entry and store ID. The items, optionally filtered by SQL and sorted
    ''' by received time, are each saved, converted, named from the settings pattern and handled by
    ''' the attachment mode in intAttachmentType. With blnMergeFolderToOnePdf the per-item PDFs go
    ''' to a temp folder and are merged at the end. With blnMergeMailboxToOnePdf they are only
    ''' registered, and ProcessMailboxToPdf does the merge.
    ''' </summary>
    Public Function ConvertRdoFolderToPdf(SQL As String, ByRef BackgroundWorker1 As System.ComponentModel.BackgroundWorker, ByRef e As DoWorkEventArgs, ByVal strFolderOutputPdf As String, ByVal strPstFolderEntryID As String, ByVal strPstFolderStoreID As String, ByVal strPstFolderPath As String, ByVal strPstFilePath As String, ByVal strPstOnePdfFilePath As String, ByVal strParentPathCaption As String, Optional ByVal strOnePdfName As String = "", Optional blnCallFromAccount As Boolean = False) As Boolean
        ' Without loaded settings the function returns False at once; the naming patterns and sort
        ' order below all come from objGlobalSettings.
        If objGlobalSettings Is Nothing Then Exit Function

        Dim X As Integer = 0
        Dim C As Integer = 0
        Dim strOutputEmailPdfFile As String = ""
        Dim strSourceMessageFile As String = ""
        Dim strWorkOutPdfPath As String = ""
        Dim strOutputPDFFile As String = ""
        Dim strAttachmentsTempFolder As String = ""
        Dim strFinalEmailPdf As String = ""
        Dim strDefaultFileNameString As String = ""
        Dim blnMergeOnePDFAndAttachmentInOneFilePDF As Boolean = False
        Dim strTriPane As String = ""
        Dim bolAttachmentConversionToPDFRequired As Boolean = True
        Dim strWorkingStatusText As String = ""
        Dim oItem As Object = Nothing
        Dim strDefaultFilename As String = ""
        Dim strPdfDestinationSubFolder As String = ""
        Dim strOutputDestinationFolder As String = ""
        Dim objFolder As Object = Nothing
        Dim objFolderItems As Object = Nothing
        Dim fTotalItemsCount As Integer = 0
        Dim blnTrialLimitReached As Boolean = False

        On Error GoTo L2
        ' Indexing the collection with a key it lacks raises an error, which jumps to the handler.
        ' The shared objRdoSession is replaced by this lookup and keeps that value after the
        ' function returns.
        objRdoSession = objRdoSessionCollection(strPstFilePath)

        ''If the path fails then the entry id is used
        On Error Resume Next
        ' Errors are suppressed for both lookups. A bad path only leaves objFolder Nothing, so the
        ' lookup by ID gets its turn. Err.Clear afterwards keeps a stale error from appearing
        ' later.
        objFolder = objRdoSession.GetFolderFromPath(strPstFolderPath)

        If objFolder Is Nothing Then
            objFolder = objRdoSession.GetFolderFromID(strPstFolderEntryID, strPstFolderStoreID)
        End If
        Err.Clear()

        On Error GoTo L2
        ' When neither lookup finds a folder, the whole body is skipped, and the function returns
        ' False after the cleanup at the end.
        If objFolder IsNot Nothing Then

            ' For a folder merge, the one-PDF name is strOnePdfName when given. Otherwise it is
            ' the folder name from GetFolderNameFromPath, with invalid characters replaced by
            ' underscores. If that name comes out empty, strWorkOutPdfPath stays empty and the
            ' final merge is skipped.
            If blnMergeFolderToOnePdf Then
                If strOnePdfName = "" Then
                    strPdfDestinationSubFolder = GetValidWindowsFileNameReplaceWithUnderscore(GetFolderNameFromPath(strPstFolderPath))

                    If strPdfDestinationSubFolder <> "" Then
                        strWorkOutPdfPath = fncClearEndSlash(strFolderOutputPdf) & "\" & strPdfDestinationSubFolder & ".pdf"
                    End If
                Else
                    strWorkOutPdfPath = fncClearEndSlash(strFolderOutputPdf) & "\" & strOnePdfName & ".pdf"
                End If
                ' Per-item PDFs are written to a temp folder from GetWindowsTempPTPCSubFolder, so
                ' only the merged file is written to the destination. ClearDeleteCacheFolders runs
                ' at the end of this function in this mode.
                strOutputDestinationFolder = GetWindowsTempPTPCSubFolder()
            Else
                strOutputDestinationFolder = strFolderOutputPdf
            End If


            ' A non-empty SQL filters the items with Restrict. It must be a filter the Items
            ' collection accepts; a rejected filter raises an error and goes to the handler.
            If SQL <> "" Then
                objFolderItems = objFolder.Items.Restrict(SQL)
            Else
                objFolderItems = objFolder.Items
            End If
            ' The second argument of Sort is the descending flag. It is True whenever
            ' intEmailsListingInFolderView is non-zero, so 0 lists oldest first and any other
            ' value newest first.
            objFolderItems.Sort("ReceivedTime", objGlobalSettings.intEmailsListingInFolderView <> 0)
            fTotalItemsCount = objFolderItems.Count

            If fTotalItemsCount > 0 Then
                Dim strDefaultName1 As String = ""
                Dim strDefaultName2 As String = ""
                Dim strDefaultName3 As String = ""
                Dim strDefaultName4 As String = ""
                Dim strDefaultName5 As String = ""
                Dim strOutputPdfFileSeparator1 As String = ""
                Dim strOutputPdfFileSeparator2 As String = ""
                Dim strOutputPdfFileSeparator3 As String = ""
                Dim strOutputPdfFileSeparator4 As String = ""
                Dim strBatchPDFFileName As String = ""
                Dim itemMessageClass As String = ""

                ' In mailbox-merge mode, the folder caption becomes PstFolderPrefix for every
                ' bookmark registered in this folder, and the folder's item count is stored under
                ' that caption. Add raises on a duplicate key, so two folders with the same
                ' caption in one mailbox run end in the handler.
                If blnMergeMailboxToOnePdf Then
                    PstFolderPrefix = strParentPathCaption
                    dicFolderItemsCount.Add(PstFolderPrefix, fTotalItemsCount)
                End If

                For Each oItem In objFolderItems
                    ' Without any merge, the four dictionaries are reset for each item, so each
                    ' email's PDF stands alone. With a merge, only the embed list is reset, and
                    ' only in modes None and ExtractAttachmentSeparately, so that in those modes
                    ' no item's queued files carry over to the next.
                    If Not blnMergeFolderToOnePdf And Not blnMergeMailboxToOnePdf Then
                        dicFilesToBeEmbeddedToPdf.Clear()
                        dicBookmarkNames.Clear()
                        dicPdfsList.Clear()
                        dicFolderItemsCount.Clear()
                    Else
                        If intAttachmentType = enPDFExportMode.None Or intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately Then
                            dicFilesToBeEmbeddedToPdf.Clear()
                        End If
                    End If

                    ' Cancellation sets e.Cancel for the worker and leaves the loop. The folder
                    ' merge and cleanup after the loop still run on what was collected.
                    If (BackgroundWorker1.CancellationPending) Then
                        e.Cancel = True
                        Exit For
                    Else
                        ' C counts every item taken from the collection, including items that are
                        ' Nothing. It drives both the progress text and the trial limit.
                        C += 1
                        If oItem IsNot Nothing Then
                            itemMessageClass = UCase(oItem.MessageClass)

                            ' The naming pattern depends on the message class. Appointment,
                            ' schedule and meeting classes share one set, task classes use
                            ' another, and everything else, mail included, uses the mail set. The
                            ' class is upper-cased and matched by substring, so
                            ' "IPM.Schedule.Meeting.Request" takes the appointment set.
                            If InStr(itemMessageClass, "IPM.APPOINTMENT") > 0 Or InStr(itemMessageClass, "IPM.SCHEDULE") > 0 Or InStr(itemMessageClass, "IPM.MEETING") > 0 Then
                                strDefaultName1 = objGlobalSettings.strDefaultNameAppointment1
                                strDefaultName2 = objGlobalSettings.strDefaultNameAppointment2
                                strDefaultName3 = objGlobalSettings.strDefaultNameAppointment3
                                strDefaultName4 = objGlobalSettings.strDefaultNameAppointment4
                                strDefaultName5 = objGlobalSettings.strDefaultNameAppointment5
                                strOutputPdfFileSeparator1 = objGlobalSettings.strDefaultNameSeparatorAppointment
                                strOutputPdfFileSeparator2 = objGlobalSettings.strDefaultNameSeparatorAppointment2
                                strOutputPdfFileSeparator3 = objGlobalSettings.strDefaultNameSeparatorAppointment3
                                strOutputPdfFileSeparator4 = objGlobalSettings.strDefaultNameSeparatorAppointment4
                            ElseIf InStr(itemMessageClass, "IPM.TASK") > 0 Then
                                strDefaultName1 = objGlobalSettings.strDefaultNameTask1
                                strDefaultName2 = objGlobalSettings.strDefaultNameTask2
                                strDefaultName3 = objGlobalSettings.strDefaultNameTask3
                                strDefaultName4 = objGlobalSettings.strDefaultNameTask4
                                strDefaultName5 = objGlobalSettings.strDefaultNameTask5
                                strOutputPdfFileSeparator1 = objGlobalSettings.strDefaultNameSeparatorTask
                                strOutputPdfFileSeparator2 = objGlobalSettings.strDefaultNameSeparatorTask2
                                strOutputPdfFileSeparator3 = objGlobalSettings.strDefaultNameSeparatorTask3
                                strOutputPdfFileSeparator4 = objGlobalSettings.strDefaultNameSeparatorTask4
                            Else
                                strDefaultName1 = objGlobalSettings.strDefaultNameMail1
                                strDefaultName2 = objGlobalSettings.strDefaultNameMail2
                                strDefaultName3 = objGlobalSettings.strDefaultNameMail3
                                strDefaultName4 = objGlobalSettings.strDefaultNameMail4
                                strDefaultName5 = objGlobalSettings.strDefaultNameMail5
                                strOutputPdfFileSeparator1 = objGlobalSettings.strDefaultNameSeparatorMail
                                strOutputPdfFileSeparator2 = objGlobalSettings.strDefaultNameSeparatorMail2
                                strOutputPdfFileSeparator3 = objGlobalSettings.strDefaultNameSeparatorMail3
                                strOutputPdfFileSeparator4 = objGlobalSettings.strDefaultNameSeparatorMail4
                            End If

                            ' An empty first field falls back to "Subject", so the name builder
                            ' always gets at least one field.
                            If strDefaultName1 = "" Then strDefaultName1 = "Subject"
                            ' Reset for each item. It becomes True below only when the source file
                            ' was written and the attachment mode is not None.
                            bolAttachmentConversionToPDFRequired = False

                            strOutputPDFFile = ""
                            strDefaultFileNameString = ""
                            strAttachmentsTempFolder = ""
                            strOutputEmailPdfFile = ""
                            ' strAttachmentPrefix is shared state. It is cleared here so a value
                            ' from the previous item never remains in place for this one.
                            strAttachmentPrefix = ""

                            ' The cleaned subject is used only in the status text and as the
                            ' display name passed to the converters; the file name comes from the
                            ' pattern below.
                            strDefaultFileNameString = GetValidWindowsFileName(oItem.Subject)
                            strWorkingStatusText = C & " of " & fTotalItemsCount & " emails converted to PDF. Working on '" & strDefaultFileNameString & "'"
                            BackgroundWorker1.ReportProgress(C, New ControlWithText(strWorkingStatusText, fTotalItemsCount, ControlWithText.eStatusBar.eEmail, "", ""))

                            ' Only IPM.NOTE items are saved as MSG, and every other class is saved
                            ' as HTML. The converter chosen later follows the saved file's
                            ' extension, not the class.
                            If InStr(itemMessageClass, "IPM.NOTE") > 0 Then
                                strSourceMessageFile = SaveEmailToMsgFile(oItem)
                            Else
                                strSourceMessageFile = SaveEmailToHtmlFile(oItem)
                            End If

                            ' Attachment work is flagged only when the source file was written and
                            ' intAttachmentType is not None.
                            If My.Computer.FileSystem.FileExists(strSourceMessageFile) Then
                                If intAttachmentType <> enPDFExportMode.None Then
                                    bolAttachmentConversionToPDFRequired = True
                                Else
                                    bolAttachmentConversionToPDFRequired = False
                                End If
                            End If

                            ' The name is built from up to five fields and four separators chosen
                            ' above. An empty result gets "Untitled - " plus three random
                            ' characters, so strBatchPDFFileName is never empty from here on.
                            strBatchPDFFileName = mDeriveNameFromOutlookItem.GetBatchDefaultNameForDocument(oItem, strDefaultName1, strDefaultName2, strDefaultName3, strDefaultName4, strDefaultName5, strOutputPdfFileSeparator1, strOutputPdfFileSeparator2, strOutputPdfFileSeparator3, strOutputPdfFileSeparator4)

                            If strBatchPDFFileName = "" Then
                                strBatchPDFFileName = "Untitled - " & GenerateRandomString(3)
                            End If

                            If strBatchPDFFileName <> "" Then
                                ' The path is the destination folder, the cleaned name and ".pdf",
                                ' passed through GetTruncatedFullFilePath200. If a file already
                                ' exists there, GetFileNamePathAfterOverwritePolicy chooses the
                                ' final path.
                                strOutputEmailPdfFile = fncClearEndSlash(strOutputDestinationFolder) & "\" & GetValidWindowsFileName(strBatchPDFFileName) & ".pdf"
                                strOutputEmailPdfFile = GetTruncatedFullFilePath200(strOutputEmailPdfFile)
                                If My.Computer.FileSystem.FileExists(strOutputEmailPdfFile) Then
                                    strOutputEmailPdfFile = GetFileNamePathAfterOverwritePolicy(strOutputEmailPdfFile)
                                End If
                                ' The bookmark name is made unique in dicBookmarkNames even when
                                ' no merge is active. It later serves as the prefix for embedded
                                ' and copied attachment files.
                                strAttachmentPrefix = GetUniqueBookmarkName(GetValidWindowsFileName(strBatchPDFFileName))
                            End If

                            On Error GoTo L2
                            If My.Computer.FileSystem.FileExists(strSourceMessageFile) Then
                                If strOutputEmailPdfFile <> "" Then
                                    ' This flag is set once and never reset inside the loop. Its
                                    ' condition depends only on settings that stay the same
                                    ' between items.
                                    If intAttachmentType = enPDFExportMode.CombineEmailAndAttachmentsToOnePdf Then
                                        If Not blnMergeFolderToOnePdf And Not blnMergeMailboxToOnePdf Then
                                            blnMergeOnePDFAndAttachmentInOneFilePDF = True
                                        End If
                                    End If

                                    ' The extension picks the converter: anything other than .msg
                                    ' takes the HTML path. Both converters return the final PDF
                                    ' path. strAttachmentsTempFolder is checked again after the
                                    ' call, and an empty value makes every attachment step below
                                    ' skip.
                                    If LCase(GetExtensionNameWithoutDotFromFileName(strSourceMessageFile)) <> "msg" Then
                                        strOutputEmailPdfFile = ConvertParentHtmlFileToPdf(strSourceMessageFile, strOutputEmailPdfFile, strAttachmentsTempFolder, oItem, strDefaultFileNameString)
                                    Else
                                        strOutputEmailPdfFile = ConvertParentMsgFileToPdf(strSourceMessageFile, strOutputEmailPdfFile, strAttachmentsTempFolder, oItem, strDefaultFileNameString)
                                    End If

                                    ' A PDF is registered for merging only when it exists, and
                                    ' only when combining email with attachments or when merging
                                    ' folders or mailboxes.
                                    If My.Computer.FileSystem.FileExists(strOutputEmailPdfFile) Then
                                        If intAttachmentType = enPDFExportMode.CombineEmailAndAttachmentsToOnePdf Or blnMergeMailboxToOnePdf Or blnMergeFolderToOnePdf Then
                                            AddPdfFileToDictionary(strOutputEmailPdfFile, strAttachmentPrefix)
                                        End If
                                    End If

                                    ' Modes other than embed and extract can turn attachments into
                                    ' PDFs. AttachmentsToPDF runs only when the converter left an
                                    ' attachment folder. A ".PASSWORD" result is turned into an
                                    ' empty path, so later steps act as if no combined attachment
                                    ' PDF exists.
                                    If intAttachmentType <> enPDFExportMode.EmbedAttachmentToPdf And intAttachmentType <> enPDFExportMode.ExtractAttachmentSeparately Then
                                        If bolAttachmentConversionToPDFRequired = True Then
                                            If strAttachmentsTempFolder <> "" Then
                                                strOutputPDFFile = AttachmentsToPDF(strOutputEmailPdfFile, strAttachmentsTempFolder, BackgroundWorker1, e)
                                            End If

                                            If strOutputPDFFile = ".PASSWORD" Then strOutputPDFFile = ""

                                            ' Combined email and attachments without a folder or
                                            ' mailbox merge: unsupported files are embedded into
                                            ' the email PDF. ProcessPasswordAction gets True as
                                            ' its second argument here, the only place in this
                                            ' function that passes True.
                                            If blnMergeOnePDFAndAttachmentInOneFilePDF Then
                                                If strOutputEmailPdfFile <> "" Then
                                                    If strAttachmentsTempFolder <> "" Then
                                                        EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                                                    End If
                                                    strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, True, "")
                                                End If
                                            Else
                                                ' AttachmentToPdf: the email PDF and each attachment
                                                ' PDF in dicPdfsList get the password/watermark step
                                                ' separately.
                                                ' SanitizeAttachmentPasswordProtecedPdfAttachments
                                                ' runs on the list first.
                                                If intAttachmentType = enPDFExportMode.AttachmentToPdf And Not blnMergeFolderToOnePdf And Not blnMergeMailboxToOnePdf Then

                                                    If strAttachmentsTempFolder <> "" Then
                                                        EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                                                    End If
                                                    strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")

                                                    If dicPdfsList.Count > 0 Then
                                                        SanitizeAttachmentPasswordProtecedPdfAttachments()

                                                        For Each cPdfConvert As cPdf In dicPdfsList.Values
                                                            If cPdfConvert.PdfPath <> "" Then
                                                                ProcessPasswordAction(cPdfConvert.PdfPath, False, "")
                                                            End If
                                                        Next
                                                    End If
                                                ElseIf intAttachmentType = enPDFExportMode.CombineAttachmentsToOnePdf And Not blnMergeFolderToOnePdf And Not blnMergeMailboxToOnePdf Then
                                                    ' CombineAttachmentsToOnePdf: when AttachmentsToPDF
                                                    ' produced a file that exists, it gets the embedded
                                                    ' files and both PDFs get the password step. When no
                                                    ' file was produced, the email PDF gets the embedded
                                                    ' files instead.
                                                    If strOutputPDFFile <> "" Then
                                                        If My.Computer.FileSystem.FileExists(strOutputPDFFile) Then
                                                            If strAttachmentsTempFolder <> "" Then
                                                                EmbedUnsupportedFilesToPdf(strOutputPDFFile)
                                                            End If
                                                            strOutputPDFFile = ProcessPasswordAction(strOutputPDFFile, False, "")
                                                            strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")
                                                        End If
                                                    Else
                                                        If strAttachmentsTempFolder <> "" Then
                                                            EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                                                        End If
                                                        strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' No attachment work is flagged when the mode is None,
                                            ' so only the password step runs, and only when
                                            ' nothing is being merged.
                                            If Not blnMergeFolderToOnePdf And Not blnMergeMailboxToOnePdf Then strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")
                                        End If
                                    Else
                                        ' EmbedAttachmentToPdf: attachment files are queued in
                                        ' dicFilesToBeEmbeddedToPdf under the bookmark prefix.
                                        ' Outside a merge they are embedded at once. Inside a
                                        ' merge they stay queued for the embed step that follows
                                        ' PerformPDFMerger.
                                        If intAttachmentType = enPDFExportMode.EmbedAttachmentToPdf Then
                                            If strOutputEmailPdfFile <> "" Then
                                                Dim intAttachmentCount As Integer = 0
                                                intAttachmentCount = LoadAttachmentFilesToDictionary(strAttachmentsTempFolder, strAttachmentPrefix)
                                                If Not blnMergeMailboxToOnePdf And Not blnMergeFolderToOnePdf Then
                                                    If intAttachmentCount > 0 Then
                                                        EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                                                    End If
                                                    strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")
                                                End If
                                            End If
                                        ElseIf intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately Then
                                            If strOutputEmailPdfFile <> "" Then
                                                Dim strOutputAttachmentDestinationSubfoldersInfo() As String = Nothing
                                                Dim strOutputAttachmentDestinationFolder As String = ""
                                                Dim fOutputAttachmentTotalAttachments As Integer = 0

                                                ' ExtractAttachmentSeparately: attachments are
                                                ' copied to a folder named after an output file with
                                                ' "_Attachments" appended. In a folder merge that
                                                ' name is the one-PDF name, and in a mailbox merge
                                                ' it is the mailbox PDF. Otherwise attachments go to
                                                ' the email PDF's folder, or to a folder for each
                                                ' email when intOutputToSubFolder is set. The base
                                                ' path is truncated first, leaving room for the 12
                                                ' characters of "_Attachments".
                                                If blnMergeFolderToOnePdf Or blnMergeMailboxToOnePdf Then
                                                    Dim strOnePdfWrite As String = ""
                                                    If blnMergeFolderToOnePdf Then
                                                        strOutputAttachmentDestinationFolder = fncGetFolderPath(strWorkOutPdfPath)
                                                        strOnePdfWrite = GetFileNameWithoutExtension(If(strOnePdfName = "", strPdfDestinationSubFolder, strOnePdfName))
                                                    ElseIf blnMergeMailboxToOnePdf Then
                                                        strOutputAttachmentDestinationFolder = fncGetFolderPath(strPstOnePdfFilePath)
                                                        strOnePdfWrite = GetFileNameWithoutExtension(strPstOnePdfFilePath)
                                                    End If

                                                    Dim strAttachmentDestination As String = ""
                                                    strAttachmentDestination = fncClearEndSlash(strOutputAttachmentDestinationFolder) & "\" & strOnePdfWrite
                                                    strAttachmentDestination = GetTruncatedFullFolderPath(strAttachmentDestination, Len("_Attachments"))
                                                    strOutputAttachmentDestinationFolder = fncClearEndSlash(strAttachmentDestination) & "_Attachments"
                                                Else

                                                    ' Example without merging and with
                                                    ' intOutputToSubFolder set: an email PDF
                                                    ' "C:\Out\Invoice.pdf" gives the attachment folder
                                                    ' "C:\Out\Invoice_Attachments". With the setting
                                                    ' off, attachments go straight into "C:\Out".
                                                    strOutputAttachmentDestinationFolder = fncGetFolderPath(strOutputEmailPdfFile)
                                                    If objGlobalSettings.intOutputToSubFolder Then
                                                        Dim strAttachmentDestination As String = ""
                                                        Dim strFileNameWithoutExtension As String = ""

                                                        strFileNameWithoutExtension = GetFileNameWithoutExtension(GetFolderNameFromPath(strOutputEmailPdfFile))
                                                        strAttachmentDestination = fncClearEndSlash(strOutputAttachmentDestinationFolder) & "\" & strFileNameWithoutExtension
                                                        strAttachmentDestination = GetTruncatedFullFolderPath(strAttachmentDestination, Len("_Attachments"))
                                                        strOutputAttachmentDestinationFolder = fncClearEndSlash(strAttachmentDestination) & "_Attachments"
                                                    End If
                                                End If

                                                fOutputAttachmentTotalAttachments = 0
                                                ' The total counts every file in the temp folder,
                                                ' including files named "Untitled Attachment" that
                                                ' are left out of the returned list. The destination
                                                ' folder is created only when that total is above
                                                ' zero.
                                                strOutputAttachmentDestinationSubfoldersInfo = GetAttachmentsInfo(strAttachmentsTempFolder, fOutputAttachmentTotalAttachments)
                                                If fOutputAttachmentTotalAttachments > 0 Then
                                                    If Not My.Computer.FileSystem.DirectoryExists(strOutputAttachmentDestinationFolder) Then My.Computer.FileSystem.CreateDirectory(strOutputAttachmentDestinationFolder)
                                                    CopyAttachmentsToDestinationFolder(strOutputAttachmentDestinationFolder, strOutputAttachmentDestinationSubfoldersInfo, strAttachmentPrefix)
                                                End If

                                                If Not blnMergeFolderToOnePdf And Not blnMergeMailboxToOnePdf Then
                                                    ' The email PDF gets the password step after its
                                                    ' attachments are copied out, and only when nothing
                                                    ' is being merged.
                                                    strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")
                                                End If
                                            End If
                                        Else
                                            If Not blnMergeMailboxToOnePdf And Not blnMergeFolderToOnePdf Then
                                                If strAttachmentsTempFolder <> "" Then
                                                    EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' The item's COM reference is released after each item, converted or not,
                        ' so the loop holds at most one item at a time.
                        mRedemption.ReleaseCOM(oItem, True)
                        oItem = Nothing
                        ' The limit check comes after the item is handled. With blnEval set and
                        ' blnRegistered not set, C reaches 101 on the 101st item, which is already
                        ' converted when the loop stops.
                        If blnEval And Not blnRegistered Then
                            If C > 100 Then
                                blnTrialLimitReached = True
                                Exit For
                            End If
                        End If

                        If BackgroundWorker1.CancellationPending Then Exit For
                    End If
                Next
                ' The item collection is released once the loop ends. The cleanup below sets
                ' objFolderItems to Nothing again, which has no effect when this block was
                ' skipped.
                mRedemption.ReleaseCOM(objFolderItems, True)
                objFolderItems = Nothing

                ' Folder merge: PerformPDFMerger writes the collected PDFs to strWorkOutPdfPath
                ' and returns the final path, or an empty path, in which case both following steps
                ' are skipped. Queued files are embedded first and the password step runs last.
                If blnMergeFolderToOnePdf Then
                    If strWorkOutPdfPath <> "" Then
                        If dicPdfsList.Count > 0 Then
                            Dim strFinalSafePdfFile As String = ""

                            strFinalSafePdfFile = PerformPDFMerger(strWorkOutPdfPath)
                            If strFinalSafePdfFile <> "" Then
                                EmbedUnsupportedFilesToPdf(strFinalSafePdfFile)
                            End If
                            If strFinalSafePdfFile <> "" Then strFinalSafePdfFile = ProcessPasswordAction(strFinalSafePdfFile, False, "")
                        End If
                    End If
                End If

                ' The notice appears here only for direct folder conversions. Mailbox runs pass
                ' blnCallFromAccount True and show one notice at the end themselves.
                If blnTrialLimitReached And Not blnCallFromAccount Then
                    Dim objResponse As MsgBoxResult = MsgBox("Trial Mode: Only " & 100 & " emails per folder are supported for PDF export." + vbNewLine + vbNewLine + "Once registered, this limit is removed.", MsgBoxStyle.OkCancel, "PST 2 PDF Converter")
                End If
            End If
        End If

        mRedemption.ReleaseCOM(objFolder, True)
        objFolder = Nothing
        objFolderItems = Nothing

        ' Temp folders are removed here only in folder-merge mode. In mailbox runs,
        ' ProcessMailboxToPdf clears them after each mailbox.
        If blnMergeFolderToOnePdf Then
            ClearDeleteCacheFolders()
        End If

        Return blnTrialLimitReached
' After the handler, control falls out of the function, which then returns False.
L2:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DocumentProcess.ConvertRdoFolderToPdf")
    End Function
    ''' <summary>
    ''' Converts the messages listed in colItems, each fetched by entry ID and store ID through the
    ''' session stored under ChosenPstFilePath. Each item goes through the same save, name, convert
    ''' and attachment-mode steps as the folder conversion, with blnMergeEmailsToOnePdf as the only
    ''' merge flag. With merging, per-item PDFs go to a temp folder and are merged at the end into
    ''' strOnePdfName in the original destination. Items that cannot be fetched are counted but
    ''' skipped.
    ''' </summary>
    Public Sub ProcesEmailsToPdfs(ByRef BackgroundWorker1 As System.ComponentModel.BackgroundWorker, ByRef e As DoWorkEventArgs)
        If objGlobalSettings Is Nothing Then Exit Sub

        Dim X As Integer = 0
        Dim C As Integer = 0
        Dim strOutputEmailPdfFile As String = ""
        Dim strSourceMessageFile As String = ""
        Dim strPdfFile As String = ""
        Dim strOutputPDFFile As String = ""
        Dim strAttachmentsTempFolder As String = ""
        Dim strDefaultFileNameString As String = ""
        Dim blnPasswordLimit As Boolean = False
        Dim bolAttachmentConversionToPDFRequired As Boolean = True

        Dim strWorkingStatusText As String
        Dim fTotalItemsCount As Integer = 0
        Dim strTriPane As String = ""
        Dim oItem As Object = Nothing

        Dim blnTrialLimitReached As Boolean = False

        On Error GoTo L1
        ' Merging needs a one-PDF name. The final path is taken from strPdfDestinationFolder
        ' first; only then is that shared variable pointed at a temp folder. This routine does not
        ' restore it, so later code that reads strPdfDestinationFolder sees the temp folder.
        If blnMergeEmailsToOnePdf And strOnePdfName <> "" Then
            strPdfFile = fncClearEndSlash(strPdfDestinationFolder) & "\" & strOnePdfName & ".pdf"
            strPdfDestinationFolder = GetWindowsTempPTPCSubFolder()
        End If

        Dim dicItemsToProcess As New Dictionary(Of String, String)
        ' This assignment makes dicItemsToProcess the same object as colItems, so the Clear at the
        ' end empties colItems itself.
        dicItemsToProcess = colItems

        fTotalItemsCount = dicItemsToProcess.Count

        If fTotalItemsCount > 0 Then
            Dim strDefaultName1 As String = ""
            Dim strDefaultName2 As String = ""
            Dim strDefaultName3 As String = ""
            Dim strDefaultName4 As String = ""
            Dim strDefaultName5 As String = ""
            Dim strOutputPdfFileSeparator1 As String = ""
            Dim strOutputPdfFileSeparator2 As String = ""
            Dim strOutputPdfFileSeparator3 As String = ""
            Dim strOutputPdfFileSeparator4 As String = ""
            Dim strBatchPDFFileName As String = ""
            Dim itemMessageClass As String = ""
            Dim itemStoreID As String = ""

            ' When the chosen PST has no session in the collection, objRdoSession keeps the
            ' session set earlier, and the lookups below use it.
            If objRdoSessionCollection.Contains(ChosenPstFilePath) Then objRdoSession = objRdoSessionCollection(ChosenPstFilePath)

            For Each strMessageEntryID As String In dicItemsToProcess.Keys
                ' Reset for each item when not merging. In merge mode only the embed list is
                ' reset, in modes None and ExtractAttachmentSeparately, and the bookmarks and PDFs
                ' are kept for the final merge.
                If Not blnMergeEmailsToOnePdf Then
                    dicFilesToBeEmbeddedToPdf.Clear()
                    dicBookmarkNames.Clear()
                    dicPdfsList.Clear()
                    dicFolderItemsCount.Clear()
                Else
                    If intAttachmentType = enPDFExportMode.None Or intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately Then
                        dicFilesToBeEmbeddedToPdf.Clear()
                    End If
                End If

                If (BackgroundWorker1.CancellationPending) Then
                    e.Cancel = True
                    Exit For
                Else
                    C += 1
                    itemStoreID = dicItemsToProcess(strMessageEntryID)

                    ' oItem is set to Nothing after every item, so a failed fetch leaves it
                    ' Nothing. The entry is then skipped but still counted in C and toward the
                    ' trial limit.
                    On Error Resume Next
                    oItem = objRdoSession.GetMessageFromID(strMessageEntryID, itemStoreID)

                    Err.Clear()

                    If oItem IsNot Nothing Then
                        On Error GoTo L1
                        itemMessageClass = UCase(oItem.MessageClass)
                        If InStr(itemMessageClass, "IPM.APPOINTMENT") > 0 Or InStr(itemMessageClass, "IPM.SCHEDULE") > 0 Or InStr(itemMessageClass, "IPM.MEETING") > 0 Then
                            strDefaultName1 = objGlobalSettings.strDefaultNameAppointment1
                            strDefaultName2 = objGlobalSettings.strDefaultNameAppointment2
                            strDefaultName3 = objGlobalSettings.strDefaultNameAppointment3
                            strDefaultName4 = objGlobalSettings.strDefaultNameAppointment4
                            strDefaultName5 = objGlobalSettings.strDefaultNameAppointment5
                            strOutputPdfFileSeparator1 = objGlobalSettings.strDefaultNameSeparatorAppointment
                            strOutputPdfFileSeparator2 = objGlobalSettings.strDefaultNameSeparatorAppointment2
                            strOutputPdfFileSeparator3 = objGlobalSettings.strDefaultNameSeparatorAppointment3
                            strOutputPdfFileSeparator4 = objGlobalSettings.strDefaultNameSeparatorAppointment4
                        ElseIf InStr(itemMessageClass, "IPM.TASK") > 0 Then
                            strDefaultName1 = objGlobalSettings.strDefaultNameTask1
                            strDefaultName2 = objGlobalSettings.strDefaultNameTask2
                            strDefaultName3 = objGlobalSettings.strDefaultNameTask3
                            strDefaultName4 = objGlobalSettings.strDefaultNameTask4
                            strDefaultName5 = objGlobalSettings.strDefaultNameTask5
                            strOutputPdfFileSeparator1 = objGlobalSettings.strDefaultNameSeparatorTask
                            strOutputPdfFileSeparator2 = objGlobalSettings.strDefaultNameSeparatorTask2
                            strOutputPdfFileSeparator3 = objGlobalSettings.strDefaultNameSeparatorTask3
                            strOutputPdfFileSeparator4 = objGlobalSettings.strDefaultNameSeparatorTask4
                        Else
                            strDefaultName1 = objGlobalSettings.strDefaultNameMail1
                            strDefaultName2 = objGlobalSettings.strDefaultNameMail2
                            strDefaultName3 = objGlobalSettings.strDefaultNameMail3
                            strDefaultName4 = objGlobalSettings.strDefaultNameMail4
                            strDefaultName5 = objGlobalSettings.strDefaultNameMail5
                            strOutputPdfFileSeparator1 = objGlobalSettings.strDefaultNameSeparatorMail
                            strOutputPdfFileSeparator2 = objGlobalSettings.strDefaultNameSeparatorMail2
                            strOutputPdfFileSeparator3 = objGlobalSettings.strDefaultNameSeparatorMail3
                            strOutputPdfFileSeparator4 = objGlobalSettings.strDefaultNameSeparatorMail4
                        End If

                        If strDefaultName1 = "" Then strDefaultName1 = "Subject"
                        bolAttachmentConversionToPDFRequired = False

                        strOutputPDFFile = ""
                        strDefaultFileNameString = ""
                        strAttachmentsTempFolder = ""
                        strOutputEmailPdfFile = ""
                        strAttachmentPrefix = ""

                        strDefaultFileNameString = GetValidWindowsFileName(oItem.Subject)
                        strWorkingStatusText = "Emails : " & C & " of " & fTotalItemsCount
                        ' The detail line of each report carries the cleaned subject, and the
                        ' status line shows the item counter against the total.
                        BackgroundWorker1.ReportProgress(C, New ControlWithText(strWorkingStatusText, fTotalItemsCount, ControlWithText.eStatusBar.eEmail, "Converting to PDF ...", strDefaultFileNameString))

                        If InStr(itemMessageClass, "IPM.NOTE") > 0 Then
                            strSourceMessageFile = SaveEmailToMsgFile(oItem)
                        Else
                            strSourceMessageFile = SaveEmailToHtmlFile(oItem)
                        End If

                        strBatchPDFFileName = mDeriveNameFromOutlookItem.GetBatchDefaultNameForDocument(oItem, strDefaultName1, strDefaultName2, strDefaultName3, strDefaultName4, strDefaultName5, strOutputPdfFileSeparator1, strOutputPdfFileSeparator2, strOutputPdfFileSeparator3, strOutputPdfFileSeparator4)

                        If strBatchPDFFileName = "" Then
                            strBatchPDFFileName = "Untitled - " & GenerateRandomString(3)
                        End If

                        If strBatchPDFFileName <> "" Then
                            strOutputEmailPdfFile = fncClearEndSlash(strPdfDestinationFolder) & "\" & GetValidWindowsFileName(strBatchPDFFileName) & ".pdf"
                            strOutputEmailPdfFile = GetTruncatedFullFilePath200(strOutputEmailPdfFile)

                            If My.Computer.FileSystem.FileExists(strOutputEmailPdfFile) Then
                                strOutputEmailPdfFile = GetFileNamePathAfterOverwritePolicy(strOutputEmailPdfFile)
                            End If
                            ' The bookmark name stays unique across the whole run when merging,
                            ' because dicBookmarkNames is reset only when merging is off.
                            strAttachmentPrefix = GetUniqueBookmarkName(GetValidWindowsFileName(strBatchPDFFileName))
                        End If

                        If My.Computer.FileSystem.FileExists(strSourceMessageFile) Then
                            If intAttachmentType <> enPDFExportMode.None Then
                                bolAttachmentConversionToPDFRequired = True
                            Else
                                bolAttachmentConversionToPDFRequired = False
                            End If
                        End If

                        On Error GoTo L1
                        If My.Computer.FileSystem.FileExists(strSourceMessageFile) Then
                            If strOutputEmailPdfFile <> "" Then
                                ' blnPasswordLimit is set here and never reset inside the loop.
                                ' Once True, it stays True for every later item.
                                If intAttachmentType = enPDFExportMode.CombineEmailAndAttachmentsToOnePdf Then
                                    If Not blnMergeEmailsToOnePdf Then
                                        If bolAttachmentConversionToPDFRequired = True Then
                                            blnPasswordLimit = True
                                        End If
                                    End If
                                End If

                                If LCase(GetExtensionNameWithoutDotFromFileName(strSourceMessageFile)) <> "msg" Then
                                    strOutputEmailPdfFile = ConvertParentHtmlFileToPdf(strSourceMessageFile, strOutputEmailPdfFile, strAttachmentsTempFolder, oItem, strDefaultFileNameString)
                                Else
                                    strOutputEmailPdfFile = ConvertParentMsgFileToPdf(strSourceMessageFile, strOutputEmailPdfFile, strAttachmentsTempFolder, oItem, strDefaultFileNameString)
                                End If

                                If My.Computer.FileSystem.FileExists(strOutputEmailPdfFile) Then
                                    If intAttachmentType = enPDFExportMode.CombineEmailAndAttachmentsToOnePdf Or blnMergeEmailsToOnePdf Then
                                        AddPdfFileToDictionary(strOutputEmailPdfFile, strAttachmentPrefix)
                                    End If
                                End If

                                ' The same mode dispatch as in ConvertRdoFolderToPdf, with
                                ' blnMergeEmailsToOnePdf as the only merge flag.
                                If intAttachmentType <> enPDFExportMode.EmbedAttachmentToPdf And intAttachmentType <> enPDFExportMode.ExtractAttachmentSeparately Then
                                    If bolAttachmentConversionToPDFRequired Then
                                        If strAttachmentsTempFolder <> "" Then
                                            strOutputPDFFile = AttachmentsToPDF(strOutputEmailPdfFile, strAttachmentsTempFolder, BackgroundWorker1, e)
                                        End If

                                        If strOutputPDFFile = ".PASSWORD" Then strOutputPDFFile = ""

                                        If blnPasswordLimit And Not blnMergeEmailsToOnePdf Then
                                            If Not strOutputEmailPdfFile = "" Then
                                                If strAttachmentsTempFolder <> "" Then
                                                    EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                                                End If
                                                ' The combined email and attachments output gets
                                                ' True as the second argument of the password step,
                                                ' unlike the other modes.
                                                strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, True, "")
                                            End If
                                        Else
                                            If intAttachmentType = enPDFExportMode.AttachmentToPdf And Not blnMergeEmailsToOnePdf Then
                                                If strAttachmentsTempFolder <> "" Then
                                                    EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                                                End If
                                                strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")

                                                If dicPdfsList.Count > 0 Then
                                                    SanitizeAttachmentPasswordProtecedPdfAttachments()

                                                    For Each cPdfConvert As cPdf In dicPdfsList.Values
                                                        If cPdfConvert.PdfPath <> "" Then
                                                            ProcessPasswordAction(cPdfConvert.PdfPath, False, "")
                                                        End If
                                                    Next
                                                End If
                                            ElseIf intAttachmentType = enPDFExportMode.CombineAttachmentsToOnePdf And Not blnMergeEmailsToOnePdf Then
                                                If strOutputPDFFile <> "" Then
                                                    If My.Computer.FileSystem.FileExists(strOutputPDFFile) Then
                                                        If strAttachmentsTempFolder <> "" Then
                                                            EmbedUnsupportedFilesToPdf(strOutputPDFFile)
                                                        End If
                                                        strOutputPDFFile = ProcessPasswordAction(strOutputPDFFile, False, "")
                                                        strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")
                                                    End If
                                                Else
                                                    If strAttachmentsTempFolder <> "" Then
                                                        EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                                                    End If
                                                    strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")
                                                End If
                                            End If
                                        End If
                                    Else
                                        If Not blnMergeEmailsToOnePdf Then
                                            strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")
                                        End If
                                    End If
                                Else
                                    If intAttachmentType = enPDFExportMode.EmbedAttachmentToPdf Then
                                        If strOutputEmailPdfFile <> "" Then
                                            Dim intAttachmentCount As Integer = 0
                                            intAttachmentCount = LoadAttachmentFilesToDictionary(strAttachmentsTempFolder, strAttachmentPrefix)

                                            If Not blnMergeEmailsToOnePdf Then
                                                If intAttachmentCount > 0 Then
                                                    EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                                                End If
                                                strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")
                                            End If
                                        End If
                                    ElseIf intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately Then
                                        If strOutputEmailPdfFile <> "" Then
                                            Dim strOutputAttachmentDestinationSubfoldersInfo() As String = Nothing
                                            Dim strOutputAttachmentDestinationFolder As String = ""
                                            Dim fOutputAttachmentTotalAttachments As Integer = 0

                                            ' When merging, attachments go next to the final
                                            ' merged file, in a folder named from strOnePdfName
                                            ' plus "_Attachments". Otherwise they go next to each
                                            ' email PDF, or into a folder for each email when
                                            ' intOutputToSubFolder is set.
                                            If blnMergeEmailsToOnePdf Then
                                                strOutputAttachmentDestinationFolder = fncGetFolderPath(strPdfFile)
                                                Dim strOnePdfWrite As String = ""
                                                Dim strAttachmentDestination As String = ""

                                                strOnePdfWrite = GetFileNameWithoutExtension(strOnePdfName)
                                                strAttachmentDestination = fncClearEndSlash(strOutputAttachmentDestinationFolder) & "\" & strOnePdfWrite
                                                strAttachmentDestination = GetTruncatedFullFolderPath(strAttachmentDestination, Len("_Attachments"))
                                                strOutputAttachmentDestinationFolder = fncClearEndSlash(strAttachmentDestination) & "_Attachments"
                                            Else
                                                strOutputAttachmentDestinationFolder = fncGetFolderPath(strOutputEmailPdfFile)

                                                If objGlobalSettings.intOutputToSubFolder Then
                                                    Dim strAttachmentDestination As String = ""
                                                    Dim strFileNameWithoutExtension As String = ""
                                                    strFileNameWithoutExtension = GetFileNameWithoutExtension(GetFolderNameFromPath(strOutputEmailPdfFile))

                                                    strAttachmentDestination = fncClearEndSlash(strOutputAttachmentDestinationFolder) & "\" & strFileNameWithoutExtension
                                                    strAttachmentDestination = GetTruncatedFullFolderPath(strAttachmentDestination, Len("_Attachments"))
                                                    strOutputAttachmentDestinationFolder = fncClearEndSlash(strAttachmentDestination) & "_Attachments"
                                                End If
                                            End If

                                            fOutputAttachmentTotalAttachments = 0
                                            strOutputAttachmentDestinationSubfoldersInfo = GetAttachmentsInfo(strAttachmentsTempFolder, fOutputAttachmentTotalAttachments)
                                            If fOutputAttachmentTotalAttachments > 0 Then
                                                If Not My.Computer.FileSystem.DirectoryExists(strOutputAttachmentDestinationFolder) Then My.Computer.FileSystem.CreateDirectory(strOutputAttachmentDestinationFolder)
                                                CopyAttachmentsToDestinationFolder(strOutputAttachmentDestinationFolder, strOutputAttachmentDestinationSubfoldersInfo, strAttachmentPrefix)
                                            End If

                                            If Not blnMergeEmailsToOnePdf Then
                                                strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")
                                            End If

                                        End If
                                    Else
                                        If Not blnMergeEmailsToOnePdf Then
                                            If strAttachmentsTempFolder <> "" Then
                                                EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Released after every entry, whether it was fetched or not.
                    mRedemption.ReleaseCOM(oItem, True)
                    oItem = Nothing
                    If blnEval And Not blnRegistered Then
                        If C > 100 Then
                            blnTrialLimitReached = True
                            Exit For
                        End If
                    End If

                    If BackgroundWorker1.CancellationPending Then Exit For
                End If
            Next
            ' The merge runs once after the loop, and only with a target path and at least one
            ' registered PDF; the embed and password steps act on the merged file.
            If blnMergeEmailsToOnePdf Then
                ''Code to do single file pdf merger
                If strPdfFile <> "" Then
                    If dicPdfsList.Count > 0 Then
                        Dim strFinalSafePdfFile As String = ""
                        strFinalSafePdfFile = PerformPDFMerger(strPdfFile)
                        If strFinalSafePdfFile <> "" Then
                            EmbedUnsupportedFilesToPdf(strFinalSafePdfFile)
                        End If
                        If strFinalSafePdfFile <> "" Then strFinalSafePdfFile = ProcessPasswordAction(strFinalSafePdfFile, False, "")
                    End If
                End If
            End If

            ' This notice has no caller flag to suppress it, unlike the one in
            ' ConvertRdoFolderToPdf.
            If blnTrialLimitReached Then

                Dim objResponse As MsgBoxResult = MsgBox("Trial Mode: Only " & 100 & " emails per folder are supported for PDF export." + vbNewLine + vbNewLine + "Once registered, this limit is removed.", MsgBoxStyle.OkCancel, "PST 2 PDF Converter")

            End If
        End If

        ' Clearing here empties colItems too, because both names refer to one dictionary. The
        ' local is then set to Nothing, while colItems keeps the empty instance.
        dicItemsToProcess.Clear()
        dicItemsToProcess = Nothing
        ' Temp folders listed in dicTempfolders during the run, the merge folder included when it
        ' is listed, are deleted here.
        ClearDeleteCacheFolders()
        Exit Sub
L1:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DocumentProcess.ProcesEmailsToPdfs")

    End Sub


    ''' <summary>
    ''' Converts the single item in objSelectedEmail. The target path comes from the shared
    ''' strOutputEmailPdfFile, and the routine also uses the shared strAttachmentsTempFolder and
    ''' strAttachmentPrefix. The target must be non-empty; otherwise nothing is converted, and in
    ''' debug mode a message is shown. After conversion, the attachment mode decides whether
    ''' attachments are combined, embedded, copied out or converted, and then the password/watermark
    ''' step runs. Temp folders are cleared at the end.
    ''' </summary>
    Public Sub ProcessEmailToPdf(ByRef BackgroundWorker1 As System.ComponentModel.BackgroundWorker, ByRef e As DoWorkEventArgs)
        If objSelectedEmail Is Nothing Then Exit Sub
        Dim strOutputPDFFile As String = ""
        Dim strPdfFile As String = ""
        Dim strArgument As String = ""

        Dim strOutputMailSubject As String = ""
        On Error GoTo L0
        If strOutputEmailPdfFile <> "" Then
            Dim itemMessageClass As String = ""
            Dim strSourceMessageFile As String
            itemMessageClass = UCase(objSelectedEmail.MessageClass)
            strOutputMailSubject = objSelectedEmail.Subject

            ' Saved by class as in the batch routines: MSG for IPM.NOTE, HTML for everything else.
            If InStr(itemMessageClass, "IPM.NOTE") > 0 Then
                strSourceMessageFile = SaveEmailToMsgFile(objSelectedEmail)
            Else
                strSourceMessageFile = SaveEmailToHtmlFile(objSelectedEmail)
            End If

            If LCase(GetExtensionNameWithoutDotFromFileName(strSourceMessageFile)) <> "msg" Then
                strOutputEmailPdfFile = ConvertParentHtmlFileToPdf(strSourceMessageFile, strOutputEmailPdfFile, strAttachmentsTempFolder, objSelectedEmail, strOutputMailSubject)
            Else
                strOutputEmailPdfFile = ConvertParentMsgFileToPdf(strSourceMessageFile, strOutputEmailPdfFile, strAttachmentsTempFolder, objSelectedEmail, strOutputMailSubject)
            End If

            ' The bookmark prefix here is simply the output file name. No uniqueness check runs,
            ' because only one item is converted.
            strAttachmentPrefix = fncGetFileName(strOutputEmailPdfFile)

            If intAttachmentType = enPDFExportMode.CombineEmailAndAttachmentsToOnePdf Or blnMergeEmailsToOnePdf Then
                AddPdfFileToDictionary(strOutputEmailPdfFile, strAttachmentPrefix)
            End If

            ' AttachmentsToPDF runs for every mode except embed and extract, mode None included.
            ' Unlike the batch routines, it does not first check that the attachment folder path
            ' is non-empty.
            If intAttachmentType <> enPDFExportMode.EmbedAttachmentToPdf And intAttachmentType <> enPDFExportMode.ExtractAttachmentSeparately Then
                strOutputPDFFile = AttachmentsToPDF(strOutputEmailPdfFile, strAttachmentsTempFolder, BackgroundWorker1, e)
            End If

            ' strFinalpdf takes the combined attachments PDF when one exists, and the email PDF
            ' otherwise. In the combined mode it is replaced by the final file name.
            Dim strFinalpdf As String = ""
            If strOutputPDFFile <> "" Then
                If My.Computer.FileSystem.FileExists(strOutputPDFFile) Then
                    strFinalpdf = strOutputPDFFile
                End If
            Else
                If My.Computer.FileSystem.FileExists(strOutputEmailPdfFile) Then
                    strFinalpdf = strOutputEmailPdfFile
                End If
            End If

            ' Combined mode: unsupported files are embedded into the email PDF, then the password
            ' step runs with True as its second argument. In debug mode a message reports when the
            ' target already exists at this point.
            If intAttachmentType = enPDFExportMode.CombineEmailAndAttachmentsToOnePdf Then
                If strOutputEmailPdfFile <> "" Then
                    If blnDebugMode Then
                        If My.Computer.FileSystem.FileExists(strOutputEmailPdfFile) Then
                            MsgBox("Error 104 - OriginDestinationFile exists before sanitized action '" & strOutputEmailPdfFile & "'")
                        End If
                    End If

                    If strOutputEmailPdfFile <> "" Then
                        EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                        strOutputEmailPdfFile = mPdfMerger.ProcessPasswordAction(strOutputEmailPdfFile, True, "")
                    End If
                    strFinalpdf = fncGetFileName(strOutputEmailPdfFile)
                End If
            Else
                ' In the other modes, embedding and copying need a temp folder; without one, only
                ' the password steps below run.
                If strAttachmentsTempFolder <> "" Then
                    If intAttachmentType = enPDFExportMode.EmbedAttachmentToPdf Then
                        If strOutputEmailPdfFile <> "" Then
                            Dim intAttachmentCount As Integer = 0
                            intAttachmentCount = LoadAttachmentFilesToDictionary(strAttachmentsTempFolder, strAttachmentPrefix)
                            If intAttachmentCount > 0 Then
                                EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                            End If
                        End If
                    ElseIf intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately Then
                        Dim strOutputAttachmentDestinationSubfoldersInfo() As String
                        Dim strOutputAttachmentDestinationFolder As String = ""
                        Dim fOutputAttachmentTotalAttachments As Integer = 0

                        strOutputAttachmentDestinationFolder = fncGetFolderPath(strOutputEmailPdfFile)
                        ' The attachment total is read before the destination folder is adjusted.
                        ' Copying happens only when the total is above zero.
                        strOutputAttachmentDestinationSubfoldersInfo = GetAttachmentsInfo(strAttachmentsTempFolder, fOutputAttachmentTotalAttachments)
                        If fOutputAttachmentTotalAttachments > 0 Then
                            If objGlobalSettings.intOutputToSubFolder Then
                                Dim strAttachmentDestination As String = ""
                                Dim strFileNameWithoutExtension As String = ""
                                strFileNameWithoutExtension = GetFileNameWithoutExtension(GetFolderNameFromPath(strOutputEmailPdfFile))

                                strAttachmentDestination = fncClearEndSlash(strOutputAttachmentDestinationFolder) & "\" & strFileNameWithoutExtension
                                strAttachmentDestination = GetTruncatedFullFolderPath(strAttachmentDestination, Len("_Attachments"))
                                strOutputAttachmentDestinationFolder = fncClearEndSlash(strAttachmentDestination) & "_Attachments"
                            End If
                            CopyAttachmentsToDestinationFolder(strOutputAttachmentDestinationFolder, strOutputAttachmentDestinationSubfoldersInfo, strAttachmentPrefix)
                        End If

                    Else
                        If intAttachmentType = enPDFExportMode.CombineAttachmentsToOnePdf Then
                            If My.Computer.FileSystem.FileExists(strOutputPDFFile) Then
                                EmbedUnsupportedFilesToPdf(strOutputPDFFile)
                            Else
                                EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                            End If
                        Else
                            EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                        End If


                    End If
                End If

                ' In the modes other than combined, the email PDF always gets the password step.
                ' Then either the combined attachments PDF or each attachment PDF gets it,
                ' depending on the mode.
                strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")

                If intAttachmentType = enPDFExportMode.CombineAttachmentsToOnePdf Then
                    strOutputPDFFile = ProcessPasswordAction(strOutputPDFFile, False, "")
                ElseIf intAttachmentType = enPDFExportMode.AttachmentToPdf Then

                    If dicPdfsList.Count > 0 Then
                        SanitizeAttachmentPasswordProtecedPdfAttachments()

                        For Each cPdfConvert As cPdf In dicPdfsList.Values
                            If cPdfConvert.PdfPath <> "" Then
                                ProcessPasswordAction(cPdfConvert.PdfPath, False, "")
                            End If
                        Next
                    End If
                End If
            End If

            ' Runs whichever mode branch was taken, but is skipped when the target path was empty.
            ClearDeleteCacheFolders()
        Else
            If blnDebugMode Then
                MsgBox("Error 105 - OriginDestinationFile is empty '" & strOutputEmailPdfFile & "'")
            End If
        End If

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DocumentProcess.ProcessEmailToPdf")

    End Sub


    ''' <summary>
    ''' Converts the basket. An entry is either a message in a PST, fetched by entry ID and store ID
    ''' through the session for its PstAccount, or, when PstAccount is empty, a file on disk
    ''' converted by mExportToWordApp.ConvertFileToPdf. Messages go through the same save, name,
    ''' convert and attachment-mode steps as the other batch routines. With blnMergeEmailsToOnePdf,
    ''' per-item PDFs go to a temp folder and the merge is written to strOnePdfName in the
    ''' destination.
    ''' </summary>
    Public Sub ProcesBasketToPdf(ByRef BackgroundWorker1 As System.ComponentModel.BackgroundWorker, ByRef e As DoWorkEventArgs)
        If objGlobalSettings Is Nothing Then Exit Sub

        Dim X As Integer = 0
        Dim C As Integer = 0
        Dim strOutputEmailPdfFile As String = ""
        Dim strPdfFile As String = ""
        Dim strAttachmentsTempFolder As String = ""
        Dim strFinalEmailPdf As String = ""
        Dim strDefaultFileNameString As String = ""
        Dim blnPasswordLimit As Boolean = False
        Dim strTriPane As String = ""
        Dim bolAttachmentConversionToPDFRequired As Boolean = True
        Dim strOutputPDFFile As String = ""

        Dim strWorkingStatusText As String
        Dim itemCount As Integer = 0
        Dim strSourceMessageFile As String = ""
        Dim strDefaultFilename As String = ""
        Dim oItem As Object = Nothing

        Dim intPagesCount As Integer = 0
        Dim strOutputEmailPdfFolder As String = ""
        Dim blnTrialLimitReached As Boolean = False

        On Error GoTo L1
        ' strPdfFile is still empty at this point, so in merge mode the final path is always
        ' strOnePdfName under the destination. Only the local output folder switches to a temp
        ' folder; strPdfDestinationFolder itself is not changed.
        If blnMergeEmailsToOnePdf Then
            If strPdfFile = "" Then
                strPdfFile = fncClearEndSlash(strPdfDestinationFolder) & "\" & strOnePdfName & ".pdf"
            Else
                strOnePdfName = GetFileNameWithoutExtension(fncGetFileName(strPdfFile))
            End If
            strOutputEmailPdfFolder = fncClearEndSlash(GetWindowsTempPTPCSubFolder())
        Else
            strOutputEmailPdfFolder = strPdfDestinationFolder
        End If

        ' Each pass stops with a trial notice past 100 entries, and messages and files count
        ' toward the same total.
        itemCount = colBasketItems.Count

        If itemCount > 0 Then
            Dim objBasketItem As sBasketItem
            Dim strDefaultName1 As String = ""
            Dim strDefaultName2 As String = ""
            Dim strDefaultName3 As String = ""
            Dim strDefaultName4 As String = ""
            Dim strDefaultName5 As String = ""
            Dim strOutputPdfFileSeparator1 As String = ""
            Dim strOutputPdfFileSeparator2 As String = ""
            Dim strOutputPdfFileSeparator3 As String = ""
            Dim strOutputPdfFileSeparator4 As String = ""
            Dim strBatchPDFFileName As String = ""
            Dim itemMessageClass As String = ""
            For Each objBasketItem In colBasketItems.Values
                If (BackgroundWorker1.CancellationPending) Then
                    e.Cancel = True
                    Exit For
                Else
                    C += 1

                    If objBasketItem.PstAccount <> "" Then
                        ' When PstAccount has no session in the collection, the previous
                        ' objRdoSession is used. A failed fetch leaves oItem Nothing, and the
                        ' entry is skipped but still counted.
                        If (objRdoSessionCollection.Contains(objBasketItem.PstAccount)) Then objRdoSession = objRdoSessionCollection(objBasketItem.PstAccount)

                        If objRdoSession IsNot Nothing Then
                            On Error Resume Next
                            oItem = objRdoSession.GetMessageFromID(objBasketItem.EntryIDOrFilePath, objBasketItem.PstFolderStoreID)
                            Err.Clear()
                        End If

                        On Error GoTo L1
                        If oItem IsNot Nothing Then
                            itemMessageClass = UCase(oItem.MessageClass)
                            If InStr(itemMessageClass, "IPM.APPOINTMENT") > 0 Or InStr(itemMessageClass, "IPM.SCHEDULE") > 0 Or InStr(itemMessageClass, "IPM.MEETING") > 0 Then
                                strDefaultName1 = objGlobalSettings.strDefaultNameAppointment1
                                strDefaultName2 = objGlobalSettings.strDefaultNameAppointment2
                                strDefaultName3 = objGlobalSettings.strDefaultNameAppointment3
                                strDefaultName4 = objGlobalSettings.strDefaultNameAppointment4
                                strDefaultName5 = objGlobalSettings.strDefaultNameAppointment5
                                strOutputPdfFileSeparator1 = objGlobalSettings.strDefaultNameSeparatorAppointment
                                strOutputPdfFileSeparator2 = objGlobalSettings.strDefaultNameSeparatorAppointment2
                                strOutputPdfFileSeparator3 = objGlobalSettings.strDefaultNameSeparatorAppointment3
                                strOutputPdfFileSeparator4 = objGlobalSettings.strDefaultNameSeparatorAppointment4
                            ElseIf InStr(itemMessageClass, "IPM.TASK") > 0 Then
                                strDefaultName1 = objGlobalSettings.strDefaultNameTask1
                                strDefaultName2 = objGlobalSettings.strDefaultNameTask2
                                strDefaultName3 = objGlobalSettings.strDefaultNameTask3
                                strDefaultName4 = objGlobalSettings.strDefaultNameTask4
                                strDefaultName5 = objGlobalSettings.strDefaultNameTask5
                                strOutputPdfFileSeparator1 = objGlobalSettings.strDefaultNameSeparatorTask
                                strOutputPdfFileSeparator2 = objGlobalSettings.strDefaultNameSeparatorTask2
                                strOutputPdfFileSeparator3 = objGlobalSettings.strDefaultNameSeparatorTask3
                                strOutputPdfFileSeparator4 = objGlobalSettings.strDefaultNameSeparatorTask4
                            Else
                                strDefaultName1 = objGlobalSettings.strDefaultNameMail1
                                strDefaultName2 = objGlobalSettings.strDefaultNameMail2
                                strDefaultName3 = objGlobalSettings.strDefaultNameMail3
                                strDefaultName4 = objGlobalSettings.strDefaultNameMail4
                                strDefaultName5 = objGlobalSettings.strDefaultNameMail5
                                strOutputPdfFileSeparator1 = objGlobalSettings.strDefaultNameSeparatorMail
                                strOutputPdfFileSeparator2 = objGlobalSettings.strDefaultNameSeparatorMail2
                                strOutputPdfFileSeparator3 = objGlobalSettings.strDefaultNameSeparatorMail3
                                strOutputPdfFileSeparator4 = objGlobalSettings.strDefaultNameSeparatorMail4
                            End If

                            If strDefaultName1 = "" Then strDefaultName1 = "Subject"
                            bolAttachmentConversionToPDFRequired = False

                            strDefaultFileNameString = ""
                            strAttachmentsTempFolder = ""
                            strOutputEmailPdfFile = ""
                            strAttachmentPrefix = ""
                            strOutputPDFFile = ""
                            intPagesCount = 0

                            strDefaultFileNameString = GetValidWindowsFileName(oItem.Subject)
                            strWorkingStatusText = "Emails : " & C & " of " & itemCount
                            BackgroundWorker1.ReportProgress(C, New ControlWithText(strWorkingStatusText, itemCount, ControlWithText.eStatusBar.eEmail, "Converting to PDF ...", strDefaultFileNameString))

                            If InStr(itemMessageClass, "IPM.NOTE") > 0 Then
                                strSourceMessageFile = SaveEmailToMsgFile(oItem)
                            Else
                                strSourceMessageFile = SaveEmailToHtmlFile(oItem)
                            End If

                            ' There is no fallback name here. When the pattern gives an empty
                            ' string, strOutputEmailPdfFile stays empty and the conversion steps
                            ' below are skipped for this item.
                            strBatchPDFFileName = mDeriveNameFromOutlookItem.GetBatchDefaultNameForDocument(oItem, strDefaultName1, strDefaultName2, strDefaultName3, strDefaultName4, strDefaultName5, strOutputPdfFileSeparator1, strOutputPdfFileSeparator2, strOutputPdfFileSeparator3, strOutputPdfFileSeparator4)

                            If strBatchPDFFileName <> "" Then
                                strOutputEmailPdfFile = fncClearEndSlash(strOutputEmailPdfFolder) & "\" & GetValidWindowsFileName(strBatchPDFFileName) & ".pdf"
                                strOutputEmailPdfFile = GetTruncatedFullFilePath200(strOutputEmailPdfFile)
                                If My.Computer.FileSystem.FileExists(strOutputEmailPdfFile) Then
                                    strOutputEmailPdfFile = GetFileNamePathAfterOverwritePolicy(strOutputEmailPdfFile)
                                End If
                                strAttachmentPrefix = GetUniqueBookmarkName(GetValidWindowsFileName(strBatchPDFFileName))
                            End If

                            If My.Computer.FileSystem.FileExists(strSourceMessageFile) Then
                                If intAttachmentType <> enPDFExportMode.None Then
                                    bolAttachmentConversionToPDFRequired = True
                                Else
                                    bolAttachmentConversionToPDFRequired = False
                                End If
                            End If

                            If My.Computer.FileSystem.FileExists(strSourceMessageFile) Then
                                If strOutputEmailPdfFile <> "" Then
                                    If intAttachmentType = enPDFExportMode.CombineEmailAndAttachmentsToOnePdf Then
                                        If Not blnMergeEmailsToOnePdf Then
                                            If bolAttachmentConversionToPDFRequired = True Then
                                                blnPasswordLimit = True
                                            End If
                                        End If
                                    End If

                                    If LCase(GetExtensionNameWithoutDotFromFileName(strSourceMessageFile)) <> "msg" Then
                                        strOutputEmailPdfFile = ConvertParentHtmlFileToPdf(strSourceMessageFile, strOutputEmailPdfFile, strAttachmentsTempFolder, oItem, strDefaultFileNameString)
                                    Else
                                        strOutputEmailPdfFile = ConvertParentMsgFileToPdf(strSourceMessageFile, strOutputEmailPdfFile, strAttachmentsTempFolder, oItem, strDefaultFileNameString)
                                    End If

                                    If My.Computer.FileSystem.FileExists(strOutputEmailPdfFile) Then
                                        If intAttachmentType = enPDFExportMode.CombineEmailAndAttachmentsToOnePdf Or blnMergeEmailsToOnePdf Then
                                            AddPdfFileToDictionary(strOutputEmailPdfFile, strAttachmentPrefix)
                                        End If
                                    End If

                                    ' The same mode dispatch as in ProcesEmailsToPdfs, including
                                    ' blnPasswordLimit, which stays set once a combined item has
                                    ' been seen.
                                    If intAttachmentType <> enPDFExportMode.EmbedAttachmentToPdf And intAttachmentType <> enPDFExportMode.ExtractAttachmentSeparately Then
                                        If bolAttachmentConversionToPDFRequired Then
                                            If strAttachmentsTempFolder <> "" Then
                                                strOutputPDFFile = AttachmentsToPDF(strOutputEmailPdfFile, strAttachmentsTempFolder, BackgroundWorker1, e)
                                            End If

                                            If strOutputPDFFile = ".PASSWORD" Then strOutputPDFFile = ""

                                            If blnPasswordLimit And Not blnMergeEmailsToOnePdf Then
                                                If Not strOutputEmailPdfFile = "" Then
                                                    If strAttachmentsTempFolder <> "" Then
                                                        EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                                                    End If
                                                    strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, True, "")
                                                End If
                                            Else
                                                If intAttachmentType = enPDFExportMode.AttachmentToPdf And Not blnMergeEmailsToOnePdf Then
                                                    If strAttachmentsTempFolder <> "" Then
                                                        EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                                                    End If
                                                    strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")

                                                    If dicPdfsList.Count > 0 Then
                                                        SanitizeAttachmentPasswordProtecedPdfAttachments()

                                                        For Each cPdfConvert As cPdf In dicPdfsList.Values
                                                            If cPdfConvert.PdfPath <> "" Then
                                                                ProcessPasswordAction(cPdfConvert.PdfPath, False, "")
                                                            End If
                                                        Next
                                                    End If
                                                ElseIf intAttachmentType = enPDFExportMode.CombineAttachmentsToOnePdf And Not blnMergeEmailsToOnePdf Then
                                                    If strOutputPDFFile <> "" Then
                                                        If My.Computer.FileSystem.FileExists(strOutputPDFFile) Then
                                                            If strAttachmentsTempFolder <> "" Then
                                                                EmbedUnsupportedFilesToPdf(strOutputPDFFile)
                                                            End If
                                                            strOutputPDFFile = ProcessPasswordAction(strOutputPDFFile, False, "")
                                                            strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")
                                                        End If
                                                    Else
                                                        If strAttachmentsTempFolder <> "" Then
                                                            EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                                                        End If
                                                        strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")
                                                    End If
                                                End If
                                            End If
                                        Else
                                            If Not blnMergeEmailsToOnePdf Then
                                                strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")
                                            End If
                                        End If
                                    Else
                                        If intAttachmentType = enPDFExportMode.EmbedAttachmentToPdf Then
                                            If strOutputEmailPdfFile <> "" Then
                                                Dim intAttachmentCount As Integer = 0
                                                intAttachmentCount = LoadAttachmentFilesToDictionary(strAttachmentsTempFolder, strAttachmentPrefix)

                                                If Not blnMergeEmailsToOnePdf Then
                                                    If intAttachmentCount > 0 Then
                                                        EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                                                    End If
                                                    strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")
                                                End If
                                            End If
                                        ElseIf intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately Then
                                            If strOutputEmailPdfFile <> "" Then
                                                Dim strOutputAttachmentDestinationSubfoldersInfo() As String = Nothing
                                                Dim strOutputAttachmentDestinationFolder As String = ""
                                                Dim fOutputAttachmentTotalAttachments As Integer = 0

                                                If blnMergeEmailsToOnePdf Then
                                                    strOutputAttachmentDestinationFolder = fncGetFolderPath(strPdfFile)
                                                    Dim strOnePdfWrite As String = ""
                                                    Dim strAttachmentDestination As String = ""

                                                    strOnePdfWrite = GetFileNameWithoutExtension(strOnePdfName)
                                                    strAttachmentDestination = fncClearEndSlash(strOutputAttachmentDestinationFolder) & "\" & strOnePdfWrite
                                                    strAttachmentDestination = GetTruncatedFullFolderPath(strAttachmentDestination, Len("_Attachments"))
                                                    strOutputAttachmentDestinationFolder = fncClearEndSlash(strAttachmentDestination) & "_Attachments"
                                                Else
                                                    strOutputAttachmentDestinationFolder = fncGetFolderPath(strOutputEmailPdfFile)

                                                    If objGlobalSettings.intOutputToSubFolder Then
                                                        Dim strAttachmentDestination As String = ""
                                                        Dim strFileNameWithoutExtension As String = ""
                                                        strFileNameWithoutExtension = GetFileNameWithoutExtension(GetFolderNameFromPath(strOutputEmailPdfFile))

                                                        strAttachmentDestination = fncClearEndSlash(strOutputAttachmentDestinationFolder) & "\" & strFileNameWithoutExtension
                                                        strAttachmentDestination = GetTruncatedFullFolderPath(strAttachmentDestination, Len("_Attachments"))
                                                        strOutputAttachmentDestinationFolder = fncClearEndSlash(strAttachmentDestination) & "_Attachments"
                                                    End If
                                                End If

                                                fOutputAttachmentTotalAttachments = 0
                                                strOutputAttachmentDestinationSubfoldersInfo = GetAttachmentsInfo(strAttachmentsTempFolder, fOutputAttachmentTotalAttachments)
                                                If fOutputAttachmentTotalAttachments > 0 Then
                                                    If Not My.Computer.FileSystem.DirectoryExists(strOutputAttachmentDestinationFolder) Then My.Computer.FileSystem.CreateDirectory(strOutputAttachmentDestinationFolder)
                                                    CopyAttachmentsToDestinationFolder(strOutputAttachmentDestinationFolder, strOutputAttachmentDestinationSubfoldersInfo, strAttachmentPrefix)
                                                End If

                                                If Not blnMergeEmailsToOnePdf Then
                                                    strOutputEmailPdfFile = ProcessPasswordAction(strOutputEmailPdfFile, False, "")
                                                End If

                                            End If
                                        Else
                                            If Not blnMergeEmailsToOnePdf Then
                                                If strAttachmentsTempFolder <> "" Then
                                                    EmbedUnsupportedFilesToPdf(strOutputEmailPdfFile)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        mRedemption.ReleaseCOM(oItem, True)
                        oItem = Nothing
                    Else
                        ' File entries: the PDF goes into the output folder under the source's
                        ' base name plus ".pdf". The status line uses strDefaultFileNameString,
                        ' which still holds the value from the most recent message entry, or an
                        ' empty string.
                        If My.Computer.FileSystem.FileExists(objBasketItem.EntryIDOrFilePath) Then

                            Dim strOutputFile As String = ""
                            strWorkingStatusText = "Emails : " & C & " of " & itemCount
                            BackgroundWorker1.ReportProgress(C, New ControlWithText(strWorkingStatusText, itemCount, ControlWithText.eStatusBar.eEmail, strDefaultFileNameString, ""))

                            strOutputFile = mFileHandling.fncGetFileName(objBasketItem.EntryIDOrFilePath)
                            strOutputEmailPdfFile = fncClearEndSlash(strOutputEmailPdfFolder) & "\" & mFileHandling.GetFileNameWithoutExtension(objBasketItem.EntryIDOrFilePath) & ".pdf"

                            strOutputEmailPdfFile = mExportToWordApp.ConvertFileToPdf(objBasketItem.EntryIDOrFilePath, strOutputEmailPdfFile)

                        End If
                    End If

                    If blnEval And Not blnRegistered Then
                        If C > 100 Then
                            blnTrialLimitReached = True
                            Exit For
                        End If
                    End If

                    If BackgroundWorker1.CancellationPending Then Exit For
                End If
            Next

            ' The merge runs whenever a target path exists. The embed and password steps run only
            ' when PerformPDFMerger returns a path.
            If blnMergeEmailsToOnePdf Then
                ''Code to do single file pdf merger
                If strPdfFile <> "" Then
                    Dim strSafePdfFile As String = ""
                    strSafePdfFile = PerformPDFMerger(strPdfFile)
                    If strSafePdfFile <> "" Then
                        EmbedUnsupportedFilesToPdf(strSafePdfFile)
                    End If
                    If strSafePdfFile <> "" Then strSafePdfFile = ProcessPasswordAction(strSafePdfFile, False, "")
                End If
            End If

            If blnTrialLimitReached Then
                Dim objResponse As MsgBoxResult = MsgBox("Trial Mode: Only " & 100 & " emails and files are supported for PDF export." + vbNewLine + vbNewLine + "Once registered, this limit is removed.", MsgBoxStyle.OkCancel, "PST 2 PDF Converter")
            End If
        End If

        ClearDeleteCacheFolders()
        Exit Sub
L1:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mMain.ProcesBasketToPdf")

    End Sub

    ''' <summary>
    ''' Registers an existing PDF for merging under its path with any trailing ".PASSWORD" removed,
    ''' so each real file is listed once; the stored PdfPath keeps the path as given. The bookmark
    ''' is the current PstFolderPrefix plus the given name. When the name equals the prefix itself,
    ''' the prefix without its last three characters is used. Example: prefix "Inbox.folder---" with
    ''' name "Invoice" gives "Inbox.folder---Invoice", and name "Inbox.folder---" gives
    ''' "Inbox.folder". With an empty prefix, the name is used as it is.
    ''' </summary>
    Public Sub AddPdfFileToDictionary(ByVal PdfPath As String, ByVal strPdfBookmark As String)
        On Error GoTo L0
        Dim newPdfPath As String = ""
        If Right(PdfPath, Len(".PASSWORD")) = ".PASSWORD" Then
            newPdfPath = Replace(PdfPath, ".PASSWORD", "")
        Else
            newPdfPath = PdfPath
        End If

        ' The existence check and the duplicate check both use the stripped path. A name with the
        ' ".PASSWORD" suffix is accepted when the file without the suffix exists, and a second
        ' call for the same file is ignored.
        If My.Computer.FileSystem.FileExists(newPdfPath) Then
            If Not dicPdfsList.ContainsKey(newPdfPath) Then
                Dim objcPDF As New cPdf
                objcPDF.PdfPath = PdfPath
                If strPdfBookmark <> PstFolderPrefix Then
                    objcPDF.pdfBookmark = PstFolderPrefix & strPdfBookmark
                Else
                    If PstFolderPrefix <> "" Then
                        objcPDF.pdfBookmark = Left(PstFolderPrefix, Len(PstFolderPrefix) - 3)
                    Else
                        objcPDF.pdfBookmark = strPdfBookmark
                    End If
                End If
                dicPdfsList.Add(newPdfPath, objcPDF)
            End If
        End If

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description & vbNewLine & vbNewLine & "PdfPath=" & PdfPath & vbNewLine & vbNewLine & "PdfBookmark=" & strPdfBookmark, Err.Number, Erl, "AddToMergingList.AddPdfFileToDictionary")


    End Sub
    ''' <summary>
    ''' Queues an existing file for embedding, keyed by its full path so each file is queued once,
    ''' with ".folder" removed from its description. Example: "Inbox.folder---Invoice" is stored as
    ''' "Inbox---Invoice". Missing files are ignored.
    ''' </summary>
    Public Sub AddUnsupportedFileToDictionary(ByVal FilePath As String, ByVal FileDescription As String)
        On Error GoTo L0

        If My.Computer.FileSystem.FileExists(FilePath) Then
            If Not dicFilesToBeEmbeddedToPdf.ContainsKey(FilePath) Then
                dicFilesToBeEmbeddedToPdf.Add(FilePath, Replace(FileDescription, ".folder", ""))
            End If
        End If

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description & vbNewLine & vbNewLine & "PdfPath=" & FilePath & vbNewLine & vbNewLine & "PdfBookmark=" & FileDescription, Err.Number, Erl, "AddToMergingList.AddUnsupportedFileToDictionary")

    End Sub


    ''' <summary>
    ''' Deletes every path listed in dicTempfolders: as a file when a file of that name exists, and
    ''' as a folder otherwise. Then it empties the list. An error jumps to the handler before Clear,
    ''' so all entries stay listed for the next call.
    ''' </summary>
    Private Sub ClearDeleteCacheFolders()
        On Error GoTo L0
        Dim strTempfolder As String

        If dicTempfolders.Count > 0 Then
            For Each strTempfolder In dicTempfolders
                If My.Computer.FileSystem.FileExists(strTempfolder) Then
                    DeleteFileIOWithoutConfirmation(strTempfolder)
                Else
                    DeleteFolderRobust(strTempfolder)
                End If
            Next
        End If

        dicTempfolders.Clear()

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DocumentProcess.ClearDeleteCacheFolders")
    End Sub
    ''' <summary>
    ''' Queues the files directly inside the attachment folder for embedding, each described by
    ''' strPrefix, and skips names containing "Untitled Attachment" (matched with exact case). The
    ''' return value is the total number of files, skipped ones included. Example: a folder holding
    ''' "a.docx", "b.xlsx" and "Untitled Attachment 1.txt" queues two files and returns 3. A missing
    ''' folder returns 0, and subfolders are not searched.
    ''' </summary>
    Public Function LoadAttachmentFilesToDictionary(ByVal strAttachmentFolderPath As String, Optional ByVal strPrefix As String = "") As Integer
        On Error GoTo L0
        Dim X As Integer = 0

        If My.Computer.FileSystem.DirectoryExists(strAttachmentFolderPath) Then
            Dim objDirectoryInfo As DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(strAttachmentFolderPath)

            If objDirectoryInfo IsNot Nothing Then
                X = objDirectoryInfo.GetFiles.Count
                For Each objFileInfo As FileInfo In objDirectoryInfo.GetFiles
                    If InStr(objFileInfo.Name, "Untitled Attachment", CompareMethod.Binary) = 0 Then
                        AddUnsupportedFileToDictionary(objFileInfo.FullName, strPrefix)
                    End If
                Next
            End If
        End If

        Return X
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mMain.LoadAttachmentFilesToDictionary")

    End Function
    ''Collect the attachment files to be copied to the destination path
    Public Function GetAttachmentsInfo(ByVal strAttachmentFolderPath As String, Optional ByRef intTotalAttachments As Integer = 0)
        ' Returns the full paths of the folder's files, leaving out names that contain "Untitled
        ' Attachment", as a string array split from a newline-joined list. intTotalAttachments
        ' receives the count of all files, skipped ones included. Callers decide whether to copy
        ' from that count, not from the array length. With no declared return type the function
        ' returns Object; the normal path returns the String array from Split.
        On Error GoTo L0
        Dim strFinalAttachment As String = ""
        Dim N As Integer = 0

        If My.Computer.FileSystem.DirectoryExists(strAttachmentFolderPath) Then
            Dim objDirectoryInfo As DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(strAttachmentFolderPath)
            If objDirectoryInfo IsNot Nothing Then

                N = objDirectoryInfo.GetFiles.Count
                For Each objFileInfo As FileInfo In objDirectoryInfo.GetFiles
                    If InStr(objFileInfo.Name, "Untitled Attachment") = 0 Then
                        If strFinalAttachment = "" Then
                            strFinalAttachment = objFileInfo.FullName
                        Else
                            strFinalAttachment = strFinalAttachment & vbNewLine & objFileInfo.FullName
                        End If
                    End If
                Next

            End If
        End If

        intTotalAttachments = N
        Return Split(strFinalAttachment, vbNewLine)
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DocumentProcess.GetAttachmentsInfo")

    End Function

    ''' <summary>
    ''' Turns a folder path into the caption used as PstFolderPrefix. Double backslashes are
    ''' removed, one trailing backslash is ensured, and every backslash becomes ".folder---".
    ''' Example: "Inbox\Work" becomes "Inbox\Work\" and then "Inbox.folder---Work.folder---".
    ''' AddUnsupportedFileToDictionary removes the ".folder" parts again, and AddPdfFileToDictionary
    ''' drops the final "---" when the caption is used alone.
    ''' </summary>
    Private Function GetPstFolderCaption(ByVal strPstPath As String) As String
        Dim strPstFolderCaption As String = strPstPath

        strPstFolderCaption = Replace(strPstFolderCaption, "\\", "")
        strPstFolderCaption = fncClearEndSlash(strPstFolderCaption) & "\"
        strPstFolderCaption = Replace(strPstFolderCaption, "\", ".folder---")
        Return strPstFolderCaption

    End Function

    ''' <summary>
    ''' Looks up the selected watermark, security and Bates names in objGlobalSettings. It starts
    ''' from new default objects each time, so an empty or unknown name leaves the defaults in
    ''' place. It then sets blnPasswordOrWatermarkAction from the result. The shared PDFWatermark,
    ''' PDFSecurity and PDFBates objects are replaced on every call. The watermark name is looked up
    ''' without trimming, while the security and Bates names are trimmed first.
    ''' </summary>
    Public Sub InitializeWatermarkSecurity()
        On Error GoTo L0
        Dim strPassword As String = ""

        PDFWatermark = New cWatermark

        If Trim(selectedWatermark) <> "" Then
            If objGlobalSettings.Watermarks.dicList.ContainsKey(selectedWatermark) Then
                PDFWatermark = objGlobalSettings.Watermarks.dicList.Item(selectedWatermark)
            End If
        End If

        PDFSecurity = New cSecurity
        If Trim(selectedSecurity) <> "" Then
            If objGlobalSettings.Securitys.dicList.ContainsKey(Trim(selectedSecurity)) Then
                PDFSecurity = objGlobalSettings.Securitys.dicList.Item(Trim(selectedSecurity))
            End If
        End If


        PDFBates = New cBate
        If Trim(selectedBates) <> "" Then
            If objGlobalSettings.Bates.dicList.ContainsKey(Trim(selectedBates)) Then
                PDFBates = objGlobalSettings.Bates.dicList.Item(Trim(selectedBates))
            End If
        End If


        ' The watermark is checked first; the password check runs only when no watermark applies.
        blnPasswordOrWatermarkAction = IsPasswordProtectOrWatermarkRequired()

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mMain.InitializeWatermarkSecurity")
    End Sub

    ''' <summary>
    ''' Returns the default False when the handler path is taken, because isRequired is returned
    ''' only on the normal path.
    ''' </summary>
    Private Function IsPasswordProtectOrWatermarkRequired() As Boolean
        On Error GoTo L0

        Dim isRequired As Boolean = False

        isRequired = IsWatermarkApplied()
        If Not isRequired Then
            isRequired = mPdfMerger.IsPasswordApplied()
        End If

        Return isRequired
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsPasswordProtectOrWatermarkRequired")
    End Function

    ''' <summary>
    ''' Returns True for an image watermark with a non-empty image path, or for a text watermark
    ''' whose lines, joined with newlines and trimmed, are not empty. Any other type, or an empty
    ''' value, returns the default False. It needs PDFWatermark to be set, as
    ''' InitializeWatermarkSecurity does; reading it while it is Nothing raises an error into the
    ''' handler.
    ''' </summary>
    Public Function IsWatermarkApplied() As Boolean
        On Error GoTo L1


        If PDFWatermark.WatermarkType = enWatermarkType.Image Then
            If PDFWatermark.WatermarkImagePath <> "" Then
                IsWatermarkApplied = True
                Exit Function
            End If
        End If

        If PDFWatermark.WatermarkType = enWatermarkType.Text Then
            If PDFWatermark.watermarkText IsNot Nothing Then
                Dim strText As String = Trim(String.Join(vbNewLine, PDFWatermark.watermarkText))
                If strText <> "" Then
                    IsWatermarkApplied = True
                    Exit Function
                End If
            End If
        End If
        Exit Function
L1:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsWatermarkApplied")
    End Function

    ''' <summary>
    ''' Tags are pipe-separated. This function returns field 4, and its siblings return field 3
    ''' (store ID), field 2 (path), field 1 (name) and field 0 (file). A tag without any "|" returns
    ''' Nothing. Example: for "F|N|M|S|E" this returns "E". A tag with at least one pipe but fewer
    ''' than five fields raises an index error into the handler.
    ''' </summary>
    Public Function GetPstFolderEntryIDFromTag(ByVal strTag As String) As String
        On Error GoTo L0
        Dim arrPstFolderFields() As String = Split(strTag, "|")
        If arrPstFolderFields.Count > 1 Then
            Return arrPstFolderFields(4)
        End If
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.GetPstFolderEntryIDFromTag")
    End Function
    ''' <summary>
    ''' Field 3 of the tag. ProcessMailboxToPdf passes it, with the entry ID, to GetFolderFromID
    ''' when the lookup by path fails.
    ''' </summary>
    Public Function GetPstFolderStoreIDFromTag(ByVal strTag As String) As String
        On Error GoTo L0

        Dim arrPstFolderFields() As String = Split(strTag, "|")

        If arrPstFolderFields.Count > 1 Then
            Return arrPstFolderFields(3)
        End If
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.GetPstFolderStoreIDFromTag")
    End Function

    ''' <summary>
    ''' Field 2 of the tag. ProcessMailboxToPdf uses it as the MAPI path for GetFolderFromPath and
    ''' for building captions.
    ''' </summary>
    Public Function GetPstFolderPathFromTag(ByVal strTag As String) As String
        On Error GoTo L0

        Dim arrPstFolderFields() As String = Split(strTag, "|")

        If arrPstFolderFields.Count > 1 Then
            Return arrPstFolderFields(2)
        End If
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.GetFolderPathFromTag")
    End Function
    ''' <summary>
    ''' Field 1 of the tag. For a PST root tag, ProcessMailboxToPdf treats it as the PST file name
    ''' and removes ".pst" to get the mailbox segment of the path.
    ''' </summary>
    Public Function GetPstFolderNameFromTag(ByVal strTag As String) As String
        On Error GoTo L0

        Dim arrPstFolderFields() As String = Split(strTag, "|")

        If arrPstFolderFields.Count > 1 Then
            Return arrPstFolderFields(1)
        End If
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.GetPstFolderNameFromTag")
    End Function

    ''' <summary>
    ''' Field 0 of the tag, read under the same two-field rule as the other tag readers.
    ''' </summary>
    Public Function GetPstFilePathFromTag(ByVal strTag As String) As String
        On Error GoTo L0
        Dim arrPstFolderFields() As String = Split(strTag, "|")
        If arrPstFolderFields.Count > 1 Then
            Return arrPstFolderFields(0)
        End If
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.GetPstFilePathFromTag")
    End Function

    ''' <summary>
    ''' Shows the settings dialog modally on the given tab index and returns once it closes.
    ''' </summary>
    Public Sub subShowSettings(ByVal intTab As Integer)

        On Error GoTo L0

        Dim frmSet As fSettings = New fSettings
        frmSet.intTab = intTab
        frmSet.ShowDialog()
        frmSet = Nothing
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileOI.subShowSettings")
    End Sub
    ''' <summary>
    ''' Opens the manual from the application folder through the shell when the file exists.
    ''' Otherwise it does nothing and shows no message.
    ''' </summary>
    Public Sub OpenHelpPDFFile()
        On Error GoTo L0
        Dim strHelpPDF As String = fncClearEndSlash(GetAppFolderPath()) & "\PstToPdfManual.pdf"
        If My.Computer.FileSystem.FileExists(strHelpPDF) Then
            mFileHandling.ExecuteShell(strHelpPDF)
        End If
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Toolbar.cmdHelpTopics.Click")
    End Sub
    ''' <summary>
    ''' Sets an open-state image for a tree node's selected state. Known keys map to the same key
    ''' plus "-open", for example "folder" to "folder-open"; any other key is reused unchanged.
    ''' </summary>
    Public Sub setSelectedNodeImage(ByVal objNode As TreeNode)
        On Error GoTo L7
        Dim strImageKey As String = ""
        Select Case objNode.ImageKey
            Case "folder"
                strImageKey = "folder-open"
            Case "appointment"
                strImageKey = "appointment-open"
            Case "task"
                strImageKey = "task-open"
            Case "journal"
                strImageKey = "journal-open"
            Case "contact"
                strImageKey = "contact-open"
            Case "pst"
                strImageKey = "pst-open"
            Case Else
                strImageKey = objNode.ImageKey
        End Select
        objNode.SelectedImageKey = strImageKey
        Exit Sub
L7:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileOI.setSelectedNodeImage")

    End Sub

    ''' <summary>
    ''' Maps the setting index to a page size. Indexes 0 to 9 give 100 to 1000 in steps of 100
    ''' (index i gives (i+1)*100). Indexes 10 to 13 give 2000 to 5000 in steps of 1000 (index 12
    ''' gives 4000). Any other value, negatives included, gives 500, the same as index 4.
    ''' </summary>
    Function GetEmailsPerPage() As Integer
        On Error GoTo L0

        Dim intEmailCount As Integer = 0
        Select Case objGlobalSettings.intEmailsPerPage
            Case 0
                intEmailCount = 100
            Case 1
                intEmailCount = 200
            Case 2
                intEmailCount = 300
            Case 3
                intEmailCount = 400
            Case 4
                intEmailCount = 500
            Case 5
                intEmailCount = 600
            Case 6
                intEmailCount = 700
            Case 7
                intEmailCount = 800
            Case 8
                intEmailCount = 900
            Case 9
                intEmailCount = 1000
            Case 10
                intEmailCount = 2000
            Case 11
                intEmailCount = 3000
            Case 12
                intEmailCount = 4000
            Case 13
                intEmailCount = 5000
            Case Else
                intEmailCount = 500
        End Select

        Return intEmailCount
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileOI.GetEmailsPerPage")
    End Function

    ''' <summary>
    ''' An empty PstAccount marks a file on disk, and then EntryIDOrFilePath is a file path.
    ''' Otherwise EntryIDOrFilePath is a message entry ID used with PstFolderStoreID, and PstAccount
    ''' is the key into objRdoSessionCollection.
    ''' </summary>
    Public Structure sBasketItem
        Dim PstAccount As String
        Dim PstFolderStoreID As String
        Dim EntryIDOrFilePath As String
    End Structure

    ''' <summary>
    ''' A structure, so assigning it copies every field, and changing a copy leaves enFilterData
    ''' unchanged.
    ''' </summary>
    Public Structure structFilterData
        Dim fKeyword As String
        Dim fFrom As String
        Dim fTo As String
        Dim fIn As Int32
        Dim fTime As String
        Dim fTimeValue As String
        Dim dteStartDate As Date
        Dim dteEndDate As Date
    End Structure

End Module
