' Checks the fonts in the active Excel workbook against the fonts allowed by a selected check
' template, with FontCheckControl as the entry point. The constructor's argument picks the mode: 1
' runs the sheet-by-sheet walk in FontCheckUni, and any other value runs FontCheckAll.
' FontCheckControl first loads the selected template and its allowed-font DataSet through the
' shared Utility instance, stops with a message if either is missing, and disposes the instance
' when it is done. The walk starts at the active sheet and goes through the visible sheets. On
' each one it checks worksheet cells or chart details, then charts, shapes and headers/footers,
' and it stops as soon as any of those steps returns False.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports welsaVan.Utility
Imports System.ComponentModel
Imports System.Windows.Forms


Partial Public Class FontCheck
    Implements IDisposable


    ''' <summary>
    ''' Shared Utility instance that fills in the selected template and its allowed-font data.
    ''' </summary>
    Private Property m_oUtility As welsaVan.Utility = welsaVan.Utility.GetInstance
    ''' <summary>
    ''' Read once when the instance is created, so later changes to the active workbook do not
    ''' affect this run.
    ''' </summary>
    Private Property m_thisbook As Excel.Workbook = Globals.ThisAddIn.Application.ActiveWorkbook
    Public Property FontForm As welsaVan.FontchkForm = New welsaVan.FontchkForm
    Private Property m_yesno As MsgBoxResult
    ''' <summary>
    ''' Run mode set by the constructor and read only by FontCheckControl.
    ''' </summary>
    Private Property m_Check As Integer = 0
    Public Property m_FontchkList As Integer
    ''' <summary>
    ''' Filled in by SetCriteriadata; FontCheckControl treats -1 as "no template selected" and
    ''' stops.
    ''' </summary>
    Private Property m_FormID As Long = 0
    Private Property m_FormName As String = String.Empty
    Private Property m_FontCondition As Integer = 0

    'DataGridView格納用のData Set
    Private Property m_FontdataSet As New DataSet

    'マルチスレッド用バックグラウンドワーカー
    Private WithEvents m_bw As BackgroundWorker

    'Fontの違反辞書
    Dim Dic As New Dictionary(Of String, String)

    Private Property m_FontErrorCount As Long
    Private Property m_SizeErrorCount As Long
    Private Property m_ColorErrorCount As Long
    Private Property m_FieldErrorCount As Long
    Private Property m_UnknownErrorCount As Long
    Private Property m_OtherErrorCount As Long
    Private Property m_strFontErrorName As String()

    Private Property m_HeadErrorCount As Long
    Private Property m_HeadFontErrorCount As Long
    Private Property m_HeadSizeErrorCount As Long
    Private Property m_HeadColorErrorCount As Long
    Private Property m_strHeadErrorIchi As String()
    Private Property m_strHeadErrorName As String()

    Private Const MSG_TITLE As String = "フォントチェック"

    ''' <summary>
    ''' Only the value 1 is tested; 2 or any other value goes to FontCheckAll.
    ''' </summary>
    Private Const UNI_CHECK As Integer = 1
    Private Const ALL_CHECK As Integer = 2

    '関数戻り値
    Private Const ERR_ABORT As Integer = 0
    ''' <summary>
    ''' ERR_NORMAL means no violation. The other codes name the kind of violation found.
    ''' </summary>
    Private Const ERR_NORMAL As Integer = 100
    ''' <summary>
    ''' FontCheckDBCollation results are compared only against ERR_NORMAL; any other code is passed
    ''' unchanged to FontErrDisplay.
    ''' </summary>
    Private Const ERR_FONT As Integer = 200
    Private Const ERR_FONT_SIZE As Integer = 210
    Private Const ERR_FONT_COLOR As Integer = 220

    'エラーカウント
    Private Const COLOR_ERR_FONT As Long = 7
    Private Const COLOR_ERR_FONTSIZE As Long = 6
    Private Const COLOR_ERR_FONTCOLOR As Long = 8
    Private Const COLOR_ERR_OTHER As Long = 4

    '続行・中止
    Private Const SYORI_STOP As Long = 1
    Private Const SYORI_END As Long = 2

    '進捗担当番号
    Private Const PB_BOOK = 1
    Private Const PB_SHEET = 2
    Private Const PB_CELL = 3
    Private Const PB_MSG_TITLE As String = "Excel フォント一括チェック処理中"

    'ファイルコピー定数
    Private Const COPYFILE_MAX = 256
    Private Const COPYFILE_NAMEHEADER As String = "ﾌｫﾝﾄﾁｪｯｸ"
    Private Const DLG_EXTENSION_FILTER As String = _
        "エクセルファイル(*.xls;*.xlsx)|*.xls;*.xlsx|すべてのファイル(*.*)|*.*"
    Private Const DLG_TITLE_NAME As String = "名前を付けて保存"

    ' ●警告メッセージ
    Private Const MSG_FONTCHK_FONT As String = "フォント"
    Private Const MSG_FONTCHK_SIZE As String = "サイズ"
    Private Const MSG_FONTCHK_COLOR As String = "色"
    Private Const MSG_FONTCHK_FONT_HIGHLIGHT As String = vbTab & "： ピンク" & vbCrLf
    Private Const MSG_FONTCHK_SIZE_HIGHLIGHT As String = vbTab & "： 黄色" & vbCrLf
    Private Const MSG_FONTCHK_COLOR_HIGHLIGHT As String = vbTab & "： 水色" & vbCrLf

    Private Const MSG_FONTCHK_FIELD_HIGHLIGHT As String = vbTab & "： 黄緑 (違反の可能性を含むフィールド)" & vbCrLf

    Private Const MSG_FONTCHK_CHARACTER As String = "文字"

    Private Const MSG_FONTCHK_FONT_VIOLATION As String = "違反"
    Private Const MSG_FONTCHK_FONT_POSITION As String = "場所"

    Private Const MSG_FONTCHK_FIN As String = "フォントチェックが終了しました。"
    Private Const MSG_FONTCHK_FIN_UPTOEND As String = "文書の末尾までフォントチェックを行いました。"

    Private Const MSG_FONTCHK_CONFIRM_GOTO_NEXT As String = "次を検索しますか？"
    Private Const MSG_FONTCHK_CONFIRM_GOTO_TOP As String = "文章の先頭に戻りフォントチェックを続けますか？"
    Private Const MSG_FONTCHK_ERR_NOT_EXISTS As String = "違反はありませんでした。"
    Private Const MSG_FONTCHK_ERR_FONT_EXISTS As String = "使用不可の文字が含まれています。"

    Private Const MSG_FONTCHK_ALL_FIN As String = "フォント一括チェックが終了しました。" & vbCrLf
    Private Const MSG_FONTCHK_ALL_CANCEL As String = "フォント一括チェックを中断しました。現時点で" & vbCrLf
    Private Const MSG_FONTCHK_ALL_ERR_NOT_EXISTS As String = "違反はありませんでした。"
    Private Const MSG_FONTCHK_ALL_ERR_EXISTS As String = " 箇所の違反を検出しました。" & vbCrLf
    Private Const MSG_FONTCHK_ALL_ERRFONT_NOT_EXISTS As String = vbCrLf & "なお違反フォントはありませんでした。" & vbCrLf & "　"
    Private Const MSG_FONTCHK_ALL_ERRFONT_EXISTS As String = vbCrLf & "なお検出した違反フォントは以下のとおりです。" & vbCrLf & "　"
    Private Const MSG_FONTCHK_ALL_CONFIRM As String = "文書内を全てチェックするのに時間がかかることが予想されます。" & vbCrLf & _
        "処理が終了するまでしばらくお待ちください。"
    Private Const MSG_SAVEDOCUMENT_CONFIRM As String = _
        "対象のブックは変更されています。変更の保存後でないと実行できません。" & vbCrLf & _
        "今すぐ保存して実行しますか？"
    Private Const MSG_READONLY_CONFIRM As String = " は読み取り専用です。" & vbCrLf & _
        "［名前を付けて保存］でファイルを保存してから、再度実行してください。"
    Private Const MSG_RESULT_SAVEAS_CONFIRM As String = "本機能はチェックされた文字を色文字で表示し別ファイルに保存します。" & vbCrLf & _
        "チェック結果を別ファイルに保存しチェックを実行しますか？" & vbCrLf
    Private Const MSG_RESULT_SAVEAS_FILEMAX_CONFIRM As String = "１つのファイルのチェックファイル制限数を越えました。" & vbCrLf & _
        "フォルダ内のチェックファイルを削除してください。"


    Private Const MSG_ERR_FILE_NOTHING As String = "ブックが選択されていません。終了します。"

    Private Const MSG_ERR_CRITERIA_NOTHING As String = "チェック様式の登録が無いかまたは選択されていません。"
    Private Const MSG_ERR_CRITERIA_SELECT As String = "チェック様式選択画面にて、様式を選択してください。"
    Private Const MSG_ERR_FONTSETTING_NOTHING As String = "使用許可フォントが登録されていません。"
    Private Const MSG_ERR_FONTSETTING_SELECT As String = "チェック様式設定画面にて、使用許可フォントを登録してください。"

    Private Const EXCEL_ITEM_TEXTBOX As Long = 2
    Private Const EXCEL_ITEM_WORDART As Long = 3
    Private Const EXCEL_ITEM_GRAPH_CATEGORY As Long = 5
    Private Const EXCEL_ITEM_GRAPH_VALUE As Long = 6
    Private Const EXCEL_ITEM_GRAPH_SERIESAXIS As Long = 7
    Private Const EXCEL_ITEM_GRAPH_LEGEND As Long = 8
    Private Const EXCEL_ITEM_GRAPH_TITLE As Long = 9
    Private Const EXCEL_ITEM_GRAPH_XLABEL As Long = 10
    Private Const EXCEL_ITEM_GRAPH_YLABEL As Long = 11
    Private Const EXCEL_ITEM_GRAPH_ZLABEL As Long = 12
    Private Const EXCEL_ITEM_GRAPH_TEXTBOX As Long = 14
    Private Const EXCEL_ITEM_COMMENT As Long = 13


    Private Const CHART_TEXTBOX As String = "タイプ：テキストボックス"
    Private Const CHART_WORDART As String = "タイプ：ワードアート"
    Private Const CHART_GRAPH_CATEGORY As String = "タイプ：グラフ - X軸(項目軸)"
    Private Const CHART_GRAPH_VALUE As String = "タイプ：グラフ - Y軸(数値軸) "
    Private Const CHART_GRAPH_SERIESAXIS As String = "タイプ：グラフ - Z軸(系列軸)"
    Private Const CHART_GRAPH_LEGEND As String = "タイプ：グラフ - 凡例"
    Private Const CHART_GRAPH_TITLE As String = "タイプ：グラフ - タイトル"
    Private Const CHART_GRAPH_XLABEL As String = "タイプ：グラフ - X軸(項目軸)ラベル"
    Private Const CHART_GRAPH_YLABEL As String = "タイプ：グラフ - Y軸(数値軸)ラベル"
    Private Const CHART_GRAPH_ZLABEL As String = "タイプ：グラフ - Z軸(系列軸)ラベル"
    Private Const CHART_COMMENT As String = "タイプ：コメント"


