<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNenAIOCROperationSelect
    Inherits System.Windows.Forms.Form

    'Form は dispose を上書きしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは、Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblOperasionSelect = New System.Windows.Forms.Label()
        Me.gpbOperation = New System.Windows.Forms.GroupBox()
        Me.lblCaution = New System.Windows.Forms.Label()
        Me.rdbePAPCloud = New System.Windows.Forms.RadioButton()
        Me.rdbePAP = New System.Windows.Forms.RadioButton()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.gpbOperation.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblOperasionSelect
        '
        Me.lblOperasionSelect.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOperasionSelect.Location = New System.Drawing.Point(17, 18)
        Me.lblOperasionSelect.Name = "lblOperasionSelect"
        Me.lblOperasionSelect.Size = New System.Drawing.Size(455, 18)
        Me.lblOperasionSelect.TabIndex = 39
        Me.lblOperasionSelect.Text = "ご利用のe-PAP運用形態を選択し、「次へ」で処理を進めてください。"
        '
        'gpbOperation
        '
        Me.gpbOperation.Controls.Add(Me.lblCaution)
        Me.gpbOperation.Controls.Add(Me.rdbePAPCloud)
        Me.gpbOperation.Controls.Add(Me.rdbePAP)
        Me.gpbOperation.Location = New System.Drawing.Point(25, 45)
        Me.gpbOperation.Name = "gpbOperation"
        Me.gpbOperation.Size = New System.Drawing.Size(435, 73)
        Me.gpbOperation.TabIndex = 1
        Me.gpbOperation.TabStop = False
        Me.gpbOperation.Text = "運用形態"
        '
        'lblCaution
        '
        Me.lblCaution.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCaution.ForeColor = System.Drawing.Color.Blue
        Me.lblCaution.Location = New System.Drawing.Point(19, 45)
        Me.lblCaution.Name = "lblCaution"
        Me.lblCaution.Size = New System.Drawing.Size(386, 18)
        Me.lblCaution.TabIndex = 51
        Me.lblCaution.Text = "※e-PAP RSでご利用の場合は、「e-PAP」を指定してください。"
        '
        'rdbePAPCloud
        '
        Me.rdbePAPCloud.AutoSize = True
        Me.rdbePAPCloud.Location = New System.Drawing.Point(127, 21)
        Me.rdbePAPCloud.Name = "rdbePAPCloud"
        Me.rdbePAPCloud.Size = New System.Drawing.Size(91, 16)
        Me.rdbePAPCloud.TabIndex = 2
        Me.rdbePAPCloud.Text = "e-PAPクラウド"
        Me.rdbePAPCloud.UseVisualStyleBackColor = True
        '
        'rdbePAP
        '
        Me.rdbePAP.AutoSize = True
        Me.rdbePAP.Checked = True
        Me.rdbePAP.Location = New System.Drawing.Point(18, 20)
        Me.rdbePAP.Name = "rdbePAP"
        Me.rdbePAP.Size = New System.Drawing.Size(57, 16)
        Me.rdbePAP.TabIndex = 1
        Me.rdbePAP.TabStop = True
        Me.rdbePAP.Text = "e-PAP"
        Me.rdbePAP.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(252, 124)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(101, 31)
        Me.btnNext.TabIndex = 3
        Me.btnNext.Text = "次へ"
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(359, 124)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(101, 31)
        Me.btnEnd.TabIndex = 4
        Me.btnEnd.Text = "終了"
        '
        'frmNenAIOCROperationSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(477, 165)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.gpbOperation)
        Me.Controls.Add(Me.lblOperasionSelect)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmNenAIOCROperationSelect"
        Me.Text = "ePAP・AI-OCR補助ツール　運用形態選択"
        Me.gpbOperation.ResumeLayout(False)
        Me.gpbOperation.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblOperasionSelect As System.Windows.Forms.Label
    Friend WithEvents gpbOperation As System.Windows.Forms.GroupBox
    Friend WithEvents rdbePAPCloud As System.Windows.Forms.RadioButton
    Friend WithEvents rdbePAP As System.Windows.Forms.RadioButton
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents lblCaution As System.Windows.Forms.Label
End Class
