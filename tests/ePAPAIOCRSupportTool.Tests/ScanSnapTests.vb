Imports System.Text
Imports Microsoft.Win32

''' <summary>The data-storage screen's ScanSnap check, the default profile and the scan, through the Win32 DLL and ScanSnap Home stand-ins.</summary>
Public Class ScanSnapTests

    ''' <summary>
    ''' The Home version lives under this key; deleting the key makes Home look as though it is not
    ''' installed.
    ''' </summary>
    Private Const HomeKey As String = "SOFTWARE\PFU\ScanSnap Software\ScanSnap Home"
    ''' <summary>
    ''' The Manager version is read from this INI, which Check overwrites and then restores.
    ''' </summary>
    Private Shared ReadOnly MonitorIni As String = Path.Combine(StandIn.Root, "ScanSnap", "PfuSsMonVL.ini")

    ''' <summary>A value of the link INI that the tool registered for its AppName.</summary>
    Private Shared Function LinkIni(ByVal appName As String, ByVal section As String, ByVal key As String) As String
        ' The key the tool registered under the app name holds the INI path in its Config value;
        ' if the key is missing, reg is Nothing and the call throws.
        Using reg As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\PFU\ScanSnap Extension\" & appName)
            ' The buffer holds 260 characters including the terminating null, so a longer value
            ' would come back cut short.
            Dim buffer As New StringBuilder(260)
            ' The default is "", so a key that is missing reads the same as an empty value, which
            ' several asserts rely on.
            ScanSnapControl.GetPrivateProfileString(section, key, "", buffer, buffer.Capacity, CStr(reg.GetValue("Config")))
            Return buffer.ToString()
        End Using
    End Function

    ''' <summary>CheckCanScanSnap and CanScanSnapRenkei with this Home version (Nothing: not installed) and Manager version.</summary>
    Private Shared Function Check(ByVal homeVersion As String, ByVal managerVersion As String) As String
        ' The INI is saved first and written back in Finally, so a failing check does not leave
        ' the fake Manager version in place.
        Dim saved As String = File.ReadAllText(MonitorIni)
        File.WriteAllText(MonitorIni, "[COMMON]" & vbCrLf & "VERSION=" & managerVersion & vbCrLf)
        ' Passing False means no exception when the key is already absent, so the "not installed"
        ' case needs no extra branch.
        Registry.LocalMachine.DeleteSubKeyTree(HomeKey, False)
        If homeVersion IsNot Nothing Then SetHomeVersion(homeVersion)
        Try
            Dim control As New ScanSnapControl("Nen")
            Dim canScan As ScanSnapControl.ResultData = control.CheckCanScanSnap()
            Dim renkei As ScanSnapControl.ResultData = control.CanScanSnapRenkei()
            ' Both results are joined as success|message|success|message, so one string comparison
            ' covers all four values.
            Return canScan.IsSuccess & "|" & canScan.Message & "|" & renkei.IsSuccess & "|" & renkei.Message
        Finally
            File.WriteAllText(MonitorIni, saved)
            ' Version 2.6.0 is set back whether or not the key existed before, because the screen
            ' tests expect Home to be installed.
            SetHomeVersion("2.6.0")
        End Try
    End Function

    Private Shared Sub SetHomeVersion(ByVal version As String)
        Using reg As RegistryKey = Registry.LocalMachine.CreateSubKey(HomeKey)
            reg.SetValue("Version", version)
        End Using
    End Sub

    <Fact>
    Public Sub DefaultProfileWritesTheTemplateRegistersAndReservesThenReleases()
        Dim driver As New UiDriver
        Dim nen As String() = Nothing
        driver.Act(Sub(f)
                       ' The Nen profile is set first and its INI values are read while the screen
                       ' is still open.
                       StandIn.Click(f, "btnDefalutProfile")
                       nen = {LinkIni("Jalnorex_AIOCR_Nen", "Launch", "ProfileName"), LinkIni("Jalnorex_AIOCR_Nen", "TemplateScanning", "ScanMode"),
                              LinkIni("Jalnorex_AIOCR_Nen", "TemplateScanning", "PDFPageSplit")}
                       ' Switching to KKT before the second click makes that click write the Kkt
                       ' app's profile instead.
                       UiDriver.Find(Of RadioButton)(f, "rdbKkt").Checked = True
                       StandIn.Click(f, "btnDefalutProfile")
                       f.Close()
                   End Sub).AnswerMessage().AnswerMessage()
        StandIn.ShowDataStorage(False, driver)

        Assert.Equal({"プロファイルの設定が終了しました。", "プロファイルの設定が終了しました。"}, driver.Messages)
        ' The Nen profile gets its profile name, scan mode 99 and an empty page-split value.
        Assert.Equal({"年末調整社員別控除証明書", "99", ""}, nen)
        Assert.Equal("確定申告顧問先別控除証明書", LinkIni("Jalnorex_AIOCR_Kkt", "Launch", "ProfileName"))
        ' The Kkt profile splits pages and leaves the save folder empty.
        Assert.Equal("1", LinkIni("Jalnorex_AIOCR_Kkt", "TemplateScanning", "PDFPageSplit"))
        Assert.Equal("", LinkIni("Jalnorex_AIOCR_Kkt", "Scanning", "SaveFolder"))
        ' These are checked after ShowDataStorage returns, so they read what the screen left
        ' behind: the Kkt extension exists, and a scan from a new Nen control fails.
        Assert.True(New ScanSnapControl("Kkt").ExistsExtentionSmartStorage())
        Assert.False(New ScanSnapControl("Nen").Scan(True).IsSuccess)
    End Sub

    <Fact>
    Public Sub ScanChecksThePathThenScansIntoIt()
        Dim folder As String = Path.Combine(StandIn.Root, "ScanTarget")
        Directory.CreateDirectory(folder)
        Dim driver As New UiDriver
        driver.Act(Sub(f)
                       Dim pathBox = UiDriver.Find(Of TextBox)(f, "txtScanDataPath")
                       ' A blank path, a missing folder and a real folder each produce one
                       ' message, in that order; only the last one scans.
                       For Each typed As String In {" ", Path.Combine(StandIn.Root, "NoSuchFolder"), folder}
                           pathBox.Text = typed
                           StandIn.Click(f, "btnScanExcecution")
                       Next
                       f.Close()
                   End Sub).AnswerMessage().AnswerMessage().AnswerMessage()
        StandIn.ShowDataStorage(False, driver)

        Assert.Equal({"パスが指定されていません。", "存在しないフォルダ、あるいは不正なパスが指定されています。", "スキャン処理が終了しました。"}, driver.Messages)
        ' The successful scan writes the chosen folder to SaveFolder and leaves ScanMode empty.
        Assert.Equal(folder, LinkIni("Jalnorex_AIOCR_Nen", "Scanning", "SaveFolder"))
        Assert.Equal("", LinkIni("Jalnorex_AIOCR_Nen", "TemplateScanning", "ScanMode"))
    End Sub

    <Fact>
    Public Sub WithoutHomeTheReasonShowsAndTheScanSnapButtonsAreOff()
        Dim reason As String = Nothing
        Dim buttons As Boolean() = Nothing
        Try
            ' The delete sits inside Try, so Finally puts the version back even if the screen
            ' throws.
            Registry.LocalMachine.DeleteSubKeyTree(HomeKey, False)
            StandIn.ShowDataStorage(False, New UiDriver().Act(
                Sub(f)
                    reason = UiDriver.Find(Of Label)(f, "lblScanSnapErr").Text
                    buttons = {UiDriver.Find(Of Button)(f, "btnDefalutProfile").Enabled, UiDriver.Find(Of Button)(f, "btnScanExcecution").Enabled,
                               UiDriver.Find(Of Button)(f, "btnCreateDataStorage").Enabled}
                    f.Close()
                End Sub))
        Finally
            SetHomeVersion("2.6.0")
        End Try
        Assert.Equal("次の原因によりScanSnapの設定とスキャンは実行できません。" & vbCrLf & "・バージョンが2.5以後のScanSnap Homeがインストールされていません。", reason)
        ' Both scan buttons are off while folder creation stays on, since creating folders does
        ' not need the scanner.
        Assert.Equal({False, False, True}, buttons)
    End Sub

    <Fact>
    Public Sub ScanSnapChecksNeedHome25AndNoManagerBelow10()
        Const NoHome As String = "・バージョンが2.5以後のScanSnap Homeがインストールされていません。"
        Const Manager As String = "・ScanSnap Managerがインストールされています。"
        ' Home 2.5 with Manager 10.0 passes; 2.4.9 is too old; 3.0 with Manager 9.9 conflicts;
        ' with no Home and Manager 9.0, both reasons are joined by vbCrLf, but the link message
        ' names only the missing Home.
        Assert.Equal("True||True|", Check("2.5", "10.0"))
        Assert.Equal("False|" & NoHome & "|False|ScanSnap Home のバージョンが2.5以前のため連携設定できません。" & vbCrLf &
                     "ScanSnap Home の2.5以降のバージョンをインストールしてください。", Check("2.4.9", "10.0"))
        Assert.Equal("False|" & Manager & "|False|ScanSnap Home と Manager の両方がインストールされているため連携設定できません。" & vbCrLf &
                     "ScanSnap Manager をアンインストールしてください。", Check("3.0", "9.9"))
        Assert.Equal("False|" & NoHome & vbCrLf & Manager & "|False|ScanSnap Home がインストールされていないため連携設定できません。" & vbCrLf &
                     "ScanSnap Home の2.5以降のバージョンをインストールしてください。", Check(Nothing, "9.0"))
    End Sub

    <Fact>
    Public Sub ControlIsReservedOnceAndAScanWithoutItGivesCode4()
        ' The Shared subsystem ID is set to match the control's own before any call.
        ScanSnapCommonUtil.subSystemID = "Nen"
        Dim control As New ScanSnapControl("Nen")
        ' Scanning before any reserve fails with the code 4 message, not an exception.
        Dim scan As ScanSnapControl.ResultData = control.Scan(True)
        Assert.Equal("制御権が取得されていないため、スキャンできませんでした。" & vbCrLf & "（コード：Scan.4）", scan.Message)
        Assert.True(control.Reserve().IsSuccess)
        ' A second reserve also succeeds, so reserving again while already holding the control is
        ' not an error.
        Assert.True(control.Reserve().IsSuccess)
        ' tests/run.sh gives the tests a temp folder with a Japanese name, as a Japanese user name does.
        Dim info As ScanSnapControl.ResultData = control.GetInfo()
        Assert.True(info.IsSuccess, info.Message)
        ' The info file written by GetInfo must name the Nen app as the holder.
        Assert.Contains("Reserved=Jalnorex_AIOCR_Nen", File.ReadAllText(info.FilePath))
        Assert.True(control.Scan(False).IsSuccess)
        Assert.True(control.Release().IsSuccess)
        ' A second release also succeeds; after it, a scan fails again just as it did before the
        ' reserve.
        Assert.True(control.Release().IsSuccess)
        Assert.False(control.Scan(True).IsSuccess)
    End Sub

End Class
