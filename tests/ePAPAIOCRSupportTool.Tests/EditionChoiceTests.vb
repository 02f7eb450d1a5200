Imports Microsoft.Win32

''' <summary>The edition-choice screen from the InstallInfo registry values.</summary>
Public Class EditionChoiceTests

    ''' <summary>
    ''' The Install value under each of these keys tells the screen whether ePAP or ePAP cloud is
    ''' installed.
    ''' </summary>
    Private Const EpapInstall As String = "SOFTWARE\WOW6432Node\JalnorexSoftware\ePAP\InstallInfo"
    Private Const CloudInstall As String = "SOFTWARE\WOW6432Node\JalnorexSoftware\ePAPCloud\InstallInfo"

    ''' <summary>Shows the screen with the given Install values, runs the script, returns the dialog and the form.</summary>
    Private Shared Function Choose(ByVal epap As String, ByVal cloud As String, ByVal driver As UiDriver) As Tuple(Of DialogResult, frmNenAIOCROperationSelect)
        ' Both values are set before the form is built and stay set until ShowDialog returns;
        ' Nothing is passed for an edition that should count as not installed.
        Using epapScope As New RegistryValueScope(Registry.LocalMachine, EpapInstall, "Install", epap),
              cloudScope As New RegistryValueScope(Registry.LocalMachine, CloudInstall, "Install", cloud)
            Dim form As New frmNenAIOCROperationSelect
            ' The form is returned alongside the result so that tests can read selectKubun after
            ' the dialog closes.
            Return Tuple.Create(driver.Run(Function() form.ShowDialog()), form)
        End Using
    End Function

    <Fact>
    Public Sub EpapOnlyEnablesEpapAndNextChoosesIt()
        ' With only ePAP installed, the cloud button is disabled.
        Dim result = Choose("OK", Nothing, New UiDriver().Act(
            Sub(f)
                Assert.True(UiDriver.Find(Of RadioButton)(f, "rdbePAP").Enabled)
                Assert.False(UiDriver.Find(Of RadioButton)(f, "rdbePAPCloud").Enabled)
                UiDriver.Find(Of Button)(f, "btnNext").PerformClick()
            End Sub))
        Assert.Equal(DialogResult.OK, result.Item1)
        ' selectKubun is 0 for ePAP, 1 for ePAP cloud and -1 after End.
        Assert.Equal(0, result.Item2.selectKubun)
    End Sub

    <Fact>
    Public Sub CloudOnlyIsPreselectedAndChosen()
        ' " ok " still counts as installed, so the check ignores case and surrounding spaces.
        Dim result = Choose(Nothing, " ok ", New UiDriver().Act(
            Sub(f)
                Assert.False(UiDriver.Find(Of RadioButton)(f, "rdbePAP").Enabled)
                Assert.True(UiDriver.Find(Of RadioButton)(f, "rdbePAPCloud").Checked)
                UiDriver.Find(Of Button)(f, "btnNext").PerformClick()
            End Sub))
        Assert.Equal(DialogResult.OK, result.Item1)
        Assert.Equal(1, result.Item2.selectKubun)
    End Sub

    <Fact>
    Public Sub BothInstalledPrefersEpapAndTheUserMayPickCloud()
        Dim result = Choose("OK", "OK", New UiDriver().Act(
            Sub(f)
                ' With both installed, ePAP starts checked, and the user's switch to cloud must
                ' win.
                Assert.True(UiDriver.Find(Of RadioButton)(f, "rdbePAP").Checked)
                UiDriver.Find(Of RadioButton)(f, "rdbePAPCloud").Checked = True
                UiDriver.Find(Of Button)(f, "btnNext").PerformClick()
            End Sub))
        Assert.Equal(1, result.Item2.selectKubun)
    End Sub

    <Fact>
    Public Sub EndGivesCancelAndMinusOne()
        Dim result = Choose("OK", "OK", New UiDriver().Act(Sub(f) UiDriver.Find(Of Button)(f, "btnEnd").PerformClick()))
        Assert.Equal(DialogResult.Cancel, result.Item1)
        Assert.Equal(-1, result.Item2.selectKubun)
    End Sub

    <Fact>
    Public Sub NeitherInstalledShowsTheErrorAndCloses()
        Dim driver As New UiDriver
        ' The answer is queued before the dialog is shown, since the error box comes up while the
        ' screen starts, and the screen then closes with Cancel.
        driver.AnswerMessage()
        Dim result = Choose(Nothing, Nothing, driver)
        Assert.Equal("ePAP、ePAPクラウドがともにインストールされていません。", driver.Messages.Single())
        Assert.Equal(DialogResult.Cancel, result.Item1)
    End Sub

End Class
