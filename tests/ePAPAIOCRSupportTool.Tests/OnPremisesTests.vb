Imports System.Data.SqlClient
Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

''' <summary>The e-PAP login, the data-storage screen and the folder creation on-premises, against the SQL Server stand-in and the install stand-in's data.</summary>
Public Class OnPremisesTests

    ''' <summary>
    ''' The office's data library folder: the folder-creation tests look under it, and the test that
    ''' blanks the office path puts this value back.
    ''' </summary>
    Private Shared ReadOnly OfficeDataLib As String = Path.Combine(StandIn.Root, "Pap05DB", "DataLib")

    ''' <summary>A cloud test of this process may have set the framework's cloud server: back to on-premises.</summary>
    Public Sub New()
        ' xUnit builds a new instance for every test, so this reset to an empty context, with
        ' Nothing for each setting and 0, runs before each test in the class.
        Call New FwkLoginLogic().SetCloudServerConfiguration(New UserContextData, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, 0)
    End Sub

    ''' <summary>Shows the login with the registry's user ID, types each ID and clicks login; returns the result.</summary>
    Private Shared Function Login(ByVal driver As UiDriver, ByVal ParamArray ids() As String) As DialogResult
        ' The cloud flag is Shared, so it is cleared before the form is built in case an earlier
        ' test left it on.
        ScanSnapCommonUtil.strcCloudInfo.isCloud = False
        Dim form As New frmePAPLogin
        driver.Act(Sub(f)
                       ' The step checks that the form opened with the user ID already filled in
                       ' before it types anything.
                       Assert.Equal("tanaka", UiDriver.Find(Of TextBox)(f, "txtUserID").Text)
                       For Each id As String In ids
                           UiDriver.Find(Of TextBox)(f, "txtUserID").Text = id
                           UiDriver.Find(Of Button)(f, "btnLogin").PerformClick()
                       Next
                       ' If every typed ID was refused, the form is still up after the loop and
                       ' Cancel closes it, so ShowDialog returns Cancel.
                       If f.Visible Then UiDriver.Find(Of Button)(f, "btnCancel").PerformClick()
                   End Sub)
        ' One answer is queued per typed ID, each taking the message box of one click in turn; a
        ' login that succeeds shows no box, so its queued answer is never used.
        For i As Integer = 1 To ids.Length
            driver.AnswerMessage()
        Next
        ' Run starts the driver's timer before ShowDialog, so the queued steps reach the form
        ' while it is modal.
        Return driver.Run(Function() form.ShowDialog())
    End Function

    <Fact>
    Public Sub SeededUserLogsIn()
        Dim driver As New UiDriver
        Assert.Equal(DialogResult.OK, Login(driver, "tanaka"))
        Assert.Empty(driver.Messages)
    End Sub

    <Fact>
    Public Sub LoginRefusesEmptyAndUnknownIDsAndClientUsers()
        Dim driver As New UiDriver
        ' Each ID meets a different refusal, in order: a blank ID, an ID that is not registered,
        ' and a client user; each refusal leaves the form open for the next ID.
        Assert.Equal(DialogResult.Cancel, Login(driver, " ", "nobody", "kmnuser"))
        Assert.Equal({"ユーザIDを入力してください。", "指定したユーザIDは登録されていません。", "顧問先ユーザは本ツールを使用することはできません。"}, driver.Messages)
    End Sub

    <Fact>
    Public Sub NenFolderCreationMakesAnEmployeeFolderEachAndListsTheFailingOne()
        Dim driver As New UiDriver
        Dim datalib As String = Nothing
        Dim failed As String = Nothing
        ' The steps go to forms in the order they appear: this screen, then the completion message
        ' box, then the form that lists the failures, whose text is read before it closes.
        driver.Act(Sub(f)
                       datalib = UiDriver.Find(Of Label)(f, "lblDatalibPath").Text
                       StandIn.Click(f, "btnCreateDataStorage")
                       f.Close()
                   End Sub).AnswerMessage().Act(
                   Sub(f)
                       failed = UiDriver.Find(Of TextBox)(f, "txtMessage").Text
                       f.Close()
                   End Sub)
        StandIn.ShowDataStorage(False, driver)

        Dim nenRoot As String = Path.Combine(OfficeDataLib, "年末調整AI-OCR読取書類")
        ' The label shows the office path joined with the year-end folder name.
        Assert.Equal("データライブラリ：" & OfficeDataLib & "\年末調整AI-OCR読取書類", datalib)
        Assert.Equal("データ保存先の作成処理が終了しました。", driver.Messages.Single())
        ' Each client folder is named code_name and holds one code_name folder per employee.
        For Each folder As String In {"0001_青空商事株式会社/001_青木一郎", "0001_青空商事株式会社/002_石井花子",
                                      "0002_有限会社みどり工業/201_緑川三郎", "0002_有限会社みどり工業/202_緑川四郎",
                                      "0003_山田製作所/101_山田太郎", "0003_山田製作所/102_山田次郎"}
            Assert.True(Directory.Exists(Path.Combine(nenRoot, folder)), folder)
        Next
        ' Exactly three client folders exist, in code order, and the first holds only its two
        ' employees; the employee with code 004 and a 100-character name is the one the failure
        ' list names.
        Assert.Equal({"0001_青空商事株式会社", "0002_有限会社みどり工業", "0003_山田製作所"},
                     Directory.GetDirectories(nenRoot).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        Assert.Equal(2, Directory.GetDirectories(Path.Combine(nenRoot, "0001_青空商事株式会社")).Length)
        Assert.Contains("　コード：004  名称：" & New String("長"c, 100), failed)
    End Sub

    <Fact>
    Public Sub KktFolderCreationThroughTheSelectionMakesClientFoldersOnly()
        Dim driver As New UiDriver
        driver.Act(Sub(f)
                       ' Checking the selection box together with the KKT radio makes the create
                       ' button open the client list first, which the second step handles.
                       UiDriver.Find(Of RadioButton)(f, "rdbKkt").Checked = True
                       UiDriver.Find(Of CheckBox)(f, "chkKomonsakiSelect").Checked = True
                       StandIn.Click(f, "btnCreateDataStorage")
                       f.Close()
                   End Sub).Act(
                   Sub(f)
                       Dim grid = UiDriver.Find(Of DataGridView)(f, "dgvKomonsakiList")
                       ' Two clients are listed; only the row at index 1 is selected, so only that
                       ' client gets a folder.
                       Assert.Equal(2, grid.Rows.Count)
                       grid.ClearSelection()
                       grid.Rows(1).Selected = True
                       UiDriver.Find(Of Button)(f, "btnExecution").PerformClick()
                   End Sub).AnswerMessage()
        StandIn.ShowDataStorage(False, driver)

        Dim kktRoot As String = Path.Combine(OfficeDataLib, "確定申告AI-OCR読取書類")
        ' Only the chosen client's folder exists, and it is empty: the KKT run makes client
        ' folders with no employee folders inside.
        Assert.Equal({"0004_佐藤税務相談"}, Directory.GetDirectories(kktRoot).Select(AddressOf Path.GetFileName))
        Assert.Empty(Directory.GetDirectories(Path.Combine(kktRoot, "0004_佐藤税務相談")))
    End Sub

    <Fact>
    Public Sub AClientFolderThatFailsIsListedAndTheRunGoesOn()
        Dim longName As String = New String("長"c, 100)
        Dim driver As New UiDriver
        Dim failed As String = Nothing
        driver.Act(Sub(f)
                       UiDriver.Find(Of RadioButton)(f, "rdbKkt").Checked = True
                       StandIn.Click(f, "btnCreateDataStorage")
                       f.Close()
                   End Sub).AnswerMessage().Act(
                   Sub(f)
                       failed = UiDriver.Find(Of TextBox)(f, "txtMessage").Text
                       f.Close()
                   End Sub)
        ' Internal ID 1 is renamed to 100 characters before the screen opens; Finally puts the old
        ' name back, so later tests see the usual data even if the screen throws.
        StandIn.Execute("Pap05DB", "UPDATE M_CmmKomonsakiInfo SET KomonsakiName = @Name WHERE NaibuID = 1", New SqlParameter("@Name", longName))
        Try
            StandIn.ShowDataStorage(False, driver)
        Finally
            StandIn.Execute("Pap05DB", "UPDATE M_CmmKomonsakiInfo SET KomonsakiName = @Name WHERE NaibuID = 1", New SqlParameter("@Name", "青空商事株式会社"))
        End Try

        Assert.Equal("データ保存先の作成処理が終了しました。", driver.Messages.Single())
        ' The failing client is named by its number 0001 in the list, and the run carried on,
        ' since 0004's folder still exists.
        Assert.Contains("　No：0001  名称：" & longName, failed)
        Assert.True(Directory.Exists(Path.Combine(OfficeDataLib, "確定申告AI-OCR読取書類", "0004_佐藤税務相談")))
    End Sub

    <Fact>
    Public Sub DatalibPathFallsBackToTheRegistryWithoutAnOfficePath()
        Dim datalib As String = Nothing
        ' A single-space office path counts as no path, so the label falls back to the path taken
        ' from the registry; Finally restores the office path.
        StandIn.Execute("Pap05DB", "UPDATE M_CmmJimushoInfo SET ExportFolderPath = @Path WHERE JimushoID = 'Jalnorex00'", New SqlParameter("@Path", " "))
        Try
            StandIn.ShowDataStorage(False, New UiDriver().Act(Sub(f)
                                                                  datalib = UiDriver.Find(Of Label)(f, "lblDatalibPath").Text
                                                                  f.Close()
                                                              End Sub))
        Finally
            StandIn.Execute("Pap05DB", "UPDATE M_CmmJimushoInfo SET ExportFolderPath = @Path WHERE JimushoID = 'Jalnorex00'", New SqlParameter("@Path", OfficeDataLib))
        End Try
        ' The expected text keeps a forward slash before DataLib and a backslash before the
        ' year-end folder name, the same way the label joins them.
        Assert.Equal("データライブラリ：" & Path.Combine(StandIn.Root, "ePAP") & "/DataLib\年末調整AI-OCR読取書類", datalib)
    End Sub

    <Fact>
    Public Sub ClientQueriesKeepTheNewestYearOfUsedSubsystemsFrom2024()
        Dim logic As New ScanSnapDataLogic
        ScanSnapCommonUtil.strcCloudInfo.isCloud = False
        ' Both queries get a new cloud-info structure while the Shared flag is off, so they read
        ' the on-premises data.
        Dim nen As DataTable = logic.SelectKomonsakiNen(New ScanSnapCommonUtil.strcCloudInfo).Tables("KomonsakiList")
        Dim kkt As DataTable = logic.SelectKomonsakiKkt(New ScanSnapCommonUtil.strcCloudInfo).Tables("KomonsakiList")

        ' Each row becomes ID:NaibuID:version; client 0002 is expected at 2025 and the other two
        ' clients at 2024.
        Assert.Equal({"0001:1:2024", "0002:2:2025", "0003:13:2024"}, nen.Rows.Cast(Of DataRow)().Select(Function(r) r("KomonsakiID") & ":" & r("NaibuID") & ":" & r("DataVersionNen")))
        ' Only 0001 and 0004 come back for KKT, so the two lists differ in which clients they
        ' hold.
        Assert.Equal({"0001", "0004"}, kkt.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("KomonsakiID"))))
        ' The first row's starting fiscal period is compared with a VB date literal, so the column
        ' must hold a Date and not a string.
        Assert.Equal(#4/1/2024#, nen.Rows(0)("FromJigyoNendo"))
    End Sub

    <Fact>
    Public Sub ValidNaibuIDFallsBackToTheSameNamedClientHoldingTheData()
        Dim logic As New FwkKomonsakiUtilLogic
        ' The lookup is scoped by office, subsystem and version, so each call below changes only
        ' the client name and the ID passed in.
        Dim context As New UserContextData With {.JimushoID = "Jalnorex00", .SubSystemID = "Nen", .SubSystemVersion = 2024}
        context.Komonsaki.Name = "山田製作所"
        ' A name held under another ID returns that ID (13 gives 3); a matching ID comes back
        ' unchanged (1 gives 1); an unknown name also keeps the ID it was given (99 gives 99).
        Assert.Equal(3, logic.GetValidNaibuID(context, 13))
        context.Komonsaki.Name = "青空商事株式会社"
        Assert.Equal(1, logic.GetValidNaibuID(context, 1))
        context.Komonsaki.Name = "存在しない顧問先"
        Assert.Equal(99, logic.GetValidNaibuID(context, 99))
    End Sub

End Class
