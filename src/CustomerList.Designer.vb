Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomerList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CustomerList))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.pnl_Main = New System.Windows.Forms.Panel
        Me.btn_DMラベル = New System.Windows.Forms.Button
        Me.btn_DMハガキ = New System.Windows.Forms.Button
        Me.btn_Mail = New System.Windows.Forms.Button
        Me.btn_閉じる = New System.Windows.Forms.Button
        Me.pnl_タイトル = New System.Windows.Forms.Panel
        Me.lbl_区分 = New System.Windows.Forms.Label
        Me.dgv_顧客リスト = New System.Windows.Forms.DataGridView
        Me.選択_1 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.col顧客コード_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col顧客名称_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col金額_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.選択_2 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.col顧客コード_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col顧客名称_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col金額_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pnl_Main.SuspendLayout()
        Me.pnl_タイトル.SuspendLayout()
        CType(Me.dgv_顧客リスト, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnl_Main
        '
        Me.pnl_Main.BackgroundImage = CType(resources.GetObject("pnl_Main.BackgroundImage"), System.Drawing.Image)
        Me.pnl_Main.Controls.Add(Me.btn_DMラベル)
        Me.pnl_Main.Controls.Add(Me.btn_DMハガキ)
        Me.pnl_Main.Controls.Add(Me.btn_Mail)
        Me.pnl_Main.Controls.Add(Me.btn_閉じる)
        Me.pnl_Main.Controls.Add(Me.pnl_タイトル)
        Me.pnl_Main.Controls.Add(Me.dgv_顧客リスト)
        Me.pnl_Main.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Main.Name = "pnl_Main"
        Me.pnl_Main.Size = New System.Drawing.Size(455, 468)
        Me.pnl_Main.TabIndex = 1
        '
        'btn_DMラベル
        '
        Me.btn_DMラベル.Location = New System.Drawing.Point(12, 430)
        Me.btn_DMラベル.Name = "btn_DMラベル"
        Me.btn_DMラベル.Size = New System.Drawing.Size(61, 29)
        Me.btn_DMラベル.TabIndex = 6
        Me.btn_DMラベル.Text = "DMラベル"
        Me.btn_DMラベル.UseVisualStyleBackColor = True
        '
        'btn_DMハガキ
        '
        Me.btn_DMハガキ.Location = New System.Drawing.Point(79, 395)
        Me.btn_DMハガキ.Name = "btn_DMハガキ"
        Me.btn_DMハガキ.Size = New System.Drawing.Size(61, 29)
        Me.btn_DMハガキ.TabIndex = 5
        Me.btn_DMハガキ.Text = "DMハガキ"
        Me.btn_DMハガキ.UseVisualStyleBackColor = True
        '
        'btn_Mail
        '
        Me.btn_Mail.Location = New System.Drawing.Point(12, 395)
        Me.btn_Mail.Name = "btn_Mail"
        Me.btn_Mail.Size = New System.Drawing.Size(61, 29)
        Me.btn_Mail.TabIndex = 4
        Me.btn_Mail.Text = "Mail"
        Me.btn_Mail.UseVisualStyleBackColor = True
        '
        'btn_閉じる
        '
        Me.btn_閉じる.Location = New System.Drawing.Point(359, 395)
        Me.btn_閉じる.Name = "btn_閉じる"
        Me.btn_閉じる.Size = New System.Drawing.Size(84, 29)
        Me.btn_閉じる.TabIndex = 3
        Me.btn_閉じる.Text = "閉じる"
        Me.btn_閉じる.UseVisualStyleBackColor = True
        '
        'pnl_タイトル
        '
        Me.pnl_タイトル.BackgroundImage = CType(resources.GetObject("pnl_タイトル.BackgroundImage"), System.Drawing.Image)
        Me.pnl_タイトル.Controls.Add(Me.lbl_区分)
        Me.pnl_タイトル.Location = New System.Drawing.Point(3, 3)
        Me.pnl_タイトル.Name = "pnl_タイトル"
        Me.pnl_タイトル.Size = New System.Drawing.Size(450, 49)
        Me.pnl_タイトル.TabIndex = 2
        '
        'lbl_区分
        '
        Me.lbl_区分.BackColor = System.Drawing.Color.Transparent
        Me.lbl_区分.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lbl_区分.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_区分.Location = New System.Drawing.Point(3, 9)
        Me.lbl_区分.Name = "lbl_区分"
        Me.lbl_区分.Size = New System.Drawing.Size(447, 27)
        Me.lbl_区分.TabIndex = 2
        Me.lbl_区分.Text = "3月：新規"
        Me.lbl_区分.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dgv_顧客リスト
        '
        Me.dgv_顧客リスト.AllowUserToAddRows = False
        Me.dgv_顧客リスト.AllowUserToDeleteRows = False
        Me.dgv_顧客リスト.AllowUserToResizeColumns = False
        Me.dgv_顧客リスト.AllowUserToResizeRows = False
        Me.dgv_顧客リスト.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv_顧客リスト.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.RaisedVertical
        Me.dgv_顧客リスト.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_顧客リスト.ColumnHeadersVisible = False
        Me.dgv_顧客リスト.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.選択_1, Me.col顧客コード_1, Me.col顧客名称_1, Me.col金額_1, Me.選択_2, Me.col顧客コード_2, Me.col顧客名称_2, Me.col金額_2})
        Me.dgv_顧客リスト.Location = New System.Drawing.Point(12, 64)
        Me.dgv_顧客リスト.MultiSelect = False
        Me.dgv_顧客リスト.Name = "dgv_顧客リスト"
        Me.dgv_顧客リスト.RowHeadersVisible = False
        Me.dgv_顧客リスト.RowTemplate.Height = 21
        Me.dgv_顧客リスト.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgv_顧客リスト.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgv_顧客リスト.Size = New System.Drawing.Size(431, 325)
        Me.dgv_顧客リスト.TabIndex = 0
        '
        '選択_1
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.NullValue = False
        Me.選択_1.DefaultCellStyle = DataGridViewCellStyle1
        Me.選択_1.HeaderText = "選択"
        Me.選択_1.Name = "選択_1"
        Me.選択_1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.選択_1.Width = 40
        '
        'col顧客コード_1
        '
        Me.col顧客コード_1.HeaderText = "顧客コード"
        Me.col顧客コード_1.Name = "col顧客コード_1"
        Me.col顧客コード_1.Visible = False
        '
        'col顧客名称_1
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.col顧客名称_1.DefaultCellStyle = DataGridViewCellStyle2
        Me.col顧客名称_1.HeaderText = "顧客名称"
        Me.col顧客名称_1.Name = "col顧客名称_1"
        '
        'col金額_1
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.NullValue = Nothing
        Me.col金額_1.DefaultCellStyle = DataGridViewCellStyle3
        Me.col金額_1.FillWeight = 70.0!
        Me.col金額_1.HeaderText = "金額"
        Me.col金額_1.Name = "col金額_1"
        Me.col金額_1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col金額_1.Width = 70
        '
        '選択_2
        '
        Me.選択_2.HeaderText = "選択"
        Me.選択_2.Name = "選択_2"
        Me.選択_2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.選択_2.Width = 40
        '
        'col顧客コード_2
        '
        Me.col顧客コード_2.HeaderText = "顧客コード"
        Me.col顧客コード_2.Name = "col顧客コード_2"
        Me.col顧客コード_2.Visible = False
        '
        'col顧客名称_2
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.col顧客名称_2.DefaultCellStyle = DataGridViewCellStyle4
        Me.col顧客名称_2.HeaderText = "顧客名称"
        Me.col顧客名称_2.Name = "col顧客名称_2"
        '
        'col金額_2
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.col金額_2.DefaultCellStyle = DataGridViewCellStyle5
        Me.col金額_2.FillWeight = 70.0!
        Me.col金額_2.HeaderText = "金額"
        Me.col金額_2.Name = "col金額_2"
        Me.col金額_2.Width = 70
        '
        'CustomerList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(454, 465)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnl_Main)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.KeyPreview = True
        Me.Name = "CustomerList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.pnl_Main.ResumeLayout(False)
        Me.pnl_タイトル.ResumeLayout(False)
        CType(Me.dgv_顧客リスト, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnl_Main As System.Windows.Forms.Panel
    Friend WithEvents dgv_顧客リスト As System.Windows.Forms.DataGridView
    Friend WithEvents btn_閉じる As System.Windows.Forms.Button
    Friend WithEvents pnl_タイトル As System.Windows.Forms.Panel
    Friend WithEvents lbl_区分 As System.Windows.Forms.Label
    Friend WithEvents btn_Mail As System.Windows.Forms.Button
    Friend WithEvents btn_DMラベル As System.Windows.Forms.Button
    Friend WithEvents btn_DMハガキ As System.Windows.Forms.Button
    Friend WithEvents 選択_1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents col顧客コード_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col顧客名称_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col金額_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 選択_2 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents col顧客コード_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col顧客名称_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col金額_2 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
