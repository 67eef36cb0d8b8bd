<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressDialog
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PB_Book = New System.Windows.Forms.ProgressBar
        Me.PB_Sheet = New System.Windows.Forms.ProgressBar
        Me.PB_Cell = New System.Windows.Forms.ProgressBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.messageLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'PB_Book
        '
        Me.PB_Book.Location = New System.Drawing.Point(16, 31)
        Me.PB_Book.Name = "PB_Book"
        Me.PB_Book.Size = New System.Drawing.Size(281, 19)
        Me.PB_Book.TabIndex = 0
        '
        'PB_Sheet
        '
        Me.PB_Sheet.Location = New System.Drawing.Point(16, 78)
        Me.PB_Sheet.Name = "PB_Sheet"
        Me.PB_Sheet.Size = New System.Drawing.Size(281, 19)
        Me.PB_Sheet.TabIndex = 1
        '
        'PB_Cell
        '
        Me.PB_Cell.Location = New System.Drawing.Point(16, 125)
        Me.PB_Cell.Name = "PB_Cell"
        Me.PB_Cell.Size = New System.Drawing.Size(281, 19)
        Me.PB_Cell.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "ブック全体"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "シート内"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 108)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 12)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "セル内"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(121, 170)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "中断"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'messageLabel
        '
        Me.messageLabel.AutoSize = True
        Me.messageLabel.Location = New System.Drawing.Point(14, 155)
        Me.messageLabel.Name = "messageLabel"
        Me.messageLabel.Size = New System.Drawing.Size(77, 12)
        Me.messageLabel.TabIndex = 7
        Me.messageLabel.Text = "messageLabel"
        '
        'ProgressDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(312, 203)
        Me.Controls.Add(Me.messageLabel)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PB_Cell)
        Me.Controls.Add(Me.PB_Sheet)
        Me.Controls.Add(Me.PB_Book)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProgressDialog"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "d-FormChcker 処理中"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PB_Book As System.Windows.Forms.ProgressBar
    Friend WithEvents PB_Sheet As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents messageLabel As System.Windows.Forms.Label
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents PB_Cell As System.Windows.Forms.ProgressBar
    Public WithEvents Label3 As System.Windows.Forms.Label
End Class