#Region "Constractor & Finalize Method"
    '機能：コンストラクタ
    '引数：なし
    Public Sub New(ByVal intCheck As Integer)
        ' Only the mode is stored here; the template data is loaded later by FontCheckControl.
        m_Check = intCheck
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Try
            ' Any exception from here or from the DataSet disposal is rethrown unchanged to the
            ' caller.
            Finalize()
            If Not (m_FontdataSet Is Nothing) Then
                m_FontdataSet.Dispose()
            End If
        Catch oExcept As System.Exception
            Throw oExcept
        End Try
    End Sub

#End Region

    '機能：フォントチェックをコントロールする
    '引数：なし
    '戻値：エラー有り（違反フォント検知)
    Public Function FontCheckControl() As Integer
        ' If the walk is never started (no book, no template, no fonts), the caller receives
        ' ERR_NORMAL.
        Dim iRtncd As Integer = ERR_NORMAL

        Try

            ' ブックが選ばれているかチェック
            If IsNothing(m_thisbook) = True Then
                MsgBox(MSG_ERR_FILE_NOTHING, MsgBoxStyle.Information, MSG_TITLE)
                ' Exit Try still runs Finally, so even an early stop disposes the instance.
                Exit Try
            End If

            '選択されたチェック様式の情報取得
            m_oUtility.SetCriteriadata(m_FormID, m_FormName, m_FontCondition, 0)

            'チェック様式選択のとき
            If -1 = m_FormID Or m_FormName Is Nothing Then
                ' The run stops when the ID is -1 or the name is Nothing.
                MsgBox(MSG_ERR_CRITERIA_NOTHING & vbCrLf & MSG_ERR_CRITERIA_SELECT, MsgBoxStyle.Information, MSG_TITLE)
                Exit Try
            End If

            '選択された様式の使用許可フォントを取得
            m_oUtility.SetFontdata(m_FormID, m_FontdataSet)

            ' 使用許可フォントが登録されていないとき
            If m_FontdataSet Is Nothing Then
                ' Only the DataSet reference is tested, so a loaded DataSet with no rows gets past
                ' this check.
                MsgBox(MSG_ERR_FONTSETTING_NOTHING & vbCrLf & MSG_ERR_FONTSETTING_SELECT, MsgBoxStyle.Information, MSG_TITLE)
                Exit Try
            End If

            ' Exactly 1 selects the walk from the active sheet; every other value selects
            ' FontCheckAll.
            If UNI_CHECK = m_Check Then
                '一斉チェック
                iRtncd = Me.FontCheckUni()
            Else
                'チェック処理
                iRtncd = Me.FontCheckAll()
            End If

        Catch oExcept As System.Exception
            Throw oExcept
        Finally
            ' Placed in Finally, so the DataSet is released after every run, including one that
            ' throws.
            Me.Dispose()
            ' Assigning the function name inside Finally sets the return value on both the normal
            ' and the early-exit paths.
            FontCheckControl = iRtncd
        End Try
    End Function

