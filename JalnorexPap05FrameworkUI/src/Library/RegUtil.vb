Imports Microsoft.Win32

Namespace Global.Jalnorex.Pap05.Framework.Library

    ''' <summary>
    ''' フレームワークのレジストリ値（HKLM SOFTWARE\[WOW6432Node\]JalnorexSoftware\ePAP、
    ''' クラウドのときは …\ePAPCloud）を読む。ForceCloud が True の間、CloudUtil は ePAPCloud を読む。
    ''' </summary>
    Public Class RegUtil

        ''' <summary>True の間、ePAPCloud キーを読む</summary>
        Public Shared Property ForceCloud As Boolean = False

        ''' <summary>
        ''' 値を文字列で取得する（クラウドかどうかを指定）。
        ''' </summary>
        ''' <param name="subKey">製品キーの下のサブキー（例 "\SystemInfo"）</param>
        ''' <param name="valueName">値の名前</param>
        ''' <param name="cloud">True:ePAPCloud キー、False:ePAP キー</param>
        ''' <returns>値。キーか値がなければ Nothing</returns>
        Public Shared Function GetValue(ByVal subKey As String, ByVal valueName As String, ByVal cloud As Boolean) As String
            Dim product As String = If(cloud, "ePAPCloud", "ePAP")
            Dim addKey As String = ""
            If Not String.IsNullOrEmpty(subKey) Then
                ' Backslashes are trimmed from both ends and one leading backslash is added, so
                ' "\SystemInfo" and "SystemInfo\" both give "\SystemInfo". Nothing or "" reads the
                ' product key itself.
                addKey = "\" & subKey.Trim("\"c)
            End If

            ' WOW6432Node を先に、なければ通常のパスを読む（ScanSnapCommonUtil.GetRegistryKeyLocalMachine と同じ組）
            For Each root As String In New String() {"SOFTWARE\WOW6432Node\JalnorexSoftware\", "SOFTWARE\JalnorexSoftware\"}
                ' Opened read-only; a missing key gives Nothing, and the next root is tried.
                Using rKey As RegistryKey = Registry.LocalMachine.OpenSubKey(root & product & addKey, False)
                    If rKey IsNot Nothing Then
                        Dim val As Object = rKey.GetValue(valueName)
                        ' A key that exists without the value also falls through, so the plain
                        ' SOFTWARE path can still supply the value.
                        If val IsNot Nothing Then
                            ' Non-string values are converted, so a DWORD 5 becomes "5".
                            Return Convert.ToString(val)
                        End If
                    End If
                End Using
            Next
            ' Reached only when neither path holds the value.
            Return Nothing
        End Function

    End Class

End Namespace
