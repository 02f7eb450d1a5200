<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKomonsakiSelect
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgvKomonsakiList = New System.Windows.Forms.DataGridView()
        Me.KomonsakiID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.KomonsakiName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.JigyoNendo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.JigyoNendoNen = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataVersionNen = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NaibuID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnExecution = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblKomonsakiSelect = New System.Windows.Forms.Label()
        Me.lblKomonsakiTitle = New System.Windows.Forms.Label()
        Me.lblNenTitle = New System.Windows.Forms.Label()
        CType(Me.dgvKomonsakiList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvKomonsakiList
        '
        Me.dgvKomonsakiList.AllowUserToAddRows = False
        Me.dgvKomonsakiList.AllowUserToDeleteRows = False
        Me.dgvKomonsakiList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvKomonsakiList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.KomonsakiID, Me.KomonsakiName, Me.JigyoNendo, Me.JigyoNendoNen, Me.DataVersionNen, Me.NaibuID})
        Me.dgvKomonsakiList.Location = New System.Drawing.Point(13, 62)
        Me.dgvKomonsakiList.Name = "dgvKomonsakiList"
        Me.dgvKomonsakiList.RowHeadersVisible = False
        Me.dgvKomonsakiList.RowTemplate.DefaultCellStyle.NullValue = "00001"
        Me.dgvKomonsakiList.RowTemplate.Height = 21
        Me.dgvKomonsakiList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvKomonsakiList.Size = New System.Drawing.Size(741, 317)
        Me.dgvKomonsakiList.TabIndex = 1
        '
        'KomonsakiID
        '
        Me.KomonsakiID.HeaderText = "No"
        Me.KomonsakiID.Name = "KomonsakiID"
        Me.KomonsakiID.ReadOnly = True
        Me.KomonsakiID.Width = 50
        '
        'KomonsakiName
        '
        Me.KomonsakiName.HeaderText = "顧問先名称"
        Me.KomonsakiName.Name = "KomonsakiName"
        Me.KomonsakiName.ReadOnly = True
        Me.KomonsakiName.Width = 308
        '
        'JigyoNendo
        '
        Me.JigyoNendo.HeaderText = "事業年度"
        Me.JigyoNendo.Name = "JigyoNendo"
        Me.JigyoNendo.ReadOnly = True
        Me.JigyoNendo.Width = 150
        '
        'JigyoNendoNen
        '
        Me.JigyoNendoNen.HeaderText = "事業年度"
        Me.JigyoNendoNen.Name = "JigyoNendoNen"
        Me.JigyoNendoNen.ReadOnly = True
        Me.JigyoNendoNen.Width = 150
        '
        'DataVersionNen
        '
        Me.DataVersionNen.HeaderText = "データVer"
        Me.DataVersionNen.Name = "DataVersionNen"
        Me.DataVersionNen.Width = 80
        '
        'NaibuID
        '
        Me.NaibuID.HeaderText = "内部ID"
        Me.NaibuID.Name = "NaibuID"
        Me.NaibuID.ReadOnly = True
        Me.NaibuID.Visible = False
        '
        'btnExecution
        '
        Me.btnExecution.Location = New System.Drawing.Point(503, 395)
        Me.btnExecution.Name = "btnExecution"
        Me.btnExecution.Size = New System.Drawing.Size(120, 26)
        Me.btnExecution.TabIndex = 2
        Me.btnExecution.Text = "実行"
        Me.btnExecution.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(634, 395)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(120, 26)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblKomonsakiSelect
        '
        Me.lblKomonsakiSelect.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKomonsakiSelect.Location = New System.Drawing.Point(12, 15)
        Me.lblKomonsakiSelect.Name = "lblKomonsakiSelect"
        Me.lblKomonsakiSelect.Size = New System.Drawing.Size(534, 18)
        Me.lblKomonsakiSelect.TabIndex = 39
        Me.lblKomonsakiSelect.Text = "「e-PAP顧問先番号_顧問先名\社員番号_社員名」フォルダを作成する顧問先を選択してください。"
        '
        'lblKomonsakiTitle
        '
        Me.lblKomonsakiTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblKomonsakiTitle.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKomonsakiTitle.Location = New System.Drawing.Point(13, 44)
        Me.lblKomonsakiTitle.Name = "lblKomonsakiTitle"
        Me.lblKomonsakiTitle.Size = New System.Drawing.Size(515, 15)
        Me.lblKomonsakiTitle.TabIndex = 40
        Me.lblKomonsakiTitle.Text = "顧問先"
        '
        'lblNenTitle
        '
        Me.lblNenTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNenTitle.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNenTitle.Location = New System.Drawing.Point(523, 44)
        Me.lblNenTitle.Name = "lblNenTitle"
        Me.lblNenTitle.Size = New System.Drawing.Size(231, 15)
        Me.lblNenTitle.TabIndex = 41
        Me.lblNenTitle.Text = "年末調整"
        '
        'frmKomonsakiSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(767, 433)
        Me.Controls.Add(Me.lblNenTitle)
        Me.Controls.Add(Me.lblKomonsakiTitle)
        Me.Controls.Add(Me.lblKomonsakiSelect)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnExecution)
        Me.Controls.Add(Me.dgvKomonsakiList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmKomonsakiSelect"
        Me.Text = "顧問先選択"
        CType(Me.dgvKomonsakiList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvKomonsakiList As System.Windows.Forms.DataGridView
    Friend WithEvents btnExecution As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents KomonsakiID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents KomonsakiName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents JigyoNendo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents JigyoNendoNen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataVersionNen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NaibuID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblKomonsakiSelect As System.Windows.Forms.Label
    Friend WithEvents lblKomonsakiTitle As System.Windows.Forms.Label
    Friend WithEvents lblNenTitle As System.Windows.Forms.Label
End Class
