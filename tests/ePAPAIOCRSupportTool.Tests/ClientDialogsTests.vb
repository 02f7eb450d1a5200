''' <summary>The folder creation's dialogs: the client selection (frmKomonsakiSelect) and the failed-folder list (frmMessageList).</summary>
Public Class ClientDialogsTests

    ''' <summary>A client list shaped as SelectKomonsakiNen returns it.</summary>
    Private Shared Function ClientList() As DataSet
        ' Two rows whose business-year dates fall on both sides of the 2019 era change, so the
        ' grid's conversion to Japanese era strings can be checked for both H and R prefixes.
        Dim table As New DataTable("KomonsakiList")
        table.Columns.Add("NaibuID", GetType(Integer))
        For Each name As String In {"KomonsakiID", "KomonsakiName", "DataVersionNen"}
            table.Columns.Add(name, GetType(String))
        Next
        For Each name As String In {"FromJigyoNendo", "ToJigyoNendo", "FromJigyoNendoNen", "ToJigyoNendoNen"}
            table.Columns.Add(name, GetType(Date))
        Next
        table.Rows.Add(1, "0001", "青空商事", "2024", #4/1/2018#, #3/31/2019#, #1/1/2024#, #12/31/2024#)
        table.Rows.Add(2, "0002", "みどり工業", "2025", #5/1/2019#, #4/30/2020#, #1/1/2025#, #12/31/2025#)
        Dim ds As New DataSet
        ds.Tables.Add(table)
        Return ds
    End Function

    <Fact>
    Public Sub SelectionShowsEraPeriodsAndOkKeepsOnlyTheSelectedClients()
        ' subSystemID is shared static state, so each test sets it before building the form; "Nen"
        ' here and "Kkt" below give different titles.
        ScanSnapCommonUtil.subSystemID = "Nen"
        Dim form As New frmKomonsakiSelect With {.kmnDS = ClientList()}
        Dim shown As New List(Of String)
        Dim result = New UiDriver().Act(
            Sub(f)
                Dim grid = UiDriver.Find(Of DataGridView)(f, "dgvKomonsakiList")
                ' The cells are read before the selection changes; row 0's 2018-04-01 to
                ' 2019-03-31 should read H30.04.01～H31.03.31, and row 1's 2019-05-01 start should
                ' read R01.05.01.
                shown.Add(CStr(grid.Rows(0).Cells("JigyoNendo").Value))
                shown.Add(CStr(grid.Rows(1).Cells("JigyoNendo").Value))
                shown.Add(CStr(grid.Rows(0).Cells("JigyoNendoNen").Value))
                ' Clearing first leaves only the second row selected, so the assertion below
                ' proves that unselected rows are dropped.
                grid.ClearSelection()
                grid.Rows(1).Selected = True
                UiDriver.Find(Of Button)(f, "btnExecution").PerformClick()
            End Sub).Run(Function() form.ShowDialog())

        Assert.Equal({"H30.04.01～H31.03.31", "R01.05.01～R02.04.30", "R06.01.01～R06.12.31"}, shown)
        Assert.Equal(DialogResult.OK, result)
        ' After OK the form's kmnDS keeps only the chosen rows; Single fails if any second row
        ' remains, so this also checks that 0001 was removed.
        Assert.Equal("0002", form.kmnDS.Tables(0).Rows.Cast(Of DataRow)().Single()("KomonsakiID"))
    End Sub

    <Fact>
    Public Sub CancelLeavesNoClientList()
        ScanSnapCommonUtil.subSystemID = "Kkt"
        Dim form As New frmKomonsakiSelect With {.kmnDS = ClientList()}
        Dim title As String = Nothing
        Dim result = New UiDriver().Act(
            Sub(f)
                title = UiDriver.Find(Of Label)(f, "lblNenTitle").Text
                UiDriver.Find(Of Button)(f, "btnCancel").PerformClick()
            End Sub).Run(Function() form.ShowDialog())

        ' With subsystem "Kkt" the title label reads 確定申告.
        Assert.Equal("確定申告", title)
        Assert.Equal(DialogResult.Cancel, result)
        ' Cancel sets kmnDS to Nothing, not to an empty list.
        Assert.Null(form.kmnDS)
    End Sub

    <Fact>
    Public Sub MessageListNamesEachFailedEmployee()
        Dim form As New frmMessageList With {.errList = New List(Of ScanSnapCommonUtil.strcErrList) From {
            New ScanSnapCommonUtil.strcErrList With {.komonsakiID = "0001", .komonsakiName = "青空商事", .shainCode = "004", .shainName = "長い名前", .exError = "Path too long"},
            New ScanSnapCommonUtil.strcErrList With {.komonsakiID = "0002", .komonsakiName = "みどり工業", .shainCode = "201", .shainName = "緑川", .exError = "Access denied"}}}
        Dim text As String = Nothing
        Call New UiDriver().Act(
            Sub(f)
                text = UiDriver.Find(Of TextBox)(f, "txtMessage").Text
                UiDriver.Find(Of Button)(f, "btnEnd").PerformClick()
            End Sub).Run(Function() form.ShowDialog())

        ' One block per failed employee, filled from komonsakiID, komonsakiName, shainCode,
        ' shainName and exError in that order, and ending with a blank line.
        Dim block As String = vbNewLine & "《顧問先》" & vbNewLine & "　No：{0}  名称：{1}" & vbNewLine & "《社員》" & vbNewLine & "　コード：{2}  名称：{3}" & vbNewLine & "《原因》" & vbNewLine & "　{4}" & vbNewLine & vbNewLine
        ' The expected text is the header line followed by the blocks in the same order as
        ' errList.
        Assert.Equal("以下の社員についてフォルダの作成に失敗しました。" & vbNewLine &
                     String.Format(block, "0001", "青空商事", "004", "長い名前", "Path too long") &
                     String.Format(block, "0002", "みどり工業", "201", "緑川", "Access denied"), text)
    End Sub

End Class
