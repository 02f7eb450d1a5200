Namespace Global.Jalnorex.Pap05.Framework.Data

    ''' <summary>
    ''' レジストリキーの開き方（GetRegistryKeyLocalMachine などの keyFlagKbn）
    ''' </summary>
    Public Enum RegistryPath
        ''' <summary>共通設定：キーを書き込み可で開く（無ければ作成する）</summary>
        Common = 1
    End Enum

End Namespace
