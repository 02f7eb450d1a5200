Imports ePAPAIOCRSupportTool.ScanSnapCommonUtil
Public Class Main
    ''' <summary>
    ''' ツールのメインのスレッド
    ''' </summary>
    ''' <remarks></remarks>
    <STAThread>
    Public Shared Sub Main()

        Dim frmOperationSelect As New frmNenAIOCROperationSelect
        Dim frmLogin As New frmePAPLogin
        Dim frmCloudLogin As New frmePAPCloudLogin
        Dim frmDataStorage As New frmScanSnapDataStorage
        frmOperationSelect.StartPosition = FormStartPosition.CenterScreen
        frmCloudLogin.StartPosition = FormStartPosition.CenterScreen
        frmDataStorage.StartPosition = FormStartPosition.CenterScreen

        '作業区分選択画面を表示
        If frmOperationSelect.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            ' Cancelling the selection ends the tool before any login screen is shown.
            Exit Sub
        End If

        ' Values other than 0 and 1 match no case, so the tool ends without showing a login.
        Select Case frmOperationSelect.selectKubun

            Case 0
                'オンプレ版のとき
                Dim dlgResult As DialogResult = frmLogin.ShowDialog
                If dlgResult = DialogResult.Cancel Then
                    Exit Sub
                End If
                strcCloudInfo.isCloud = False

                frmDataStorage.ShowDialog()

            Case 1
                'クラウド版のとき
                ' All strcCloudInfo fields are Shared, so this new value holds no data of its own;
                ' the cloud login fills the shared cloudInfo that is read back below.
                frmePAPCloudLogin.cloudInfo = New strcCloudInfo
                strcCloudInfo.isCloud = True

                ' Results other than OK or Cancel also end the tool.
                Select Case frmCloudLogin.ShowDialog

                    Case DialogResult.OK
                        frmDataStorage.cloudInfo = frmePAPCloudLogin.cloudInfo
                        frmDataStorage.ShowDialog()

                    Case DialogResult.Cancel
                        Exit Sub

                End Select

        End Select

    End Sub

End Class
