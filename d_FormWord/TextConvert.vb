Imports Word = Microsoft.Office.Interop.Word

''' <summary>
''' 全角/半角変換: converts the selected text of the active document between full-width and
''' half-width characters.
''' </summary>
Public Class TextConvert

    Private Const MSG_TITLE As String = "全角/半角変換"
    Private Const MSG_ERR_NOT_SELECTED As String = "変換する文字列を選択してから実行してください。"

    '-----------------------------------------------------------------------------
    '機能：[実行]ボタン　選択範囲の文字列を半角または全角に変換する
    '-----------------------------------------------------------------------------
    Private Sub btnExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecute.Click
        ' The selection's Range is taken from the active document's window, so writing its Text
        ' later replaces exactly the selected characters.
        Dim oRange As Word.Range = Globals.ThisAddIn.Application.ActiveDocument.ActiveWindow.Selection.Range
        ' 選択範囲がない場合
        If oRange.Start = oRange.End Then
            ' An empty selection, a bare cursor, only shows this message, and the dialog stays
            ' open for another try.
            MsgBox(MSG_ERR_NOT_SELECTED, MsgBoxStyle.Information, MSG_TITLE)
            Exit Sub
        End If
        ' Narrow turns full-width characters into half-width and Wide does the reverse, chosen by
        ' the radio button.
        oRange.Text = StrConv(oRange.Text, If(rbNarrow.Checked, VbStrConv.Narrow, VbStrConv.Wide))
        ' Setting DialogResult closes the modal form, so ShowDialog in the ribbon returns OK after
        ' one conversion.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    '-----------------------------------------------------------------------------
    '機能：[閉じる]ボタン
    '-----------------------------------------------------------------------------
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
