Imports System.Reflection
Imports System.Xml.Linq
Imports Microsoft.Win32

''' <summary>The e-PAP cloud login, and the data-storage screen and the folder creation in cloud mode, against the e-PAP cloud Web API and SQL Server stand-ins.</summary>
Public Class CloudTests

    ''' <summary>
    ''' Path of the data file the cloud Web API reads; if the variable is unset, the ReadAllText
    ''' call in CloudDataScope throws before any test changes anything.
    ''' </summary>
    Private Shared ReadOnly CloudData As String = Environment.GetEnvironmentVariable("EPAP_CLOUD_DATA")

    ''' <summary>Changes the cloud stand-in's data file (it reads it on every request) for one test.</summary>
    Private Class CloudDataScope
        Implements IDisposable
        ''' <summary>
        ''' The field initializer runs before the constructor body, so saved holds the file as it
        ''' was before change edits it, and Dispose writes back exactly that text.
        ''' </summary>
        Private ReadOnly saved As String = File.ReadAllText(CloudData)
        Public Sub New(ByVal change As Action(Of XElement))
            Dim data As XElement = XElement.Load(CloudData)
            change(data)
            ' The change is saved at once because the Web API rereads the file on each request, so
            ' the next login already sees it.
            data.Save(CloudData)
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            File.WriteAllText(CloudData, saved)
        End Sub
    End Class

    ''' <summary>Shows the cloud login as Main does, logs in with each ID and password in turn; returns the result.</summary>
    Private Shared Function Login(ByVal driver As UiDriver, ByVal messages As Integer, ByVal ParamArray idPasswords() As String) As DialogResult
        ' isCloud is shared static state, set before the form is built.
        ScanSnapCommonUtil.strcCloudInfo.isCloud = True
        Dim form As New frmePAPCloudLogin
        driver.Act(Sub(f)
                       ' idPasswords is read in ID, password pairs, so an odd count fails on the
                       ' last i + 1.
                       For i As Integer = 0 To idPasswords.Length - 1 Step 2
                           UiDriver.Find(Of TextBox)(f, "txtUserID").Text = idPasswords(i)
                           UiDriver.Find(Of TextBox)(f, "txtPassWord").Text = idPasswords(i + 1)
                           UiDriver.Find(Of Button)(f, "btnLogin").PerformClick()
                       Next
                       ' If every attempt failed, the form is still shown, and Cancel closes it so
                       ' ShowDialog returns.
                       If f.Visible Then UiDriver.Find(Of Button)(f, "btnCancel").PerformClick()
                   End Sub)
        ' One AnswerMessage is queued for each message box the attempts are expected to raise.
        For i As Integer = 1 To messages
            driver.AnswerMessage()
        Next
        Return driver.Run(Function() form.ShowDialog())
    End Function

    <Fact>
    Public Sub LoginKeepsTheLastGroupAndItsServerThenFoldersComeFromItsDB()
        Dim driver As New UiDriver
        Assert.Equal(DialogResult.OK, Login(driver, 0, "cloud02", "Cloud02Pass"))
        ' The group ID, DB server, PAP05 database name and DB user for cloud02 are left in
        ' strcCloudInfo by the login, as the Web API returned them.
        Assert.Equal({"G002", "127.0.0.1,14330", "Pap05DB_G002", "epapcloud"},
                     {ScanSnapCommonUtil.strcCloudInfo.groupID, ScanSnapCommonUtil.strcCloudInfo.dbServer,
                      ScanSnapCommonUtil.strcCloudInfo.pap05DBName, ScanSnapCommonUtil.strcCloudInfo.dbUserID})

        Dim datalib As String = Nothing
        ' The data-storage screen then runs in cloud mode against the database that login chose;
        ' one message is answered during that run.
        StandIn.ShowDataStorage(True, driver.Act(Sub(f)
                                                     datalib = UiDriver.Find(Of Label)(f, "lblDatalibPath").Text
                                                     StandIn.Click(f, "btnCreateDataStorage")
                                                     f.Close()
                                                 End Sub).AnswerMessage())
        Dim exportPath As String = Path.Combine(StandIn.Root, "CloudExport")
        Assert.Equal("データライブラリ：" & exportPath & "\年末調整AI-OCR読取書類", datalib)
        ' The client folder 2001_クラウド第二物産 and the employee folder D01_空山三郎 come from the group's
        ' database, under the export root.
        Assert.True(Directory.Exists(Path.Combine(exportPath, "年末調整AI-OCR読取書類", "2001_クラウド第二物産", "D01_空山三郎")))
    End Sub

    <Fact>
    Public Sub LoginChoosesTheOnlyGroupAndRefusesNoGroupClientUsersAndWrongPasswords()
        ' cloud03 has groups G001 and G002, while its LastGroup is G009, which is not one of them.
        Using scope As New CloudDataScope(Sub(data) data.Element("Users").Add(
                 New XElement("User", New XAttribute("ID", "cloud03"), New XAttribute("Password", "Cloud03Pass"), New XAttribute("LastGroup", "G009"),
                              New XElement("Group", New XAttribute("ID", "G001")), New XElement("Group", New XAttribute("ID", "G002")))))
            Dim driver As New UiDriver
            ' Four failing attempts raise the four messages below in order: a space-only ID, a
            ' wrong password, cloud03 and the client user cloudkmn; Cancel then closes the form.
            Assert.Equal(DialogResult.Cancel, Login(driver, 4, " ", "x", "cloud01", "Wrong", "cloud03", "Cloud03Pass", "cloudkmn", "Kmn01Pass"))
            Assert.Equal({"ユーザIDとパスワードをともに入力してください。", "ユーザIDまたはパスワードが正しくありません。",
                          "このユーザIDでは取込処理をおこなうことができません。", "顧問先ユーザは本ツールを使用することはできません。"}, driver.Messages)
            Assert.Equal("G001", ScanSnapCommonUtil.strcCloudInfo.groupID)
        End Using
    End Sub

    <Fact>
    Public Sub LoginWithTheServerDownShowsTheCodesMessage()
        Dim driver As New UiDriver
        ' The URL is valid while the form starts; inside the script it is moved to port 1, so the
        ' login request itself fails to connect.
        Using scope As New RegistryValueScope(Registry.LocalMachine, "SOFTWARE\WOW6432Node\JalnorexSoftware\ePAPCloud\SystemInfo", "WebApiUrl", "http://127.0.0.1:18080/")
            ScanSnapCommonUtil.strcCloudInfo.isCloud = True
            Dim form As New frmePAPCloudLogin
            driver.Act(Sub(f)
                           Registry.LocalMachine.OpenSubKey("SOFTWARE\WOW6432Node\JalnorexSoftware\ePAPCloud\SystemInfo", True).SetValue("WebApiUrl", "http://127.0.0.1:1/")
                           UiDriver.Find(Of TextBox)(f, "txtPassWord").Text = "Cloud02Pass"
                           UiDriver.Find(Of Button)(f, "btnLogin").PerformClick()
                           UiDriver.Find(Of Button)(f, "btnCancel").PerformClick()
                       End Sub).AnswerMessage()
            Assert.Equal(DialogResult.Cancel, driver.Run(Function() form.ShowDialog()))
        End Using
        ' The one message starts with the server-unavailable text, followed by the error details.
        Assert.StartsWith("e-PAPクラウドのサーバが現在利用できません。申し訳ありませんが、しばらく待ってから再度、e-PAPクラウドを起動してください。" & vbCrLf & "エラーの内容：", driver.Messages.Single())
    End Sub

    <Fact>
    Public Sub MaintenanceNoticeLetsOkGoOnAndCancelStop()
        ' ePAPCloudMaintenance is a private instance method, so it is reached by reflection;
        ' Invoke returns its Boolean boxed.
        Dim maintenance As MethodInfo = GetType(frmePAPCloudLogin).GetMethod("ePAPCloudMaintenance", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim notice As String = Nothing
        Using scope As New CloudDataScope(Sub(data)
                                              ' These edits give the maintenance element an
                                              ' irregular status and the notice text the form
                                              ' shows.
                                              data.Element("Maintenance").SetAttributeValue("Status", "Ireagular")
                                              data.Element("Maintenance").Value = "臨時メンテナンス中です。"
                                          End Sub)
            ' Pressing OK on the notice lets the login go on (True); closing the notice without OK
            ' stops it (False).
            Dim goOn = New UiDriver().Act(Sub(f)
                                              notice = UiDriver.Find(Of Label)(f, "lblMessage").Text
                                              UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                          End Sub).Run(Function() maintenance.Invoke(New frmePAPCloudLogin, Nothing))
            Dim stopped = New UiDriver().Act(Sub(f) f.Close()).Run(Function() maintenance.Invoke(New frmePAPCloudLogin, Nothing))
            Assert.Equal({True, False}, {goOn, stopped})
        End Using
        Assert.Equal("臨時メンテナンス中です。", notice)
        ' Once the scope has restored the data file, the same call returns True.
        Assert.True(maintenance.Invoke(New frmePAPCloudLogin, Nothing))
    End Sub

End Class
