Imports System.Data.SqlClient
Imports Jalnorex.Pap05.Framework.Data

Namespace Global.Jalnorex.Pap05.Framework.BusinessLogic

    ''' <summary>
    ''' アクセス制御のビジネスロジック
    ''' </summary>
    Public Class FwkAccessControllerLogic

        ''' <summary>
        ''' 事務所の顧問先ユーザかどうか
        ''' </summary>
        ''' <param name="userContext">ユーザコンテキスト（JimushoID）</param>
        ''' <param name="userID">ユーザID</param>
        ''' <returns>顧問先ユーザの場合True</returns>
        Public Function IsKomonsakiUser(ByVal userContext As UserContextData, ByVal userID As String) As Boolean
            ' Nothing for either ID is sent as an empty string, so both parameters always carry a
            ' value.
            Dim table As DataTable = FwkDataAccess.SelectTable(
                "SELECT UserID FROM M_FwkUser WHERE JimushoID = @JimushoID AND UserID = @UserID AND KomonsakiUserFlg = 'True'",
                New SqlParameter("@JimushoID", If(userContext.JimushoID, String.Empty)),
                New SqlParameter("@UserID", If(userID, String.Empty)))
            ' Any matching row counts, so duplicate rows for the same user still give True; no row
            ' gives False.
            Return table.Rows.Count > 0
        End Function

    End Class

End Namespace
