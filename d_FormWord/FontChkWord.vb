' Lists the fonts used by target characters in the active Word document in a grid, then highlights
' every character whose font the user ticked, using the highlight index stored with that font's
' row. FontchkWordControl drives the flow: it either rebuilds the grid from the rows kept in the
' Ribbon arrays, or collects fonts again by running GridSetFont on a ProgressDialog worker. It
' then shows the form and, on OK, runs FontCheckw through OK_WordFontchk. Both passes walk each
' story range with its NextStoryRange chain and the shapes of the first section's primary header,
' turning theme placeholders into "ＭＳ Ｐゴシック" so that names match grid rows. The FontCheckC helper
' holds the document and worker that both passes report progress through, and up to 100 grid rows
' are copied back to Ribbon so a later run can skip the scan.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports welsaVan.Utility

Public Class FontchkWord
    Implements IDisposable

    Private Property m_oUtility As welsaVan.Utility = welsaVan.Utility.GetInstance
    ''' <summary>
    ''' Shared helper: FontchkWordControl gives it the document, and each background pass gives it
    ''' its own worker before calling SubProgress, so progress and cancellation always refer to the
    ''' dialog that is currently running.
    ''' </summary>
    Private FontCheckC As New FontCheck(2)

    ''' <summary>
    ''' 対象となる文書
    ''' </summary>
    Private Property m_oDoc As Word.Document = Nothing

    ''' <summary>
    ''' メッセージBOXの返  
    ''' </summary>
    Private Property m_yesno As DialogResult

    ''' <summary>
    ''' フォント一覧格納フォーム
    ''' </summary>
    Private Property FontForm As New welsaVan.FontchkForm

    ''' <summary>
    ''' メッセージボックスタイトル
    ''' </summary>
    ''' <remarks></remarks>
    Private Const MSG_TITLE As String = "Word フォント一覧チェック"

    ''' <summary>
    ''' 処理の終了
    ''' </summary>
    ''' <remarks></remarks>
    Private Const ERR_ABORT As Integer = 0
    ''' <summary>
    ''' 正常終了
    ''' </summary>
    ''' <remarks></remarks>
    Private Const ERR_NORMAL As Integer = 100

    ''' <summary>
    ''' フォント再検索メッセージ
    ''' </summary>
    ''' <remarks></remarks>
    Private Const MSG_FONTCHK_ALL_CONFIRM As String = "文書内を全てチェックするのに時間がかかることが予想されます。" & vbCrLf & "処理が終了するまでしばらくお待ちください。"
    ''' <summary>
    ''' 蛍光ペンクリア確認メッセージ
    ''' </summary>
    ''' <remarks></remarks>
    Private Const MSG_HIGHLIGHT_CLEAR_CONFIRM As String = "なお、フォント一括チェック前に、文書内の蛍光ペンをクリアしますか？"

    ''' <summary>
    ''' プログレス文書
    ''' </summary>
    Private Const PB_DOCUMENT As Integer = 1
    ''' <summary>
    ''' プログレスストーリー
    ''' </summary>
    ''' <remarks></remarks>
    Private Const PB_STORY As Integer = 2
    ''' <summary>
    ''' プログレスパラグラフ
    ''' </summary>
    Private Const PB_PARAGRAPH As Integer = 3

    ''' <summary>
    ''' Shown when no document is open, before any field or grid is touched.
    ''' </summary>
    Private Const MSG_ERR_FILE_NOTHING As String = "開かれている文書はありません。" & vbCrLf & "終了します。"

    ''' <summary>
    ''' Called from FontchkWordControl once a confirmed check pass has finished; anything the base
    ''' call raises is rethrown to the caller.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            MyBase.Finalize()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' フォント一括チェック制御
    ''' </summary>
    Public Sub FontchkWordControl()

        '全文チェック
        'プログレスバー表示チェック
        Dim PBar As welsaVan.ProgressDialog = Nothing

        ' Stops before ActiveDocument is read, so an empty Documents collection ends the run with
        ' only an information box.
        If Globals.ThisAddIn.Application.Documents.Count < 1 Then
            MsgBox(MSG_ERR_FILE_NOTHING, MsgBoxStyle.Information, MSG_TITLE)
            Exit Sub
        End If

        'チェック対象
        m_oDoc = Globals.ThisAddIn.Application.ActiveDocument
        ' The helper reads the same document as this class, so both must point at the active
        ' document before either pass starts.
        FontCheckC.m_oDoc = Globals.ThisAddIn.Application.ActiveDocument

        'フォーム記入準備
        'ヘッダフィールド定義
        Call initGridFont()

        ' A positive DGridCount means an earlier run saved its grid rows in the Ribbon arrays. Any
        ' answer other than Yes rebuilds the grid from those rows and skips the slow scan.
        If Ribbon.DGridCount > 0 Then
            m_yesno = MsgBox("再検索しますか？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, MSG_TITLE) '個別実行か？
            If m_yesno <> DialogResult.Yes Then
                Dim hindex, i As Integer
                For i = 0 To Ribbon.DGridCount - 1
                    ' The Ribbon arrays hold at most 100 rows, matching the save loop below. With
                    ' DGridCount 130, rows 0 to 99 are restored and the rest are dropped.
                    If i > 99 Then
                        Exit For
                    End If
                    ' Column 0 is the tick box and column 1 the font name. Column 2 shows the
                    ' colour as its back colour, set for the selected state too so that selecting
                    ' the row does not hide it. Hidden column 3 is the value later written as
                    ' HighlightColorIndex.
                    With Me.FontForm.DataGridView1
                        hindex = .Rows.Add()
                        .Rows(hindex).Cells(0).Value = Ribbon.CheckBox(i)
                        .Rows(hindex).Cells(1).Value = Ribbon.Fontnametbl(i)
                        .Rows(hindex).Cells(2).Style.BackColor = Ribbon.Colortbl(i)
                        .Rows(hindex).Cells(2).Style.SelectionBackColor = Ribbon.Colortbl(i)
                        .Rows(hindex).Cells(3).Value = Ribbon.ColorNotbl(i)
                    End With
                Next
                ' Sorts and locks the restored grid the same way a fresh scan does, then jumps
                ' past the scan to the form.
                Call GridSetFontafter()
                GoTo FONT_CHK_W
            End If
        End If

        '事前にGrid情報取得
        m_yesno = MsgBox(MSG_FONTCHK_ALL_CONFIRM, MsgBoxStyle.YesNo + MsgBoxStyle.Question, MSG_TITLE) '個別実行か？
        If m_yesno = DialogResult.No Then
            Exit Sub
        Else
            ' GridSetFont runs as the dialog's DoWork with the story count as the top bar's
            ' maximum. The cancel button is hidden because the collection pass never checks
            ' CancellationPending. The third label and bar are hidden because this pass reports
            ' only at the PB_DOCUMENT and PB_STORY levels.
            PBar = New welsaVan.ProgressDialog("Word フォント一覧作成中", New System.ComponentModel.DoWorkEventHandler(AddressOf GridSetFont), m_oDoc.StoryRanges.Count)
            PBar.btnCancel.Visible = False
            PBar.Label3.Visible = False
            PBar.PB_Cell.Visible = False
            Dim ret As DialogResult = PBar.ShowDialog()
            PBar.Dispose()
            ' After an error the dialog has shown it, and the run ends there.
            If ret = DialogResult.Abort Then Exit Sub
            ' An empty grid after the scan means no target character carried a usable font name,
            ' so the form is not shown.
            If FontForm.DataGridView1.Rows.Count = 0 Then
                MessageBox.Show("フォント情報はありませんでした。", MSG_TITLE)
                Exit Sub
            End If
        End If

FONT_CHK_W:
        ' Whether or not the user presses OK, control falls through to the save block below, so
        ' ticks changed in a cancelled form are still kept for the next run.
        If FontForm.ShowDialog() = DialogResult.OK Then '一つのグリッドに対して保存
            'チェック内のHilight設定
            FontCheckC.SaveDocument(PB_STORY)

            ' This second confirmation uses the scan warning text. Answering No keeps the grid
            ' choices without highlighting anything.
            m_yesno = MsgBox(MSG_FONTCHK_ALL_CONFIRM, MsgBoxStyle.YesNo + MsgBoxStyle.Question, MSG_TITLE) '個別実行か？
            If m_yesno <> DialogResult.No Then
                OK_WordFontchk()
                Dispose()
            End If
        End If

        'フォーム情報保存
        Ribbon.DGridCount = FontForm.DataGridView1.Rows.Count
        Dim j As Integer
        For j = 0 To FontForm.DataGridView1.Rows.Count - 1
            If j > 99 Then
                Exit For
            End If
            Ribbon.CheckBox(j) = FontForm.DataGridView1.Rows(j).Cells(0).Value
            Ribbon.Fontnametbl(j) = FontForm.DataGridView1.Rows(j).Cells(1).Value
            Ribbon.Colortbl(j) = FontForm.DataGridView1.Rows(j).Cells(2).Style.BackColor
            Ribbon.ColorNotbl(j) = FontForm.DataGridView1.Rows(j).Cells(3).Value
        Next
    End Sub

    ''' <summary>
    '''  フォント名列ハイライト用 
    ''' </summary>  
    Private Sub initGridFont()

        ' Setting ColumnCount to 3 creates three text columns. Inserting the tick-box column at
        ' index 0 shifts them to indices 1 to 3, which gives the tick, name, colour and
        ' hidden-index layout that every other method indexes by number.
        Dim chkCol As New DataGridViewCheckBoxColumn()

        Try
            FontForm.DataGridView1.ColumnCount = 3
            FontForm.DataGridView1.ColumnHeadersHeight = 25
            FontForm.DataGridView1.Columns.Insert(0, chkCol)

            FontForm.DataGridView1.Columns(0).Width = 30

            FontForm.DataGridView1.Columns(1).HeaderText = "フォント名"
            FontForm.DataGridView1.Columns(1).Width = 209
            FontForm.DataGridView1.Columns(2).HeaderText = "色"
            FontForm.DataGridView1.Columns(2).Width = 58

            FontForm.DataGridView1.Columns(3).Visible = False

        Catch ex As Exception
            Throw ex
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' グリッドにフォント一覧設定 
    ''' </summary>
    ''' <param name="sender">BackgroundWorker</param>
    ''' <param name="e">処理引数</param>
    Private Sub GridSetFont(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        Dim pob As Object
        Dim htmFont As New Dictionary(Of String, String)
        Dim val As Object
        Dim oShape As Word.Shape

        Dim ALLCharCount As Long
        Dim pbvalue As Long

        Dim ALLStoryCount As Long
        Dim pbstoryvalue As Long

        Dim ALLShapeCount As Long

        Dim err_cd As Integer
        Dim hindex As Integer
        Try
            pbvalue = 0
            ' The character and story totals are read once, at the start, as the maxima for the
            ' two progress bars.
            ALLCharCount = m_oDoc.Characters.Count
            ALLStoryCount = m_oDoc.StoryRanges.Count

            ' The worker is handed to the helper before the first SubProgress call so that reports
            ' reach this dialog.
            FontCheckC.m_bw = CType(sender, System.ComponentModel.BackgroundWorker)
            FontCheckC.SubProgress(PB_DOCUMENT, ALLStoryCount, 1)

            ' The first loop covers the document's Characters collection. The dictionary is used
            ' only as a set of font names: its values stay empty and duplicates are dropped by
            ' ContainsKey. Unlike FontNameAtStory, there is no NameFarEast fallback here, so an
            ' empty name can become a key.
            For Each pob In m_oDoc.Characters
                If FontCheckC.IsTarget(pob.Text) Then
                    ' Theme placeholders are listed under the name that highlighting maps them to.
                    val = pob.Font.Name
                    If "+mn-lt" = Trim(val) OrElse "+mj-ea" = Trim(val) OrElse "+mn-ea" = Trim(val) Then val = "ＭＳ Ｐゴシック"
                    If Not htmFont.ContainsKey(val) Then
                        htmFont.Add(val, "")
                    End If
                End If
                pbvalue += 1
                FontCheckC.SubProgress(PB_STORY, ALLCharCount, pbvalue)
            Next
            '本文　範囲からフォントチェック
            pbvalue = 1
            For Each pob In m_oDoc.StoryRanges
                err_cd = FontNameAtStory(pob, htmFont)
                While pob.NextStoryRange IsNot Nothing
                    pob = pob.NextStoryRange
                    err_cd = FontNameAtStory(pob, htmFont)
                End While
                pbvalue += 1
                FontCheckC.SubProgress(PB_DOCUMENT, ALLStoryCount, pbvalue)
            Next

            'ヘッダーテキストボックス内が設定されている場合  
            'ボックスの数だけまわす
            ALLShapeCount = m_oDoc.Sections(1).Headers(WdHeaderFooterIndex.wdHeaderFooterPrimary).Shapes.Count
            pbstoryvalue = 0

            For Each oShape In m_oDoc.Sections(1).Headers(WdHeaderFooterIndex.wdHeaderFooterPrimary).Shapes
                '文字があるかチェック
                If oShape.TextFrame.HasText Then
                    For Each pob In oShape.TextFrame.TextRange.Characters
                        '定数の場合
                        If FontCheckC.IsTarget(pob.Text) Then
                            val = pob.Font.Name
                            If "+mn-lt" = Trim(val) OrElse "+mj-ea" = Trim(val) OrElse "+mn-ea" = Trim(val) Then val = "ＭＳ Ｐゴシック"
                            '登録していない場合
                            If Not htmFont.ContainsKey(val) Then
                                htmFont.Add(val, "")
                            End If
                        End If
                    Next
                End If
                pbstoryvalue += 1
                FontCheckC.SubProgress(PB_STORY, ALLShapeCount, pbstoryvalue, "ヘッダー・フッター内テキストボックス")
            Next
            '一件もない場合
            If htmFont.Count = 0 Then
                'no font 
                Exit Sub
            End If
            '辞書に登録されたフォントをグリッドに追加(累加)
            For Each val In htmFont.Keys
                If val <> "" Then
                    With FontForm.DataGridView1
                        hindex = .Rows.Add()
                        .Rows(hindex).Cells(1).Value = val
                    End With
                End If
            Next
            Call GridSetFontafter()

        Catch ex As Exception
            Throw ex
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' フォント一覧設定 
    ''' </summary>
    ''' <param name="storyRange">文書範囲</param>
    Private Function FontNameAtStory(ByVal storyRange As Word.Range, ByRef DIC As Dictionary(Of String, String)) As Integer

        ' iret is never changed from ERR_NORMAL, so the function always returns ERR_NORMAL through
        ' the Finally block, even when an exception is rethrown.
        Dim iret As Integer = ERR_NORMAL

        Dim val As Object
        Dim i As Long
        Dim ParaCount As Long

        Dim pbstoryvalue As Long
        Dim pbvaluemax As Long

        Dim paragraph As Word.Paragraph
        Try
            pbstoryvalue = 0
            ParaCount = storyRange.Paragraphs.Count    'パラグラフ数 プログレス表示用
            For Each paragraph In storyRange.Paragraphs
                iret = ERR_NORMAL
                pbvaluemax = 0

                '定数
                If Not (FontCheckC.GetStoryName(storyRange.StoryType) = "本文") Then
                    pbvaluemax = paragraph.Range.Characters.Count
                    For i = 1 To pbvaluemax
                        '定数であり
                        If (FontCheckC.IsTarget(paragraph.Range.Characters(i).Text)) Then
                            ' Trimmed theme placeholders map to "ＭＳ Ｐゴシック", the same value that
                            ' FontCheckAtStory and FontCheckAtHeaderTBox produce. For example, "
                            ' +mn-ea " trims to "+mn-ea" and is listed as "ＭＳ Ｐゴシック".
                            If "+mn-lt" <> Trim(paragraph.Range.Characters(i).Font.Name) Then
                                If "+mj-ea" = Trim(paragraph.Range.Characters(i).Font.Name) Then
                                    val = "ＭＳ Ｐゴシック"
                                ElseIf "+mn-ea" = Trim(paragraph.Range.Characters(i).Font.Name) Then
                                    val = "ＭＳ Ｐゴシック"
                                Else
                                    'フォントの指定があった場合
                                    val = paragraph.Range.Characters(i).Font.Name
                                End If
                            Else
                                val = "ＭＳ Ｐゴシック"
                            End If
                            'もし指定がない場合はEAを設定
                            '英字の場合はリッチテキストなのでフォントが存在する
                            If val = "" Then
                                val = paragraph.Range.Characters(i).Font.NameFarEast
                            End If
                            ' DIC is the dictionary GridSetFont passed in, so fonts found across
                            ' all stories gather in one set.
                            If Not DIC.ContainsKey(val) Then
                                DIC.Add(val, "")
                            End If
                        End If
                    Next
                    pbstoryvalue = pbstoryvalue + 1
                    FontCheckC.SubProgress(PB_STORY, ParaCount, pbstoryvalue, FontCheckC.GetStoryName(storyRange.StoryType))
                End If
            Next

        Catch ex As Exception
            Throw ex
        Finally
            FontNameAtStory = iret
        End Try


    End Function

    Private Sub GridSetFontafter()

        'ソート
        FontForm.DataGridView1.Sort(FontForm.DataGridView1.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        Dim oColumn As Object
        For Each oColumn In FontForm.DataGridView1.Columns
            oColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ' Clears the grid's default selection of the first row. Editing is limited to the tick
        ' box, since the name and colour columns are made read-only.
        FontForm.DataGridView1.Rows(0).Selected = False
        FontForm.DataGridView1.Columns(1).ReadOnly = True
        FontForm.DataGridView1.Columns(2).ReadOnly = True
        FontForm.DataGridView1.Columns(2).DefaultCellStyle.SelectionBackColor = Color.FromArgb(100, Color.Blue)

    End Sub


    ''' <summary>
    ''' チェック処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OK_WordFontchk()

        Dim PBar As welsaVan.ProgressDialog = Nothing

        ' Runs FontCheckw on the progress dialog. Here the cancel button stays visible, because
        ' this pass polls CancellationPending.
        PBar = New welsaVan.ProgressDialog("Word フォント一覧チェック中", New System.ComponentModel.DoWorkEventHandler(AddressOf FontCheckw), m_oDoc.StoryRanges.Count)

        Dim ret As DialogResult = PBar.ShowDialog()

        ' OK means the pass finished and Cancel means the user stopped it. Abort carries the
        ' worker's exception through PBar.Error, whose message is shown.
        Select Case ret
            Case DialogResult.OK
                MessageBox.Show("フォントチェック 終了", MSG_TITLE)
            Case DialogResult.Cancel
                MessageBox.Show("フォントチェック 中断", MSG_TITLE)
            Case DialogResult.Abort
                Dim ex As Exception = PBar.Error
                MessageBox.Show("フォントチェック　エラー: " & ex.Message)
        End Select

        If Not PBar Is Nothing Then
            PBar.Dispose()
        End If
        PBar = Nothing

    End Sub

    ''' <summary>
    ''' フォント一括チェック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FontCheckw(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim storyRange As Word.Range
        Dim err_cd As Integer = ERR_NORMAL
        Dim pbvalue As Long
        Dim storycountmax As Long

        Try
            pbvalue = 1
            storycountmax = m_oDoc.StoryRanges.Count

            FontCheckC.m_bw = CType(sender, System.ComponentModel.BackgroundWorker)
            ' Cancellation is polled before the first story, before each top-level story and
            ' before each linked story. FontCheckAtStory also returns early between paragraphs,
            ' and the next poll here then sets e.Cancel.
            If (FontCheckC.m_bw.CancellationPending) Then
                e.Cancel = True
                Exit Sub
            End If
            FontCheckC.SubProgress(PB_DOCUMENT, storycountmax, pbvalue)

            '文書への処理
            For Each storyRange In m_oDoc.StoryRanges
                If (FontCheckC.m_bw.CancellationPending) Then
                    e.Cancel = True
                    Exit Sub
                End If
                err_cd = FontCheckAtStory(storyRange)
                ' Follows the NextStoryRange chain so that linked ranges of the same story type
                ' are checked as well as the first one.
                While Not (storyRange.NextStoryRange Is Nothing)
                    If (FontCheckC.m_bw.CancellationPending) Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    storyRange = storyRange.NextStoryRange
                    err_cd = FontCheckAtStory(storyRange)
                End While
                pbvalue += 1
                FontCheckC.SubProgress(PB_DOCUMENT, storycountmax, pbvalue)

            Next
            storyRange = Nothing
            '枠内
            FontCheckAtHeaderTBox()

            ' Forces the document bar to its maximum, because the per-story increments stop one
            ' step short of it.
            FontCheckC.SubProgress(PB_DOCUMENT, storycountmax, storycountmax)

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' 文書範囲からフォントのチェック
    ''' </summary>
    ''' <param name="storyRange">文書範囲</param>
    Private Function FontCheckAtStory(ByVal storyRange As Word.Range) As Integer

        Dim iret As Integer = ERR_NORMAL
        Dim paragraph As Word.Paragraph
        Dim range As Word.Range
        Dim val As Object

        Dim i As Long

        Dim pbvalue As Long
        Dim pbvaluemax As Long
        Dim pbstoryvalue As Long
        Dim pbstoryvaluemax As Long
        Dim charcount As Long

        Dim j As Integer

        Try
            pbvalue = 1
            pbvaluemax = storyRange.Paragraphs.Count
            pbstoryvalue = 0
            pbstoryvaluemax = storyRange.Paragraphs.Count
            FontCheckC.SubProgress(PB_STORY, pbvaluemax, pbvalue, FontCheckC.GetStoryName(storyRange.StoryType))
            ' The story bar counts paragraphs and the paragraph bar counts characters. A cancel
            ' request makes the function return between paragraphs, leaving the characters already
            ' highlighted as they are.
            For Each paragraph In storyRange.Paragraphs

                iret = ERR_NORMAL
                pbstoryvalue = 0
                pbstoryvaluemax = paragraph.Range.Characters.Count

                FontCheckC.SubProgress(PB_PARAGRAPH, pbstoryvaluemax, pbstoryvalue)
                'プログレスバーでの中断チェック
                If FontCheckC.m_bw.CancellationPending Then
                    Exit Function
                End If

                charcount = 0
                ' Stories not named "本文" are read by character index, and "本文" stories by For
                ' Each. Both branches apply the same placeholder mapping, NameFarEast fallback and
                ' field exclusion, so results do not depend on the branch.
                If Not (FontCheckC.GetStoryName(storyRange.StoryType) = "本文") Then
                    charcount = paragraph.Range.Characters.Count
                    For i = 1 To charcount
                        ' Characters for which IsField is true are never highlighted, even when
                        ' their font is ticked.
                        If (FontCheckC.IsTarget(paragraph.Range.Characters(i).Text)) AndAlso Not (FontCheckC.IsField(paragraph.Range.Characters(i))) Then
                            If "+mn-lt" <> Trim(paragraph.Range.Characters(i).Font.Name) Then
                                If "+mj-ea" = Trim(paragraph.Range.Characters(i).Font.Name) Then
                                    val = "ＭＳ Ｐゴシック"
                                ElseIf "+mn-ea" = Trim(paragraph.Range.Characters(i).Font.Name) Then
                                    val = "ＭＳ Ｐゴシック"
                                Else
                                    val = paragraph.Range.Characters(i).Font.Name
                                End If
                            Else
                                val = "ＭＳ Ｐゴシック"
                            End If
                            If val = "" Then
                                val = paragraph.Range.Characters(i).Font.NameFarEast
                            End If
                            ' Each ticked row whose name equals the resolved font writes its
                            ' hidden index as the highlight. If several rows matched, the last one
                            ' would win. Unticked cells never compare equal to True.
                            For j = 0 To FontForm.DataGridView1.Rows.Count - 1
                                'チェックされている場合
                                If FontForm.DataGridView1.Rows(j).Cells(0).Value = True Then
                                    If FontForm.DataGridView1.Rows(j).Cells(1).Value = val Then
                                        paragraph.Range.Characters(i).HighlightColorIndex = FontForm.DataGridView1.Rows(j).Cells(3).Value
                                    End If
                                End If
                            Next

                        End If
                        pbstoryvalue += 1
                        FontCheckC.SubProgress(PB_PARAGRAPH, pbstoryvaluemax, pbstoryvalue)
                    Next
                Else
                    For Each range In paragraph.Range.Characters
                        If (FontCheckC.IsTarget(range.Text)) AndAlso (FontCheckC.IsField(range) = False) Then
                            If "+mn-lt" <> Trim(range.Font.Name) Then
                                If "+mj-ea" = Trim(range.Font.Name) Then
                                    val = "ＭＳ Ｐゴシック"
                                ElseIf "+mn-ea" = Trim(range.Font.Name) Then
                                    val = "ＭＳ Ｐゴシック"
                                Else
                                    val = range.Font.Name
                                End If
                            Else
                                val = "ＭＳ Ｐゴシック"
                            End If
                            If val = "" Then
                                val = range.Font.NameFarEast
                            End If
                            For j = 0 To FontForm.DataGridView1.Rows.Count - 1
                                'チェックされている場合
                                If FontForm.DataGridView1.Rows(j).Cells(0).Value = True Then
                                    If FontForm.DataGridView1.Rows(j).Cells(1).Value = val Then
                                        range.HighlightColorIndex = FontForm.DataGridView1.Rows(j).Cells(3).Value
                                    End If
                                End If
                            Next
                        End If
                        pbstoryvalue += 1
                        FontCheckC.SubProgress(PB_PARAGRAPH, pbstoryvaluemax, pbstoryvalue)
                    Next
                End If
                pbvalue = pbvalue + 1
                FontCheckC.SubProgress(PB_STORY, pbvaluemax, pbvalue, FontCheckC.GetStoryName(storyRange.StoryType))
            Next
            ' Fills the story bar to its maximum once the last paragraph is done.
            FontCheckC.SubProgress(PB_STORY, pbvaluemax, pbvaluemax, FontCheckC.GetStoryName(storyRange.StoryType))
        Catch ex As Exception
            Throw ex
        Finally
            FontCheckAtStory = iret
        End Try

    End Function

    ''' <summary>
    ''' ヘッダーかフッターのテキストボックス内のチェック .ヘッダー決めうち
    ''' </summary>  
    Private Function FontCheckAtHeaderTBox() As Integer
        Dim iret As Integer = ERR_NORMAL
        Dim oShape As Word.Shape
        Dim pob As Object
        Dim DValue As Object
        Dim i As Integer
        Try

            '任意に選択 ヘッダー1 決め付け
            For Each oShape In m_oDoc.Sections(1).Headers(WdHeaderFooterIndex.wdHeaderFooterPrimary).Shapes
                '文字があるかチェック
                If oShape.TextFrame.HasText Then
                    For Each pob In oShape.TextFrame.TextRange.Characters
                        '定数かをあらゆるリストから
                        If FontCheckC.IsTarget(pob.Text) Then
                            If "+mn-lt" <> Trim(pob.Font.Name) Then
                                If "+mj-ea" = Trim(pob.Font.Name) Then
                                    DValue = "ＭＳ Ｐゴシック"
                                ElseIf "+mn-ea" = Trim(pob.Font.Name) Then
                                    DValue = "ＭＳ Ｐゴシック"
                                Else
                                    DValue = pob.Font.Name
                                End If
                            Else
                                DValue = "ＭＳ Ｐゴシック"
                            End If
                            'フォント名からグリッド番号をひく
                            For i = 0 To FontForm.DataGridView1.Rows.Count - 1
                                'チェックボックスが見る場合は
                                If FontForm.DataGridView1.Rows(i).Cells(0).Value = True Then
                                    If FontForm.DataGridView1.Rows(i).Cells(1).Value = DValue Then
                                        pob.HighlightColorIndex = FontForm.DataGridView1.Rows(i).Cells(3).Value
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally
            FontCheckAtHeaderTBox = iret
        End Try
    End Function
End Class
