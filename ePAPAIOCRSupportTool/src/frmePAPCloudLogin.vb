' Runs the cloud login dialog. On load it checks the service's maintenance state, which may end
' the application, and fills the user ID from the registry. On the login button it signs in
' through CloudUtil, picks a group, then logs into that group to get the database server details,
' stores them on strcCloudInfo and passes them to the framework. The caller reads the result from
' DialogResult: OK only when both login stages succeed and CheckKomonsakiUserID returns False, and
' Cancel otherwise.
Imports ePAPAIOCRSupportTool.ScanSnapCommonUtil

Imports Jalnorex.EpapCloud.EpapWebapi.Model
Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.UI


Imports Microsoft.Win32

Public Class frmePAPCloudLogin

    ''' <summary>
    ''' This property is shared and set once to a new instance. The methods below read and write
    ''' values through strcCloudInfo itself, not through this property.
    ''' </summary>
    Public Shared Property cloudInfo As strcCloudInfo = New strcCloudInfo

    Private Sub frmePAPCloudLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            RegUtil.ForceCloud = True

            ' A False result ends the whole process with End, not just this form. So a failed
            ' maintenance query, or a declined maintenance notice, stops the application.
            If Not ePAPCloudMaintenance() Then
                End
            End If

            'ユーザIDを設定
            Me.txtUserID.Text = GetePAPCloudUserID()
        Catch ex As Exception
            ' An exception here is only shown, and the form still opens.
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' 「ログイン」ボタンクリック
    ''' </summary>
    ''' <param name="sender">呼出元オブジェクト</param>
    ''' <param name="e">発生したイベント</param>
    Private Sub btnLogin_Click(sender As Object, e As EventArgs) Handles btnLogin.Click
        Try
            ' Trim makes an entry of only spaces count as empty, yet the untrimmed text is what
            ' gets stored below.
            If Me.txtUserID.Text.Trim.Length <= 0 OrElse Me.txtPassWord.Text.Trim.Length <= 0 Then
                MessageBox.Show("ユーザIDとパスワードをともに入力してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' These must be set before ePAPCloudLogin, which reads the credentials from
            ' strcCloudInfo rather than from the text boxes.
            strcCloudInfo.userID = Me.txtUserID.Text
            strcCloudInfo.passWord = Me.txtPassWord.Text
            'e-PAPのクラウドにログインする
            If ePAPCloudLogin() = 0 Then
                'ログインできなかった場合、処理を終了
                Exit Sub
            End If

            'ログインユーザは、e-PAPクラウド上にはないので、
            '顧問先クラウドにログインしている場合は
            '処理を継続できない
            If CheckKomonsakiUserID(Me.txtUserID.Text) Then
                '顧問先クラウドにログインしている
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Me.Close()
                Exit Sub
            End If

            ' Failed validation and failed login keep the form open, so OK is reached only after a
            ' successful login that CheckKomonsakiUserID does not reject.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' 「キャンセル」ボタンクリック
    ''' </summary>
    ''' <param name="sender">呼出元オブジェクト</param>
    ''' <param name="e">発生したイベント</param>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' 「ユーザID」を取得する
    ''' </summary>
    ''' <returns>ユーザID</returns>
    Private Function GetePAPCloudUserID() As String
        ' The key is opened using the value of strcCloudInfo.isCloud at load time. A missing key,
        ' a missing UserID value or an empty value each give "", so the box starts blank.
        Using CUReg As RegistryKey = GetRegistryKeyCurrentUser(strcCloudInfo.isCloud, 0, "\LoginInfo")
            If CUReg Is Nothing Then Return ""
            Dim buf As String = CType(CUReg.GetValue("UserID"), String)
            If buf Is Nothing OrElse buf.Equals(String.Empty) Then Return ""
            Return buf
        End Using
    End Function

    ''' <summary>
    ''' e-PAPクラウドにログインする
    ''' </summary>
    ''' <returns>1:正常終了、0:処理中エラー発生</returns>
    Private Function ePAPCloudLogin() As Integer
        ' The login runs in two stages. Login checks the credentials and returns an auth key and
        ' the user's groups. LoginGroup then uses that key and the chosen group ID to return the
        ' database connection details. ReturnCode "00" marks success at each stage; any other code
        ' shows ReturnMessage and returns 0.
        Dim cusUtil As New CloudUtil
        Dim groupLogin As LoginGroupModel
        Dim loginResult As New LoginModel
        Try
            RegUtil.ForceCloud = True

            CloudUtil.ForceCloud = True

            loginResult = cusUtil.Login(strcCloudInfo.userID, strcCloudInfo.passWord)
            If loginResult.ReturnCode.Equals("00") Then
                ' With one group, that group is used even if its ID differs from GroupID. With
                ' several groups, only the one matching GroupID is taken: groups A and B with
                ' GroupID B picks B. No groups, or no match, leaves Nothing.
                Dim selectedGroup As GroupModel = Nothing
                '取得したグループ数が１件の場合、取得した１件を利用する
                If loginResult.Groups.Count = 1 Then
                    selectedGroup = loginResult.Groups(0)
                Else
                    '取得したグループから、最終ログインしたグループを取得する
                    For Each grp As GroupModel In loginResult.Groups
                        If grp.GroupID = loginResult.GroupID Then
                            selectedGroup = grp
                            Exit For
                        End If
                    Next
                End If
                ' The session just opened is closed before returning 0, so a failed attempt does
                ' not leave the user signed in.
                If selectedGroup Is Nothing Then
                    MessageBox.Show("このユーザIDでは取込処理をおこなうことができません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    cusUtil.Logout(strcCloudInfo.userID)
                    Return 0
                Else
                    ' authKey and groupID must be stored before the group login below, which reads
                    ' them back from strcCloudInfo.
                    strcCloudInfo.authKey = loginResult.AuthKey
                    strcCloudInfo.groupID = selectedGroup.GroupID
                    strcCloudInfo.groupKbn = selectedGroup.GroupKbn
                    strcCloudInfo.groupName = selectedGroup.GroupName
                End If
            Else
                'ログインエラー処理
                MessageBox.Show(loginResult.ReturnMessage, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return 0
            End If

            groupLogin = New CloudUtil().LoginGroup(strcCloudInfo.authKey, strcCloudInfo.groupID)
            If groupLogin.ReturnCode.Equals("00") Then
                '取得したサーバ情報を保持する
                strcCloudInfo.dbServer = groupLogin.DbServer
                strcCloudInfo.pap05DBName = groupLogin.Pap05dbName
                strcCloudInfo.pap05LogDBName = groupLogin.Pap05logdbName
                strcCloudInfo.nMDBName = groupLogin.NMDBName
                strcCloudInfo.nMLogDBName = groupLogin.NMLogDBName
                strcCloudInfo.shareDBName = groupLogin.ShareDBName
                strcCloudInfo.dbUserID = groupLogin.DbUserID
                strcCloudInfo.dbPassWord = groupLogin.DbPassword

                'NOTE: SetCloudServerConfigurationを呼び出さないと、フレームワーク経由でサーバ接続が行われない為、
                '      必ず呼び出しておく事
                Dim loginLogic As FwkLoginLogic = New FwkLoginLogic
                loginLogic.SetCloudServerConfiguration(New UserContextData(), strcCloudInfo.dbServer, strcCloudInfo.pap05DBName,
                                                                 strcCloudInfo.pap05LogDBName, strcCloudInfo.nMDBName, strcCloudInfo.nMLogDBName, strcCloudInfo.shareDBName,
                                                                    strcCloudInfo.dbUserID, strcCloudInfo.dbPassWord, 0)

            Else
                'ログインエラー処理
                MessageBox.Show(groupLogin.ReturnMessage, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' The first stage succeeded, so its session is logged out before failure is
                ' reported.
                cusUtil.Logout(strcCloudInfo.userID)
                Return 0
            End If

            ' 1 is returned only after both stages succeed and the configuration call returns
            ' without an exception.
            Return 1
        Catch CloudEx As Exception
            'サーバから応答がない場合クラウドにログインしない

            'ログインエラー処理
            MessageBox.Show("e-PAPクラウドのサーバが現在利用できません。申し訳ありませんが、しばらく待ってから再度、e-PAPクラウドを起動してください。" & vbCrLf & "エラーの内容：" & CloudEx.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' Logs out only when the first login succeeded, so a failure during group login or
            ' configuration closes the session, as a group that fails without an exception does.
            If loginResult.ReturnCode.Equals("00") Then
                cusUtil.Logout(strcCloudInfo.userID)
            End If
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' クラウドのメンテナンス中バナーの表示・操作処理
    ''' </summary>
    ''' <returns>True:ログイン可、False:ログイン不可</returns>
    Private Function ePAPCloudMaintenance() As Boolean
        Dim cusUtil As New CloudUtil

        Dim models As MaintenanceModel = cusUtil.GetMaintenanceInfo

        ' API実行成功
        If models.ReturnCode.Equals("00") Then
            Select Case models.Status
                ' For either maintenance status the notice is shown modally with forced closing
                ' off, and only OK from it allows login. Any other status lets login go ahead
                ' without a notice.
                Case MaintenanceModel.MaintenanceStatus.Ireagular, MaintenanceModel.MaintenanceStatus.Regular
                    Using maintenance As New frmFwkMaintenance()
                        'メンテナンス通知処理
                        maintenance.MaintenanceInfo = models
                        maintenance.UseForceClose = False
                        maintenance.Caller = frmFwkMaintenance.CallerType.ePAPOCRSupportKengen
                        If maintenance.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                            Return True
                        Else
                            Return False
                        End If
                    End Using
                Case Else
                    Return True
            End Select
        Else
            'エラーメッセージ表示
            MessageBox.Show(models.ReturnMessage, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' A failed query blocks login, and the load handler then ends the process.
            Return False
        End If

    End Function

End Class
