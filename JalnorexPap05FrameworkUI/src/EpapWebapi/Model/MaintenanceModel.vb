Namespace Global.Jalnorex.EpapCloud.EpapWebapi.Model

    ''' <summary>
    ''' e-PAPクラウド Web API のメンテナンス情報。
    ''' </summary>
    <Serializable()>
    Public Class MaintenanceModel

        ''' <summary>
        ''' メンテナンス状態
        ''' </summary>
        Public Enum MaintenanceStatus
            ''' <summary>メンテナンスなし</summary>
            None = 0
            ''' <summary>定期メンテナンス</summary>
            Regular = 1
            ''' <summary>臨時メンテナンス</summary>
            Ireagular = 2
        End Enum

        ''' <summary>リターンコード（"00":正常）</summary>
        Public Property ReturnCode As String = ""

        ''' <summary>リターンメッセージ（メンテナンスのお知らせ文）</summary>
        Public Property ReturnMessage As String = ""

        ''' <summary>メンテナンス状態</summary>
        Public Property Status As MaintenanceStatus = MaintenanceStatus.None

    End Class

End Namespace
