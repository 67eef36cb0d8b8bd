' Lists the page setup of each worksheet in the active Excel workbook in a modal dialog.
' PagechkExcelControl first requires an active workbook and then calls initGridPage to lay out the
' nine columns of the form's DataGridView6. It then walks the sheets in order, skipping protected
' ones and asking about hidden ones, and adds one row per remaining sheet. Each row holds the
' sheet's paper size name, its orientation and six margins converted from points to centimetres.
' The form is built when the object is constructed, shown after all rows are filled and disposed
' afterwards, so each instance can show its list only once.
Imports System
Imports system.Data
Imports system.Text
Imports system.Collections
Imports System.Collections.Specialized
Imports System.Security
Imports System.Security.Permissions
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports System.Windows.Forms
Imports welsaVan

''' <summary>
''' PagechkExcelクラス。
''' Excel用のページ設定チェッククラス。（アドイン版）
''' </summary>
Public Class PagechkExcel

    '*****************************************************************************
    '*
    '* 機能      : 変数定義
    '*
    '*****************************************************************************
    '*定数*********************************************************************************
    ''' <summary>
    ''' 単位変換用（ポイント←→センチメートル）
    ''' </summary>
    Const POINT_TO_CENTIMETER As Single = 0.0353            '1cm = 0.0353p

    Const MSG_TITLE As String = "ページ設定一覧"
    Const MSG_ERR_FILE_NOTHING As String = "ブックが選択されていません。終了します。"

    ''' <summary>
    ''' Shown with the sheet name in square brackets in front; the sheet then gets no row in the
    ''' list.
    ''' </summary>
    Const MSG_PAGECHK_SHEET_PROTECT As String = "シートが保護されています。保護を解除してから再度チェックを行ってください。" + vbCrLf + _
                                      "保護を解除するには、［ツール］メニューの［保護］をポイントし、［シートの保護の解除］をクリックします。" + vbCrLf + _
                                      "パスワードの入力を要求されることもあります｡ "

    Const MSG_PAGECHK_SHEET_DISABLE As String = "シートは現在非表示になっています。表示モードに切替えて検索を行いますか？" + vbCrLf + vbCrLf + _
                                      "[はい]: このシートを表示させ検索を実行します。" + vbCrLf + vbCrLf + _
                                      "[いいえ]: このシートでの検索を行わず、次のシートから検索を実行します。"

    '
    '*メンバー変数***************************************************************************
    '
    ''' <summary>
    ''' utilityクラス
    ''' </summary>
    Private m_oUtility As Utility = Utility.GetInstance()


    ''' <summary>
    ''' ExcelのBookオブジェクト
    ''' </summary>
    Private m_thisbook As Excel.Workbook = Globals.ThisAddIn.Application.ActiveWorkbook

    ''' <summary>
    ''' ページ設定一覧表示フォーム
    ''' </summary>
    Private PageForm As PagechkForm = New PagechkForm()

    Private m_yesno As MsgBoxResult


    '*****************************************************************************
    '*
    '* クラス : PagechkExcel
    '*
    '* 機能   : ページ設定一覧。
    '*
    '* 引数 : なし
    '*
    '* 戻り値 : なし
    '*
    '*****************************************************************************
    Public Sub PagechkExcelControl()

        ' m_thisbook was captured when this object was built; with no open workbook at that time,
        ' the method ends before the grid or the form is touched.
        If IsNothing(m_thisbook) Then
            MsgBox(MSG_ERR_FILE_NOTHING, MsgBoxStyle.Information, MSG_TITLE)
            Exit Sub
        End If

        ' Read again from the application so the list reflects the workbook active at the time of
        ' the call; the form then receives the same reference the rows are built from.
        m_thisbook = Globals.ThisAddIn.Application.ActiveWorkbook
        PageForm.m_thisbook = m_thisbook

        '結果表示用のDataGridView初期化
        initGridPage()

        Dim bTarget As Boolean
        Dim sheetIndex As Integer
        Dim row As Integer

        ' sheetIndex is the 1-based position of the sheet in Sheets and is also the number shown in
        ' column 0.
        sheetIndex = 0
        bTarget = False

        '変数をオブジェクト型で宣言
        Dim sheets As Excel.Sheets = Nothing
        ' Declared as Object so ProtectContents, Visible, Name and PageSetup are resolved at run
        ' time on whatever sheet the Sheets collection returns.
        Dim sheet As Object = Nothing

        Dim sheetCount As Integer = 0
        Dim col As Object

        Try
            sheets = m_thisbook.Sheets
            sheetCount = m_thisbook.Sheets.Count

            For sheetIndex = 1 To sheetCount
                sheet = sheets(sheetIndex)
                'シートの保護チェック
                If True = sheet.ProtectContents Then
                    ' A protected sheet is only reported: its page setup is not read and no row is
                    ' added, which leaves a gap in the sheet numbers shown.
                    MsgBox("[" & sheet.Name & "]" & MSG_PAGECHK_SHEET_PROTECT, MsgBoxStyle.Information, MSG_TITLE)
                Else

                    ' Reset for every sheet so that a No answer or a hidden state on an earlier
                    ' sheet does not exclude this one.
                    bTarget = True

                    ' A sheet whose Visible value compares equal to False gets the prompt; any
                    ' other hidden state falls to the ElseIf below and is excluded without asking.
                    If False = sheet.Visible Then
                        m_yesno = MsgBox("[" & sheet.Name & "]" & MSG_PAGECHK_SHEET_DISABLE, MsgBoxStyle.Question + MsgBoxStyle.YesNo, MSG_TITLE)
                        If MsgBoxResult.Yes = m_yesno Then
                            'Yesを選択した場合、シートを表示する
                            sheet.Visible = True
                            ' Yes changes the workbook itself: the sheet stays visible after the
                            ' dialog is closed.
                            bTarget = True
                        Else
                            ' No leaves the sheet hidden and gives it no row; the loop continues
                            ' with the next sheet.
                            bTarget = False
                        End If
                    ElseIf Excel.XlSheetVisibility.xlSheetVeryHidden = sheet.Visible Or Excel.XlSheetVisibility.xlSheetHidden = sheet.Visible Then
                        '非表示シートは対象外
                        bTarget = False
                    End If

                    If bTarget = True Then
                        row = PageForm.DataGridView6.Rows.Add

                        PageForm.DataGridView6.Rows(row).Cells(0).Value = sheetIndex
                        ' Paper size defaults to empty, so a size with no match in the lookup
                        ' table shows a blank cell.
                        PageForm.DataGridView6.Rows(row).Cells(1).Value = String.Empty

                        '用紙サイズ名称の取得
                        Dim paperSizes As NameValueCollection = m_oUtility._PaperSize
                        ' Margins come back in points, are multiplied by POINT_TO_CENTIMETER and
                        ' rounded to two places: a 72-point top margin gives 72 × 0.0353 = 2.5416,
                        ' shown as "2.54cm".
                        With sheet.PageSetup
                            ' The utility table maps display names (keys) to paper size values;
                            ' the first entry whose value equals the sheet's PaperSize supplies
                            ' the name, and Exit For stops at that match.
                            For cnt As Integer = 0 To paperSizes.Count - 1
                                If .PaperSize = paperSizes.Get(cnt) Then
                                    PageForm.DataGridView6.Rows(row).Cells(1).Value = paperSizes.GetKey(cnt)
                                    Exit For
                                End If
                            Next cnt

                            ' #### 印刷の向きの取得
                            If .Orientation = Excel.XlPageOrientation.xlLandscape Then
                                '横
                                PageForm.DataGridView6.Rows(row).Cells(2).Value = "横"
                            Else
                                PageForm.DataGridView6.Rows(row).Cells(2).Value = "縦"
                            End If

                            ' #### 上部余白の取得
                            PageForm.DataGridView6.Rows(row).Cells(3).Value = Math.Round(.TopMargin * POINT_TO_CENTIMETER, 2) & "cm"

                            ' #### 下部余白の取得
                            PageForm.DataGridView6.Rows(row).Cells(4).Value = Math.Round(.BottomMargin * POINT_TO_CENTIMETER, 2) & "cm"

                            ' #### 左局余白の取得
                            PageForm.DataGridView6.Rows(row).Cells(5).Value = Math.Round(.LeftMargin * POINT_TO_CENTIMETER, 2) & "cm"

                            ' #### 右局余白の取得
                            PageForm.DataGridView6.Rows(row).Cells(6).Value = Math.Round(.RightMargin * POINT_TO_CENTIMETER, 2) & "cm"

                            ' #### ヘッダー余白の取得
                            PageForm.DataGridView6.Rows(row).Cells(7).Value = Math.Round(.HeaderMargin * POINT_TO_CENTIMETER, 2) & "cm"

                            ' #### フッター余白の取得
                            PageForm.DataGridView6.Rows(row).Cells(8).Value = Math.Round(.FooterMargin * POINT_TO_CENTIMETER, 2) & "cm"
                        End With
                    End If
                End If
            Next sheetIndex

            ' Sorting is switched off on every column so a header click cannot reorder the rows
            ' away from sheet order.
            For Each col In PageForm.DataGridView6.Columns
                col.SortMode = DataGridViewColumnSortMode.NotSortable
            Next col

            PageForm.DataGridView6.Rows(0).Selected = False

            '表示
            PageForm.ShowDialog()

        Catch ex As Exception
            ' The message names the method before the error text; the exception is then raised
            ' again, and the Finally block disposes the form on the way out.
            MessageBox.Show("ページ設定一覧 250 エラー " + ex.Message)
            Throw ex
        Finally
            ' The form is released once it has been shown and closed.
            PageForm.Dispose()

        End Try

    End Sub
    '*****************************************************************************
    '*
    '* クラス      : PagechkExcel
    '*
    '* 機能        : ページ設定一覧の表示設定初期化メソッド
    '*
    '* 引数      : なし
    '*
    '* 戻り値    : なし
    '*
    '*****************************************************************************
    '
    '*******************************************************************************
    Private Sub initGridPage()

        ' Must run before any row is added: it creates the nine columns, indexes 0 to 8, that the
        ' fill loop writes into.
        Try
            With PageForm.DataGridView6

                ' ### 列数の設定
                .ColumnCount = 9
                '※列の高さを設定
                .ColumnHeadersHeight = 25
                .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

                ' ### ヘッダ(一行目)セルの設定
                ' #### 通し番号
                .Columns(0).HeaderText = "シート"

                .Columns(0).Width = 45
                .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' #### 用紙サイズ
                .Columns(1).HeaderText = "用紙サイズ"
                .Columns(1).Width = 145
                ' #### 印刷の向き
                .Columns(2).HeaderText = "印刷方向"
                .Columns(2).Width = 60
                .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' #### 上余白
                .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' #### 下余白
                .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' #### 左余白
                .Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' #### 右余白
                .Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' #### ヘッダー余白
                .Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' #### フッター余白
                .Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                ' #### 上余白
                .Columns(3).HeaderText = "上余白"
                ' The four page margins share a width of 60; the header and footer margin columns
                ' are a little wider for their longer captions.
                .Columns(3).Width = 60
                ' #### 下余白
                .Columns(4).HeaderText = "下余白"
                .Columns(4).Width = 60
                ' #### 左余白
                .Columns(5).HeaderText = "左余白"
                .Columns(5).Width = 60
                ' #### 右余白
                .Columns(6).HeaderText = "右余白"
                .Columns(6).Width = 60
                ' #### ヘッダー余白
                .Columns(7).HeaderText = "ヘッダー余白"
                .Columns(7).Width = 75
                ' #### フッター余白
                .Columns(8).HeaderText = "フッター余白"
                .Columns(8).Width = 70
            End With

        Catch ex As Exception
            ' The exception is rethrown; the call in PagechkExcelControl comes before that
            ' method's Try block, so it passes straight to that method's caller.
            MessageBox.Show("initGridPage 145 エラー " + ex.Message)
            Throw ex
        End Try
    End Sub
End Class
