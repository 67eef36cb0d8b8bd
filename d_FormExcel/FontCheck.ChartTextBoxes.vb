' Checks the fonts of text inside every chart on a sheet: for each chart object it checks each
' shape's text with checkChara2, then runs ChartDetailCheck on the chart, and stops at the first
' failure.
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms
Imports System.Data.OleDb

Partial Public Class FontCheck
    Implements IDisposable

#Region "図形「テキスト ボックス」検査関数"

    ''' <summary>
    ''' フォントチェック：Jissekichouhyou_Excel
    ''' </summary>
    ''' <param name="xlSheet">チェック対象のシート</param>
    ''' <returns>検査結果(True:成功、False:失敗)</returns>
    Private Function FontCheckTransactionAtChart(ByVal xlSheet As Object) As Boolean

        ' Starts as failure, so any GoTo to Line_Exit returns False.
        Dim blnRtn As Boolean = False

        Try
            '2.5.29.グラフに存在する図形(G1_Header)チェック
            For i As Integer = 1 To xlSheet.ChartObjects.count
                xlSheet.ChartObjects(i).Activate()

                For j As Integer = 1 To xlSheet.ChartObjects(i).chart.Shapes.count
                    Dim objTextFrame As Object = xlSheet.ChartObjects(i).chart.Shapes(j).TextFrame

                    ' Shapes whose text is empty are skipped rather than checked.
                    If objTextFrame.Characters.Text <> "" Then
                        If checkChara2(objTextFrame.Characters.Text, objTextFrame, EXCEL_ITEM_GRAPH_TEXTBOX) = False Then
                            GoTo Line_Exit
                        End If
                    End If
                Next

                ' Runs only after every shape in this chart has passed.
                If ChartDetailCheck(xlSheet.ChartObjects(i).chart) = False Then
                    GoTo Line_Exit
                End If
            Next

            ' Reached only when all charts have passed.
            blnRtn = True

Line_Exit:  '処理を終える.

        Catch ex As Exception

            ' Exceptions go to the caller instead of becoming a False result.
            Throw ex

        Finally
            '処理結果を返却
            FontCheckTransactionAtChart = blnRtn
        End Try

    End Function

#End Region

End Class
