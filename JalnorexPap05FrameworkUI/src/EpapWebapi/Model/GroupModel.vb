Namespace Global.Jalnorex.EpapCloud.EpapWebapi.Model

    ''' <summary>
    ''' e-PAPクラウドのグループ情報（LoginModel.Groups の要素）。
    ''' </summary>
    <Serializable()>
    Public Class GroupModel

        ''' <summary>グループID</summary>
        Public Property GroupID As String = ""

        ''' <summary>グループ区分</summary>
        Public Property GroupKbn As String = ""

        ''' <summary>グループ名称</summary>
        Public Property GroupName As String = ""

    End Class

End Namespace
