' Stand-in for the e-PAP, e-PAP cloud and ScanSnap Home installers: writes the registry values the tool
' reads and seeds the e-PAP DBs (one seed/<DB name>.sql each) through the SQL Server stand-in.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft.Win32

Module Program

    Private Const Key As String = "<DECODE_KEY>"
    Private Const EpapKey As String = "SOFTWARE\WOW6432Node\JalnorexSoftware\ePAP"
    Private Const CloudKey As String = "SOFTWARE\WOW6432Node\JalnorexSoftware\ePAPCloud"

    ''' <summary>
    ''' 引数：--root 作業フォルダ、--server DBサーバ、--cloud-api Web APIのアドレス、--no-scansnap ScanSnap Homeなし
    ''' </summary>
    Function Main(ByVal args As String()) As Integer
        Dim root As String = Path.GetFullPath(Arg(args, "--root", Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "ePAPStandIn")))
        Dim server As String = Arg(args, "--server", "127.0.0.1,14330")
        Dim seedDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "seed")

        ' e-PAP
        SetValues(Registry.LocalMachine, EpapKey & "\InstallInfo", "Install", "OK")
        SetValues(Registry.LocalMachine, EpapKey & "\LoginInfo", "UserID", "tanaka")
        SetValues(Registry.LocalMachine, EpapKey & "\SystemInfo", "ePAPFolder", Path.Combine(root, "ePAP") & Path.DirectorySeparatorChar)
        Using reg As RegistryKey = Registry.LocalMachine.CreateSubKey(EpapKey & "\DataBase\Pap05DB")
            reg.SetValue("Server", server)
            reg.SetValue("DataBase", "Pap05DB")
            reg.SetValue("UserID", "epap")
            reg.SetValue("Password", EncodeString("EpapPass01!"), RegistryValueKind.Binary)
        End Using

        ' e-PAPクラウド
        SetValues(Registry.LocalMachine, CloudKey & "\InstallInfo", "Install", "OK")
        SetValues(Registry.LocalMachine, CloudKey & "\SystemInfo", "WebApiUrl", Arg(args, "--cloud-api", "http://127.0.0.1:18080/"))
        SetValues(Registry.CurrentUser, "Software\JalnorexSoftware\ePAPCloud\LoginInfo", "UserID", "cloud02")
        SetValues(Registry.CurrentUser, "Software\JalnorexSoftware\ePAPCloud\SystemInfo", "ExportPath", Path.Combine(root, "CloudExport"))

        ' ScanSnap Home（2.6、モニタ 11.0）
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\PFU\ScanSnap Software\ScanSnap Home", False)
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\PfuSsMon.exe", False)
        If Not args.Contains("--no-scansnap") Then
            Dim monitorDir As String = Path.Combine(root, "ScanSnap")
            Directory.CreateDirectory(monitorDir)
            File.WriteAllText(Path.Combine(monitorDir, "PfuSsMonVL.ini"), "[COMMON]" & vbCrLf & "VERSION=11.0.0" & vbCrLf)
            SetValues(Registry.LocalMachine, "SOFTWARE\PFU\ScanSnap Software\ScanSnap Home", "Version", "2.6.0")
            SetValues(Registry.LocalMachine, "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\PfuSsMon.exe",
                      "", Path.Combine(monitorDir, "PfuSsMon.exe"), "Path", monitorDir)
        End If

        ' DB：シードを流し、事務所テーブルの出力先を作業フォルダにする
        For Each seed As String In Directory.GetFiles(seedDir, "*.sql")
            Dim dbName As String = Path.GetFileNameWithoutExtension(seed)
            Dim login As String = If(dbName = "Pap05DB", "user id=epap;password=EpapPass01!", "user id=epapcloud;password=CloudPass01!")
            Using con As New SqlConnection("Server=" & server & ";Database=" & dbName & ";" & login)
                con.Open()
                Using cmd As SqlCommand = con.CreateCommand()
                    cmd.CommandText = File.ReadAllText(seed)
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "UPDATE M_CmmJimushoInfo SET ExportFolderPath = @Path WHERE JimushoID = 'Jalnorex00'"
                    cmd.Parameters.AddWithValue("@Path", Path.Combine(root, dbName, "DataLib"))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Next

        Console.WriteLine("installed: " & root)
        Return 0
    End Function

    Private Function Arg(ByVal args As String(), ByVal name As String, ByVal defaultValue As String) As String
        Dim i As Integer = Array.IndexOf(args, name)
        Return If(i >= 0 AndAlso i + 1 < args.Length, args(i + 1), defaultValue)
    End Function

    ''' <summary>キーを作成し、名前と値の組を書き込む</summary>
    Private Sub SetValues(ByVal hive As RegistryKey, ByVal keyName As String, ByVal ParamArray nameValues() As String)
        Using reg As RegistryKey = hive.CreateSubKey(keyName)
            For i As Integer = 0 To nameValues.Length - 1 Step 2
                reg.SetValue(nameValues(i), nameValues(i + 1))
            Next
        End Using
    End Sub

    ''' <summary>DBパスワードを、ツールが復号する形（AES、UTF-16）で暗号化する</summary>
    Private Function EncodeString(ByVal plain As String) As Byte()
        Dim iv As Byte() = New Byte(15) {11, 3, 15, 6, 0, 1, 10, 5, 14, 7, 4, 2, 12, 9, 13, 8}
        Using sha256 As New SHA256Managed, rijndael As New RijndaelManaged
            Dim key32 As Byte() = sha256.ComputeHash(Encoding.Unicode.GetBytes(Key))
            Using transform As ICryptoTransform = rijndael.CreateEncryptor(key32, iv)
                Dim data As Byte() = Encoding.Unicode.GetBytes(plain)
                Return transform.TransformFinalBlock(data, 0, data.Length)
            End Using
        End Using
    End Function

End Module
