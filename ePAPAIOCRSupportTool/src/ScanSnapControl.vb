' Links this program to the scanner application through the registry, an INI file and WM_COPYDATA
' messages sent to the application's main window. Registration is done by CreateScanSnapIniFile,
' which writes the link INI file, and Regist, which points the registry at that INI file and at
' the storage executable. CheckCanScanSnap and CanScanSnapRenkei read installed versions from the
' registry and from a program INI file to decide whether linking is possible. At run time the
' usual call order is Reserve, then Scan or GetInfo, then Release; ReserveAndScan runs the first
' three in that order. Every command finds the window through HandleScanSnapHome, which starts the
' application when it is not running.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Win32


''' <summary>
''' Each instance is bound to one subsystem ID fixed in the constructor, and every registry key and
''' command it uses is built from that ID. Dispose sends Release, so wrapping the instance in Using
''' gives up control even when an exception ends the scan early.
''' </summary>
Public Class ScanSnapControl
    Implements IDisposable

    ''' <summary>件名（プロファイル名）一覧を保持する</summary>
    Private ReadOnly profileNameList As New Dictionary(Of String, String) From {{"NEN", "年末調整社員別控除証明書"}, {"KKT", "確定申告顧問先別控除証明書"}}

    ''' <summary>件名（プロファイル名）
    ''' </summary>
    Private m_ProfileName As String

    ''' <summary>AppName（アプリケーション名）　※「Jalnorex_AIOCR_」と添字を（NEN,KKTなど）を連結した値
    ''' </summary>
    Private m_AppName As String = "Jalnorex_AIOCR_"

    ''' <summary>アプリケーションバージョン
    ''' </summary>
    Private Const AppVersion As String = "1.0.0.0"

    ''' <summary>
    ''' レジストリキー定数 : ScanSnapMonitor実行ファイルパス
    ''' </summary>
    Private Const RegKeyScanSnapPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\PfuSsMon.exe"

    ''' <summary>
    ''' レジストリキー定数 : ScanSnapHome情報
    ''' </summary>
    Private Const RegKeyScanSnapHome As String = "SOFTWARE\PFU\ScanSnap Software\ScanSnap Home"

    ''' <summary>レジストリキー:保存連携モジュール情報
    ''' </summary>
    Private m_RegKeyExtensionSmartStorage As String

    ''' <summary>レジストリキー:バージョン情報
    ''' </summary>
    Private m_RegKeySoftwareSmartStorage As String

    ''' <summary>ScanSnapから取得した情報のINIファイルパス
    ''' </summary>
    Private ReadOnly ScanSnapInfoPath As String = Path.Combine(Path.GetTempPath(), "SmartStorage\ScanSnap\GetInfo.ini")

    ''' <summary>
    ''' 連携設定INIファイルのパス
    ''' </summary>
    Private ReadOnly RenkeiIniPath As String = Path.Combine(My.Application.Info.DirectoryPath, "ScanDataStorage.ScanSnap.ini")


#Region "property"

    ''' <summary>件名（プロファイル名）
    ''' </summary>
    Private ReadOnly Property ProfileName As String
        Get
            Return m_ProfileName
        End Get
    End Property

    ''' <summary>AppName（アプリケーション名）　※「Jalnorex_AIOCR_」と添字を（NEN,KKTなど）を連結した値
    ''' </summary>
    Private ReadOnly Property AppName As String
        Get
            Return m_AppName
        End Get
    End Property

    ''' <summary>レジストリキー:保存連携モジュール情報
    ''' </summary>
    Private ReadOnly Property RegKeyExtensionSmartStorage As String
        Get
            Return m_RegKeyExtensionSmartStorage
        End Get
    End Property

    ''' <summary>レジストリキー:バージョン情報
    ''' </summary>
    Private ReadOnly Property RegKeySoftwareSmartStorage As String
        Get
            Return m_RegKeySoftwareSmartStorage
        End Get
    End Property

#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Sub New(ByVal subSystemID As String)
        ' The resulting AppName, for example "Jalnorex_AIOCR_NEN", is used in the registry key
        ' names and in the AppName field of every WM_COPYDATA command. The registration and the
        ' commands must therefore use the same subSystemID, with the same letter case.
        m_AppName &= subSystemID
        ' Both keys end in AppName, so each subsystem ID gets its own pair of registry keys, for
        ' example "...\ScanSnap Extension\Jalnorex_AIOCR_NEN".
        m_RegKeyExtensionSmartStorage = "SOFTWARE\PFU\ScanSnap Extension\" & AppName
        m_RegKeySoftwareSmartStorage = "SOFTWARE\PFU\ScanSnap Software\" & AppName
        ' The lookup upper-cases the ID, so "nen" still finds its label, while AppName above keeps
        ' the caller's case. An ID other than NEN or KKT makes this Dictionary lookup throw, so no
        ' instance is created.
        m_ProfileName = profileNameList(subSystemID.ToUpper())
    End Sub

#Region "Regist"

    ''' <summary>
    ''' 連携したいプロファイルの設定ファイル(.ini)を生成する
    ''' </summary>
    ''' <param name="saveFolPath"></param>
    ''' <param name="dfltFlag">True：親フォルダにデフォルト指定する　False：親フォルダを空白</param>
    Public Sub CreateScanSnapIniFile(ByVal saveFolPath As String, ByVal dfltFlag As Boolean)
        ' Sized to the path, so the builder is one chunk: Mono copies a builder of several chunks back wrongly.
        Dim strBuilder As New StringBuilder(RenkeiIniPath.Length)
        strBuilder.Append(RenkeiIniPath)
        ' The old file is deleted first so that it holds only the keys written in this call. With
        ' dfltFlag True, a SaveFolder key left by an earlier False call would otherwise remain.
        ' The first WritePrivateProfileString call creates the file again.
        If File.Exists(strBuilder.ToString) Then
            File.Delete(strBuilder.ToString)
        End If

        '===========================================================================
        ' 以下、連携設定INIファイルに保存する項目

        ' [Info]セクション
        WritePrivateProfileString("Info", "IFVersion", "18", strBuilder)

        ' [Launch]セクション
        WritePrivateProfileString("Launch", "Label", ProfileName, strBuilder)
        WritePrivateProfileString("Launch", "ProfileDescription", "スキャンしたデータを指定したフォルダに保存します。", strBuilder)
        WritePrivateProfileString("Launch", "ProfileIcon", "22", strBuilder)
        ' ProfileName is written as Label, ProfileName and QuickMenuLabel, so all three show the
        ' same label taken from the constructor's lookup.
        WritePrivateProfileString("Launch", "ProfileName", ProfileName, strBuilder)
        WritePrivateProfileString("Launch", "AutoSelectProfile", "0", strBuilder)
        WritePrivateProfileString("Launch", "QuickMenu", "1", strBuilder)
        WritePrivateProfileString("Launch", "QuickMenuDescription", "スキャンしたデータを指定したフォルダに保存します。", strBuilder)
        WritePrivateProfileString("Launch", "QuickMenuLabel", ProfileName, strBuilder)
        WritePrivateProfileString("Launch", "QuickMenuRegisterToHome", "2", strBuilder)
        WritePrivateProfileString("Launch", "WithoutLaunch", "1", strBuilder)

        ' [Application]セクション
        WritePrivateProfileString("Application", "AppSetting", "0", strBuilder)

        ' [Scanning]セクション
        WritePrivateProfileString("Scanning", "Rename", "0", strBuilder)
        ' 親フォルダを空白にする
        If Not dfltFlag Then
            ' SaveFolder is written only when dfltFlag is False, and TemplateScanning is written
            ' only when it is True. The two flag values therefore give two different files: a
            ' fixed folder with no template, or a template with no folder.
            WritePrivateProfileString("Scanning", "SaveFolder", saveFolPath, strBuilder)
        End If

        ' [TemplateScanning]セクション
        If dfltFlag Then
            '【エラー回避】
            ' ドラム紙検知が「紙送りのみ」のときにファイル保存の設定をする時
            ' ドラム紙検知は保存フラグは「紙送りしながら」に変更する必要がある
            WritePrivateProfileString("TemplateScanning", "DocTypeDetection", "1", strBuilder)
            ' These template values are written as the literal numbers given here. The receiving
            ' application reads them from the INI file that Regist names under "Config".
            WritePrivateProfileString("TemplateScanning", "ColorMode", "1", strBuilder)
            WritePrivateProfileString("TemplateScanning", "ScanningSide", "1", strBuilder)
            WritePrivateProfileString("TemplateScanning", "ScanMode", "99", strBuilder)
            WritePrivateProfileString("TemplateScanning", "Rotation", "1", strBuilder)
            WritePrivateProfileString("TemplateScanning", "ContinueScan", "0", strBuilder)
            WritePrivateProfileString("TemplateScanning", "PaperProtection", "1", strBuilder)
            WritePrivateProfileString("TemplateScanning", "PaperSize", "0", strBuilder)
            WritePrivateProfileString("TemplateScanning", "FileNameFormat", "5", strBuilder)


            ' 2. 以下、[TemplateScanning]セクションのパラメータ
            Select Case ScanSnapCommonUtil.subSystemID.ToUpper()
                ' This Select reads ScanSnapCommonUtil.subSystemID and not the ID given to the
                ' constructor. An ID matching neither case writes no Format key.
                Case "NEN"
                    WritePrivateProfileString("TemplateScanning", "Format", "1", strBuilder)

                Case "KKT"
                    WritePrivateProfileString("TemplateScanning", "Format", "1", strBuilder)
                    ' Only KKT adds PDFPageSplit on top of the Format key that both IDs write.
                    WritePrivateProfileString("TemplateScanning", "PDFPageSplit", "1", strBuilder)
            End Select

        End If
    End Sub

    ''' <summary>
    ''' ScanSnapが使用可能かチェックする
    ''' </summary>
    ''' <returns></returns>
    Public Function CheckCanScanSnap() As ResultData
        ' Unlike CanScanSnapRenkei, which stops at the first failed check, this method runs both
        ' checks and reports every failure in one message.
        Dim retData As New ResultData()

        Dim isScanSnapHome As Boolean = False
        Dim isScanSnapManager As Boolean = False
        If InstalledScanSnapHome() Then
            Dim homeVersion = GetScanSnapHomeVersion()
            If homeVersion.Major > 2 OrElse (homeVersion.Major = 2 AndAlso homeVersion.Minor >= 5) Then
                isScanSnapHome = True
            End If
        End If
        Dim managerVersion = GetScanSnapMonitorVersion()
        ' Nothing means no program path or no version INI file was found, and that counts as
        ' acceptable, like any Major of 10 or more. A version such as "6.3" fails this check.
        If managerVersion Is Nothing OrElse managerVersion.Major >= 10 Then
            isScanSnapManager = True
        End If

        ' Message starts empty here, so the failure texts below can be joined with &=.
        retData.IsSuccess = True
        retData.Message = ""

        ' チェック項目を全て満たす場合のみTrue
        If isScanSnapHome AndAlso isScanSnapManager Then
            Return retData
        End If

        retData.IsSuccess = False
        If Not isScanSnapHome Then
            retData.Message = "・バージョンが2.5以後のScanSnap Homeがインストールされていません。"
        End If

        If Not isScanSnapManager Then
            If Not isScanSnapHome Then
                ' The line break is added only when the first message was written. With both
                ' checks failed the result is two bullet lines; with one failed it is a single
                ' line.
                retData.Message &= vbCrLf
            End If
            retData.Message &= "・ScanSnap Managerがインストールされています。"
        End If

        Return retData
    End Function

    ''' <summary>
    ''' ScanSnap 連携設定が可能かチェックする
    ''' </summary>
    ''' <returns></returns>
    Public Function CanScanSnapRenkei() As ResultData
        Dim retData As New ResultData()

        ' The version is read before any check, but it is used only by the second check.
        Dim scanSnapManagerVersion = GetScanSnapMonitorVersion()

        ' The checks run in a fixed order and only the first failure is returned: installation,
        ' then the conflicting older program, then the version.
        If Not InstalledScanSnapHome() Then
            retData.IsSuccess = False
            retData.Message = "ScanSnap Home がインストールされていないため連携設定できません。" & vbCrLf &
                              "ScanSnap Home の2.5以降のバージョンをインストールしてください。"
            Return retData
        End If

        If scanSnapManagerVersion IsNot Nothing AndAlso scanSnapManagerVersion.Major < 10 Then
            retData.IsSuccess = False
            retData.Message = "ScanSnap Home と Manager の両方がインストールされているため連携設定できません。" & vbCrLf &
                              "ScanSnap Manager をアンインストールしてください。"
            Return retData
        End If

        Dim homeVersion = GetScanSnapHomeVersion()
        ' AndAlso binds tighter than OrElse, so this reads Major < 2 OrElse (Major = 2 AndAlso
        ' Minor < 5). For example, 1.9 and 2.4 fail and 2.5 passes.
        If homeVersion.Major < 2 OrElse homeVersion.Major = 2 AndAlso homeVersion.Minor < 5 Then
            retData.IsSuccess = False
            retData.Message = "ScanSnap Home のバージョンが2.5以前のため連携設定できません。" & vbCrLf &
                              "ScanSnap Home の2.5以降のバージョンをインストールしてください。"
            Return retData
        End If

        retData.IsSuccess = True
        Return retData
    End Function

    ''' <summary>
    ''' 制御権を取得する
    ''' </summary>
    ''' <returns></returns>
    Public Function Reserve() As ResultData
        Dim retData As New ResultData()
        Try
            ' The call can start the application and wait up to about ten seconds for its window,
            ' so Reserve can block for that long.
            Dim hWnd As IntPtr = HandleScanSnapHome()
            If hWnd = IntPtr.Zero Then
                retData.IsSuccess = False
                retData.Message = "ScanSnap Homeが起動できませんでした。"
                Return retData
            End If

            Dim result As Integer = SendControlCommand(hWnd, CommandMode.Reserve)
            Select Case result
                ' Code 3 is treated as success as well; GetMessage shows it means control is
                ' already held, so calling Reserve twice does not fail.
                Case 0, 3
                    retData.IsSuccess = True
                Case Else
                    retData.IsSuccess = False
                    ' The command name passed here is printed in the code suffix, for example
                    ' "（コード：Reserve.1）".
                    retData.Message = GetMessage("Reserve", result)
                    Return retData
            End Select
        Catch ex As Exception
            retData.IsSuccess = False
            retData.Message = "制御権の取得で例外が発生しました。" & vbCrLf & ex.Message
        End Try
        Return retData
    End Function

    ''' <summary>
    ''' ScanSnapの情報を取得する
    ''' </summary>
    ''' <returns></returns>
    Public Function GetInfo() As ResultData
        Dim retData As New ResultData()
        Try
            If File.Exists(ScanSnapInfoPath) Then
                ' The attributes are cleared first because File.Delete throws on a read-only file.
                ' Removing the old file means that a file found after success came from this call.
                File.SetAttributes(ScanSnapInfoPath, FileAttributes.Normal)
                File.Delete(ScanSnapInfoPath)
            End If
            Dim infoDir As String = Path.GetDirectoryName(ScanSnapInfoPath)
            If Not Directory.Exists(infoDir) Then
                Directory.CreateDirectory(infoDir)
            End If

            Dim hWnd As IntPtr = HandleScanSnapHome()
            If hWnd = IntPtr.Zero Then
                retData.IsSuccess = False
                retData.Message = "ScanSnap Homeが起動できませんでした。"
                Return retData
            End If

            ' The application writes its information to the given path; this method only returns
            ' the path in FilePath and does not read the file.
            Dim result As Integer = SendGetInfoCommand(hWnd, ScanSnapInfoPath)
            If result <> 0 Then
                retData.IsSuccess = False
                retData.Message = GetMessage("GetInfo", result)
                Return retData
            End If

            retData.IsSuccess = True
            retData.FilePath = ScanSnapInfoPath
        Catch ex As Exception
            retData.IsSuccess = False
            retData.Message = "ScanSnap情報取得で例外が発生しました。" & vbCrLf & ex.Message
        End Try
        Return retData
    End Function

    ''' <summary>
    ''' スキャンを実行する
    ''' </summary>
    ''' <param name="isSingleSideScan"></param>
    ''' <returns></returns>
    Public Function Scan(ByVal isSingleSideScan As Boolean) As ResultData
        Dim retData As New ResultData()
        Try
            Dim hWnd As IntPtr = HandleScanSnapHome()
            If hWnd = IntPtr.Zero Then
                retData.IsSuccess = False
                retData.Message = "ScanSnap Homeが起動できませんでした。"
                Return retData
            End If

            ' Scan must follow a successful Reserve; GetMessage shows that code 4 means control
            ' was not held.
            Dim result As Integer = SendScanCommand(hWnd, isSingleSideScan)
            If result <> 0 Then
                retData.IsSuccess = False
                retData.Message = GetMessage("Scan", result)
                Return retData
            End If

            retData.IsSuccess = True
        Catch ex As Exception
            retData.IsSuccess = False
            retData.Message = "スキャン処理で例外が発生しました。" & vbCrLf & ex.Message
        End Try
        Return retData
    End Function

    ''' <summary>
    ''' 制御権を解放する
    ''' </summary>
    ''' <returns></returns>
    Public Function Release() As ResultData
        Dim retData As New ResultData()
        Try
            Dim hWnd As IntPtr = HandleScanSnapHome()
            If hWnd = IntPtr.Zero Then
                retData.IsSuccess = False
                retData.Message = "ScanSnap Homeが起動できませんでした。"
                Return retData
            End If

            Dim result As Integer = SendControlCommand(hWnd, CommandMode.Release)
            ' Code 4 (control not held) counts as success, so Release is harmless when no Reserve
            ' came first. Dispose depends on this when it calls Release.
            If Not result = 0 And Not result = 4 Then
                retData.IsSuccess = False
                retData.Message = GetMessage("Release", result)
                Return retData
            End If

            retData.IsSuccess = True
        Catch ex As Exception
            retData.IsSuccess = False
            retData.Message = "制御権の解放で例外が発生しました。" & vbCrLf & ex.Message
        End Try
        Return retData
    End Function

    ''' <summary>
    ''' 制御権を取得してスキャンし、制御権を解放する
    ''' </summary>
    ''' <param name="isSingleSideScan"></param>
    ''' <returns></returns>
    Public Function ReserveAndScan(ByVal isSingleSideScan As Boolean) As ResultData
        ' When Reserve fails, nothing was acquired, so the method returns without calling Release.
        Dim retData As ResultData = Reserve()
        If Not retData.IsSuccess Then
            Return retData
        End If

        retData = Scan(isSingleSideScan)
        ' Release runs whenever Reserve succeeded, even after a failed scan, so control is not
        ' left held.
        Dim releaseData As ResultData = Release()
        ' A scan error takes priority over a release error. The release error is reported only
        ' when the scan itself succeeded.
        If retData.IsSuccess AndAlso Not releaseData.IsSuccess Then
            retData = releaseData
        End If
        Return retData
    End Function

    ''' <summary>
    ''' 連携モジュールがレジストリに登録されているか
    ''' </summary>
    ''' <returns></returns>
    Public Function ExistsExtentionSmartStorage() As Boolean
        ' Only the extension key is checked; the version key written by Regist is not checked.
        Return ExistsRegKey(RegistryHive.LocalMachine, RegKeyExtensionSmartStorage, RegistryView.Registry32)
    End Function

    '''レジストリに連携モジュールを登録する
    ''' 
    Public Sub Regist()
        '連携モジュールの登録
        Dim extensionModulePath As String = Path.Combine(My.Application.Info.DirectoryPath, "ScanSnapDataStorage.exe")
        ' The empty value name sets the key's default value, here the storage executable path.
        ' "Config" points to the INI file that CreateScanSnapIniFile writes. All writes use the
        ' 32-bit registry view.
        SetRegValue(RegistryHive.LocalMachine, RegKeyExtensionSmartStorage, "", extensionModulePath, RegistryView.Registry32)
        SetRegValue(RegistryHive.LocalMachine, RegKeyExtensionSmartStorage, "Config", RenkeiIniPath, RegistryView.Registry32)
        SetRegValue(RegistryHive.LocalMachine, RegKeyExtensionSmartStorage, "Path", My.Application.Info.DirectoryPath, RegistryView.Registry32)
        ' Writing under LocalMachine needs administrative rights. SetRegValue catches nothing, so
        ' a refusal throws to the caller.
        SetRegValue(RegistryHive.LocalMachine, RegKeySoftwareSmartStorage, "Version", AppVersion, RegistryView.Registry32)

    End Sub
    Public Sub UnRegist()
        '連携モジュールの登録解除
        DeleteRegKey(RegistryHive.LocalMachine, RegKeyExtensionSmartStorage, RegistryView.Registry32)
        ' Both trees are removed with missing keys ignored, so UnRegist can be called again
        ' without error.
        DeleteRegKey(RegistryHive.LocalMachine, RegKeySoftwareSmartStorage, RegistryView.Registry32)
    End Sub

