Imports System.Data.SqlClient
Imports Jalnorex.Pap05.Framework.Data

Namespace Global.Jalnorex.Pap05.Framework.BusinessLogic

    ''' <summary>
    ''' 顧問先関連のビジネスロジック
    ''' </summary>
    Public Class FwkKomonsakiUtilLogic

        ''' <summary>
        ''' サブシステムとデータバージョンの処理区分を持つ内部IDを取得する
        ''' </summary>
        ''' <param name="userContext">ユーザコンテキスト（JimushoID、Komonsaki.Name、SubSystemID、SubSystemVersion）</param>
        ''' <param name="naibuID">内部ID</param>
        ''' <returns>指定の内部IDに処理区分があればそれ、なければ同名の顧問先で処理区分を持つ内部ID、どちらもなければ指定の内部ID</returns>
        Public Function GetValidNaibuID(ByVal userContext As UserContextData, ByVal naibuID As Integer) As Integer
            ' Returns every NaibuID of the office that has a processing-kind row for the user's
            ' SubSystemID and DataVersion and that either equals naibuID or has the same komonsaki
            ' name, latest FromJigyoNendo first; SubSystemVersion 2024 is sent as "2024".
            Dim table As DataTable = FwkDataAccess.SelectTable(
                "SELECT KmnInf.NaibuID FROM M_CmmKomonsakiInfo AS KmnInf" &
                " INNER JOIN M_CmmKomonsakiShoriKbn AS KmnShori ON KmnInf.JimushoID = KmnShori.JimushoID AND KmnInf.NaibuID = KmnShori.NaibuID" &
                " WHERE KmnInf.JimushoID = @JimushoID AND KmnShori.SubSystemID = @SubSystemID AND KmnShori.DataVersion = @DataVersion" &
                " AND (KmnInf.NaibuID = @NaibuID OR KmnInf.KomonsakiName = @KomonsakiName)" &
                " ORDER BY KmnInf.FromJigyoNendo DESC",
                New SqlParameter("@JimushoID", If(userContext.JimushoID, String.Empty)),
                New SqlParameter("@SubSystemID", If(userContext.SubSystemID, String.Empty)),
                New SqlParameter("@DataVersion", userContext.SubSystemVersion.ToString()),
                New SqlParameter("@NaibuID", naibuID),
                New SqlParameter("@KomonsakiName", If(userContext.Komonsaki.Name, String.Empty)))

            ' naibuID is an Integer, so the filter is a plain numeric comparison such as "NaibuID
            ' = 5".
            Dim found As DataRow() = table.Select("NaibuID = " & naibuID.ToString())
            ' The given ID wins whenever it qualifies itself, and with no rows at all there is
            ' nothing better, so it is returned in both cases.
            If found.Length > 0 OrElse table.Rows.Count = 0 Then
                Return naibuID
            End If
            ' Otherwise the first row is the same-name komonsaki with the latest FromJigyoNendo:
            ' for naibuID 5 with rows 8 (2023) and 7 (2020), 8 is returned.
            Return CInt(table.Rows(0)("NaibuID"))
        End Function

    End Class

End Namespace
