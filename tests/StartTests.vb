Imports System.Windows.Forms
Imports Footprint.Pst2Pdf

Public Class StartTests
    ''' <summary>
    ''' Starts the program as the user does (Sub Main, no argument) twice on one day: the batch
    ''' window opens in trial with the days left counted from the install folder, without any error
    ''' report, and the trial mark stays in the registry so the second start counts the same days.
    ''' </summary>
    <Fact>
    Public Sub Start_OpensBatchWindowInTrial_AndKeepsTheTrialMark()
        Dim intExpectedDays = 30 - (Date.Today - GetInstallationFolderCreationDate().Date).Days
        For intRun = 1 To 2
            Dim strTitle As String = Nothing
            Dim lstErrors = RunWithForms(AddressOf mMain.Main,
                Sub(f)
                    If TypeOf f Is frmBatchConvert Then
                        strTitle = f.Text
                        f.Close()
                    End If
                End Sub)
            Assert.Empty(lstErrors)
            Assert.Contains("TRIAL EDITION", strTitle)
            Assert.False(blnRegistered)
            Assert.Equal(intExpectedDays, intRemainingdays)
            Assert.NotEqual("", ReadSettingFromRegistry("", "linfo"))
        Next
    End Sub

    ''' <summary>
    ''' A trial whose mark was written 31 days ago: the start opens the licence window, and the
    ''' batch window's "Save All as PDF" asks for the licence again instead of converting. The stored mark
    ''' and the licence state are put back afterwards.
    ''' </summary>
    <Fact>
    Public Sub ExpiredTrial_OpensLicenceAtStart_AndBlocksConversion()
        Dim strSaved = ReadSettingFromRegistry("", "linfo")
        Dim objSettingsBefore = objGlobalSettings, blnEvalBefore = blnEval, blnRegisteredBefore = blnRegistered, intDaysBefore = intRemainingdays
        Try
            objGlobalSettings = New cSettings
            WriteLicenseXML(fncBuildRegText(fncGetUniqueString(), GetCuluturedDate(fncISODate(Now.AddDays(-31)))))
            Dim intLicenceWindows = 0, blnProgress = False, blnClicked = False
            Dim lstErrors = RunWithForms(AddressOf mMain.Main,
                Sub(f)
                    If TypeOf f Is fLicense Then
                        intLicenceWindows += 1
                        f.Close()
                    ElseIf TypeOf f Is fProgress Then
                        blnProgress = True
                    ElseIf TypeOf f Is frmBatchConvert Then
                        If blnClicked Then
                            f.Close()
                        Else
                            blnClicked = True
                            ' The handler of "Save All as PDF", which is enabled once a PST is open.
                            f.BeginInvoke(New MethodInvoker(Sub() GetType(frmBatchConvert).GetMethod("BatchConvertImapToPdf", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing)))
                        End If
                    End If
                End Sub)
            Assert.Empty(lstErrors)
            Assert.Equal(0, intRemainingdays)
            Assert.Equal(2, intLicenceWindows)
            Assert.False(blnProgress)
            Assert.False(blnEval Or blnRegistered)
        Finally
            WriteSettingToRegistry("", "linfo", strSaved)
            objGlobalSettings = objSettingsBefore
            blnEval = blnEvalBefore : blnRegistered = blnRegisteredBefore : intRemainingdays = intDaysBefore
        End Try
    End Sub

    ''' <summary>
    ''' The licence text survives the registry round trip, and text it did not write never reads
    ''' back as a licence.
    ''' </summary>
    <Fact>
    Public Sub LicenceText_RoundTrips_AndForeignTextDecryptsToNothing()
        Dim strXml = "<tblReg><Data><license>x</license></Data></tblReg>"
        Assert.Equal(strXml, fncDecrypt(fncEncrypt(strXml)))
        Assert.Equal("", fncDecrypt(strXml))
        Assert.Equal("", fncDecrypt(Convert.ToBase64String(New Byte(31) {})))
    End Sub

    ''' <summary>
    ''' Watermark templates keep every field and their text lines through the stored text, and the
    ''' default template is the sample text watermark.
    ''' </summary>
    <Fact>
    Public Sub WatermarkTemplates_RoundTripThroughTheirText()
        Dim objList As New cWatermarks
        objList.FromText("Sample|2||SAMPLE|Helvetica|-1|0|80|0|-45|20")
        Dim objSample = objList.dicList("Sample")
        Assert.Equal(enWatermarkType.Text, objSample.WatermarkType)
        Assert.True(objSample.blnBold)
        Assert.Equal(-45.0, objSample.watermarkRotation)
        objSample.watermarkText = {"LINE 1", "LINE 2"}
        Dim objCopy As New cWatermarks
        objCopy.FromText(objList.ToText() & ">Sample|1|x.png||Courier|0|-1|10|3|0|50")
        Assert.Single(objCopy.dicList)
        Assert.Equal({"LINE 1", "LINE 2"}, objCopy.dicList("Sample").watermarkText)
        Assert.Equal(objList.ToText(), objCopy.ToText())
    End Sub
End Class
