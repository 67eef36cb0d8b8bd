''' <summary>
''' 蛍光ペンの色選択(Word)。m_Data = WdColorIndex、m_Color = その色。
''' </summary>
Public Class HighlightColor
    Public m_Color As Color
    Public m_Data As Integer

    ' WdColorIndex と表示色: 黄 7, 明るい緑 4, 水色 3, ピンク 5, 青 2, 赤 6, 濃い青 9, 青緑 10,
    ' 緑 11, 紫 12, 濃い赤 13, 濃い黄 14, 50% 灰色 16, 25% 灰色 15, 黒 1
    Private Shared ReadOnly INDEXES() As Integer = {7, 4, 3, 5, 2, 6, 9, 10, 11, 12, 13, 14, 16, 15, 1}
    ''' <summary>
    ''' COLORS runs parallel to INDEXES: position i of each describes the same button. Both arrays
    ''' must keep the same order, and COLORS must be at least as long, because the loop is bounded
    ''' by INDEXES.
    ''' </summary>
    Private Shared ReadOnly COLORS() As Integer = { _
        &HFFFF00, &HFF00, &HFFFF, &HFF00FF, &HFF, &HFF0000, &H80, &H8080, _
        &H8000, &H800080, &H800000, &H808000, &H808080, &HC0C0C0, &H0}

    Private Sub HighlightColor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        For Index As Integer = 0 To INDEXES.Length - 1
            Dim btn As New Button
            btn.Size = New Size(20, 20)
            btn.FlatStyle = FlatStyle.Flat
            btn.BackColor = Color.FromArgb(&HFF000000 Or COLORS(Index))
            ' Unlike CharColor, the tag stores the index value itself rather than the position,
            ' e.g. position 0 stores 7.
            btn.Tag = INDEXES(Index)
            AddHandler btn.Click, AddressOf Color_Click
            Me.ColorPanel.Controls.Add(btn)
        Next
    End Sub

    '色ボタン: 選択して閉じる
    Private Sub Color_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The tag is read back as the chosen index, and setting DialogResult closes the modal
        ' form, so both fields are ready once ShowDialog returns.
        m_Data = CInt(CType(sender, Button).Tag)
        m_Color = CType(sender, Button).BackColor
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
