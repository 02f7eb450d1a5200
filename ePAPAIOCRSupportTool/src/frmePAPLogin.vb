' Runs the local login dialog. On load it fills the user ID from the local-machine registry. On
' login it checks that the ID exists in the user table read through ScanSnapDataLogic and that
' CheckKomonsakiUserID does not reject it. No password is asked for, and DialogResult OK or Cancel
' tells the caller the outcome.
Imports Microsoft.Win32
Imports ePAPAIOCRSupportTool.ScanSnapCommonUtil

Public Class frmePAPLogin
    Private Sub frmePAPLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'ユーザIDを設定
            Me.txtUserID.Text = GetePAPUserID()
        Catch ex As Exception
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
            If Me.txtUserID.Text.Trim.Length <= 0 Then
                MessageBox.Show("ユーザIDを入力してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            'ローカル動作で実装するため、クラウドフラグはFALSEとする
            strcCloudInfo.isCloud = False

            'ローカルDBに指定されたユーザが存在するかをチェック
            Dim logic = New ScanSnapDataLogic()
            ' The whole user table is fetched with a new strcCloudInfo and a fixed second
            ' argument. A missing table result or zero rows gives the same message as an unknown
            ' ID.
            Dim ds As DataSet = logic.SelectUserInfo(New strcCloudInfo(), "Jalnorex00")
            Dim dr() As DataRow
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count <= 0 Then
                MessageBox.Show("指定したユーザIDは登録されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            'ローカルDBから指定されたユーザIDのデータを検索する
            dr = ds.Tables(0).Select("UserID = '" & Me.txtUserID.Text.Replace("'", "''") & "'")
            If dr Is Nothing OrElse dr.Count <= 0 Then
                MessageBox.Show("指定したユーザIDは登録されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            '顧問先のユーザIDでは起動できないようにする
            '顧問先ユーザでは、ローカルのDBには登録がないため、
            '処理を継続できない
            If CheckKomonsakiUserID(Me.txtUserID.Text) Then
                '顧問先クラウドにログインしている
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Me.Close()
                Exit Sub
            End If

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
    Private Function GetePAPUserID() As String
        ' Unlike the cloud form, this reads the local-machine key with False passed for the cloud
        ' flag. A missing key, value or empty value gives "".
        Using LMReg As RegistryKey = GetRegistryKeyLocalMachine(False, 0, "\LoginInfo")
            If LMReg Is Nothing Then Return ""
            Dim buf As String = CType(LMReg.GetValue("UserID"), String)
            If buf Is Nothing OrElse buf.Equals(String.Empty) Then Return ""
            Return buf
        End Using
    End Function

End Class
