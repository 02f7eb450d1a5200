Namespace Global.Jalnorex.Pap05.Framework.Data

    ''' <summary>
    ''' ログインユーザのコンテキスト情報
    ''' </summary>
    Public Class UserContextData

        ''' <summary>事務所ID</summary>
        Public Property JimushoID As String

        ''' <summary>処理対象の顧問先（生成時から存在する）</summary>
        Public Property Komonsaki As New KomonsakiContextData

        ''' <summary>サブシステムID（Nen、Kkt など）</summary>
        Public Property SubSystemID As String

        ''' <summary>サブシステムのデータバージョン（2024 など）</summary>
        Public Property SubSystemVersion As Integer

        ''' <summary>
        ''' 顧問先のコンテキスト情報
        ''' </summary>
        Public Class KomonsakiContextData

            ''' <summary>内部ID</summary>
            Public Property NaibuID As Integer

            ''' <summary>顧問先名</summary>
            Public Property Name As String

        End Class

    End Class

End Namespace
