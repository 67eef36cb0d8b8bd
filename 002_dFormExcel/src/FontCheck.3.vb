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

        ' Stays False unless every chart and shape passes, so all early exits report an abnormal
        ' check.
        Dim ReturnValue As Boolean = False

        Try
            Dim i As Integer
            Dim S As Integer
            Dim gr As Object

            ' Excel collections are 1-based, so the loops run from 1 to Count.
            For i = 1 To xlSheet.ChartObjects.count

                xlSheet.ChartObjects(i).Activate()

                For S = 1 To xlSheet.ChartObjects(i).chart.Shapes.count

                    gr = xlSheet.ChartObjects(i).chart.Shapes(S).TextFrame
                    ' Shapes with empty text are neither checked nor converted.
                    If gr.Characters.Text <> "" Then
                        '--------------------------------------------------------------
                        '2008/11/28 フォント一括処理区分追加 下記にてフォント一括処理区分チェック
                        '--------------------------------------------------------------
                        If Me.m_FontchkList = 0 Then
                            ' The first failing shape ends the whole check, and the remaining
                            ' charts are not examined.
                            If Not checkChara2(gr.Characters.Text, gr, 14) Then
                                Exit Function
                            End If
                        Else
                            Call Me.FontSet(Me.m_FontchkList, gr.Characters.Text, gr, DIC)
                        End If
                    End If

                Next

                If Not ChartDetailCheckBatch(xlSheet.ChartObjects(i).chart, DIC) Then
                    Exit Function
                End If

            Next

            ReturnValue = True

        Catch ex As Exception
            Throw ex
        Finally
            ' Runs even after Exit Function, so any early stop from a failed check returns False.
            FontCheckBatchAtChart = ReturnValue
        End Try

    End Function

#End Region

End Class
