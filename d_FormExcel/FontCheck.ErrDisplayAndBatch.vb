' Shows a Yes/No message for a single font finding and runs the font check across the whole book.
' FontCheckAll requires a saved copy and a confirmation first. It sets m_FontchkList to 0 so the
' per-cell pass checks fonts rather than applying them, then opens a progress dialog whose work
' handler is FontCheckAllRealProcess. That handler creates one dictionary and passes it to
' FontCheckBatch, which visits the sheets in index order and runs the worksheet or chart-sheet
' check, then the chart, shape and header/footer checks, on each visible sheet that is not
' protected. Cancellation is read from the worker stored in m_bw between stages and reported
' through e.Cancel.
Imports System.ComponentModel

Imports System.Runtime.InteropServices

Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Imports welsaVan

Partial Public Class FontCheck
    Implements IDisposable


    'グラフのエラーメッセージ用


    ''' <summary>
    ''' ダイアログ表示用関数
    ''' </summary>
    Private Function FontErrDisplay(ByVal Kbn As Integer, ByVal cret As Integer, ByVal objItem As Object, _
                                    Optional ByVal objChar As Object = Nothing, _
                                    Optional ByVal start As Integer = 0, _
                                    Optional ByVal nCode As Integer = 0) As Boolean
        ' Builds the message from the parts chosen by Kbn and returns True to go on to the next
        ' finding, or False when the user answers No. Kbn 1 takes text and font from one character
        ' (objChar), 2 from a cell, 3 from a chart or shape item with a type label, and 4 from a
        ' grouped item that has no text.
        Dim stMsg As String = String.Empty
        Dim strCellText As String = String.Empty
        Dim strFontName As String = String.Empty
        Dim strFontSize As String = String.Empty
        Dim strChartType As String = String.Empty

        FontErrDisplay = True

        Try
            Select Case Kbn
                Case 1
                    'セル内部分エラーのダイアログ用文字列
                    If objChar.Text = "?" Then
                        ' Traced for "?": AscW gives 63, Hex gives "3F", and the string "&H3F"
                        ' converts back to 63 when passed to ChrW, so the shown character is
                        ' rebuilt from its code.
                        strCellText = ChrW("&H" & Hex(AscW(objChar.Text)))
                    Else
                        strCellText = objChar.Text
                    End If
                    strFontName = objChar.Font.name
                    strFontSize = objChar.Font.Size
                Case 2
                    'エラーのダイアログ用文字列
                    strCellText = objItem.Text
                    strFontName = objItem.Font.name
                    strFontSize = objItem.Font.Size
                Case 3
                    strCellText = objItem.Text
                    strFontName = objItem.Font.name
                    strFontSize = objItem.Font.Size
                    ' nCode is only used for Kbn 3 and 4; an unknown code gives an empty label, so
                    ' no type line is added.
                    strChartType = getChartType(nCode)
                Case 4
                    'グループ化の場合
                    strCellText = ""
                    strFontName = objItem.Font.name
                    strFontSize = objItem.Font.Size
                    strChartType = getChartType(nCode)
            End Select


            '-----------------------------------------------
            ' 置換用フォント名
            If Trim(strFontName) = "+mn-lt" OrElse Trim(strFontName) = "+mj-ea" OrElse Trim(strFontName) = "+mn-ea" Then
                ' These font names are Office theme placeholders rather than real font names, so
                ' the message shows a fixed concrete font instead.
                strFontName = "ＭＳ Ｐゴシック"
            End If

            'グラフグループ問わず、エラータイトル設定。
            stMsg = MSG_FONTCHK_ERR_FONT_EXISTS & vbCrLf
            If strChartType <> "" Then
                stMsg = stMsg & strChartType & vbCrLf
            End If
            stMsg = stMsg & vbCrLf

            'エラー詳細
            Select Case cret
                Case ERR_FONT                       'フォント
                    stMsg = stMsg & "違反　　　　" & vbTab & "：フォント" & vbCrLf
                Case ERR_FONT_SIZE                  'フォントサイズ
                    stMsg = stMsg & "違反　　　　" & vbTab & "：サイズ" & vbCrLf
                Case ERR_FONT_COLOR                 'フォント色
                    stMsg = stMsg & "違反　　　　" & vbTab & "：色" & vbCrLf
            End Select

            ' Only cell-based findings have an address; for chart, shape and group items objItem
            ' is not read for Address.
            If Kbn = 1 Or Kbn = 2 Then
                stMsg = stMsg & "セル　　　　　" & vbTab & "：" & objItem.Address & vbCrLf
            End If

            '文字位置
            If start > 0 Then stMsg = stMsg & "文字位置　" & vbTab & "：" & start & "文字目" & vbCrLf
            ' An empty text (always the case for Kbn 4) drops the character line.
            If strCellText <> "" Then stMsg = stMsg & "文字　　　　" & vbTab & "：" & strCellText & vbCrLf
            stMsg = stMsg & "フォント　　　" & vbTab & "：" & strFontName & vbCrLf
            stMsg = stMsg & "文字サイズ　" & vbTab & "：" & strFontSize & vbCrLf

            stMsg = stMsg & vbCrLf
            stMsg = stMsg & MSG_FONTCHK_CONFIRM_GOTO_NEXT

            ' MessageBox.Show returns a DialogResult, which is compared to MsgBoxResult.No below;
            ' both enums give No the value 7, so the comparison matches.
            m_yesno = MessageBox.Show(stMsg _
                                , MSG_TITLE _
                                , MessageBoxButtons.YesNo _
                                , MessageBoxIcon.Question _
                                )
            If m_yesno = MsgBoxResult.No Then
                FontErrDisplay = False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps an item code to the label shown under the error title. Any code not listed, including
    ''' 0, gives an empty string.
    ''' </summary>
    Private Function getChartType(ByVal nCode As Integer) As String
        Dim strRet As String = String.Empty

        Select Case nCode
            Case EXCEL_ITEM_GRAPH_TITLE                                                 'グラフタイトル
                strRet = CHART_GRAPH_TITLE
            Case EXCEL_ITEM_GRAPH_XLABEL                                                'グラフX軸タイトル
                strRet = CHART_GRAPH_XLABEL
            Case EXCEL_ITEM_GRAPH_YLABEL                                                '〃
                strRet = CHART_GRAPH_YLABEL
            Case EXCEL_ITEM_GRAPH_ZLABEL                                                '〃
                strRet = CHART_GRAPH_ZLABEL
            Case EXCEL_ITEM_GRAPH_CATEGORY                                              'グラフX軸
                strRet = CHART_GRAPH_CATEGORY
            Case EXCEL_ITEM_GRAPH_VALUE                                                 '〃
                strRet = CHART_GRAPH_VALUE
            Case EXCEL_ITEM_GRAPH_SERIESAXIS                                            '〃
                strRet = CHART_GRAPH_SERIESAXIS
            Case EXCEL_ITEM_GRAPH_LEGEND                                                '〃
                strRet = CHART_GRAPH_LEGEND
            Case EXCEL_ITEM_TEXTBOX                                                     'テキストボックス
                strRet = CHART_TEXTBOX
            Case EXCEL_ITEM_COMMENT                                                     'コメント
                strRet = CHART_COMMENT
            Case EXCEL_ITEM_WORDART                                                     'ワードアート
                strRet = CHART_WORDART
            Case EXCEL_ITEM_GRAPH_TEXTBOX
                strRet = "グラフ・テキストボックス"
            Case Else
                strRet = ""
        End Select
        getChartType = strRet

    End Function

    ''' <summary>
    ''' フォントチェックを一括で行なう
    ''' </summary>
    Private Function FontCheckAll() As Integer
        ' Ret is never reassigned, so every exit path, including cancellation and the two early
        ' exits, returns ERR_NORMAL.
        Dim Ret As Integer = ERR_NORMAL             'エラー
        Dim frm As welsaVan.ProgressDialog = Nothing

        Try
            '初期化処理
            'ここでドキュメントの複製を作成し
            '処理を行う
            '-------------------------------------------------------------------------
            ' With no copy saved (declined or cancelled) the check does not run, so the original
            ' book is never coloured.
            If False = SaveDocument(1) Then Exit Function
            '-------------------------------------------------------------------------
            m_yesno = MsgBox(MSG_FONTCHK_ALL_CONFIRM, MsgBoxStyle.Question + MsgBoxStyle.YesNo, MSG_TITLE)
            ' On "No" the function exits early, and the Finally block still returns ERR_NORMAL.
            If m_yesno = MsgBoxResult.No Then
                Exit Function         'Cancelが選択されたとき
            End If

            'フォントチェックの一括処理では一括処理を行う為
            'フォントチェックリストが必ず0になる
            m_FontchkList = 0
            ' The sheet count is passed to the dialog. The handler casts its sender to
            ' BackgroundWorker, so the dialog must raise DoWork from a BackgroundWorker.
            frm = New welsaVan.ProgressDialog( _
                PB_MSG_TITLE, _
                New DoWorkEventHandler(AddressOf FontCheckAllRealProcess), _
                m_thisbook.Sheets.Count _
                )

            ' OK leads to the completion summary and Cancel to the stopped summary. Abort shows
            ' nothing.
            Select Case frm.ShowDialog
                Case DialogResult.OK                'cancel = false ⇒ OK
                    ' Success
                    FontErrAllDisplay(SYORI_END)

                Case DialogResult.Cancel            'cancel = true   ⇒ キャンセル
                    ' キャンセル、エラー時
                    FontErrAllDisplay(SYORI_STOP)

                Case DialogResult.Abort

            End Select

        Catch ex As Exception
            Throw ex
        Finally
            ' frm stays Nothing when the function exits before the dialog is created, so the check
            ' avoids disposing a missing object.
            If Not frm Is Nothing Then
                frm.Dispose()
            End If

            FontCheckAll = Ret              '終了（エラー時）
        End Try

    End Function

    Public Sub FontCheckAllRealProcess(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        ' A new dictionary is created for each run and passed ByRef to every per-sheet check, so
        ' entries gathered on one sheet are visible to the later sheets in the same run.
        Dim Dic As New Dictionary(Of String, String)

        Try
            m_bw = CType(sender, BackgroundWorker)
            ' Stops before any sheet is touched if a cancel request arrived before the work
            ' started.
            If m_bw.CancellationPending Then e.Cancel = True : Exit Sub

            Call FontCheckBatch(sender, e, Dic)
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' フォントチェックを一括で行なう（ここに処理その物を書く）
    ''' </summary>
    Public Function FontCheckBatch(ByVal sender As Object, _
                                   ByVal e As DoWorkEventArgs, _
                                   ByRef DIC As Dictionary(Of String, String) _
                                   ) As Integer

        ' Each array is reset to a single empty element at the start of every batch, so findings
        ' from an earlier run are dropped.
        ReDim m_strFontErrorName(0)            'フォントエラー内容配列
        ReDim m_strHeadErrorName(0)            '表題エラー内容配列
        ReDim m_strHeadErrorIchi(0)            '表題エラー箇所配列
        Dim Ret As Integer = ERR_NORMAL             'エラー
        Dim i As Integer = 0                   'カウンター
        Dim xlSheets As Microsoft.Office.Interop.Excel.Sheets = Nothing              'シートオブジェクト
        Dim xlSheet As Object = Nothing               'シートオブジェクト
        Dim shtCntMax As Integer = 0
        Dim shtCntMin As Integer = 1
        Dim nRtn As Integer

        Try

            xlSheets = m_thisbook.Sheets
            shtCntMax = m_thisbook.Sheets.Count

            m_bw = CType(sender, BackgroundWorker)

            ' Sheets are visited by 1-based index in book order, and each one is activated before
            ' its checks run.
            For i = shtCntMin To shtCntMax

                '対象シートを選択
                xlSheet = xlSheets(i)
                xlSheet.Activate()

                '進捗状況を表示
                SubProgress(PB_BOOK, shtCntMax, i, "")
                If m_bw.CancellationPending Then
                    e.Cancel = True
                    Exit For
                End If


                'シートが保護されていないかチェック
                nRtn = IsProtected(xlSheet)
                ' IsProtected returning 1 (partial protection) skips the sheet entirely, including
                ' its shapes and header/footer. A return of 2 stops the whole run.
                If nRtn = 1 Then
                    '処理無し
                    '部分保護の時は何もせず
                ElseIf nRtn = 2 Then                '全体保護
                    e.Cancel = True
                    Exit For
                Else
                    '非表示になってないかチェック
                    If IsVisible(xlSheet) Then
                        '対象シートを表示
                        SubProgress(PB_SHEET, 0, 0, "")
                        xlSheet.Select()

                        ' Worksheets go to the cell pass; every other sheet type goes to the
                        ' chart-sheet check. Both are followed by the same chart, shape and
                        ' header/footer stages.
                        If Excel.XlSheetType.xlWorksheet = xlSheet.Type Then
                            If Not FontCheckBatchAtSheet(xlSheet, DIC) Then
                                e.Cancel = True
                                Exit For
                            End If
                        Else
                            If Not ChartDetailCheckBatch(xlSheet, DIC) Then
                                e.Cancel = True
                                Exit For
                            End If
                        End If

                        If m_bw.CancellationPending Then
                            e.Cancel = True
                            Exit For
                        End If
                        '共通チェック部分  図形チェック（グラフも含む）、ヘッダー、フッター内
                        If Not FontCheckBatchAtChart(xlSheet, DIC) Then
                            e.Cancel = True
                            Exit For
                        End If


                        If m_bw.CancellationPending Then
                            e.Cancel = True
                            Exit For
                        End If
                        ' Each stage returns False to stop the run. Its result is turned into
                        ' e.Cancel and the loop ends, so later stages and sheets are not visited.
                        If Not FontCheckTransactionAtShapes(xlSheet, DIC) Then
                            e.Cancel = True
                            Exit For
                        End If

                        If m_bw.CancellationPending Then
                            e.Cancel = True
                            Exit For
                        End If
                        If Not FontCheckTransactionAtHF(xlSheet, DIC) Then
                            e.Cancel = True
                            Exit For
                        End If

                    End If

                    '進捗状況を表示
                    SubProgress(PB_SHEET, 0, 0, "")
                End If

            Next

        Catch ex As Exception
            Throw ex
        Finally

            ' Ret is never changed, so ERR_NORMAL is always returned. Stopping is signalled only
            ' through e.Cancel.
            FontCheckBatch = Ret              '終了（エラー時）

        End Try

    End Function

    Private Function FontCheckBatchAtSheet(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet, _
                                           ByRef DIC As Dictionary(Of String, String)) As Boolean

        FontCheckBatchAtSheet = True

        ' Any COM error on a cell is skipped and the loop goes on with the next statement. An
        ' error therefore never sets the result to False; only a cancellation does. Ret is reset
        ' before each check, so a failed check never reuses the previous cell's result.
        On Error Resume Next
        Dim Ret As Integer                     'エラー
        Dim j As Integer                       'カウンター
        Dim k As Integer                       'カウンター
        Dim pos As Integer                     'カウンター
        Dim strEditCell As String

        Dim row As Integer
        Dim endCol As Integer
        Dim value As String
        Dim characters As Object
        Dim ichi As Object

        ' The last used cell bounds the columns scanned. Each column then finds its own last row
        ' separately.
        endCol = xlSheet.Cells.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeLastCell).Column
        strEditCell = xlSheet.Cells.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeLastCell).Address()

        xlSheet.Range(strEditCell).Select()

        '最終セルのセル範囲を取得
        With xlSheet.Range(strEditCell)
            'マージセルの場合はセル列を移動
            If .MergeCells Then
                ' Traced: a last cell in column 5 merged across 3 columns gives endCol 5 + 3 = 8.
                endCol = endCol + .MergeArea.Columns.Count()
            End If
        End With

        For j = 1 To endCol
            'そのセルの入力されている最終行を求める
            row = xlSheet.Cells(xlSheet.Rows.Count, j).End( _
                Microsoft.Office.Interop.Excel.XlDirection.xlUp).Row
            For k = 1 To row
                xlSheet.Cells(k, j).Select()
                ' Processes pending window messages after each cell is selected.
                Application.DoEvents()

                'セル内の文字列を取得
                value = xlSheet.Cells(k, j).Formula()
                'セルの値と列を一時格納
                ichi = xlSheet.Cells(k, j)
                'セルが空かチェック
                If value = "" Or value = " " Or value = "　" Then
                    '空白はチェックしない
                    Continue For
                Else
                    '番号が必ず後ろに付く、又は、数値（式）の場合ここに入る
                    If IsNumeric(value) Or xlSheet.Cells(k, j).HasFormula = True Then

                        ' 0 means check the font and highlight any failure. Any other value
                        ' applies font settings through FontSet using the shared dictionary.
                        Select Case m_FontchkList
                            Case 0  ' チェック可否
                                ' ◆正規表現チェック

                                Ret = ERR_NORMAL
                                Ret = FontCheckDBCollation(ichi)

                                If Ret <> ERR_NORMAL Then
                                    SetHighlight(Ret, ichi, "", "")
                                End If

                            Case Else
                                FontSet(m_FontchkList, "", ichi, DIC)
                        End Select

                        ' A whole-cell check is reported as complete: 10 of 10.
                        SubProgress(PB_CELL, 10, 10, "")

                        ' ◆セル内の文字列を1文字ずつチェック
                    Else
                        'セルの文字数を取得
                        SubProgress(PB_CELL, Len(value), 0, "")

                        ' For non-formula cells the formula text equals the entered text, so
                        ' Len(value) matches the character count that Characters indexes, starting
                        ' at 1.
                        For pos = 1 To Len(value)
                            characters = ichi.Characters(Start:=pos, Length:=1)

                            ' Only characters that IsTarget accepts are checked. Progress still
                            ' advances for every position.
                            If Not characters.ToString = "" And IsTarget(characters.Text) Then

                                Select Case m_FontchkList
                                    Case 0  ' チェック可否
                                        ' ◆正規表現チェック
                                        Ret = ERR_NORMAL
                                        Ret = FontCheckDBCollation(characters)

                                        ' エラー扱いのフォントは、ハイライト表示
                                        If Ret <> ERR_NORMAL Then
                                            SetHighlight(Ret, characters, "", "")
                                        End If

                                    Case Else
                                        FontSet(m_FontchkList, "", characters, DIC)
                                End Select

                            End If

                            SubProgress(PB_CELL, Len(value), pos, "")
                        Next
                    End If
                End If

                ' Cancellation is polled after every cell, so a long sheet stops within one cell
                ' of the request.
                If m_bw.CancellationPending Then
                    FontCheckBatchAtSheet = False
                    Exit Function
                End If
            Next
            ' Traced: with endCol 4, j 2 and the current column's last row 20, the progress is 40
            ' of 80, halfway. Row is the last row of column j only, so the total changes from
            ' column to column.
            SubProgress(PB_SHEET, endCol * row, j * row, "")

            If m_bw.CancellationPending Then
                FontCheckBatchAtSheet = False
                Exit Function
            End If
        Next

    End Function

End Class
