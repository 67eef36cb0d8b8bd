' Checks or converts the fonts of text in the charts embedded in a worksheet. For each chart
' object, the text frames of shapes drawn in the chart are handled first, then
' ChartDetailCheckBatch covers the chart title, each axis's tick labels and title, and the legend,
' passing each element to ChartItemCheck. The shared field m_FontchkList chooses the mode: zero
' means checking, any other value sends each element to FontSet, which receives DIC. A False from
' any check stops the walk for the whole sheet.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports welsaVan
Partial Public Class FontCheck
    Implements IDisposable

#Region " フォントチェック用関数 "

    ''' <summary>
    ''' フォントのチェック（一括変換）（グラフ）
    ''' </summary>
    ''' <param name="xlSheet">対象のシート</param>
    ''' <param name="DIC">チェックの結果</param>
    ''' <returns>True:チェック正常/False:チェック異常</returns>
    ''' <remarks>高速変換のフォントチェック</remarks>
    ''' <history>
    '''     2008/11/28 フォント一括処理区分追加
    ''' </history>
    Private Function FontCheckBatchAtChart(ByVal xlSheet As Object, _
                                           ByRef DIC As Dictionary(Of String, String)) As Boolean

        ' Stays False unless every chart is finished; Finally assigns it, so each early Exit
        ' Function returns False.
        Dim ReturnValue As Boolean = False

        Try
            Dim i As Integer
            Dim S As Integer
            Dim gr As Object

            For i = 1 To xlSheet.ChartObjects.count

                xlSheet.ChartObjects(i).Activate()

                For S = 1 To xlSheet.ChartObjects(i).chart.Shapes.count

                    gr = xlSheet.ChartObjects(i).chart.Shapes(S).TextFrame
                    ' Shapes whose text is empty are neither checked nor converted.
                    If gr.Characters.Text <> "" Then
                        '--------------------------------------------------------------
                        '2008/11/28 フォント一括処理区分追加 下記にてフォント一括処理区分チェック
                        '--------------------------------------------------------------
                        If Me.m_FontchkList = 0 Then
                            ' A False from the per-character check abandons the remaining shapes
                            ' and charts.
                            If Not checkChara2(gr.Characters.Text, gr, EXCEL_ITEM_GRAPH_TEXTBOX) Then
                                Exit Function
                            End If
                        Else
                            Call Me.FontSet(Me.m_FontchkList, gr.Characters.Text, gr, DIC)
                        End If
                    End If

                Next

                ' After its shapes, the chart's own title, axes and legend are handled; a False
                ' here ends the sheet with the result still False.
                If Not ChartDetailCheckBatch(xlSheet.ChartObjects(i).chart, DIC) Then
                    Exit Function
                End If

            Next

            ReturnValue = True

        Catch ex As Exception
            Throw ex
        Finally
            FontCheckBatchAtChart = ReturnValue
        End Try

    End Function

    ''' <summary>
    ''' フォントのチェック（グラフの文字要素）
    ''' </summary>
    ''' <param name="xlChart">対象のグラフ（グラフシート・埋め込みグラフ）</param>
    ''' <returns>True:続行/False:中止</returns>
    Private Function ChartDetailCheck(ByVal xlChart As Object) As Boolean
        ' 単体チェックでは m_FontchkList が 0 のため、違反は FontErrDisplay で確認される
        Return ChartDetailCheckBatch(xlChart, Dic)
    End Function

    ''' <summary>
    ''' フォントのチェック（一括変換）（グラフの文字要素：タイトル、軸、軸ラベル、凡例）
    ''' </summary>
    ''' <param name="xlChart">対象のグラフ（グラフシート・埋め込みグラフ）</param>
    ''' <param name="DIC">チェックの結果</param>
    ''' <returns>True:続行/False:中止</returns>
    Private Function ChartDetailCheckBatch(ByVal xlChart As Object, _
                                           ByRef DIC As Dictionary(Of String, String)) As Boolean
        ' 軸の種類（1:項目軸 2:数値軸 3:系列軸）ごとの目盛ラベル・軸ラベルの種別
        Dim nAxis() As Long = {EXCEL_ITEM_GRAPH_CATEGORY, EXCEL_ITEM_GRAPH_VALUE, EXCEL_ITEM_GRAPH_SERIESAXIS}
        ' Both arrays are indexed by the axis Type minus one; for example, a value axis (Type 2)
        ' reads index 1, giving EXCEL_ITEM_GRAPH_VALUE for its tick labels and
        ' EXCEL_ITEM_GRAPH_YLABEL for its title.
        Dim nLabel() As Long = {EXCEL_ITEM_GRAPH_XLABEL, EXCEL_ITEM_GRAPH_YLABEL, EXCEL_ITEM_GRAPH_ZLABEL}

        Try
            ' Titles pass bText True, so their text is checked one character at a time.
            If xlChart.HasTitle Then
                If Not ChartItemCheck(xlChart.ChartTitle, EXCEL_ITEM_GRAPH_TITLE, True, DIC) Then Return False
            End If
            For Each xlAxis As Object In xlChart.Axes
                ' Tick labels pass bText False, so they are compared by their formatting as a
                ' whole.
                If Not ChartItemCheck(xlAxis.TickLabels, nAxis(xlAxis.Type - 1), False, DIC) Then Return False
                If xlAxis.HasTitle Then
                    If Not ChartItemCheck(xlAxis.AxisTitle, nLabel(xlAxis.Type - 1), True, DIC) Then Return False
                End If
            Next
            If xlChart.HasLegend Then
                If Not ChartItemCheck(xlChart.Legend, EXCEL_ITEM_GRAPH_LEGEND, False, DIC) Then Return False
            End If
            Return True
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' グラフの要素１つのチェック。文字を持つ要素は１文字ずつ（checkChara2）、
    ''' 書式だけの要素（目盛ラベル・凡例）は要素全体で照合する。
    ''' m_FontchkList が 0 以外のときは FontSet に渡す。
    ''' </summary>
    Private Function ChartItemCheck(ByVal objItem As Object, ByVal nCode As Integer, ByVal bText As Boolean, _
                                    ByRef DIC As Dictionary(Of String, String)) As Boolean
        ' Only elements with bText True read Text; the others pass an empty string to FontSet and
        ' checkChara2.
        Dim strText As String = If(bText, CStr(objItem.Text), "")
        Dim result As Integer

        ' In conversion mode nothing is checked and True is always returned, so the walk
        ' continues.
        If Me.m_FontchkList <> 0 Then
            Call Me.FontSet(Me.m_FontchkList, strText, objItem, DIC)
            Return True
        End If
        If bText Then Return checkChara2(strText, objItem, nCode)

        ' Any result other than ERR_NORMAL is a violation code passed on for display or
        ' highlighting.
        result = FontCheckDBCollation(objItem)
        If result = ERR_NORMAL Then Return True
        ' 単体チェックは違反を表示して続行を確認し、一括チェックはハイライトする
        If m_Check = UNI_CHECK Then Return FontErrDisplay(4, result, objItem, Nothing, 0, nCode)
        ' In batch checking, a violation is highlighted and the walk continues.
        Call SetHighlight(result, objItem)
        Return True
    End Function

#End Region

End Class
