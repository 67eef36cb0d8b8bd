<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextConvert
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
        Me.rbNarrow = New System.Windows.Forms.RadioButton()
        Me.rbWide = New System.Windows.Forms.RadioButton()
        Me.btnExecute = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'rbNarrow
        '
        Me.rbNarrow.AutoSize = True
        Me.rbNarrow.Checked = True
        Me.rbNarrow.Location = New System.Drawing.Point(20, 16)
        Me.rbNarrow.Name = "rbNarrow"
        Me.rbNarrow.Size = New System.Drawing.Size(107, 16)
        Me.rbNarrow.TabIndex = 0
        Me.rbNarrow.TabStop = True
        Me.rbNarrow.Text = "全角 → 半角"
        '
        'rbWide
        '
        Me.rbWide.AutoSize = True
        Me.rbWide.Location = New System.Drawing.Point(20, 40)
        Me.rbWide.Name = "rbWide"
        Me.rbWide.Size = New System.Drawing.Size(107, 16)
        Me.rbWide.TabIndex = 1
        Me.rbWide.Text = "半角 → 全角"
        '
        'btnExecute
        '
        Me.btnExecute.Location = New System.Drawing.Point(20, 72)
        Me.btnExecute.Name = "btnExecute"
        Me.btnExecute.Size = New System.Drawing.Size(75, 23)
        Me.btnExecute.TabIndex = 2
        Me.btnExecute.Text = "実行"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(110, 72)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "閉じる"
        '
        'TextConvert
        '
        Me.AcceptButton = Me.btnExecute
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(205, 110)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnExecute)
        Me.Controls.Add(Me.rbWide)
        Me.Controls.Add(Me.rbNarrow)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TextConvert"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "全角/半角変換"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rbNarrow As System.Windows.Forms.RadioButton
    Friend WithEvents rbWide As System.Windows.Forms.RadioButton
    Friend WithEvents btnExecute As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
