' Shared helpers and state for the ScanSnap support tool. They cover cloud-connection settings, a
' list of import errors, registry key lookups, radio-button selection and a login-user check.
' Every field of strcCloudInfo is Shared, so each instance and the cloudInfo property read and
' write one common set of values for the whole process. The two registry functions build the same
' key name, using ePAP or ePAPCloud according to a flag. They differ in hive, and only the
' HKEY_LOCAL_MACHINE version falls back to a second path.
Imports Microsoft.Win32
Imports Jalnorex.Pap05.Framework.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Tools
Imports Jalnorex.Tools.JalnorexEnum
Imports Jalnorex.LogFileOutPut
Imports Jalnorex.Pap05.Framework.Library

Public Class ScanSnapCommonUtil

    ''' <summary>選択されたサブシステムID</summary>
    ''' <remarks></remarks>
    Public Shared subSystemID As String


#Region "クラウド情報"

    ''' <summary>
    ''' クラウド情報構造体
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure strcCloudInfo

        ''' <summary>クラウド接続フラグ</summary>
        Public Shared isCloud As Boolean
        ''' <summary>ログインユーザID</summary>
        Public Shared userID As String
        ''' <summary>ログインユーザパスワード</summary>
        Public Shared passWord As String
        ''' <summary>認証キー</summary>
        Public Shared authKey As String
        ''' <summary>グループID</summary>
        Public Shared groupID As String
        ''' <summary>グループ区分</summary>
        Public Shared groupKbn As String
        ''' <summary>グループ名称</summary>
        Public Shared groupName As String
        ''' <summary>サーバ名称</summary>
        Public Shared dbServer As String
        ''' <summary>PAP05DB名称</summary>
        Public Shared pap05DBName As String
        ''' <summary>PAP05LogDB名称</summary>
        Public Shared pap05LogDBName As String
        ''' <summary>顧問先データベース名称</summary>
        Public Shared nMDBName As String
        ''' <summary>顧問先ログデータベース名称</summary>
        Public Shared nMLogDBName As String
        ''' <summary>共有データベース名称</summary>
        Public Shared shareDBName As String
        ''' <summary>DBログインユーザID</summary>
        Public Shared dbUserID As String
        ''' <summary>DBログインユーザパスワード</summary>
        Public Shared dbPassWord As String

    End Structure

    ''' <summary>
    ''' クラウド情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Property cloudInfo As strcCloudInfo = New strcCloudInfo


#End Region

#Region "エラー情報"

    ''' <summary>
    ''' ScanSnapファイル取込のエラー情報構造体
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure strcErrList

        ''' <summary>顧問先ID</summary>
        Public komonsakiID As String
        ''' <summary>顧問先名称</summary>
        Public komonsakiName As String
        ''' <summary>社員コード</summary>
        Public shainCode As String
        ''' <summary>社員名称</summary>
        Public shainName As String
        ''' <summary>エラー内容</summary>
        Public exError As String

    End Structure

    ''' <summary>
    ''' ScanSnapファイル取込時のエラー情報コレクション
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Property errList As List(Of strcErrList)

#End Region