#End Region

    ''' <summary>
    ''' ScanSnapHomeのウィンドウハンドルを取得する
    ''' </summary>
    ''' <returns></returns>
    Private Function HandleScanSnapHome() As IntPtr
        '「ScanSnap Manager MainWndClass」というWindowクラス名を持つウィンドウのハンドルを取得する
        Dim hWnd As IntPtr = FindWindow("ScanSnap Manager MainWndClass", Nothing)
        ' When the application is already running, its window is returned at once and nothing is
        ' started.
        If hWnd <> IntPtr.Zero Then
            Return hWnd
        End If


        ' ScanSnapHomeのパスをレジストリから取得する
        Dim exePath As String = GetScanSnapPath()
        ' Trim treats a whitespace-only path as missing, so the method returns IntPtr.Zero without
        ' trying to start anything.
        If Not String.IsNullOrEmpty(Trim(exePath)) Then
            Try
                ' ScanSnap Homeを起動する
                Process.Start(exePath)

                ' ScanSnap Homeのウィンドウの作成を待つ処理
                Dim tryCount As Integer = 0
                ' The loop runs for tryCount 0 to 19: twenty checks 500 ms apart, about ten
                ' seconds in all, before it gives up.
                While (tryCount <= 19)
                    System.Threading.Thread.Sleep(500)
                    hWnd = FindWindow("ScanSnap Manager MainWndClass", Nothing)
                    If hWnd <> IntPtr.Zero Then
                        Return hWnd
                    End If
                    tryCount += 1
                End While
            Catch ex As Exception
                ' エラーは無視する単にスキャン処理は中断する。
            End Try
        End If
        Return IntPtr.Zero
    End Function
    ''' <summary>
    ''' ScanSnapHome情報が存在しているか
    ''' </summary>
    ''' <returns></returns>
    Private Function InstalledScanSnapHome() As Boolean
        ' Only the key's presence is checked; GetScanSnapHomeVersion reads its Version value
        ' separately.
        Return ExistsRegKey(RegistryHive.LocalMachine, RegKeyScanSnapHome, RegistryView.Registry32)
    End Function

    ''' <summary>
    ''' ScanSnapMonitorの実行ファイルパスを取得する
    ''' </summary>
    ''' <returns></returns>
    Private Function GetScanSnapPath() As String
        ' The App Paths key is read in the 64-bit view, while the application's own keys are read
        ' in the 32-bit view.
        Return GetRegStringValue(RegistryHive.LocalMachine, RegKeyScanSnapPath, "", RegistryView.Registry64)
    End Function

    ''' <summary>
    ''' Scansnap Monitorのバージョンを取得する
    ''' </summary>
    ''' <returns></returns>
    Private Function GetScanSnapMonitorVersion() As Version
        ' The "Path" value of the same App Paths key is the program folder, and the version INI
        ' file is expected in that folder.
        Dim scanSnapMonitorPath = GetRegStringValue(RegistryHive.LocalMachine, RegKeyScanSnapPath, "Path", RegistryView.Registry64)
        If String.IsNullOrWhiteSpace(scanSnapMonitorPath) Then
            Return Nothing
        End If

        Dim iniPath As String = Path.Combine(Trim(scanSnapMonitorPath), "PfuSsMonVL.ini")
        If Not File.Exists(iniPath) Then
            Return Nothing
        End If

        ' Up to 50 characters, terminator included, are read. A missing key yields the "" default,
        ' which parses to all zeros.
        Dim bufferLen = 50
        Dim buffer As New StringBuilder(bufferLen)

        GetPrivateProfileString("COMMON", "VERSION", "", buffer, bufferLen, iniPath)

        Return New Version(buffer.ToString())
    End Function
    ''' <summary>
    ''' ScanSnapHomeのバージョンを取得する
    ''' </summary>
    ''' <returns></returns>
    Private Function GetScanSnapHomeVersion() As Version
        Dim Versionstr As String = GetRegStringValue(RegistryHive.LocalMachine, RegKeyScanSnapHome, "Version", RegistryView.Registry32)
        Return New Version(Versionstr)
    End Function

    ''' <summary>
    ''' 制御系コマンドのメッセージを送信する
    ''' </summary>
    ''' <param name="hWnd"></param>
    ''' <param name="mode"></param>
    ''' <returns></returns>
    Private Function SendControlCommand(ByVal hWnd As IntPtr, ByVal mode As CommandMode) As Int32
        Dim s As CopyDataStruct
        ' Reserve and Release share this command code; the receiver tells them apart by Mode.
        s.dwData = 2

        ' SS_NOTIFY構造体を作成する
        Dim notifyStructure As New SS_NOTIFY
        ' The enum takes its default values, so Reserve is sent as 0 and Release as 1.
        notifyStructure.Mode = mode
        notifyStructure.AppName = New Byte(255) {}

        Dim bin As Byte() = System.Text.Encoding.ASCII.GetBytes(AppName)
        ' The unused bytes of the 256-byte array stay zero, so the name is NUL-terminated. A name
        ' longer than 256 bytes would make Array.Copy throw.
        Array.Copy(bin, notifyStructure.AppName, bin.Length)

        ' データサイズの格納
        s.lpData = Marshal.AllocCoTaskMem(Marshal.SizeOf(notifyStructure))
        ' The structure is copied into unmanaged memory because WM_COPYDATA carries a pointer. The
        ' receiver gets its own copy of the cbData bytes.
        Marshal.StructureToPtr(notifyStructure, s.lpData, True)

        ' 構造体サイズの格納
        s.cbData = Marshal.SizeOf(notifyStructure)

        ' WM_COPYDATAメッセージを送信する
        Dim returnValue As Int32
        ' SendMessage blocks until the receiver has handled the message, so freeing the buffer
        ' after it returns cannot cut off the receiver. The returned value is the result code that
        ' the callers check.
        returnValue = SendMessage(hWnd, WM_COPYDATA, IntPtr.Zero, s).ToInt32

        ' SS_NOTIFY構造体を解放する
        Marshal.FreeCoTaskMem(s.lpData)

        Return returnValue
    End Function
    ''' <summary>
    ''' 情報取得系コマンドのメッセージを送信する
    ''' </summary>
    ''' <param name="hWnd"></param>
    ''' <returns></returns>
    Private Function SendGetInfoCommand(ByVal hWnd As IntPtr, iniPath As String) As Int32
        Dim s As CopyDataStruct
        Dim fi As New System.IO.FileInfo(iniPath)
        ' The folder is created here as well, so this method works even when GetInfo has not
        ' prepared it.
        If Not fi.Directory.Exists Then fi.Directory.Create()

        ' The information request has its own command code and carries a file path where the other
        ' commands carry AppName.
        s.dwData = 5

        Dim stScanInfo As New SS_GETINFO
        ' Mode 0 is the only mode this code sends.
        stScanInfo.Mode = 0
        stScanInfo.FileName = New Byte(255) {}

        ' Trailing NULs are trimmed so that the path's byte length is not inflated. The path is in
        ' the system's ANSI code page, so a user name outside ASCII stays as it is.
        Dim bin As Byte() = System.Text.Encoding.Default.GetBytes(iniPath.TrimEnd(Chr(0)))
        Array.Copy(bin, stScanInfo.FileName, bin.Length)

        ' データサイズの格納
        s.lpData = Marshal.AllocCoTaskMem(Marshal.SizeOf(stScanInfo))
        Marshal.StructureToPtr(stScanInfo, s.lpData, True)

        ' 構造体サイズの格納
        s.cbData = Marshal.SizeOf(stScanInfo)

        ' WM_COPYDATAメッセージを送信する
        Dim returnValue As Int32
        returnValue = SendMessage(hWnd, WM_COPYDATA, IntPtr.Zero, s).ToInt32

        ' SS_GETINFO構造体を解放する
        Marshal.FreeCoTaskMem(s.lpData)

        Return returnValue
    End Function
    ''' <summary>
    ''' スキャンコマンドのメッセージを送信する
    ''' </summary>
    ''' <param name="hWnd"></param>
    ''' <returns></returns>
    Private Function SendScanCommand(ByVal hWnd As IntPtr, ByVal singleSideScan As Boolean) As Int32
        Dim s As CopyDataStruct
        ' The scan command differs from the control commands in its code and its extra
        ' ScanningSide field.
        s.dwData = 33

        ' SS_SCAN構造体
        Dim scanStructure As SS_SCAN
        scanStructure.Mode = 0
        ' The caller's flag is passed straight through; a Boolean field in a structure is
        ' marshalled as a 4-byte Win32 BOOL by default.
        scanStructure.ScanningSide = singleSideScan
        scanStructure.AppName = New Byte(255) {}

        Dim bin As Byte() = System.Text.Encoding.ASCII.GetBytes(AppName)
        Array.Copy(bin, scanStructure.AppName, bin.Length)

        ' データサイズの格納
        s.lpData = Marshal.AllocCoTaskMem(Marshal.SizeOf(scanStructure))
        Marshal.StructureToPtr(scanStructure, s.lpData, True)

        ' 構造体サイズの格納
        s.cbData = Marshal.SizeOf(scanStructure)

        ' WM_COPYDATAメッセージを送信する
        Dim returnValue As Int32
        returnValue = SendMessage(hWnd, WM_COPYDATA, IntPtr.Zero, s).ToInt32

        ' SS_SCAN構造体を解放する
        Marshal.FreeCoTaskMem(s.lpData)

        Return returnValue

    End Function

    ''' <summary>
    ''' 結果コードをメッセージに変換する
    ''' </summary>
    ''' <param name="command"></param>
    ''' <param name="scansnapResultCode"></param>
    ''' <returns></returns>
    Private Function GetMessage(ByVal command As String, ByVal scansnapResultCode As Integer) As String
        Dim msg As String

        ' Codes without a case here fall to the generic scan error text.
        Select Case scansnapResultCode
            Case 1
                msg = "他でスキャン中、またはScanSnap Home の画面表示中のため、スキャンできませんでした。"
            Case 2
                msg = "不正なAppName が指定されたか、連携設定ファイルの情報が不正なため、スキャンできませんでした。"
            Case 3
                msg = "お客様アプリケーションが制御権を取得済みです。スキャンできませんでした。"
            Case 4
                msg = "制御権が取得されていないため、スキャンできませんでした。"
            Case 5
                msg = "パラメーターエラーです。"
            Case 6
                msg = "ScanSnap が接続されていないか、ScanSnap が他PCやモバイル機器で使用されているため、スキャンできませんでした。"
            Case 7
                msg = "複数のScanSnap が接続されているため、スキャンできませんでした。"
            Case 8
                msg = "アプリケーションがe-文書法に対応した画質をサポートしていないため、スキャンできませんでした。"
            Case 9
                msg = "指定のテキスト認識言語がインストールされていないため、スキャンできませんでした。"
            Case 16
                msg = "ほかのコンピューターで利用中のため、スキャンできませんでした。"
            Case 17
                msg = "プロファイルの同期処理で失敗したため、スキャンできませんでした。"
            Case 18
                msg = "スキャン時のプロファイルの情報の取得で失敗しました。"
            Case 19
                msg = "プロファイル編集画面で保存した場合などで失敗したため、スキャンできませんでした。"
            Case 20
                msg = "プロファイル作成に失敗しました。プロファイル数が上限（30 個）を超えていないか確認してください。"
            Case 21
                msg = "連携設定ファイルの情報が不正なため、スキャンできませんでした。"
            Case 22
                msg = "ScanSnap のファームウェアのバージョンが古いため、スキャンできませんでした。"
            Case Else
                msg = "スキャン時にエラーが発生しました。"
        End Select

        ' The suffix joins the command name and the code, for example GetMessage("Scan", 6) ends
        ' with "（コード：Scan.6）".
        msg &= vbCrLf & String.Format("（コード：{0}.{1}）", command, scansnapResultCode)

        Return msg
    End Function


