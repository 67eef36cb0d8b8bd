Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports welsaVan
Public Class FontchkExcel : Implements IDisposable
#Region "定数定義"
    Private Const MSG_TITLE As String = "Excel フォント一覧チェック"
    Private Const MSG_FONTCHK_ALL_CONFIRM As String = _
        "文書内を全てチェックするのに時間がかかることが予想されます。" & _
        vbNewLine & _
        "処理が終了するまでしばらくお待ちください。"
    '== 定数 ==
    Private Const ERR_NOMAL As Integer = 100
    ''' <summary>
    ''' Matches nResult 1, with which FontSet collects names; ALL_CHECK 2 selects colouring instead.
    ''' </summary>
    Private Const FONT_LIST As Integer = 1          'フォントリスト一覧用
    Private Const ALL_CHECK As Integer = 2
    '--- プログレス・バー ---
    '   左から 1:ブック, 2:シート, 3:セル
    Private Const PB_BOOK As Integer = 1
    Private Const PB_SHEET As Integer = 2
    ''' <summary>
    ''' The cell level matches the first argument 3 that FontSet passes to SubProgress for each
    ''' character.
    ''' </summary>
    Private Const PB_CELL As Integer = 3
#End Region

#Region "メンバー変数"
    '----------------
    '  変数
    '----------------
    Private Property m_oUtility As Utility = Utility.GetInstance
    ''' <summary>
    ''' Bound to the workbook that is active when this object is created; activating another
    ''' workbook later does not change it.
    ''' </summary>
    Private WithEvents m_thisbook As Excel.Workbook = CType(Globals.ThisAddIn.Application, Excel._Application).ActiveWorkbook
    Private FontCheckC As New FontCheck(ALL_CHECK)
    Public Property FontForm As New FontchkForm
    Private Property m_yesno As DialogResult
    Private WithEvents m_bw As ComponentModel.BackgroundWorker
    Dim Dic As New Dictionary(Of String, String)
#End Region

#Region " Disposeメソッド処理 "
    '=========================================================================
    '	機能：終了処理実行
    ' 	引数：なし
    '  戻値：なし
    '=========================================================================
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            MyBase.Finalize()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region " フォント一覧チェック "

    '=========================================================================
    '	機能：Excelフォント一覧チェック処理（非同期処理）
    ' 	引数：なし
    '  戻値：なし
    '=========================================================================
    Private Sub FontCheckAllRealProcess(ByVal sender As Object, _
                                  ByVal e As System.ComponentModel.DoWorkEventArgs)

        Try

            ' Fills Dic with the font names found; grid rows are added only after the whole batch
            ' returns.
            FontCheckC.FontCheckBatch(sender, e, Dic)

            If Dic.Count = 0 Then
                Exit Sub
            End If

            Dim iCnt As Integer
            For Each key As String In Dic.Keys
                ' An empty name gets no row.
                If key <> "" Then
                    ' Rows.Add returns the new row index. The name goes in column 1 because column
                    ' 0 is the check box.
                    iCnt = FontForm.DataGridView1.Rows.Add
                    FontForm.DataGridView1.Rows(iCnt).Cells(1).Value = key
                End If
            Next key

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "initGrid"
    Public Sub initGridFont()
        Dim column As DataGridViewColumn = Nothing
        Dim columnCheck As New DataGridViewCheckBoxColumn

        Try

            '列数を３つに設定
            With FontForm.DataGridView1
                ' Inserting the check box at 0 shifts these three columns to positions 1 to 3,
                ' leaving four columns in all.
                .ColumnCount = 3

                '列ヘッダの高さを設定
                .ColumnHeadersHeight = 25
                .Columns.Insert(0, columnCheck)
                .Columns(0).Width = 30

                ' ２列目の見出しを設定
                .Columns(1).HeaderText = "フォント名"
                .Columns(1).Width = 209

                ' ３列目の見出しを設定
                .Columns(2).HeaderText = "色"

                .Columns(2).Width = 58
                ' Column 3 exists but is never shown.
                .Columns(3).Visible = False
            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "GridSetFontafter"
    ''' <summary>
    ''' Needs at least one row, since row 0 is deselected after sorting.
    ''' </summary>
    Public Sub GridSetFontafter()
        Dim column As Object

        ' Rows are sorted once by name, then sorting is switched off so clicking a header cannot
        ' reorder them.
        FontForm.DataGridView1.Sort(FontForm.DataGridView1.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        For Each column In FontForm.DataGridView1.Columns
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        ''1行目を選択してない状態にする
        FontForm.DataGridView1.Rows(0).Selected = False
        ''フォント名読み取り専用
        FontForm.DataGridView1.Columns(1).ReadOnly = True
        FontForm.DataGridView1.Columns(2).ReadOnly = True
        ' ERR_NOMAL is used as the alpha value, so the selection is blue at 100 of 255 opacity.
        FontForm.DataGridView1.Columns(2).DefaultCellStyle.SelectionBackColor = Color.FromArgb(ERR_NOMAL, Color.Blue)

    End Sub

#End Region

End Class