#Region "ScanSnap実行ファイルのパス"

    ''' <summary>
    ''' レジストリキー取得（HKEY_LOCAL_MACHINE)
    ''' </summary>
    ''' <param name="cloudFlag">クラウドフラグ（クラウドの場合True）</param>
    ''' <param name="keyFlagKbn">キーの作成フラグ（作成しないとき=0,作成するとき=1)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRegistryKeyLocalMachine(ByVal cloudFlag As Boolean _
                                                        , Optional ByVal keyFlagKbn As Integer = 0 _
                                                        , Optional ByVal addKey As String = "") As RegistryKey

        Dim rKey As RegistryKey
        ' addKey is appended with no separator, so it must start with a backslash: cloudFlag True
        ' with addKey "\Sub" gives SOFTWARE\WOW6432Node\JalnorexSoftware\ePAPCloud\Sub.
        Dim sCloudInfo As String = "ePAP"
        ' With cloudFlag False the key name ends in ePAP, and with True it ends in ePAPCloud,
        ' followed directly by addKey.
        If cloudFlag = True Then
            sCloudInfo = "ePAPCloud"
        End If

        ' A keyFlagKbn other than 0 or 1 matches no case, so rKey is never assigned and Nothing is
        ' returned.
        Select Case keyFlagKbn

            Case 0
                ' Tries the WOW6432Node path first, opened read-only; OpenSubKey gives Nothing
                ' when the key does not exist.
                rKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\WOW6432Node\JalnorexSoftware\" & sCloudInfo & addKey, False)
                If rKey Is Nothing Then
                    ' Runs only when the first lookup returned Nothing, and tries the same key
                    ' name without WOW6432Node.
                    rKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\JalnorexSoftware\" & sCloudInfo & addKey, False)
                End If

            Case 1
                ' CreateSubKey opens the key if it already exists or creates it, and returns it
                ' writable.
                rKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\WOW6432Node\JalnorexSoftware\" & sCloudInfo & addKey)
                If rKey Is Nothing Then
                    ' Reached only if CreateSubKey returned Nothing for the WOW6432Node path.
                    rKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\JalnorexSoftware\" & sCloudInfo & addKey)
                End If

        End Select

        ' In mode 0 this is Nothing when neither path exists, so callers must check before reading
        ' values.
        Return rKey

    End Function

    ''' <summary>
    ''' レジストリキー取得（HKEY_CURRENT_USER)
    ''' </summary>
    ''' <param name="cloudFlag">クラウドフラグ（クラウドの場合True）</param>
    ''' <param name="keyFlagKbn">キーの作成フラグ（作成しないとき=0,作成するとき=1)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRegistryKeyCurrentUser(ByVal cloudFlag As Boolean _
                                                   , Optional ByVal keyFlagKbn As Integer = 0 _
                                                   , Optional ByVal addKey As String = "") As RegistryKey

        Dim rKey As RegistryKey
        Dim sCloudInfo As String = "ePAP"
        If cloudFlag = True Then
            sCloudInfo = "ePAPCloud"
        End If

        Select Case keyFlagKbn

            Case 0
                ' Under HKEY_CURRENT_USER only this one path is tried, with no WOW6432Node variant
                ' and no fallback.
                rKey = Registry.CurrentUser.OpenSubKey("Software\JalnorexSoftware\" & sCloudInfo & addKey, False)

            Case 1
                ' Opens or creates the key writable, using the same addKey concatenation as the
                ' HKEY_LOCAL_MACHINE version.
                rKey = Registry.CurrentUser.CreateSubKey("Software\JalnorexSoftware\" & sCloudInfo & addKey)

        End Select

        Return rKey

    End Function

#End Region

#Region "RadioButtonから選択値を取得"

    ''' <summary>
    ''' RadioButtonから選択値を取得する
    ''' </summary>
    ''' <param name="gpbCtril">コントロール</param>
    ''' <returns>RadioButtonから選択値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetRadioButtonSelectCtrl(ByVal gpbCtril As GroupBox) As Control

        ' Looks only at the group box's direct child controls, in collection order.
        For Each optonList As Control In gpbCtril.Controls
            If TypeOf optonList Is RadioButton AndAlso CType(optonList, RadioButton).Checked Then
                ' Returns the first checked RadioButton, so if more than one is checked the
                ' earlier one in the collection wins.
                Return optonList
            End If
        Next

        ' Nothing means no radio button in the group is checked; callers must test for it before
        ' casting.
        Return Nothing

    End Function

#End Region

    ''' <summary>
    ''' 顧問先ユーザーチェック結果表示
    ''' </summary>
    ''' <param name="userID">ユーザーID</param>
    ''' <returns></returns>
    ''' <remarks>顧問先ユーザーチェック結果メッセージ表示</remarks>
    Public Shared Function CheckKomonsakiUserID(ByVal userID As String) As Boolean

        'ログインユーザ情報の存在チェック
        Dim userInfo As UserContextData = New UserContextData
        ' A fresh context is given a fixed JimushoID before the lookup, and no other fields are
        ' set here.
        userInfo.JimushoID = "Jalnorex00"

        'ユーザー情報の取得(クラウド版の場合、ユーザーコンテキスト格納済BL使用※事前に設定必須)
        Dim logic As New FwkAccessControllerLogic()
        ' The user ID is passed separately from the context; only the Boolean result decides the
        ' outcome.
        Dim isExistUser As Boolean = logic.IsKomonsakiUser(userInfo, userID)
        If isExistUser Then
            MessageBox.Show("顧問先ユーザは本ツールを使用することはできません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' True means the user must not proceed, and the error message has already been shown
            ' here, so callers need not show another.
            Return True
        Else
            ' False lets the caller continue, and no message is shown.
            Return False
        End If

    End Function

End Class
