Namespace Global.Jalnorex.EpapCloud.EpapWebapi.Model

    ''' <summary>
    ''' e-PAPクラウド Web API のログイン結果。
    ''' ReturnCode は "" で始まる（Login が例外で終わっても呼出元が読めるように）。
    ''' </summary>
    <Serializable()>
    Public Class LoginModel

        ''' <summary>リターンコード（"00":正常）</summary>
        Public Property ReturnCode As String = ""

        ''' <summary>リターンメッセージ（エラー時はサーバのメッセージ）</summary>
        Public Property ReturnMessage As String = ""

        ''' <summary>認証キー</summary>
        Public Property AuthKey As String = ""

        ''' <summary>最終ログイングループID</summary>
        Public Property GroupID As String = ""

        ''' <summary>利用可能なグループの一覧</summary>
        Public Property Groups As List(Of GroupModel) = New List(Of GroupModel)

    End Class

End Namespace
