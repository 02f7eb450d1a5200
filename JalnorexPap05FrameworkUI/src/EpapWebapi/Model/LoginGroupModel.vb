Namespace Global.Jalnorex.EpapCloud.EpapWebapi.Model

    ''' <summary>
    ''' e-PAPクラウド Web API のグループログイン結果（グループのDBサーバ設定）。
    ''' DbPassword はサーバが DES で暗号化した Base64 文字列のまま。
    ''' </summary>
    <Serializable()>
    Public Class LoginGroupModel

        ''' <summary>リターンコード（"00":正常）</summary>
        Public Property ReturnCode As String = ""

        ''' <summary>リターンメッセージ</summary>
        Public Property ReturnMessage As String = ""

        ''' <summary>DBサーバ</summary>
        Public Property DbServer As String = ""

        ''' <summary>PAP05DB名称</summary>
        Public Property Pap05dbName As String = ""

        ''' <summary>PAP05LogDB名称</summary>
        Public Property Pap05logdbName As String = ""

        ''' <summary>顧問先データベース名称</summary>
        Public Property NMDBName As String = ""

        ''' <summary>顧問先ログデータベース名称</summary>
        Public Property NMLogDBName As String = ""

        ''' <summary>共有データベース名称</summary>
        Public Property ShareDBName As String = ""

        ''' <summary>DBログインユーザID</summary>
        Public Property DbUserID As String = ""

        ''' <summary>DBログインパスワード（暗号化済み）</summary>
        Public Property DbPassword As String = ""

    End Class

End Namespace
