Imports System.Data.SqlClient
''' <summary>
''' Lets staff pick clients from kmnDS. On OK the table keeps only the chosen rows; on Cancel kmnDS
''' becomes Nothing.
''' </summary>
Public Class frmKomonsakiSelect

#Region "<<変数定義>>"
    ''' <summary>
    ''' Must be set before the form loads. Tables(0) needs NaibuID, one column per non-period grid
    ''' column, and From/To date columns for each period column.
    ''' </summary>
    Public Property kmnDS As DataSet
#End Region

#Region "<<フォームイベント>>"
    '------------------------------------------------------------------------------------------------------
    'システム名　：ePAP
    'Function Name　：Private Sub frmKomonsakiSelect_Load(sender As Object, e As EventArgs)
    '
    'Description    ：フォームが開くとき
    '                      
    'Argument       ：sender As Object
    '                  e As EventArgs
    'Return value   ：None
    'Create date ：2019/05/28
    '------------------------------------------------------------------------------------------------------
    Private Sub frmKomonsakiSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A failure here, such as a missing column or an unreadable date, shows a message and
        ' leaves the form open with a partly filled list.
        Try
            Call SetCheckSubSystem()                'サブシステム
            Call SetKmnList()                       '顧問先
        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------
    'システム名　：ePAP
    'Function Name　：Private Sub SetCheckSubSystem()
    '
    'Description    ：サブシステムのチェック処理
    '                      
    'Argument       ：None
    'Return value   ：None
    'Create date ：2019/05/28
    '------------------------------------------------------------------------------------------------------
    Private Sub SetCheckSubSystem()
        ' ToUpper makes the check case-insensitive. Any other ID keeps the designer texts, which
        ' are the NEN ones.
        Select Case ScanSnapCommonUtil.subSystemID.ToUpper()
            Case "NEN"
                lblKomonsakiSelect.Text = "「e-PAP顧問先番号_顧問先名\社員番号_社員名」フォルダを作成する顧問先を選択してください。"
                lblNenTitle.Text = "年末調整"
            Case "KKT"
                lblKomonsakiSelect.Text = "「e-PAP顧問先番号_顧問先名」フォルダを作成する顧問先を選択してください。"
                lblNenTitle.Text = "確定申告"
        End Select
    End Sub

    '------------------------------------------------------------------------------------------------------
    'システム名　：ePAP
    'Function Name　：Private Sub btnExecution_Click(sender As Object, e As EventArgs)
    '
    'Description    ：実行
    '                      
    'Argument       ：sender As Object
    '                  e As EventArgs
    'Return value   ：None
    'Create date ：2019/05/28
    '------------------------------------------------------------------------------------------------------
    Private Sub btnExecution_Click(sender As Object, e As EventArgs) Handles btnExecution.Click
        Try
            Dim selectedtNaibu As New List(Of Integer)
            Dim row As DataGridViewRow
            For Each row In dgvKomonsakiList.SelectedRows
                ' Cells(5) is the hidden NaibuID column by position, so reordering the grid
                ' columns breaks this.
                selectedtNaibu.Add(row.Cells(5).Value)
            Next
            ' Select() returns a copy of the rows, so removing from the table inside the loop does
            ' not disturb the enumeration. With nothing selected every row is removed and OK is
            ' still returned.
            Dim rows As DataRow() = kmnDS.Tables(0).Select()
            Dim rowData As DataRow
            For Each rowData In rows
                If Not selectedtNaibu.Contains(rowData("NaibuID")) Then kmnDS.Tables(0).Rows.Remove(rowData)
            Next
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------
    'システム名　：ePAP
    'Function Name　：Private Sub btnCancel_Click(sender As Object, e As EventArgs)
    '
    'Description    ：キャンセル
    '                      
    'Argument       ：sender As Object
    '                  e As EventArgs
    'Return value   ：None
    'Create date ：2019/05/28
    '------------------------------------------------------------------------------------------------------
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            ' Cleared so a cancel leaves no client list behind.
            Me.kmnDS = Nothing
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------
    'システム名　：ePAP
    'Function Name　：Private Sub SetKmnList()
    '
    'Description    ：顧問先リストを作成
    '                      
    'Argument       ：None
    'Return value   ：None
    'Create date ：2019/05/30
    '------------------------------------------------------------------------------------------------------
    Private Sub SetKmnList()
        Dim gengoRyakuList As Dictionary(Of String, String) = CreateGengoRyakuList()
        Dim strValue As String
        Dim tempDate As Date
        Dim jcal As New System.Globalization.JapaneseCalendar
        Dim periodSuffixList As New List(Of String)
        periodSuffixList.Add("From")
        periodSuffixList.Add("To")
        ' With no blank new row, Rows.Count - 1 below is always the row just added.
        dgvKomonsakiList.AllowUserToAddRows = False '空白行を作成しない
        dgvKomonsakiList.Rows.Clear()
        For Each kmnRow As DataRow In kmnDS.Tables(0).Select()
            dgvKomonsakiList.Rows.Add()
            For Each col As DataGridViewTextBoxColumn In dgvKomonsakiList.Columns
                strValue = ""
                ' Matches both JigyoNendo and JigyoNendoNen. Each reads From<name> and To<name>
                ' from the data row, and a DBNull there fails the Date conversion.
                If col.Name.Contains("JigyoNendo") Then
                    For Each item As String In periodSuffixList
                        tempDate = kmnRow(item & col.Name)
                        If strValue.Length > 0 Then
                            strValue = strValue & "～"
                        End If
                        ' Gives era letter, two-digit era year, month and day, e.g. era 4 ("H"),
                        ' year 30, April 1 gives "H30.04.01", and the pair reads
                        ' "H30.04.01～H31.03.31". An era with no letter in the map throws.
                        strValue = strValue & gengoRyakuList(jcal.GetEra(tempDate).ToString) & jcal.GetYear(tempDate).ToString("00") & "." & tempDate.Month.ToString("00") & "." & tempDate.Day.ToString("00")
                    Next
                Else
                    ' The grid holds text only, so NaibuID is read back as a string.
                    strValue = kmnRow(col.Name).ToString
                End If
                dgvKomonsakiList.Rows(dgvKomonsakiList.Rows.Count - 1).Cells(col.Index).Value = strValue
            Next
        Next
    End Sub

    '------------------------------------------------------------------------------------------------------
    'システム名　：ePAP
    'Function Name　：Private Function CreateGengoRyakuList(Optional keyFlag As Integer = 0) As Dictionary(Of String, String)
    '
    'Description    ：和暦の年号コードと略称の対応表を作成する
    '                      
    'Argument       ：keyFlag 0：年号コードをキーにする 省略可
    '                         0以外：和暦略称をキーにする
    'Return value   ：Dictionary(Of String, String)
    'Create date ：2019/05/30
    '------------------------------------------------------------------------------------------------------
    Private Function CreateGengoRyakuList(Optional keyFlag As Integer = 0) As Dictionary(Of String, String)
        ''KeyFlag = 0の場合、年号コードがキー、和暦略称が値        Ex)dic.Item("4")  ==>H
        ''        = それ以外の場合、和暦略称がキー、年号コードが値  Ex)dic.Item("H")  ==>4
        Dim i As Integer
        ' False ignores user overrides of the ja-JP settings, so they cannot affect the era
        ' lookup.
        Dim ci As New System.Globalization.CultureInfo("ja-JP", False)

        'ディクショナリオブジェクトの作成
        Dim gengoCode As Integer
        Dim dic As New Dictionary(Of String, String)
        '和暦用のカレンダークラスをセットする
        ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        For i = Asc("A") To Asc("Z") 'A~Z
            Dim calStr As String = ChrW(i)
            'カレンダー略称からカレンダーコードを取得する
            gengoCode = ci.DateTimeFormat.GetEra(calStr)
            If gengoCode <= 0 Then Continue For 'A~Zの中で日本国年号に該当しないものは除外

            Dim keyStr As String = gengoCode.ToString
            Dim valueStr As String = calStr
            If keyFlag = 0 Then
                dic.Add(keyStr, valueStr)   '暦コード
            Else
                dic.Add(valueStr, keyStr)   '暦の略称
            End If
        Next
        Return dic
    End Function
#End Region

End Class
