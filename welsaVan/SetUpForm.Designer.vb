Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
Partial Class SetUpForm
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFormName = New System.Windows.Forms.TextBox()
        Me.btnAddForm = New System.Windows.Forms.Button()
        Me.btnDeleteForm = New System.Windows.Forms.Button()
        Me.btnCopyForm = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnChangeFormName = New System.Windows.Forms.Button()
        Me.btnDbChange = New System.Windows.Forms.Button()
        Me.btnEditForm = New System.Windows.Forms.Button()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DataGridView1.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.EnableHeadersVisualStyles = False
        Me.DataGridView1.GridColor = System.Drawing.Color.Lavender
        Me.DataGridView1.Location = New System.Drawing.Point(15, 66)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(300, 168)
        Me.DataGridView1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(390, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "チェック様式を設定するには、様式名称を選択して、詳細設定ボタンを押下します。"
        '
        'txtFormName
        '
        Me.txtFormName.Location = New System.Drawing.Point(15, 39)
        Me.txtFormName.MaxLength = 50
        Me.txtFormName.Name = "txtFormName"
        Me.txtFormName.Size = New System.Drawing.Size(282, 19)
        Me.txtFormName.TabIndex = 2
        '
        'btnAddForm
        '
        Me.btnAddForm.Location = New System.Drawing.Point(325, 37)
        Me.btnAddForm.Name = "btnAddForm"
        Me.btnAddForm.Size = New System.Drawing.Size(75, 23)
        Me.btnAddForm.TabIndex = 4
        Me.btnAddForm.Text = "追加"
        Me.btnAddForm.UseVisualStyleBackColor = True
        '
        'btnDeleteForm
        '
        Me.btnDeleteForm.Location = New System.Drawing.Point(325, 97)
        Me.btnDeleteForm.Name = "btnDeleteForm"
        Me.btnDeleteForm.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteForm.TabIndex = 5
        Me.btnDeleteForm.Text = "削除"
        Me.btnDeleteForm.UseVisualStyleBackColor = True
        '
        'btnCopyForm
        '
        Me.btnCopyForm.Location = New System.Drawing.Point(325, 127)
        Me.btnCopyForm.Name = "btnCopyForm"
        Me.btnCopyForm.Size = New System.Drawing.Size(75, 23)
        Me.btnCopyForm.TabIndex = 7
        Me.btnCopyForm.Text = "コピー"
        Me.btnCopyForm.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(325, 194)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnChangeFormName
        '
        Me.btnChangeFormName.Location = New System.Drawing.Point(325, 67)
        Me.btnChangeFormName.Name = "btnChangeFormName"
        Me.btnChangeFormName.Size = New System.Drawing.Size(75, 23)
        Me.btnChangeFormName.TabIndex = 9
        Me.btnChangeFormName.Text = "更新"
        Me.btnChangeFormName.UseVisualStyleBackColor = True
        '
        'btnDbChange
        '
        Me.btnDbChange.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnDbChange.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDbChange.Location = New System.Drawing.Point(325, 231)
        Me.btnDbChange.Name = "btnDbChange"
        Me.btnDbChange.Size = New System.Drawing.Size(75, 35)
        Me.btnDbChange.TabIndex = 11
        Me.btnDbChange.Text = "チェック様式DB 切り替え"
        Me.btnDbChange.UseVisualStyleBackColor = True
        '
        'btnEditForm
        '
        Me.btnEditForm.Location = New System.Drawing.Point(325, 157)
        Me.btnEditForm.Name = "btnEditForm"
        Me.btnEditForm.Size = New System.Drawing.Size(75, 23)
        Me.btnEditForm.TabIndex = 3
        Me.btnEditForm.Text = "詳細設定"
        Me.btnEditForm.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(15, 244)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(300, 20)
        Me.ComboBox1.TabIndex = 18
        '
        'SetUpForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(408, 276)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.btnDbChange)
        Me.Controls.Add(Me.btnChangeFormName)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnCopyForm)
        Me.Controls.Add(Me.btnDeleteForm)
        Me.Controls.Add(Me.btnAddForm)
        Me.Controls.Add(Me.btnEditForm)
        Me.Controls.Add(Me.txtFormName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetUpForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "チェック様式設定_様式選択"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFormName As System.Windows.Forms.TextBox
    Friend WithEvents btnAddForm As System.Windows.Forms.Button
    Friend WithEvents btnDeleteForm As System.Windows.Forms.Button
    Friend WithEvents btnCopyForm As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnChangeFormName As System.Windows.Forms.Button
    Friend WithEvents btnDbChange As System.Windows.Forms.Button
    Friend WithEvents CriteriaIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CriteriaNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SelectFormDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FontSizeDefineDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PageSetupDefineDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnEditForm As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
End Class
