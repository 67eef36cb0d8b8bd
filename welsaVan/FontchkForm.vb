''' <summary>
''' Dialog for checking rows in DataGridView1 and giving each a color, then confirming the choice.
''' Clicking cmbColor opens CharColor when m_oUtility._ThisApp equals Utility.APPNAME_EXCEL and
''' HighlightColor otherwise. The picked color is painted into column 2 of the selected row, the
''' dialog's m_Data goes into column 3, and column 0 is set to True. BOXColor previews the color of
''' the chosen or last clicked row. OK closes the dialog only when at least one row is checked and
''' every checked row has a color.
''' </summary>
Public Class FontchkForm
    ''' <summary>
    ''' Read only for _ThisApp, which decides which color dialog cmbColor_Click opens.
    ''' </summary>
    Private Property m_oUtility As Utility = Utility.GetInstance
    '--------------------------------------------------------------------------------------------------------------------------
    ' 機能    : 色選択
    '--------------------------------------------------------------------------------------------------------------------------
    Private Sub cmbColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbColor.Click

        Dim Index As Integer = -1
        Dim oHColor As HighlightColor = Nothing
        Dim oCColor As CharColor = Nothing
        Dim SelectColor As Color = Nothing
        Dim modFlg As Boolean = False
        Dim ColorData As Integer = 0

        Try
            If Utility.APPNAME_EXCEL = m_oUtility._ThisApp Then
                oCColor = New CharColor()
                ' On any result other than OK the dialog is disposed and the method returns, so
                ' the grid and BOXColor keep their old colors.
                If DialogResult.OK = oCColor.ShowDialog(Me) Then    'Me = DialogParent
                    SelectColor = oCColor.m_Color
                    ColorData = oCColor.m_Data
                    modFlg = True
                Else
                    oCColor.Dispose()
                    Exit Sub
                End If
                oCColor.Dispose()
            Else
                oHColor = New HighlightColor()
                If DialogResult.OK = oHColor.ShowDialog(Me) Then    'Me = DialogParent
                    SelectColor = oHColor.m_Color
                    ColorData = oHColor.m_Data
                    modFlg = True
                Else
                    oHColor.Dispose()
                    Exit Sub
                End If
                oHColor.Dispose()
            End If


            ' Only the last row the loop yields is kept, so with several rows selected just one of
            ' them gets the color.
            For Each tRow As Object In Me.DataGridView1.SelectedRows()
                Index = tRow.Index
            Next

            ' With no row selected the color that was picked is dropped.
            If -1 = Index Then
                Exit Sub
            End If

            ' modFlg is always True here because a cancelled dialog has already returned, so
            ' giving a row a color also checks it.
            Me.DataGridView1.Rows(Index).Cells(0).Value = modFlg
            Me.DataGridView1.Rows(Index).Cells(2).Style.BackColor = SelectColor
            ' SelectionBackColor is set as well so the swatch still shows the picked color while
            ' its row is selected.
            Me.DataGridView1.Rows(Index).Cells(2).Style.SelectionBackColor = SelectColor
            Me.DataGridView1.Rows(Index).Cells(3).Value = ColorData

            Me.BOXColor.BackColor = SelectColor

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    '--------------------------------------------------------------------------------------------------------------------------
    ' 機能    : 背景色取得
    '--------------------------------------------------------------------------------------------------------------------------
    Private Sub DataGridView1_CellClick(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        Try
            ' A click on the column header gives RowIndex -1, which has no cell to read.
            If -1 = e.RowIndex Then
                Exit Sub
            End If
            Me.BOXColor.BackColor = Me.DataGridView1.Item(2, e.RowIndex).Style.BackColor

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    '--------------------------------------------------------------------------------------------------------------------------
    ' 機能    : [実行]ボタンのクリックイベント
    '--------------------------------------------------------------------------------------------------------------------------
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Dim Flg As Boolean = False

        For Index As Integer = 0 To Me.DataGridView1.Rows.Count - 1
            ' Each checked row must have a non-Empty BackColor in column 2. For example, if row 0
            ' is checked and colored but row 1 is checked with no color, the error shows and the
            ' dialog stays open.
            If Me.DataGridView1.Rows(Index).Cells(0).Value = True Then
                If Me.DataGridView1.Rows(Index).Cells(2).Style.BackColor = Color.Empty Then
                    MessageBox.Show("色が選択されていません。", "フォント一覧チェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                Flg = True
            End If
        Next
        ' Reached only when no row is checked, including when the grid has no rows.
        If Flg = False Then
            MessageBox.Show("フォントにチェックがされていません。", "フォント一覧チェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' Setting DialogResult on a modal form closes it, so no explicit Close is needed here.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    '--------------------------------------------------------------------------------------------------------------------------
    ' 機能    : [キャンセル]ボタンのクリックイベント
    '--------------------------------------------------------------------------------------------------------------------------
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    '--------------------------------------------------------------------------------------------------------------------------
    ' 機能    : フォームの表示イベント
    '--------------------------------------------------------------------------------------------------------------------------
    Private Sub FontchkForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' Clearing the current cell means no cell is current when the dialog first appears.
        Me.DataGridView1.CurrentCell = Nothing

    End Sub
End Class