#Region "Font Check Main Method"

    'シートセル　一斉チェックフラグ関数
    '機能：セル一斉チェック有効フラグ
    '引数：なし
    '戻値：処理結果

    Private Function FontCheckUni() As Integer
        ' This is never reassigned below, so the walk always returns ERR_NORMAL; a stop shows only
        ' as leaving the loop.
        Dim iRtncd As Integer = ERR_NORMAL
        Dim iRow As Integer = 0

        Dim iXlSheets As Excel.Sheets = Nothing
        Dim iXlSheet As Object = Nothing
        Dim iSheetCnt As Integer = 0
        Dim iSheetStart As Integer = 0

        Try
            'シートの数を取得
            iXlSheets = m_thisbook.Sheets
            ' The count is read once, so the For bound stays fixed for the whole walk.
            iSheetCnt = m_thisbook.Sheets.Count
            ' Starting at the active sheet means sheets before it are reached only after a wrap.
            iSheetStart = m_thisbook.ActiveSheet.Index

            ' シートセルカーソルスタート位置取得
            For iRow = iSheetStart To iSheetCnt Step 1
                ' シートオブジェクト設定
                iXlSheet = iXlSheets(iRow)

                ' 保護かかっているかチェック
                Select Case IsProtected(iXlSheet)
                    ' When IsProtected returns 1 the sheet is skipped, 2 ends the whole walk, and
                    ' any other value goes on to the checks.
                    Case 1
                        ' 保護されていないので次へ
                        GoTo NextSheet
                    Case 2
                        ' 保護されている。
                        Exit For
                End Select

                ' 非表示シートスキップ
                If IsVisible(iXlSheet) = False Then
                    GoTo NextSheet
                End If

                ' FontCheckTransactionAtSheet selects cells, which Excel allows only on the active
                ' sheet.
                iXlSheet.Select()

                ' Worksheets get the cell walk and other sheet types get ChartDetailCheck; both
                ' then go through the chart, shape and header/footer checks.
                If Excel.XlSheetType.xlWorksheet = iXlSheet.Type Then
                    If FontCheckTransactionAtSheet(iXlSheet) = False Then
                        Exit For
                    End If
                Else
                    If ChartDetailCheck(iXlSheet) = False Then
                        Exit For
                    End If
                End If
                If FontCheckTransactionAtChart(iXlSheet) = False Then
                    Exit For
                End If

                ' Dic is the class-level dictionary, so the shape and header/footer checks share
                ' it across every sheet in the run.
                If FontCheckTransactionAtShapes(iXlSheet, Dic) = False Then
                    Exit For
                End If

                If FontCheckTransactionAtHF(iXlSheet, Dic) = False Then
                    Exit For
                End If

