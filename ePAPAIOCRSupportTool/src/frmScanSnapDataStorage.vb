' Windows form that prepares scanner storage for one of two subsystems: one folder per client,
' plus, for year-end adjustment, one folder per employee. It can also write and register a scanner
' profile and run a scan into a chosen folder. Choosing a radio button sets subSystemID and
' rebuilds scanSnapCtrl, which every later handler uses. Folder creation runs in a fixed order:
' GetSctKmnInfo loads clients into kmnDS, GetNenShainInfo loads employees into shainDS, and
' CreateScanSnapDataFolder builds the folders. Folders that fail are collected in shaineErrList
' and shown afterwards.
Imports EpapWebapi.Model
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.UI
Imports ePAPAIOCRSupportTool.ScanSnapCommonUtil


Public Class frmScanSnapDataStorage

    ''' <summary>
    ''' Passed to every ScanSnapDataLogic query in this form, so it decides which database or cloud
    ''' source is read.
    ''' </summary>
    Public Property cloudInfo() As ScanSnapCommonUtil.strcCloudInfo
        Get
            Return _cloudInfo
        End Get
        Set(ByVal value As ScanSnapCommonUtil.strcCloudInfo)
            _cloudInfo = value
        End Set
    End Property
    Private _cloudInfo As ScanSnapCommonUtil.strcCloudInfo

    'ePAPsRootFol配下のAI-OCRルートフォルダのパス
    Private rootFolPath As String

    'データアクセスレイヤー
    Private scanSnapDL As New ScanSnapDataLogic()

    'ScanSnap操作の制御
    Private scanSnapCtrl As ScanSnapControl

    '顧問先情報(対象年度のみ)
    Private kmnDS As DataSet

    '社員情報
    Private shainDS As DataSet

    '警告する社員情報(存在しないDataVersion 存在しないNaibuID もしくは 顧問先情報に不整合な社員情報)
    Private shaineErrList As New List(Of strcErrList)


    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmScanSnapDataStorage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Checking rdbNen raises rdbSubsystem_CheckedChanged, which creates scanSnapCtrl. That has
        ' to happen before CheckScanSnapInstall calls it.
        Try

            rdbNen.Checked = True

            CheckScanSnapInstall()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' サブシステム選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rdbSubsystem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbKkt.CheckedChanged, rdbNen.CheckedChanged
        ' Skips a sender with an empty Name, since the subsystem is taken from the name.
        If CType(sender, RadioButton).Name.Length <= 0 Then
            Exit Sub
        End If

        ' The handler does not test Checked, so it also runs for the button losing its check. Each
        ' run disposes the old control and builds a new one from the sender's name.
        If scanSnapCtrl IsNot Nothing Then scanSnapCtrl.Dispose()
        ' Removes the "rdb" prefix, so rdbNen gives "Nen" and rdbKkt gives "Kkt". Comparisons
        ' elsewhere use ToUpper, so case does not matter.
        subSystemID = CType(sender, RadioButton).Name.Replace("rdb", "")

        scanSnapCtrl = New ScanSnapControl(subSystemID)

        SetCheckSubSystem()
    End Sub

    ''' <summary>
    ''' サブシステム選択の初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetCheckSubSystem()

        Dim txtSubSys As String = ""
        Dim txtFolderName As String = ""

        ' Any value other than NEN or KKT leaves both strings empty, so the labels and rootFolPath
        ' lose their subsystem text.
        Select Case subSystemID.ToUpper
            Case "NEN"
                txtSubSys = "年末調整"
                txtFolderName = "e-PAP顧問先番号_顧問先名\社員番号_社員名"
                lblePAPSubSysFolNote.Visible = True
                btnCreateDataStorage.Text = "社員別フォルダ作成"

            Case "KKT"
                txtSubSys = "確定申告"
                txtFolderName = "e-PAP顧問先番号_顧問先名"
                lblePAPSubSysFolNote.Visible = False
                btnCreateDataStorage.Text = "顧問先別フォルダ作成"
        End Select

        'コントロールの初期化
        Me.Text = "AI－OCR補助ツール"

        gpbScanSnap.Text = txtSubSys + "AI-OCRデータ保存先の作成"
        ' Example for NEN: a datalib of D:\lib gives rootFolPath D:\lib\年末調整AI-OCR読取書類. Folder
        ' creation and the browse dialog both rely on this value.
        rootFolPath = GetDatalibPath() + "\" + txtSubSys + "AI-OCR読取書類"
        lblDatalibPath.Text = "データライブラリ：" + rootFolPath
        lblePAPSubSysFol.Text = "に「" + txtFolderName + "」フォルダを作成。"

        gpbDefalutProfile.Text = txtSubSys + "AI-OCR用　ScanSnap設定"
        lblProfile.Text = "「設定実行」押下によりScanSnapに" + txtSubSys + "AI-OCRのスキャンに最適な設定をおこないます。" + vbCrLf + _
                          "一度設定いただければ以降の設定は不要です。"

    End Sub

    ''' <summary>
    ''' 年末調整AI－OCR データフォルダの作成
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCreateDataStorage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateDataStorage.Click
        ' Any exception from the three steps below is caught here, so the completion message, the
        ' warning list and the folder open are all skipped.
        Try

            '顧問先の取得
            If Not GetSctKmnInfo() Then
                ' False means the user cancelled client selection or no client rows remain, so
                ' nothing is created.
                Exit Sub
            End If

            '社員情報の取得(年末調整のみ)
            GetNenShainInfo()

            '社員別(顧問先別)フォルダの作成
            CreateScanSnapDataFolder()

            'システムメッセージ
            MessageBox.Show("データ保存先の作成処理が終了しました。", "終了", MessageBoxButtons.OK, MessageBoxIcon.Information)


            '警告対象のデータをメッセージ画面を表示する。
            If shaineErrList.Count > 0 Then
                ' Hands the same list object to the dialog; CreateScanSnapDataFolder clears it at
                ' the start of every run.
                Dim frmList As New frmMessageList
                frmList.errList = shaineErrList
                frmList.ShowDialog()
            End If

            'フォルダオープン
            If chkCreateFolOpen.Checked Then
                Process.Start(rootFolPath)
            End If

            'Progress
            lblProgress.Text = ""

        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' ScanSnap設定デフォルトプロファイル設定処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>ScanSnap設定デフォルトプロファイル設定をおこなう</remarks>
    Private Sub btnDefalutProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefalutProfile.Click

        ' Writes the settings file with True, then unregisters and registers the profile so the
        ' new file is picked up.
        Try

            '現在のプロファイルをすべて破棄し、AI-OCR用プロファイルを登録
            scanSnapCtrl.CreateScanSnapIniFile(txtScanDataPath.Text, True)
            scanSnapCtrl.UnRegist()
            scanSnapCtrl.Regist()

            '予約、解除
            Dim rd1 As ScanSnapControl.ResultData
            ' Reserve and Release both run even if Reserve failed. The Release error is shown only
            ' after a successful Reserve, so the user sees at most one error, and the completion
            ' message follows in every case.
            Dim rd2 As ScanSnapControl.ResultData
            rd1 = scanSnapCtrl.Reserve()
            If rd1.IsSuccess = False Then
                MessageBox.Show(rd1.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            rd2 = scanSnapCtrl.Release()
            If rd1.IsSuccess AndAlso rd2.IsSuccess = False Then
                MessageBox.Show(rd2.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            MessageBox.Show("プロファイルの設定が終了しました。", "終了メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' 参照                                              
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnReference_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReference.Click

        Dim fol As New FolderBrowserDialog()

        ' Starting folder falls back from the typed path, to rootFolPath, to the datalib root,
        ' whichever exists first.
        Try

            fol.Description = "スキャンを実行するデータの保存場所となるフォルダを指定してください。"
            If IO.Directory.Exists(txtScanDataPath.Text) Then
                fol.SelectedPath = txtScanDataPath.Text
            ElseIf IO.Directory.Exists(rootFolPath) Then
                fol.SelectedPath = rootFolPath
            Else
                fol.SelectedPath = GetDatalibPath()
            End If
            fol.ShowNewFolderButton = False

            Dim res As DialogResult = fol.ShowDialog()
            If res = Windows.Forms.DialogResult.OK Then
                txtScanDataPath.Text = fol.SelectedPath
                txtScanDataPath.Select(txtScanDataPath.Text.Length, 0)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' ScanSnapスキャン実行処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnScanExcecution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScanExcecution.Click

        Try

            ' Blank or non-existent paths stop here, before any profile is written or the scanner
            ' is touched.
            If txtScanDataPath.Text.Trim.Length <= 0 Then
                MessageBox.Show("パスが指定されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            ElseIf Not IO.Directory.Exists(txtScanDataPath.Text) Then
                MessageBox.Show("存在しないフォルダ、あるいは不正なパスが指定されています。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            'AI-OCR用プロファイルを登録出力フォルダを指定
            scanSnapCtrl.CreateScanSnapIniFile(txtScanDataPath.Text, False)
            scanSnapCtrl.UnRegist()
            scanSnapCtrl.Regist()

            '予約 スキャン実行
            scanSnapCtrl.GetInfo()
            Dim rd As ScanSnapControl.ResultData
            ' Passes False when rdbMulti is the control returned for gpbScanningSide, and True for
            ' any other choice.
            rd = scanSnapCtrl.ReserveAndScan(IIf(GetRadioButtonSelectCtrl(gpbScanningSide).Name.Equals(rdbMulti.Name), False, True))
            ' A failed scan returns before the completion message and the folder open.
            If rd.IsSuccess = False Then
                MessageBox.Show(rd.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            'システムメッセージ
            MessageBox.Show("スキャン処理が終了しました。", "終了メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Information)

            'フォルダオープン
            If chkScanDataFolOpen.Checked Then
                Process.Start(txtScanDataPath.Text)
            End If

            'Progress
            lblProgress.Text = ""

        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' 終了
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click

        Try
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' スキャンデータのパステキストボックスからLeaveからのカーソル移動処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtScanDataPath_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScanDataPath.Leave
        Try
            ' Puts the caret at the end so the tail of a long path stays visible.
            txtScanDataPath.Select(txtScanDataPath.Text.Length, 0)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' ScanSnapのインストール状況の判定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckScanSnapInstall()

        ' Resets the controls first, so a passing check leaves the profile and folder buttons
        ' enabled.
        lblScanSnapErr.Visible = False
        btnDefalutProfile.Enabled = True
        btnCreateDataStorage.Enabled = True

        Dim rd As ScanSnapControl.ResultData = scanSnapCtrl.CheckCanScanSnap()
        ' On failure only the scanner-dependent buttons are disabled. Folder creation stays
        ' available because it does not use the scanner.
        If rd.IsSuccess = False Then
            lblScanSnapErr.Visible = True
            lblScanSnapErr.Text = "次の原因によりScanSnapの設定とスキャンは実行できません。" + vbCrLf + rd.Message

            btnDefalutProfile.Enabled = False
            btnScanExcecution.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' 処理対象の顧問先の取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSctKmnInfo() As Boolean

        ' Loads the full client list for the current subsystem. An unmatched ID leaves kmnDS from
        ' the previous run.
        Select Case subSystemID.ToUpper
            Case "NEN"
                kmnDS = scanSnapDL.SelectKomonsakiNen(cloudInfo)
            Case "KKT"
                kmnDS = scanSnapDL.SelectKomonsakiKkt(cloudInfo)
        End Select

        If chkKomonsakiSelect.Checked Then
            '顧問先選択ダイアログの表示
            Dim frmKmnSelect As New frmKomonsakiSelect

            frmKmnSelect.StartPosition = FormStartPosition.CenterScreen
            frmKmnSelect.kmnDS = kmnDS
            ' The dialog receives kmnDS and returns its own DataSet, which replaces the full list.
            ' Cancel aborts the whole run.
            If frmKmnSelect.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Return False
            Else
                kmnDS = frmKmnSelect.kmnDS
            End If
        End If

        ' Also catches a selection that leaves no rows.
        If kmnDS Is Nothing OrElse kmnDS.Tables(0).Rows.Count <= 0 Then
            MessageBox.Show("処理対象となる顧問先が存在しないため処理を中断します。", "中断", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 社員情報の取得(年末調整のみ)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetNenShainInfo()

        'DataVersionNen単位で複数のテーブルが存在する。
        ' A fresh DataSet on every click keeps out tables from an earlier run. For KKT it stays
        ' empty, so only client folders are made.
        shainDS = New DataSet

        ' Makes one query per distinct DataVersionNen. For example, clients with versions 5, 5 and
        ' 6 lead to two queries and two tables, named "5" and "6".
        If subSystemID.ToUpper = "NEN" Then
            Dim kmnDR As DataRow
            Dim dataVersion As String

            For Each kmnDR In kmnDS.Tables(0).Select
                'DataVersionNenを取得できなかった顧問先情報はスキップ
                If kmnDR("DataVersionNen") Is DBNull.Value Then
                    Continue For
                End If

                dataVersion = kmnDR("DataVersionNen")

                ' Copy is needed because a DataTable that belongs to one DataSet cannot be added
                ' to another.
                If shainDS Is Nothing OrElse (Not shainDS.Tables.Contains(dataVersion)) Then
                    '社員情報の追加
                    shainDS.Tables.Add(scanSnapDL.SelectNenShainInfo(cloudInfo, dataVersion).Tables(dataVersion).Copy())
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' ScanSnapのデータリンクフォルダの作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateScanSnapDataFolder()

        ' Counts every client row, including the skipped ones, so the progress figure shows
        ' position in the list, not folders made.
        Dim kmnCnt As Integer = 1
        Dim kmnInfDR As DataRow
        Dim komonsakiFolPath As String
        Dim totalCntKmn As Integer = kmnDS.Tables(0).Rows.Count

        ' Clears warnings from an earlier click so the dialog shows only this run.
        shaineErrList.Clear()

        'DataVersionNen単位で複数のテーブルが存在する。
        Dim shainInfDR As DataRow
        Dim dataVersion As String
        Dim selectShainDR() As DataRow
        Dim shainfolPath As String

        '顧問先単位で処理
        For Each kmnInfDR In kmnDS.Tables(0).Select
            ' Lets the progress label repaint, because the loop runs on the UI thread.
            System.Windows.Forms.Application.DoEvents()

            'プログレス表示
            lblProgress.Text = "顧問先総数 ： " + totalCntKmn.ToString + "件中、現在" + _
                                kmnCnt.ToString + "件目の顧問先の保存用フォルダを作成中"
            kmnCnt += 1

            'DataVersionNenを取得できなかった顧問先情報はスキップ
            If kmnInfDR("DataVersionNen") Is DBNull.Value Then
                Continue For
            End If

            '内部IDを取得できなかった顧問先情報はスキップ
            If kmnInfDR("NaibuID") Is DBNull.Value Then
                Continue For
            End If

            '顧問先番号を取得できなかった顧問先情報はスキップ
            If kmnInfDR("komonsakiID") Is DBNull.Value Then
                Continue For
            End If

            '顧問先名を取得できなかった顧問先情報はスキップ
            If kmnInfDR("KomonsakiName") Is DBNull.Value Then
                Continue For
            End If

            '顧問先単位のフォルダ作成
            komonsakiFolPath = rootFolPath & "\" & kmnInfDR("komonsakiID") & "_" & kmnInfDR("KomonsakiName")
            ' CreateDirectory also creates rootFolPath if it is missing and does nothing for an
            ' existing folder, so running again is harmless. A failing client folder is recorded
            ' like a failing employee folder, without employee values, and its employees are skipped.
            Try
                System.IO.Directory.CreateDirectory(komonsakiFolPath)
            Catch ex As Exception
                Dim errInfo As New strcErrList
                errInfo.komonsakiID = kmnInfDR("komonsakiID")
                errInfo.komonsakiName = kmnInfDR("KomonsakiName")
                errInfo.exError = ex.Message

                shaineErrList.Add(errInfo)
                Continue For
            End Try

            'DataVersionが存在しない場合はスキップ
            dataVersion = kmnInfDR("DataVersionNen")
            If Not shainDS.Tables.Contains(dataVersion) Then
                Continue For
            End If

            '該当顧問先の内部IDの正した社員情報を取得
            selectShainDR = shainDS.Tables(dataVersion).Select("NaibuID = '" + CType(GetNenNaibuID(kmnInfDR), String) + "'", "ShainCode ASC")

            '社員単位でフォルダ作成
            If selectShainDR IsNot Nothing AndAlso selectShainDR.Length > 0 Then
                For Each shainInfDR In selectShainDR

                    '社員番目かコード もしくは社員名を取得できなかった場合はスキップ
                    If shainInfDR("ShainCode") Is DBNull.Value Then
                        Continue For
                    ElseIf shainInfDR("ShainName") Is DBNull.Value Then
                        Continue For
                    End If

                    ' A failure here is recorded and the loop moves to the next employee, so one
                    ' bad name does not stop the remaining folders.
                    Try

                        '社員単位のフォルダ作成
                        shainfolPath = komonsakiFolPath & "\" & shainInfDR("ShainCode") & "_" & shainInfDR("ShainName")
                        System.IO.Directory.CreateDirectory(shainfolPath)

                    Catch ex As Exception
                        '企業によって規則が異なり、何らかの不正がある場合にこの処理に入る。
                        'その場合、メッセージ画面にて表示する。

                        Dim errInfo As New strcErrList
                        errInfo.komonsakiID = kmnInfDR("komonsakiID")
                        errInfo.komonsakiName = kmnInfDR("KomonsakiName")
                        errInfo.shainCode = shainInfDR("ShainCode")
                        errInfo.shainName = shainInfDR("ShainName")
                        errInfo.exError = ex.Message

                        shaineErrList.Add(errInfo)
                    End Try


                Next

            End If

        Next


    End Sub

    ''' <summary>
    ''' 該当顧問先情報に対する内部IDの取得(年末調整のみ)
    ''' </summary>
    ''' <param name="kmnInfDR"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' DBの登録時に不正な値が登録されている可能性があり、正しい値を返却しない場合があるため考慮が必要
    ''' その場合、前回(apVer < 4.0.0.2)の条件に合致した値を使用して運用する．
    ''' </remarks>
    Private Function GetNenNaibuID(ByVal kmnInfDR As DataRow) As Integer

        'DBの設定が正しくないため、組織ユニットのIDの値が不当である
        'そのため、ファンクション取得に必要な最低限の値から取得する

        Dim userCntData As New UserContextData
        ' Builds a minimal context from the client row so GetValidNaibuID can work out which ID to
        ' use. The row's NaibuID is passed both in the context and as the fallback argument.
        Dim utilLogic As New FwkKomonsakiUtilLogic

        userCntData.JimushoID = "Jalnorex00"
        userCntData.Komonsaki.NaibuID = CType(kmnInfDR("NaibuID"), Integer)
        userCntData.Komonsaki.Name = CType(kmnInfDR("KomonsakiName"), String)
        userCntData.SubSystemID = subSystemID
        ' DataVersionNen must convert to Integer. A non-numeric value throws, and the error is
        ' shown by the button handler.
        userCntData.SubSystemVersion = CType(kmnInfDR("DataVersionNen"), Integer)

        Return utilLogic.GetValidNaibuID(userCntData, userCntData.Komonsaki.NaibuID)

    End Function

    ''' <summary>
    ''' e-PAP datalibパスの取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>第１優先：事務所テーブル, 第２優先：レジストリ</remarks>
    Private Function GetDatalibPath() As String

        Dim DataLibPath As String
        Dim AddDir As String

        Dim regKey As Microsoft.Win32.RegistryKey

        Dim jmsDS As DataSet

        Dim epapFolKeyName As String

        ' Reads isCloud through the type name, not through the cloudInfo instance held by this
        ' form.
        If strcCloudInfo.isCloud Then
            regKey = GetRegistryKeyCurrentUser(True, RegistryPath.Common, "\SystemInfo")
            epapFolKeyName = "ExportPath"
            ' In cloud mode the registry value is used as it is, with no suffix and no database
            ' lookup.
            AddDir = ""
        Else

            '第1優先：事務所テーブル
            jmsDS = scanSnapDL.SelectJimushoInfo(cloudInfo)
            If jmsDS IsNot Nothing AndAlso _
              jmsDS.Tables(0).Rows.Count >= 1 AndAlso _
              jmsDS.Tables(0).Rows(0)("ExportFolderPath") IsNot DBNull.Value AndAlso _
              CType(jmsDS.Tables(0).Rows(0)("ExportFolderPath"), String).Trim.Length > 0 Then

                ' A non-blank database path wins and is returned without the DataLib suffix.
                Return jmsDS.Tables(0).Rows(0)("ExportFolderPath")

            End If

            '第２優先：レジストリ 
            regKey = GetRegistryKeyLocalMachine(False, RegistryPath.Common, "\SystemInfo")
            epapFolKeyName = "ePAPFolder"
            ' The suffix is joined with no separator, so a value of D:\epap\ gives
            ' D:\epap\DataLib.
            AddDir = "DataLib"

        End If

        Try

            If regKey IsNot Nothing Then
                Dim tmp As String = DirectCast(regKey.GetValue(epapFolKeyName), String)
                If tmp Is Nothing OrElse tmp.Equals(String.Empty) Then
                    ' A missing or empty value falls back to the executable folder, still with
                    ' AddDir appended.
                    tmp = Application.StartupPath
                End If
                DataLibPath = tmp + AddDir
            Else
                DataLibPath = Application.StartupPath
            End If

        Finally
            ' Closes the key on every path, including when the value read throws.
            If regKey IsNot Nothing Then
                regKey.Close()
            End If
        End Try

        Return DataLibPath

    End Function

End Class
