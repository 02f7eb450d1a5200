Imports Jalnorex.EpapCloud.EpapWebapi.Model

''' <summary>
''' e-PAPクラウドのメンテナンスのお知らせ画面。
''' 「OK」で DialogResult.OK（呼出元は処理を続ける）、それ以外で閉じると Cancel。
''' UseForceClose が True のときは「OK」を出さず、閉じることしかできない。
''' </summary>
Public Class frmFwkMaintenance

    ''' <summary>
    ''' 呼出元の種類
    ''' </summary>
    Public Enum CallerType
        ''' <summary>フレームワーク（既定）</summary>
        Framework = 0
        ''' <summary>e-PAP AI-OCR 連携ツール（ログイン前の確認）</summary>
        ePAPOCRSupportKengen = 1
    End Enum

    ''' <summary>
    ''' Each property setter below stores its field and calls UpdateView. The labels, guide text and
    ''' OK button therefore follow the latest MaintenanceInfo, UseForceClose and Caller, in whatever
    ''' order they are set.
    ''' </summary>
    Private _maintenanceInfo As MaintenanceModel
    Private _useForceClose As Boolean = False
    Private _caller As CallerType = CallerType.Framework

    ''' <summary>表示するメンテナンス情報</summary>
    Public Property MaintenanceInfo As MaintenanceModel
        Get
            Return _maintenanceInfo
        End Get
        Set(value As MaintenanceModel)
            _maintenanceInfo = value
            UpdateView()
        End Set
    End Property

    ''' <summary>True:閉じることしかできない（「OK」を出さない）</summary>
    Public Property UseForceClose As Boolean
        Get
            Return _useForceClose
        End Get
        Set(value As Boolean)
            _useForceClose = value
            UpdateView()
        End Set
    End Property

    ''' <summary>呼出元</summary>
    Public Property Caller As CallerType
        Get
            Return _caller
        End Get
        Set(value As CallerType)
            _caller = value
            UpdateView()
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent so the controls exist; with no info set yet, the form
        ' shows the no-maintenance text.
        UpdateView()
    End Sub

    ''' <summary>
    ''' 「OK」ボタンクリック
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' The button is already hidden and disabled under force close; this check also blocks a
        ' programmatic click such as PerformClick.
        If UseForceClose Then
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' 閉じるとき、「OK」以外はすべて Cancel とする
    ''' </summary>
    Private Sub frmFwkMaintenance_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' OK survives only when the OK button set it and force close is off; closing by the title
        ' bar or from code gives Cancel.
        If UseForceClose OrElse Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    ''' <summary>
    ''' 表示内容を設定する
    ''' </summary>
    Private Sub UpdateView()
        ' Returns without touching controls while lblMaintenanceKind is Nothing, that is, before
        ' InitializeComponent has created it.
        If lblMaintenanceKind Is Nothing Then Exit Sub

        ' Without info the status defaults to None and the message to "", and a Nothing
        ' ReturnMessage is also shown as "".
        Dim status As MaintenanceModel.MaintenanceStatus = MaintenanceModel.MaintenanceStatus.None
        Dim message As String = ""
        If _maintenanceInfo IsNot Nothing Then
            status = _maintenanceInfo.Status
            message = If(_maintenanceInfo.ReturnMessage, "")
        End If

        Select Case status
            Case MaintenanceModel.MaintenanceStatus.Regular
                lblMaintenanceKind.Text = "現在、e-PAPクラウドは定期メンテナンス中です。"
            Case MaintenanceModel.MaintenanceStatus.Ireagular
                lblMaintenanceKind.Text = "現在、e-PAPクラウドは臨時メンテナンス中です。"
            ' Any other status, including None or an undefined number, shows the no-maintenance
            ' text.
            Case Else
                lblMaintenanceKind.Text = "現在、e-PAPクラウドのメンテナンスはありません。"
        End Select
        lblMessage.Text = message

        ' Force close decides the guide before Caller does, so the caller-specific text appears
        ' only when OK is offered.
        If _useForceClose Then
            lblGuide.Text = "メンテナンスが終了するまでご利用いただけません。この画面を閉じてください。"
        ElseIf _caller = CallerType.ePAPOCRSupportKengen Then
            lblGuide.Text = "「OK」ボタンをクリックするとログインを続けます。" & vbCrLf & "この画面を閉じると本ツールを終了します。"
        Else
            lblGuide.Text = "「OK」ボタンをクリックすると処理を続けます。" & vbCrLf & "この画面を閉じると処理を中止します。"
        End If

        btnOK.Visible = Not _useForceClose
        btnOK.Enabled = Not _useForceClose
        ' With no AcceptButton under force close, Enter does not press the hidden button.
        Me.AcceptButton = If(_useForceClose, Nothing, btnOK)
    End Sub

End Class
