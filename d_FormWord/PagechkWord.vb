' Lists the page setup of every section of the active Word document in a modal grid dialog.
' PagechkWordControl first checks that a document is open and hands the active document to the
' form. It then lets initGridPage build nine columns and adds one row per section. Each row holds
' the section index, the paper size name, the orientation and six distances converted from points
' to millimetres. Paper size names come from a name/value table held by the shared Utility
' instance. The ribbon creates an instance, calls PagechkWordControl once and then Dispose, which
' releases the form.
Imports Word = Microsoft.Office.Interop.Word
Imports welsaVan

Public Class PagechkWord
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own dialog. Its grid DataGridView6 is configured in initGridPage and
    ''' filled in PagechkWordControl, so the column indexes 0 to 8 used in both places must stay in
    ''' step.
    ''' </summary>
    Private WithEvents PageForm As New PagechkForm
    Private WithEvents m_oDoc As Word.Document = Nothing
    Private m_oUtility As Utility = Utility.GetInstance()

    Private Const MSG_ERR_FILE_NOTHING As String = "開かれている文書はありません。" & ControlChars.CrLf & "終了します。"
    Private Const MSG_TITLE As String = "Word ページ設定一覧"
    ''' <summary>
    ''' Points per millimetre: 72 points per inch divided by 25.4 mm per inch is about 2.8346. Word
    ''' reports these distances in points, so dividing by this value gives millimetres.
    ''' </summary>
    Public Const MILLI_TO_POINT As Single = 2.835

    ''' <summary>
    ''' Disposes the form created with this instance; the ribbon calls this right after
    ''' PagechkWordControl returns.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            PageForm.Dispose()
            MyBase.Finalize()
        Catch oExcept As Exception
            Throw oExcept
        End Try
    End Sub

    Public Sub PagechkWordControl()

        ' 開かれている文書数を取得。
        If Globals.ThisAddIn.Application.Documents.Count < 1 Then
            ' With no document open there is nothing to list, so the method returns before the
            ' grid is built or the form is shown.
            MsgBox(MSG_ERR_FILE_NOTHING, MsgBoxStyle.Information, MSG_TITLE)
            Exit Sub
        End If

        m_oDoc = Globals.ThisAddIn.Application.ActiveDocument

        PageForm.m_oDoc = Globals.ThisAddIn.Application.ActiveDocument
        ' The columns must exist before rows are added, otherwise the Cells(0) to Cells(8)
        ' assignments below would have no cells to write to.
        initGridPage()

        Dim _PaperSizes As Collections.Specialized.NameValueCollection

        Dim iRetRow As Integer
        Dim _section As Word.Section
        Dim _i As Integer
        Dim _obj As Object

        Try

            For Each _section In m_oDoc.Sections

                With _section

                    '-------------------------------------------------------------------
                    '解説

                    '@オブジェクト名：Sections(n).PageSetup.PaperSize       
                    '@機能：用紙サイズを説定。(NameValueCollectionから表示する)
                    '備考：n=取得するセクション番号

                    '@オブジェクト名：Sections(n).PageSetup.Orienation       
                    '@機能：印刷の向きを説定。(Portrait=縦 / Landscape=横)
                    '備考：n=取得するセクション番号

                    '@オブジェクト名：Sections(n).PageSetup.TopMargin       
                    '@機能：上余白の幅を設定。
                    '備考：n=取得するセクション番号

                    '@オブジェクト名：Sections(n).PageSetup.BottomMargin       
                    '@機能：下余白の幅を設定。
                    '備考：n=取得するセクション番号

                    '@オブジェクト名：Sections(n).PageSetup.LeftMargin       
                    '@機能：左余白の幅を設定。
                    '備考：n=取得するセクション番号

                    '@オブジェクト名：Sections(n).PageSetup.RightMargin       
                    '@機能：右余白の幅の値。
                    '備考：n=取得するセクション番号

                    '@オブジェクト名：Sections(n).PageSetup.HeaderDistance       
                    '@機能：ヘッダーの余白を設定。
                    '備考：n=取得するセクション番号

                    '@オブジェクト名：Sections(n).PageSetup.FooterDistance       
                    '@機能：フッダーの余白を設定。
                    '備考：n=取得するセクション番号

                    '-------------------------------------------------------------------


                    iRetRow = PageForm.DataGridView6.Rows.Add()
                    PageForm.DataGridView6.Rows(iRetRow).Cells(0).Value = _section.Index
                    ' Starts blank, so a paper size with no matching entry in the table shows as
                    ' an empty cell.
                    PageForm.DataGridView6.Rows(iRetRow).Cells(1).Value = String.Empty
                    ' Read again for each section because the variable is set to Nothing after the
                    ' lookup below.
                    _PaperSizes = m_oUtility._PaperSize

                    With .PageSetup

                        For _i = 0 To _PaperSizes.Count - 1
                            ' A linear search over the table values: the key of the first value
                            ' equal to the section's PaperSize becomes the displayed name, and the
                            ' search stops there.
                            If .PaperSize = _PaperSizes.Get(_i) Then
                                PageForm.DataGridView6.Rows(iRetRow).Cells(1).Value = _PaperSizes.GetKey(_i)
                                Exit For
                            End If
                        Next
                        _PaperSizes = Nothing

                        ' Only landscape shows 横; any other orientation value is shown as 縦.
                        If .Orientation = Word.WdOrientation.wdOrientLandscape Then
                            PageForm.DataGridView6.Rows(iRetRow).Cells(2).Value = "横"
                        Else
                            PageForm.DataGridView6.Rows(iRetRow).Cells(2).Value = "縦"
                        End If

                        ' Margins keep two decimals with banker's rounding. For example, a 72
                        ' point margin gives 72 / 2.835 = 25.3968..., which rounds to 25.4 and is
                        ' shown as 25.4mm.
                        PageForm.DataGridView6.Rows(iRetRow).Cells(3).Value = System.Math.Round(.TopMargin / MILLI_TO_POINT, 2, MidpointRounding.ToEven) & "mm"
                        PageForm.DataGridView6.Rows(iRetRow).Cells(4).Value = System.Math.Round(.BottomMargin / MILLI_TO_POINT, 2, MidpointRounding.ToEven) & "mm"
                        PageForm.DataGridView6.Rows(iRetRow).Cells(5).Value = System.Math.Round(.LeftMargin / MILLI_TO_POINT, 2, MidpointRounding.ToEven) & "mm"
                        PageForm.DataGridView6.Rows(iRetRow).Cells(6).Value = System.Math.Round(.RightMargin / MILLI_TO_POINT, 2, MidpointRounding.ToEven) & "mm"
                        ' Header and footer distances keep only one decimal: 36 points gives
                        ' 12.698..., shown as 12.7mm.
                        PageForm.DataGridView6.Rows(iRetRow).Cells(7).Value = System.Math.Round(.HeaderDistance / MILLI_TO_POINT, 1, MidpointRounding.ToEven) & "mm"
                        PageForm.DataGridView6.Rows(iRetRow).Cells(8).Value = System.Math.Round(.FooterDistance / MILLI_TO_POINT, 1, MidpointRounding.ToEven) & "mm"
                    End With

                End With

            Next

            ' Each column is reached late-bound through Object. Turning sorting off keeps the rows
            ' in the section order in which they were added.
            For Each _obj In PageForm.DataGridView6.Columns
                _obj.SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            ' Clears the selection on the first row so that no section appears highlighted when
            ' the dialog opens. This relies on the loop having added at least one row.
            PageForm.DataGridView6.Rows(0).Selected = False
            ' The dialog is modal, so the method returns only after the user closes the form.
            PageForm.ShowDialog()

        Catch oExcept As Exception
            ' The error is shown and then rethrown, so the ribbon handler also receives it.
            MessageBox.Show("ページ設定一覧 250 エラー " & oExcept.Message)
            Throw oExcept
        Finally

        End Try

    End Sub

    Private Sub initGridPage()

        Try
            ' Setting ColumnCount to 9 creates the nine plain columns that PagechkWordControl
            ' fills by index: section, paper size, orientation, then top, bottom, left and right
            ' margins, then header and footer distances.
            PageForm.DataGridView6.ColumnCount = 9
            PageForm.DataGridView6.ColumnHeadersHeight = 25
            PageForm.DataGridView6.Columns(0).HeaderText = "ｾｸｼｮﾝ"
            PageForm.DataGridView6.Columns(0).Width = 45
            PageForm.DataGridView6.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            PageForm.DataGridView6.Columns(1).HeaderText = "用紙サイズ"
            PageForm.DataGridView6.Columns(1).Width = 145

            PageForm.DataGridView6.Columns(2).HeaderText = "印刷方向"
            PageForm.DataGridView6.Columns(2).Width = 60
            PageForm.DataGridView6.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            PageForm.DataGridView6.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            PageForm.DataGridView6.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            PageForm.DataGridView6.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            PageForm.DataGridView6.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            PageForm.DataGridView6.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            PageForm.DataGridView6.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            PageForm.DataGridView6.Columns(3).HeaderText = "上余白"
            PageForm.DataGridView6.Columns(3).Width = 60

            PageForm.DataGridView6.Columns(4).HeaderText = "下余白"
            PageForm.DataGridView6.Columns(4).Width = 60

            PageForm.DataGridView6.Columns(5).HeaderText = "左余白"
            PageForm.DataGridView6.Columns(5).Width = 60

            PageForm.DataGridView6.Columns(6).HeaderText = "右余白"
            PageForm.DataGridView6.Columns(6).Width = 60

            PageForm.DataGridView6.Columns(7).HeaderText = "ﾍｯﾀﾞｰ余白"
            PageForm.DataGridView6.Columns(7).Width = 75

            PageForm.DataGridView6.Columns(8).HeaderText = "ﾌｯﾀｰ余白"
            PageForm.DataGridView6.Columns(8).Width = 70

        Catch oExcept As Exception
            ' Shown and rethrown as in PagechkWordControl. The call there sits before its Try
            ' block, so the exception leaves that method before any row is added.
            MessageBox.Show("initGridPage 145 エラー " & oExcept.Message)
            Throw oExcept
        Finally

        End Try

    End Sub

End Class
