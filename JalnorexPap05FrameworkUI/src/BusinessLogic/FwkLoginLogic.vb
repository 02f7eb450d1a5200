Imports Jalnorex.Pap05.Framework.Data

Namespace Global.Jalnorex.Pap05.Framework.BusinessLogic

    ''' <summary>
    ''' ログインのビジネスロジック
    ''' </summary>
    Public Class FwkLoginLogic

        ''' <summary>
        ''' クラウドのサーバ設定を保持し、以後このプロセスでのフレームワークのDB接続に使う
        ''' </summary>
        ''' <param name="userContext">ユーザコンテキスト</param>
        ''' <param name="dbServer">DBサーバ</param>
        ''' <param name="pap05DBName">PAP05DB名称（フレームワークの接続先）</param>
        ''' <param name="pap05LogDBName">PAP05LogDB名称</param>
        ''' <param name="nMDBName">顧問先データベース名称</param>
        ''' <param name="nMLogDBName">顧問先ログデータベース名称</param>
        ''' <param name="shareDBName">共有データベース名称</param>
        ''' <param name="dbUserID">DBログインユーザID</param>
        ''' <param name="dbPassWord">DBログインユーザパスワード（暗号化文字列）</param>
        ''' <param name="serverKbn">サーバ区分</param>
        Public Sub SetCloudServerConfiguration(ByVal userContext As UserContextData, ByVal dbServer As String, ByVal pap05DBName As String,
                                               ByVal pap05LogDBName As String, ByVal nMDBName As String, ByVal nMLogDBName As String,
                                               ByVal shareDBName As String, ByVal dbUserID As String, ByVal dbPassWord As String,
                                               ByVal serverKbn As Integer)
            ' Only the server, PAP05 database name, user ID and password are kept, in
            ' FwkDataAccess's shared fields. They therefore hold for every later framework query
            ' in the process until this is called again.
            FwkDataAccess.CloudDbServer = dbServer
            FwkDataAccess.CloudPap05DBName = pap05DBName
            FwkDataAccess.CloudDbUserID = dbUserID
            ' The password stays encrypted here. CreateConnection decrypts it each time it builds
            ' a connection, and it chooses these settings over the registry because CloudDbServer
            ' is not Nothing.
            FwkDataAccess.CloudDbPassWord = dbPassWord
        End Sub

    End Class

End Namespace
