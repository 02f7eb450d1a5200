' Shows a dialog where the user picks the ePAP or ePAP cloud operation mode. Each option is
' enabled only if a registry check finds that product installed. On load, both products are
' checked and an available option is preselected. Next stores 0 or 1 in selectKubun and returns
' OK; End stores -1 and returns Cancel. Callers read selectKubun together with DialogResult after
' the dialog closes.
Imports Microsoft.Win32

Public Class frmNenAIOCROperationSelect

#Region "プロパティ"

    ''' <summary>
    ''' 運用形態選択
    ''' </summary>
    Public Property selectKubun As Integer

#End Region

#Region "イベント"

    ''' <summary>
    ''' 画面ロード処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントソース</param>
    Private Sub frmNenAIOCROperationSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' クラウドがインストールされているか確認する
            rdbePAPCloud.Enabled = CheckePAPePAPCloudInstall(True)
            ' ePAPがインストールされているか確認する
            rdbePAP.Enabled = CheckePAPePAPCloudInstall(False)

            ' ePAPもクラウドもインストールされていない場合、エラーメッセージ表示
            If Not rdbePAPCloud.Enabled AndAlso Not rdbePAP.Enabled Then
                ' When neither product is found, the form closes right after this message.
                MessageBox.Show("ePAP、ePAPクラウドがともにインストールされていません。", "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
            End If

            ' ePAP takes priority: if both are installed, ePAP is preselected, and cloud is
            ' selected only when ePAP is unavailable.
            If Not rdbePAP.Enabled Then
                rdbePAPCloud.Checked = True
            Else
                rdbePAP.Checked = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' 次へボタン押下処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントソース</param>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            ' 選択された運用形態を取得
            Select Case ScanSnapCommonUtil.GetRadioButtonSelectCtrl(gpbOperation).Name
                Case rdbePAP.Name
                    ' 0: ePAP
                    selectKubun = 0
                Case rdbePAPCloud.Name
                    ' 1: e-PAPクラウド
                    selectKubun = 1
                ' If no known button is selected, selectKubun keeps its earlier value, and the
                ' dialog still returns OK.
                Case Else
                    ' 処理なし
            End Select

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' 終了ボタン押下処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントソース</param>
    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click
        Try
            ' 終了フラグON
            selectKubun = -1
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "メソッド"

    ''' <summary>
    ''' ePAP・ePAPクラウドのインストール確認
    ''' </summary>
    ''' <param name="isCloud">クラウドかどうか</param>
    ''' <returns>インストール済みの場合True</returns>
    Private Function CheckePAPePAPCloudInstall(ByVal isCloud As Boolean) As Boolean
        Dim installValue As String = ""
        ' isCloud chooses which product's InstallInfo key is opened; a key that cannot be found
        ' comes back as Nothing and is treated as not installed.
        Dim regKey As RegistryKey = ScanSnapCommonUtil.GetRegistryKeyLocalMachine(isCloud, 0, "\InstallInfo")

        If regKey IsNot Nothing Then
            installValue = CStr(regKey.GetValue("Install", ""))
            regKey.Close()
        End If

        ' The match ignores case and surrounding spaces, so " ok " counts as installed; a missing
        ' Install value defaults to "" and fails.
        If installValue.ToUpper().Trim().Equals("OK") Then
            Return True
        End If

        Return False
    End Function

#End Region

End Class
