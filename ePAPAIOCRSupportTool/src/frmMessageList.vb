Imports System.Data.SqlClient
Public Class frmMessageList

#Region "変数"
    ''' <summary>
    ''' Must be set before the form loads. Load reads it without a check, so Nothing throws there.
    ''' </summary>
    Public Property errList As List(Of ScanSnapCommonUtil.strcErrList)
#End Region

#Region "<<フォームイベント>>"
    '------------------------------------------------------------------------------------------------------
    'システム名　：e-PAP
    'Function Name　：private sub frmMessageList_Load(sender as object, e as eventargs)
    '
    'Description    ：フォームが開くとき
    '                      
    'Argument       ：sender As Object
    '                  e As EventArgs
    'Return value   ：None
    'Create date ：2019/06/28
    '------------------------------------------------------------------------------------------------------
    Private Sub frmMessageList_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Adds one block per failed employee with client number and name, employee code and name,
        ' and the reason, separated by blank lines. A failed client folder has empty employee values.
        Dim msg As String = "以下の社員についてフォルダの作成に失敗しました。" & vbNewLine
        For Each err As ScanSnapCommonUtil.strcErrList In errList
            msg = msg & vbNewLine & "《顧問先》" & vbNewLine & "　No：" & err.komonsakiID & "  名称：" & err.komonsakiName & vbNewLine &
                        "《社員》" & vbNewLine & "　コード：" & err.shainCode & "  名称：" & err.shainName & vbNewLine &
                        "《原因》" & vbNewLine & "　" & err.exError & vbNewLine & vbNewLine
        Next
        Me.txtMessage.Text = msg

    End Sub

    '------------------------------------------------------------------------------------------------------
    'システム名　：ePAP
    'Function Name　：Private Sub btnEnd_Click(sender As Object, e As EventArgs)
    '
    'Description    ：終了
    '                      
    'Argument       ：sender As Object
    '                  e As EventArgs
    'Return value   ：None
    'Create date ：2019/05/28
    '------------------------------------------------------------------------------------------------------
    Private Sub btnEnd_Click(sender As Object, e As EventArgs) Handles btnEnd.Click
        ' Only closes and sets no DialogResult.
        Me.Close()
    End Sub
#End Region

End Class