NextSheet:
                ' A skipped last sheet comes here too, so the wrap prompt is always asked there.
                '最終シートの時
                If iSheetCnt = iRow Then
                    m_yesno = MsgBox("最終シートまで検索しました。" + vbCr + "先頭のシートから検索しますか？", _
                        MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSG_TITLE)
                    If MsgBoxResult.No = m_yesno Then
                        Exit For
                    End If
                    ' Setting the counter to 0 lets Next raise it to 1, which restarts the walk at
                    ' the first sheet. From then on the loop ends only when the user answers No or
                    ' a check returns False. Example: with 3 sheets and sheet 2 active, it visits
                    ' 2 and 3, prompts, then visits 1, 2 and 3 and prompts again.
                    iRow = 0
                End If
            Next

        Catch oExcept As System.Exception
            ' Every exception in the walk shows this message and is then rethrown.
            MessageBox.Show("セルの選択を解除してください。")
            Throw oExcept
        Finally
            FontCheckUni = iRtncd
        End Try
    End Function

    '機能：ワークシートのセルのフォントをチェックする
    '引数：xlSheet チェック対象のワークシート
    '戻値：True 続行、False 中止
    Private Function FontCheckTransactionAtSheet(ByVal xlSheet As Excel.Worksheet) As Boolean
        ' This result turns False only when FontErrDisplay returns False; otherwise the sheet
        ' counts as finished.
        Dim bRtn As Boolean = False
        bRtn = True
        Try
            Dim iRtncd As Integer
            Dim strAddress As String
            Dim iLastCol As Integer
            Dim iLastRow As Integer
            Dim strFormula As String
            Dim oRange As Excel.Range
            Dim iCol As Integer
            Dim iRow As Integer
            Dim oCell As Object
            Dim iChar As Integer
            Dim oChar As Object

            '最終セルの位置を取得
            iLastCol = xlSheet.Cells.SpecialCells(Excel.XlCellType.xlCellTypeLastCell).Column
            ' SpecialCells(xlCellTypeLastCell) gives the last cell Excel records as used, which
            ' can lie beyond the visible data.
            strAddress = xlSheet.Cells.SpecialCells(Excel.XlCellType.xlCellTypeLastCell).Address(, , Excel.XlReferenceStyle.xlA1)
            xlSheet.Range(strAddress).Select()
            oRange = xlSheet.Range(strAddress)
            ' When that last cell belongs to a merged area, the range's column count is added to
            ' iLastCol so the column loop goes past it.
            If CBool(oRange.MergeCells) Then
                iLastCol = iLastCol + oRange.Columns.Count
            End If

            ' The walk goes column first: every row of column 1, then every row of column 2, and
            ' so on.
            For iCol = 1 To iLastCol
                '列の最終行を取得
                iLastRow = xlSheet.Cells(xlSheet.Rows.Count, iCol).End(Excel.XlDirection.xlUp).Row
                For iRow = 1 To iLastRow
                    ' Each cell is selected, so the active cell follows the walk when
                    ' FontErrDisplay is called.
                    xlSheet.Cells(iRow, iCol).Select()
                    strFormula = xlSheet.Cells(iRow, iCol).Formula
                    oCell = xlSheet.Cells(iRow, iCol)

                    ' 空白セルスキップ
                    If strFormula = "" Or strFormula = " " Or strFormula = "　" Then
                        Continue For
                    End If

                    ' Numeric text such as "123" and any formula such as "=A1" are checked as a
                    ' whole cell with mode 2 and no character position. Other text is checked
                    ' character by character.
                    If IsNumeric(strFormula) Or xlSheet.Cells(iRow, iCol).HasFormula = True Then
                        ' 数値・数式はセル単位でチェック
                        iRtncd = FontCheckDBCollation(oCell)
                        If iRtncd <> ERR_NORMAL Then
                            If FontErrDisplay(2, iRtncd, oCell, Nothing, 0, 0) = False Then
                                bRtn = False
                                ' Exit Try jumps to Finally, so the remaining cells are skipped
                                ' and False reaches FontCheckUni, which then ends its loop.
                                Exit Try
                            End If
                        End If
                    Else
                        ' 文字単位でチェック
                        For iChar = 1 To Len(strFormula)
                            ' Each one-character range carries its own font, so mixed fonts inside
                            ' one cell are found. For example, "abc" gives lookups at positions 1,
                            ' 2 and 3.
                            oChar = oCell.Characters(Start:=iChar, Length:=1)
                            ' IsTarget decides which characters are compared at all. The 1-based
                            ' iChar is passed to FontErrDisplay as the position within the cell
                            ' text.
                            If Not (oChar.ToString() = "") And IsTarget(oChar.Text) Then
                                iRtncd = FontCheckDBCollation(oChar)
                                If iRtncd <> ERR_NORMAL Then
                                    If FontErrDisplay(1, iRtncd, oCell, oChar, iChar, 0) = False Then
                                        bRtn = False
                                        Exit Try
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            Next

        Catch oExcept As System.Exception
            Throw oExcept
        Finally
            ' Set in Finally, so both a normal finish and an Exit Try stop return bRtn.
            FontCheckTransactionAtSheet = bRtn
        End Try
    End Function

#End Region

End Class
