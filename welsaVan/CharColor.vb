''' <summary>
''' 文字色選択(Excel)。m_Data = ColorIndex(1-56)、m_Color = その既定パレット色。
''' </summary>
Public Class CharColor
    Public m_Color As Color
    Public m_Data As Integer

    ' ColorIndex 1-56 の既定パレット(RGB)
    Private Shared ReadOnly PALETTE() As Integer = { _
        &H0, &HFFFFFF, &HFF0000, &HFF00, &HFF, &HFFFF00, &HFF00FF, &HFFFF, _
        &H800000, &H8000, &H80, &H808000, &H800080, &H8080, &HC0C0C0, &H808080, _
        &H9999FF, &H993366, &HFFFFCC, &HCCFFFF, &H660066, &HFF8080, &H66CC, &HCCCCFF, _
        &H80, &HFF00FF, &HFFFF00, &HFFFF, &H800080, &H800000, &H8080, &HFF, _
        &HCCFF, &HCCFFFF, &HCCFFCC, &HFFFF99, &H99CCFF, &HFF99CC, &HCC99FF, &HFFCC99, _
        &H3366FF, &H33CCCC, &H99CC00, &HFFCC00, &HFF9900, &HFF6600, &H666699, &H969696, _
        &H3366, &H339966, &H3300, &H333300, &H993300, &H993366, &H333399, &H333333}

    ''' <summary>
    ''' Runs when the form loads and adds one flat 20x20 button per palette entry. No Location is
    ''' set, so ColorPanel's own layout decides where the buttons go.
    ''' </summary>
    Private Sub CharColor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        For Index As Integer = 0 To PALETTE.Length - 1
            Dim btn As New Button
            btn.Size = New Size(20, 20)
            btn.FlatStyle = FlatStyle.Flat
            ' FromArgb reads the integer as AARRGGBB, so OR-ing in &HFF000000 makes the color
            ' opaque and the table value supplies red, green and blue from the high byte down.
            btn.BackColor = Color.FromArgb(&HFF000000 Or PALETTE(Index))
            ' The tag holds the 1-based position, so entry 0 gets 1 and the last of the 56 entries
            ' gets 56.
            btn.Tag = Index + 1
            AddHandler btn.Click, AddressOf Color_Click
            Me.ColorPanel.Controls.Add(btn)
        Next
    End Sub

    '色ボタン: 選択して閉じる
    Private Sub Color_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Both fields are filled before DialogResult is set, because setting it closes the modal
        ' form and the caller reads them after ShowDialog returns.
        m_Data = CInt(CType(sender, Button).Tag)
        m_Color = CType(sender, Button).BackColor
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