#Region "Windows API"


    <DllImport("user32.dll")>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Int32, ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' This overload passes the structure ByRef, so the marshaller sends its address as lParam, as
    ''' WM_COPYDATA needs.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Int32, ByVal wp As IntPtr, ByRef lp As CopyDataStruct) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Private Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function
    ''' <summary>
    ''' No CharSet is given, so strings are marshalled as ANSI. The result is written into
    ''' lpReturnedString, up to nSize characters.
    ''' </summary>
    <DllImport("kernel32.dll")>
    Public Shared Function GetPrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    End Function
    ''' <summary>
    ''' CharSet.Auto selects the Unicode entry point on current Windows. The file name is passed as
    ''' a StringBuilder, so the INI path reaches the API through a buffer.
    ''' </summary>
    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)>
    Public Shared Function WritePrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As System.Text.StringBuilder) As Integer
    End Function


    ' WM_COPYDATAメッセージ定数
    Private Const WM_COPYDATA As Integer = &H4A

#End Region

#Region "Scansnap"

    ' WM_COPYDATAに渡すCopyDataStruct構造体
    Private Structure CopyDataStruct
        ''' <summary>
        ''' The field order must follow the Win32 COPYDATASTRUCT layout: dwData, then cbData, then
        ''' lpData. dwData is pointer-sized there (ULONG_PTR), so it is an IntPtr here.
        ''' </summary>
        Public dwData As IntPtr            ' データ
        Public cbData As Int32             ' データサイズ
        Public lpData As IntPtr            ' データへのポインタ
    End Structure

    ''' <summary>　SS_SCAN構造体</summary>
    <StructLayout(LayoutKind.Sequential, Pack:=4)>
    Private Structure SS_SCAN
        ''' <summary>
        ''' With Pack 4 the fields follow each other on 4-byte boundaries in this order, and the
        ''' receiver reads them in that layout.
        ''' </summary>
        Public Mode As Int32
        Public ScanningSide As Boolean
        ''' <summary>
        ''' ByValArray embeds the bytes inline in the structure instead of passing a pointer, so the
        ''' whole message is one block of memory.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)>
        Public AppName() As Byte
    End Structure

    ''' <summary>　SS_GETINFO構造体</summary>
    <StructLayout(LayoutKind.Sequential, Pack:=4)>
    Private Structure SS_GETINFO
        Public Mode As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)>
        Public FileName() As Byte
    End Structure

    ''' <summary>　SS_NOTIFY構造体</summary>
    <StructLayout(LayoutKind.Sequential, Pack:=4)>
    Private Structure SS_NOTIFY
        Public Mode As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)>
        Public AppName() As Byte
    End Structure

    Private Enum CommandMode
        ''' <summary>
        ''' The enum takes its default numbering, so Reserve is 0 and Release is 1, and these values
        ''' go straight into the Mode field.
        ''' </summary>
        Reserve
        Release
    End Enum

#End Region

#Region "public data class"

    ''' <summary>
    ''' FilePath is set only by GetInfo. Message is "" on success from CheckCanScanSnap and Nothing
    ''' on success from the other methods.
    ''' </summary>
    Public Class ResultData
        ''' <summary>成功したかを表すフラグ</summary>
        Public Property IsSuccess As Boolean

        ''' <summary>メッセージ</summary>
        Public Property Message As String

        ''' <summary>情報取得したファイルパス</summary>
        Public Property FilePath As String
    End Class

    ''' <summary>
    ''' バージョンを表すデータクラス
    ''' </summary>
    Private Class Version

        ''' <summary>
        ''' The original text is kept trimmed, but the version checks use only the numeric fields.
        ''' </summary>
        Private m_VersionString As String
        Private m_Major As Integer
        Private m_Minor As Integer
        Private m_Build As Integer
        Private m_Revision As Integer

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="verString">00.0.0.0の形式の文字</param>
        Public Sub New(ByVal verString As String)
            m_VersionString = Trim(verString)
            ' Split never returns an empty array, so versions(0) always exists, even for "".
            Dim versions = Split(Trim(verString), ".")

            ' A part that does not parse leaves its field at 0, so "2.x" reads as 2.0, and parts
            ' after the fourth are ignored.
            Integer.TryParse(versions(0), m_Major)
            ' Missing parts stay 0, so "2.5" gives Major 2, Minor 5, Build 0, Revision 0.
            If versions.Length > 1 Then
                Integer.TryParse(versions(1), m_Minor)
            End If
            If versions.Length > 2 Then
                Integer.TryParse(versions(2), m_Build)
            End If
            If versions.Length > 3 Then
                Integer.TryParse(versions(3), m_Revision)
            End If
        End Sub

        ''' <summary>VersionString</summary>
        Public ReadOnly Property VersionString As String
            Get
                Return m_VersionString
            End Get
        End Property

        ''' <summary>Major（左から0個目の数値）</summary>
        Public ReadOnly Property Major As Integer
            Get
                Return m_Major
            End Get
        End Property

        ''' <summary>Minor（左から1個目の数値）</summary>
        Public ReadOnly Property Minor As Integer
            Get
                Return m_Minor
            End Get
        End Property

        ''' <summary>Build（左から2個目の数値）</summary>
        Public ReadOnly Property Build As Integer
            Get
                Return m_Build
            End Get
        End Property

        ''' <summary>Revision（左から3個目の数値）</summary>
        Public ReadOnly Property Revision As Integer
            Get
                Return m_Revision
            End Get
        End Property
    End Class


#End Region

#Region "Registory"


    ''' <summary>
    ''' レジストリキーが存在しているか
    ''' </summary>
    ''' <param name="hKey"></param>
    ''' <param name="keyName"></param>
    ''' <returns></returns>
    Private Function ExistsRegKey(ByVal hKey As RegistryHive, ByVal keyName As String, ByVal regView As RegistryView) As Boolean
        Dim result As Boolean = False
        Try
            Using rk1 = RegistryKey.OpenBaseKey(hKey, regView)
                Using rk2 = rk1.OpenSubKey(keyName, False)
                    ' Missing keys and any exception, such as denied access, both give False, so
                    ' callers cannot tell the two apart.
                    If Not rk2 Is Nothing Then
                        result = True
                        rk2.Close()
                    End If
                End Using
                rk1.Close()
            End Using
        Catch ex As Exception
            'エラーは無視
        End Try
        Return result
    End Function

    ''' <summary>
    ''' レジストリキーが存在している場合は削除
    ''' </summary>
    ''' <param name="hKey"></param>
    ''' <param name="keyName"></param>
    ''' <param name="regView"></param>
    Private Sub DeleteRegKey(ByVal hKey As RegistryHive, ByVal keyName As String, ByVal regView As RegistryView)
        Using rk1 = RegistryKey.OpenBaseKey(hKey, regView)
            ' throwOnMissingSubKey is False, so a missing key is no error. Other exceptions reach
            ' the caller because nothing here catches them.
            rk1.DeleteSubKeyTree(keyName, False)
            rk1.Close()
        End Using
    End Sub


    ''' <summary>
    ''' レジストリキーの値を取得
    ''' </summary>
    ''' <param name="hKey"></param>
    ''' <param name="keyName"></param>
    ''' <returns></returns>
    Private Function GetRegValue(ByVal hKey As RegistryHive, ByVal keyName As String, ByVal valueName As String, ByVal regView As RegistryView) As Object
        Dim result As Object = Nothing
        Try
            Using rk1 = RegistryKey.OpenBaseKey(hKey, regView)
                Using rk2 = rk1.OpenSubKey(keyName, False)
                    If Not rk2 Is Nothing Then
                        ' GetValue returns Nothing for a missing value, and a missing key or any
                        ' exception also leaves Nothing.
                        result = rk2.GetValue(valueName)
                        rk2.Close()
                    End If
                End Using
                rk1.Close()
            End Using
        Catch ex As Exception
            'エラーは無視
        End Try
        Return result
    End Function
    ''' <summary>
    ''' レジストリキーに値書き込み
    ''' </summary>
    ''' <param name="hKey"></param>
    ''' <param name="keyName"></param>
    ''' <param name="valueName"></param>
    ''' <param name="value"></param>
    Private Sub SetRegValue(ByVal hKey As RegistryHive, ByVal keyName As String, ByVal valueName As String, ByVal value As String, ByVal regView As RegistryView)
        Using rk1 = RegistryKey.OpenBaseKey(hKey, regView)
            ' The key is opened writable first and created only if missing. CreateSubKey also
            ' creates any missing parent keys on the path.
            Dim rk2 As RegistryKey = rk1.OpenSubKey(keyName, True)
            If rk2 Is Nothing Then
                rk2 = rk1.CreateSubKey(keyName)
            End If

            ' Every value is stored as REG_SZ, including the version string.
            rk2.SetValue(valueName, value, Microsoft.Win32.RegistryValueKind.String)
            rk2.Close()
            rk2.Dispose()
            rk1.Close()
        End Using
    End Sub
    ''' <summary>
    ''' レジストリキーの文字列値を取得
    ''' </summary>
    ''' <param name="hKey"></param>
    ''' <param name="keyName"></param>
    ''' <returns></returns>
    Private Function GetRegStringValue(ByVal hKey As RegistryHive, ByVal keyName As String, ByVal valueName As String, Optional ByVal regView As RegistryView = RegistryView.Registry32) As String
        ' Nothing becomes "", so callers test with IsNullOrEmpty or IsNullOrWhiteSpace; other
        ' value types come back as their ToString text.
        Dim v As Object = GetRegValue(hKey, keyName, valueName, regView)
        If v Is Nothing Then
            Return ""
        End If
        Return v.ToString()
    End Function

#End Region

#Region "IDisposable Support"

    ''' <summary>
    ''' The flag makes Dispose send Release only once, even when Dispose is called again.
    ''' </summary>
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            Try
                ' Release can start the application and wait for its window; any exception is
                ' swallowed so that disposing never throws.
                Release()
            Catch ex As Exception

            End Try
            Me.disposedValue = True
        End If
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。リソースのクリーンアップを実行する Dispose(disposing As Boolean) の中にクリーンアップ コードを記述します。
        Dispose(True)
        ' The class declares no finalizer; this call only keeps the usual dispose pattern.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
