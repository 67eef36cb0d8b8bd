' Drives a two-pass font check of the active workbook. The first pass runs FontCheck in list mode
' under a progress dialog, collects the used font names in Dic and copies them into the form's
' grid. The user then ticks fonts and sets colors, and the grid rows (up to 100) are saved into
' the shared Ribbon tables that FontSet reads. The second pass runs FontCheck in recolor mode.
' initGridFont must build the columns before any rows are added, and GridSetFontafter needs at
' least one row because it touches Rows(0).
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
    Private Const ERR_NORMAL As Integer = 100
    ''' <summary>
    ''' These mode values are written to FontCheckC.m_FontchkList before each pass and match
    ''' FontSet's nResult meanings: 1 collects names, 2 recolors.
    ''' </summary>
    Private Const FONT_LIST As Integer = 1          'フォントリスト一覧用
    Private Const ALL_CHECK As Integer = 2
    '--- プログレス・バー ---
    '   左から 1:ブック, 2:シート, 3:セル
    Private Const PB_BOOK As Integer = 1
    Private Const PB_SHEET As Integer = 2
    Private Const PB_CELL As Integer = 3
    Private Const MSG_ERR_FILE_NOTHING As String = "ブックが選択されていません。終了します。"
#End Region

#Region "メンバー変数"
    '----------------
    '  変数
    '----------------
    Private Property m_oUtility As Utility = Utility.GetInstance
    ''' <summary>
    ''' The workbook is captured when this object is created, not when FontchkExcelControl runs.
    ''' </summary>
    Private WithEvents m_thisbook As Excel.Workbook = Globals.ThisAddIn.Application.ActiveWorkbook
    ''' <summary>
    ''' The mode given at construction is overwritten before each pass runs.
    ''' </summary>
    Private FontCheckC As New FontCheck(ALL_CHECK)
    Public Property FontForm As New FontchkForm
    Private Property m_yesno As DialogResult
    Private WithEvents m_bw As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Dic is a field, so names already collected stay in it for later calls on the same instance.
    ''' </summary>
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
    '	機能：Excelフォント一覧チェック制御
    '         一覧作成（FONT_LIST）→ フォントと色の選択 → 選択フォントの色変更（ALL_CHECK）
    ' 	引数：なし
    '  戻値：なし
    '=========================================================================
    Public Sub FontchkExcelControl()
        Dim PBar As welsaVan.ProgressDialog = Nothing

        ' If no workbook was active at construction, the user is told and nothing else runs.
        If IsNothing(m_thisbook) Then
            MsgBox(MSG_ERR_FILE_NOTHING, MsgBoxStyle.Information, MSG_TITLE)
            Exit Sub
        End If

        'ヘッダフィールド定義
        Call initGridFont()

        ' 前回の一覧があり再検索しないときは、保存したグリッド情報を戻す
        If Ribbon.DGridCount > 0 Then
            ' This question is asked only when a previous run saved grid rows. Any answer other
            ' than Yes reuses them.
            m_yesno = MsgBox("再検索しますか？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, MSG_TITLE)
            If m_yesno <> DialogResult.Yes Then
                Dim hindex, i As Integer
                ' The cap of 100 matches the save loop below, so the tables are never read beyond
                ' what was written.
                For i = 0 To Math.Min(Ribbon.DGridCount, 100) - 1
                    With FontForm.DataGridView1
                        hindex = .Rows.Add()
                        .Rows(hindex).Cells(0).Value = Ribbon.CheckBox(i)
                        .Rows(hindex).Cells(1).Value = Ribbon.Fontnametbl(i)
                        ' BackColor and SelectionBackColor are both set, so a selected row still
                        ' shows its chosen color.
                        .Rows(hindex).Cells(2).Style.BackColor = Ribbon.Colortbl(i)
                        .Rows(hindex).Cells(2).Style.SelectionBackColor = Ribbon.Colortbl(i)
                        .Rows(hindex).Cells(3).Value = Ribbon.ColorNotbl(i)
                    End With
                Next
                Call GridSetFontafter()
                ' The jump skips the rescan and goes straight to showing the form with the
                ' restored rows.
                GoTo FONT_CHK_X
            End If
        End If

        '一覧作成（ブック内の使用フォントをグリッドへ）
        m_yesno = MsgBox(MSG_FONTCHK_ALL_CONFIRM, MsgBoxStyle.YesNo + MsgBoxStyle.Question, MSG_TITLE)
        If m_yesno = DialogResult.No Then
            Exit Sub
        End If
        ' The mode must be set before the dialog starts, because the handler it runs collects
        ' names through FontCheckC.
        FontCheckC.m_FontchkList = FONT_LIST
        PBar = New welsaVan.ProgressDialog("Excel フォント一覧作成中", New System.ComponentModel.DoWorkEventHandler(AddressOf FontCheckAllRealProcess), m_thisbook.Sheets.Count)
        PBar.ShowDialog()
        PBar.Dispose()
        ' If no font names were added, the method stops here, before GridSetFontafter reaches
        ' Rows(0) on an empty grid.
        If FontForm.DataGridView1.Rows.Count = 0 Then
            MessageBox.Show("フォント情報はありませんでした。", MSG_TITLE)
            Exit Sub
        End If
        Call GridSetFontafter()

FONT_CHK_X:
        Dim ret As DialogResult = FontForm.ShowDialog()

        'フォーム情報保存（FontSet・FontSetHF が参照する）
        Ribbon.DGridCount = Math.Min(FontForm.DataGridView1.Rows.Count, 100)
        For j As Integer = 0 To Ribbon.DGridCount - 1
            ' Column 3 is hidden but holds the color number that FontSet later writes to
            ' ColorIndex.
            Ribbon.CheckBox(j) = FontForm.DataGridView1.Rows(j).Cells(0).Value
            Ribbon.Fontnametbl(j) = FontForm.DataGridView1.Rows(j).Cells(1).Value
            Ribbon.Colortbl(j) = FontForm.DataGridView1.Rows(j).Cells(2).Style.BackColor
            Ribbon.ColorNotbl(j) = FontForm.DataGridView1.Rows(j).Cells(3).Value
        Next

        '選択されたフォントの色変更
        If ret = DialogResult.OK Then
            FontCheckC.SaveDocument(PB_SHEET)
            m_yesno = MsgBox(MSG_FONTCHK_ALL_CONFIRM, MsgBoxStyle.YesNo + MsgBoxStyle.Question, MSG_TITLE)
            ' Any answer other than No starts the recolor pass.
            If m_yesno <> DialogResult.No Then
                FontCheckC.m_FontchkList = ALL_CHECK
                ' This pass calls FontCheckC's own handler directly, while the list pass goes
                ' through this class's handler, which also copies Dic into the grid.
                PBar = New welsaVan.ProgressDialog("Excel フォント一覧チェック中", New System.ComponentModel.DoWorkEventHandler(AddressOf FontCheckC.FontCheckAllRealProcess), m_thisbook.Sheets.Count)
                ' The result the dialog returns decides which message is shown; on Abort,
                ' PBar.Error supplies the text.
                Select Case PBar.ShowDialog()
                    Case DialogResult.OK
                        MessageBox.Show("フォントチェック 終了", MSG_TITLE)
                    Case DialogResult.Cancel
                        MessageBox.Show("フォントチェック 中断", MSG_TITLE)
                    Case DialogResult.Abort
                        MessageBox.Show("フォントチェック　エラー: " & PBar.Error.Message)
                End Select
                PBar.Dispose()
            End If
        End If
    End Sub

    '=========================================================================
    '	機能：Excelフォント一覧チェック処理（非同期処理）
    ' 	引数：なし
    '  戻値：なし
    '=========================================================================
    Private Sub FontCheckAllRealProcess(ByVal sender As Object, _
                                  ByVal e As System.ComponentModel.DoWorkEventArgs)

        Try

            ' FontCheckBatch receives the worker's sender and event args and fills Dic with the
            ' font names it finds.
            FontCheckC.FontCheckBatch(sender, e, Dic)

            ' When nothing was found, no rows are added, and the caller then reports that there
            ' was no font information.
            If Dic.Count = 0 Then
                Exit Sub
            End If

            Dim iCnt As Integer
            For Each key As String In Dic.Keys
                ' Empty names get no grid row.
                If key <> "" Then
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
        Dim columnCheck As New DataGridViewCheckBoxColumn

        Try

            '列数を３つに設定
            With FontForm.DataGridView1
                ' Setting three columns and then inserting the checkbox at index 0 gives four
                ' columns: 0 tick, 1 font name, 2 color swatch and 3 color number.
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
                ' Column 3 is hidden but still read and written through Cells(3) when the tables
                ' are saved or restored.
                .Columns(3).Visible = False
            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "GridSetFontafter"
    Public Sub GridSetFontafter()
        Dim column As Object

        ' Rows are sorted by font name once, and then user sorting is turned off so row order, and
        ' with it the table index j, stays fixed while the form is open.
        FontForm.DataGridView1.Sort(FontForm.DataGridView1.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        For Each column In FontForm.DataGridView1.Columns
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        ''1行目を選択してない状態にする
        FontForm.DataGridView1.Rows(0).Selected = False
        ''フォント名読み取り専用
        FontForm.DataGridView1.Columns(1).ReadOnly = True
        ' The color column cannot be typed into; only its cell style carries the color.
        FontForm.DataGridView1.Columns(2).ReadOnly = True
        ' ERR_NORMAL is used as the alpha value, so the selection is blue at 100 of 255 opacity.
        FontForm.DataGridView1.Columns(2).DefaultCellStyle.SelectionBackColor = Color.FromArgb(ERR_NORMAL, Color.Blue)

    End Sub

#End Region

End Class
