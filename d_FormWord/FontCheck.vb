' Checks the fonts of the active Word document against the permitted fonts registered for a chosen
' check form. It either steps from the selection to the next violation or checks the whole
' document in a background worker and highlights every violation. FontCheckControl loads the
' form's criteria and font table, then takes the interactive path (FontCheckUnique,
' FontCheckTransaction, FontCheckTransactionAtStory) or the batch path (FontCheckAll,
' FontCheckBatch, FontCheckBatchAtStory). Both paths screen whole paragraphs first and fall back
' to FontCheckTransactionAtCharacter, which classifies one character through FontCheckDBCollation
' and its name, size and colour matchers. The batch path first saves the document under a copy
' name, collects per-category counters and offending font names in fields, reports progress
' through m_bw, and summarises the counters at the end. FontCheckControl calls Dispose in its
' Finally block, so an instance serves one run.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Word = Microsoft.Office.Interop.Word

''' <summary>
''' The integer given to the constructor selects the mode: 1 (UNI_CHECK) runs the interactive check
''' and any other value runs the batch check. The check methods assume that FontCheckControl has
''' already set m_oDoc, m_FormID, m_FontCondition and m_FontdataSet.
''' </summary>
Public Class FontCheck
    Implements IDisposable

    ''' <summary>
    ''' Shared utility instance from GetInstance; the criteria, the font table, the view changes and
    ''' the save dialog used below all come from its calls.
    ''' </summary>
    Private m_oUtility As welsaVan.Utility = welsaVan.Utility.GetInstance
    ''' <summary>
    ''' Set to the active document by FontCheckControl; every later step, including SaveAs, works on
    ''' this object.
    ''' </summary>
    Public m_oDoc As Microsoft.Office.Interop.Word.Document = Nothing
    ''' <summary>
    ''' Holds only the most recent answer; each prompt overwrites it before it is read.
    ''' </summary>
    Private m_yesno As MsgBoxResult         ' 分岐メッセージおよび結果
    ''' <summary>
    ''' Mode stored by the constructor; it is only compared with UNI_CHECK.
    ''' </summary>
    Private m_Check As Integer = 0
    ''' <summary>
    ''' A value of -1 after SetCriteriadata counts as no form registered or selected, and the check
    ''' stops.
    ''' </summary>
    Private m_FormID As Long = 0            ' 使用するチェック様式のID
    Private m_FormName As String = String.Empty ' 使用チェック様式名（資料のファイル名）
    ''' <summary>
    ''' Read by SizeMatching: 0 accepts text at least as large as the registered size, 1 only the
    ''' exact size, 2 at most the registered size; any other value rejects every set size.
    ''' </summary>
    Private m_FontCondition As Integer = 0  ' フォントサイズ条件
    ''' <summary>
    ''' Filled by SetFontdata. Only Tables(0) is read, through its FontName, FontSize and FontColor
    ''' columns, where a DBNull size or colour and an empty name match anything.
    ''' </summary>
    Private m_FontdataSet As New DataSet    ' フォントテーブルに登録されたフォント情報
    ' 20100415 ADD BEGIN
    Public m_bw As BackgroundWorker
    ''' <summary>
    ''' The counters from here through m_UnknownErrorCount are reset by FontCheckBatch, raised by
    ''' SetHighlight and summed by FontErrAllDisplay; m_OtherErrorCount is counted but left out of
    ''' that sum.
    ''' </summary>
    Private m_FontErrorCount As Long         ' フォント不適切数
    Private m_SizeErrorCount As Long         ' フォントサイズ不適切数
    Private m_ColorErrorCount As Long        ' フォント色不適切数
    Private m_FieldErrorCount As Long        ' フィールド文字のフォント不適切数
    Private m_UnknownErrorCount As Long      ' フォント情報取得不能数
    Private m_OtherErrorCount As Long        ' その他エラー
    ''' <summary>
    ''' Distinct font names found by the batch check. The last slot is always left empty, so the
    ''' valid names sit at 0 to UBound - 1; see AddErrorFontName.
    ''' </summary>
    Private m_strFontErrorName() As String   ' 該当する不適切フォント
    ''' <summary>
    ''' Written by FontCheckTransaction after each story it checks, and read by FontErrDisplay for
    ''' the location line of a font, size or colour violation.
    ''' </summary>
    Private m_storyName As String            ' ストーリー名 20100726 ADD
    ' 20100415 ADD END
    ' -メッセージ----------------------------------------------------
    Private Const MSG_TITLE As String = "フォントチェック"
    ' -定数----------------------------------------------------------
    '   チェック区分
    Private Const UNI_CHECK As Integer = 1
    Private Const ALL_CHECK As Integer = 2
    ' -エラー DO NOT USE 0 AND 10-
    Private Const ERR_ABORT As Integer = 0
    ''' <summary>
    ''' Font errors are in the 200 range and field errors in the 400 range. ERR_NORMAL means no
    ''' violation and ERR_ABORT means the user stopped.
    ''' </summary>
    Private Const ERR_NORMAL As Integer = 100
    ''' <summary>
    ''' ERR_FONT is also the paragraph-level screen result, which only triggers a character scan;
    ''' the code finally reported comes from the character that fails.
    ''' </summary>
    Private Const ERR_FONT As Integer = 200
    Private Const ERR_FONT_SIZE As Integer = 210
    Private Const ERR_FONT_COLOR As Integer = 220
    Private Const ERR_FONT_UNKNOWN As Integer = 230
    ''' <summary>
    ''' ERR_FIELD_FONT is used when a field character's single font name fails. The ASCII, FAREAST
    ''' and BOTH codes apply when that name is empty and the two script fonts are checked
    ''' separately, and UNKNOWN applies when neither script name can be read.
    ''' </summary>
    Private Const ERR_FIELD_FONT As Integer = 400
    Private Const ERR_FIELD_FONT_ASCII As Integer = 410
    Private Const ERR_FIELD_FONT_FAREAST As Integer = 420
    Private Const ERR_FIELD_FONT_BOTH As Integer = 430
    Private Const ERR_FIELD_FONT_UNKNOWN As Integer = 440

    '   Wordの色カラー
    Private Const COLOR_ERR_FONT As Long = 5            ' ピンク color
    Private Const COLOR_ERR_FONTSIZE As Long = 7        ' 黄色 color
    Private Const COLOR_ERR_FONTCOLOR As Long = 3       ' 水色 color
    Private Const COLOR_ERR_FIELD As Long = 4           ' 黄緑
    Private Const COLOR_ERR_UNKNOWN As Long = 6         ' 赤  ' 情報が取得できなかった場合
    Private Const COLOR_ERR_OTHER As Long = 1           ' そのほかのエラーの場合

    '   処理種別
    Private Const SYORI_STOP As Long = 1                ' 一括処理中断
    Private Const SYORI_END As Long = 2                 ' 一括処理正常終了
    ' 20100415 ADD BEGIN
    ' -プログレスバーダイアログ---------------------------------------
    Private Const PB_DOCUMENT As Integer = 1
    Private Const PB_STORY As Integer = 2
    Private Const PB_PARAGRAPH As Integer = 3
    Private Const PB_MSG_TITLE As String = "Word フォント一括チェック処理中"
    ' 20100415 ADD END
    ' -コピーファイル共通部分 just for .doc----------------------------
    Private Const COPYFILE_MAX As Integer = 256                  ' コピーファイルの最大数
    ''' <summary>
    ''' Prefix of every copy name built by SaveDocument; a document whose name starts with it and
    ''' contains " ～ " is treated as an earlier copy.
    ''' </summary>
    Private Const COPYFILE_NAMEHEADER As String = "ﾌｫﾝﾄﾁｪｯｸ" ' （フォントチェック)
    Private Const DLG_EXTENSION_FILTER As String = _
        "Word 文書(*.doc;*.docx)|*.doc;*.docx|すべてのファイル(*.*)|*.*"
    Private Const DLG_TITLE_NAME As String = "名前を付けて保存"
    ' -違反表示-------------------------------------------------------
    Private Const MSG_FONTCHK_FONT As String = "フォント"
    Private Const MSG_FONTCHK_SIZE As String = "サイズ"
    Private Const MSG_FONTCHK_COLOR As String = "色"
    ''' <summary>
    ''' ChrW(12288) is the ideographic space; these labels are padded with it in front of the tab
    ''' and colon of each message line.
    ''' </summary>
    Private Const MSG_FONTCHK_FIELD As String = "フィールド" & ChrW(12288) & ChrW(12288)
    Private Const MSG_FONTCHK_UNKNOWN As String = "取得できなかった情報"
    Private Const MSG_FONTCHK_FONT_HIGHLIGHT As String = vbTab & "： " & "ピンク" & vbCrLf
    Private Const MSG_FONTCHK_SIZE_HIGHLIGHT As String = vbTab & "： " & "黄色" & vbCrLf
    Private Const MSG_FONTCHK_COLOR_HIGHLIGHT As String = vbTab & "： " & "水色" & vbCrLf
    Private Const MSG_FONTCHK_FIELD_HIGHLIGHT As String = vbTab & "： " & "黄緑 (違反の可能性を含むフィールド)" & vbCrLf
    Private Const MSG_FONTCHK_UNKNOWN_HIGHLIGHT As String = vbCrLf & "フォント情報が取得できなかった文字は赤で示しています。" & vbCrLf
    Private Const MSG_FONTCHK_FONT_FAREAST As String = "日本語用のフォント"
    Private Const MSG_FONTCHK_FONT_ASCII As String = "英数字用のフォント"
    '
    Private Const MSG_FONTCHK_CHARACTER As String = "文字" & ChrW(12288) & ChrW(12288)
    Private Const MSG_FONTCHK_FONT_VIOLATION As String = "違反" & ChrW(12288) & ChrW(12288)

    Private Const MSG_FONTCHK_FIN As String = "フォントチェックが終了しました。"
    Private Const MSG_FONTCHK_FIN_UPTOEND As String = "文書の末尾までフォントチェックを行いました。" ' 20100528 ADD
    Private Const MSG_FONTCHK_CONFIRM_GOTO_NEXT As String = "フォントチェックを続行しますか？"
    Private Const MSG_FONTCHK_CONFIRM_GOTO_TOP As String = "文章の先頭に戻りフォントチェックを続けますか？" ' 20100528 ADD
    Private Const MSG_FONTCHK_ERR_NOT_EXISTS As String = "違反はありませんでした。"
    Private Const MSG_FONTCHK_ERR_FONT_EXISTS As String = "使用不可の文字が含まれています。"
    Private Const MSG_FONTCHK_ERR_UNKNOWN_EXISTS As String = "以下のフォント設定情報が取得できませんでした。"
    Private Const MSG_FONTCHK_ERR_FONT_CONFIRM As String = "フォントの設定を確認してください。"
    Private Const MSG_FONTCHK_ERR_FIELD_EXISTS As String = "違反の可能性がある以下のフィールドを検出しました。"
    Private Const MSG_FONTCHK_ERR_FIELD_CONFIRM As String = "フィールドのフォントの設定を確認してください。"

    '   一括チェック関連
    Private Const MSG_FONTCHK_ALL_FIN As String = "フォント一括チェックが終了しました。" & vbCrLf
    Private Const MSG_FONTCHK_ALL_CANCEL As String = "フォント一括チェックを中断しました。現時点で" & vbCrLf
    Private Const MSG_FONTCHK_ALL_ERR_NOT_EXISTS As String = "違反はありませんでした。"
    ''' <summary>
    ''' FontErrAllDisplay puts the total count directly in front of this text.
    ''' </summary>
    Private Const MSG_FONTCHK_ALL_ERR_EXISTS As String = " 箇所の違反を検出しました。" & vbCrLf & vbCrLf & _
        "違反箇所は以下のとおり蛍光ペンが付加されています。" & vbCrLf & vbCrLf
    Private Const MSG_FONTCHK_ALL_ERRFONT_NOT_EXISTS As String = vbCrLf & "なお違反フォントはありませんでした。" & vbCrLf & ChrW(12288)
    Private Const MSG_FONTCHK_ALL_ERRFONT_EXISTS As String = vbCrLf & "なお検出した違反フォントは以下のとおりです。" & vbCrLf & ChrW(12288)
    Private Const MSG_FONTCHK_ALL_CONFIRM As String = _
        "文書内を全てチェックするのに時間がかかることが予想されます。" & vbCrLf & _
        "処理が終了するまでしばらくお待ちください。"
    Private Const MSG_HIGHLIGHT_CLEAR_CONFIRM As String = "なお、フォント一括チェック前に、文書内の蛍光ペンをクリアしますか？"
    Private Const MSG_SAVEDOCUMENT_CONFIRM As String = "対象の文書は変更されています。" & vbCrLf & "今すぐ保存して実行しますか？"
    ''' <summary>
    ''' SaveDocument puts the document's file name in front of this message.
    ''' </summary>
    Private Const MSG_READONLY_CONFIRM As String = _
        " は読み取り専用です。" & vbCrLf & "［名前を付けて保存］でファイルを保存してから、再度実行してください。"

    '   チェック結果_ユニーク関連
    Private Const MSG_RESULT_SAVEAS_CONFIRM As String = "本機能はチェックされた文字を色文字で表示し別ファイルに保存します。" & vbCrLf & _
                                              "チェック結果を別ファイルに保存しチェックを実行しますか？" & vbCrLf

    Private Const MSG_RESULT_SAVEAS_FILEMAX_CONFIRM As String = _
        "１つのファイルのチェックファイル制限数を越えました。" & vbCrLf & _
        "フォルダ内のチェックファイルを削除してください。"

    '   エラーメッセージ
    '      アドインシステム
    Private Const MSG_ERR_FILE_NOTHING As String = "開かれている文書はありません。" & vbCrLf & "終了します。"
    Private Const MSG_ERR_CRITERIA_NOTHING As String = "チェック様式の登録が無いかまたは選択されていません。"
    Private Const MSG_ERR_CRITERIA_SELECT As String = _
            "チェック様式選択画面にて、様式を選択してください。"
    Private Const MSG_ERR_FONTSETTING_NOTHING As String = "使用許可フォントが登録されていません。"
    Private Const MSG_ERR_FONTSETTING_SELECT As String = _
        "チェック様式設定画面にて、使用許可フォントを登録してください。"

    '   ストーリー名 20100726 ADD
    Private Const STORY_MAINTEXT As String = "本文"
    Private Const STORY_ENDNOTES As String = "脚注"
    Private Const STORY_COMMENTS As String = "コメント"
    Private Const STORY_TEXTFRAME As String = "テキストボックス"
    Private Const STORY_HEADER As String = "ヘッダー"
    Private Const STORY_FOOTER As String = "フッター"
    Private Const STORY_OTHER As String = "その他"

    '   コンストラクタ
    '-----------------------------------------------------------------------------
    '機能：コンストラクタ
    '機能：新規の場合、新規レコードを作成する
    '引数：無し
    '戻値：無し
    '機能説明：
    '補足説明：
    '履歴：2010/04/13 新規作成
    '-----------------------------------------------------------------------------
    Public Sub New(ByVal intCheck As Integer)
      ' Only stores the mode; no Word or database access happens until FontCheckControl.
      m_Check = intCheck
    End Sub

    '   デストラクタ
    '-----------------------------------------------------------------------------
    '機能：デストラクタ
    '機能：Disposeメソッドが呼び出されていない場合に備えてデストラタを作成。
    'オブジェクトが使われていない場合Disposeする。
    '引数：無し
    '戻値：無し
    '機能説明：
    '補足説明：
    '履歴：2010/04/13 新規作成
    '-----------------------------------------------------------------------------
    Public Sub Dispose() _
    Implements System.IDisposable.Dispose

        ' Disposes the DataSet that SetFontdata filled; FontCheckControl calls this on every exit,
        ' so each run ends with the font table disposed.
        Try
            MyBase.Finalize()
            If Not m_FontdataSet Is Nothing Then
                m_FontdataSet.Dispose()
            End If
        Catch e As Exception
            Throw e
        End Try
    End Sub

    '   フォントチェック日付ファイル 起動コントロール
    '-----------------------------------------------------------------------------
    '機能：フォントチェックのメソッドコントロール
    '機能：Public
    '引数：無し
    '戻値：無し
    '機能説明：フォントチェックのメソッドを制御する。
    '補足説明：
    '履歴：2010/04/07 新規作成
    '-----------------------------------------------------------------------------
    Public Function FontCheckControl() As Integer
        ' Every early exit below returns ERR_NORMAL; only the dispatched check can return another
        ' code.
        FontCheckControl = ERR_NORMAL
        Try
            '   起動中のWordのドキュメントの数 <- 0の時終了
            If Globals.ThisAddIn.Application.Documents.Count < 1 Then
                ' With no document open there is nothing to check, so the user is told and no
                ' other state is touched.
                MsgBox(MSG_ERR_FILE_NOTHING, MsgBoxStyle.Information, MSG_TITLE)
                Exit Function
            End If

            'アクティブ文書をセット
            m_oDoc = Globals.ThisAddIn.Application.ActiveDocument

            '   チェック様式選択
            m_oUtility.SetCriteriadata(m_FormID, m_FormName, m_FontCondition, 0)

            'チェック様式がない時終了
            If -1 = m_FormID Or m_FormName Is Nothing Then
                ' Either a -1 form ID or a Nothing form name counts as no form; both values come
                ' from the SetCriteriadata call above.
                MsgBox(MSG_ERR_CRITERIA_NOTHING & vbCrLf & MSG_ERR_CRITERIA_SELECT, MsgBoxStyle.Information, MSG_TITLE)
                Exit Function
            End If

            '   許可フォント設定内容の取得
            m_oUtility.SetFontdata(m_FormID, m_FontdataSet)

            '使用許可フォントがない時
            If m_FontdataSet Is Nothing Then
                ' Only a Nothing DataSet stops here. A DataSet whose first table has no rows goes
                ' on, and FontCheckDBCollation then returns ERR_FONT for every font it checks
                ' because no name can match.
                MsgBox(MSG_ERR_FONTSETTING_NOTHING & vbCrLf & MSG_ERR_FONTSETTING_SELECT, MsgBoxStyle.Information, MSG_TITLE)
                Exit Function
            End If

            If UNI_CHECK = m_Check Then ' 1:ユニーク
                '   フォントチェック処理
                FontCheckControl = FontCheckUnique()
            Else
                ' 一括チェック制御
                FontCheckControl = FontCheckAll()
            End If

        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on every exit, including the early ones, so Dispose is called whether or not a
            ' check ran.
            Call Dispose()

        End Try
    End Function

    '   ユニーク制御
    '-----------------------------------------------------------------------------
    '機能：フォントチェックユニーク制御
    '機能：Private
    '引数：無し
    '戻値：無し
    '機能説明：フォントチェックユニークを制御する。
    '履歴：2010/04/07 新規作成
    '-----------------------------------------------------------------------------


    Private Function FontCheckUnique() As Integer    ' 20100528 ADD
        ' The first pass replaces this value, so the function returns the code of the last pass.
        FontCheckUnique = ERR_NORMAL

        Try
            ' Each pass returns the next violation after the current selection, and the loop keeps
            ' going while FontErrDisplay returns True. That happens only when the user chooses to
            ' continue after a violation; ERR_NORMAL and ERR_ABORT both end the loop.
            Do
                FontCheckUnique = FontCheckTransaction()
                ' The violating character is still selected when FontErrDisplay returns, so the
                ' next FontCheckTransaction resumes just after it.
                If False = FontErrDisplay(FontCheckUnique) Then
                    Exit Do
                End If
            Loop
        Catch ex As Exception
            Throw ex
        Finally
        End Try
    End Function

    '   チェック処理
    '-----------------------------------------------------------------------------
    '機能：フォントチェック処理
    '機能：Private
    '引数：無し
    '戻値：Integer     エラー情報
    '機能説明：フォント不一致チェック。
    '   エラー発生時ストーリー種別、段落を取得する。
    '   正解に修正した場合は停止処置は行わない。
    '補足説明：
    '履歴：2010/04/07 新規作成
    '-----------------------------------------------------------------------------
    Private Function FontCheckTransaction() As Integer

        ' Searches forward from the end of the current selection for the next violation and
        ' returns its code with the violating character selected. Stories are walked in
        ' StoryRanges order, each followed by its NextStoryRange chain. bStoryStart records that
        ' the story holding the selection has been reached, so earlier stories are skipped on the
        ' forward pass and checked only if the user agrees to wrap to the top.
        Dim oSelRang As Microsoft.Office.Interop.Word.Range '選択範囲
        Dim oStoryRang As Microsoft.Office.Interop.Word.Range  'ストーリー取得用
        Dim bStoryStart As Boolean = False          'ストーリーの開始終了
        ' bStoryEnd stays False on the forward pass; on the wrap pass it is set for the story
        ' holding the selection, so FontCheckTransactionAtStory stops at the selection end and the
        ' loop ends after that story.
        Dim bStoryEnd As Boolean = False            '範囲選択時の末尾
        ' bStartFirst tells FontCheckTransactionAtStory to start the paragraph holding the
        ' selection end at that point rather than at the paragraph start; it is True only for the
        ' story where the search begins.
        Dim bStartFirst As Boolean = False          ' 20100528 ADD
        Dim nResult As Integer = ERR_NORMAL          'チェック結果
        Dim nMessage As Integer                     'メッセージ返り値
        Try
            'アクティブウィンドウの選択範囲を取得
            oSelRang = m_oDoc.ActiveWindow.Selection.Range
            bStoryStart = False
            bStoryEnd = False
            bStartFirst = False                 ' 20100528 ADD

            'ストーリー単位のループ
            For Each oStoryRang In m_oDoc.StoryRanges
                nResult = ERR_NORMAL
                ' The first story containing the selection starts the search, and setting Start to
                ' oSelRang.End drops everything up to the selection's end. Example: a selection
                ' over 120–125 in the main text makes this story's range begin at 125.
                If False = bStoryStart And oSelRang.InStory(oStoryRang) Then
                    m_oUtility.ChangeView(oStoryRang.StoryType, m_oDoc)
                    oStoryRang.Start = oSelRang.End
                    bStoryStart = True
                    bStartFirst = True
                    nResult = FontCheckTransactionAtStory(oStoryRang, bStartFirst, bStoryEnd, oSelRang)
                    ' The story name is stored before any early exit, so the message that
                    ' FontCheckUnique shows afterwards names the story where the violation was
                    ' found.
                    m_storyName = GetStoryName(CInt(oStoryRang.StoryType)) ' 20101012 ADD
                ElseIf True = bStoryStart Then
                    ' Stories after the one holding the selection are checked from their
                    ' beginning.
                    bStartFirst = False        ' 20100528 ADD
                    m_oUtility.ChangeView(oStoryRang.StoryType, m_oDoc)
                    nResult = FontCheckTransactionAtStory(oStoryRang, bStartFirst, bStoryEnd, oSelRang)
                    m_storyName = GetStoryName(CInt(oStoryRang.StoryType)) ' 20101012 ADD
                End If
                '   ストーリーのフォントに不適切な外字以外の文字が含まれていた場合抜け
                If ERR_NORMAL <> nResult Then
                    ' A violation ends the search with the character already selected by
                    ' FontCheckTransactionAtStory; the Finally block returns nResult.
                    Exit Function
                End If

                'レンジ内にあるストーリー数が２つ以上の場合次のストーリーの取得
                Do While Not oStoryRang.NextStoryRange Is Nothing
                    oStoryRang = oStoryRang.NextStoryRange
                    bStartFirst = False
                    If False = bStoryStart And oSelRang.InStory(oStoryRang) Then
                        m_oUtility.ChangeView(oStoryRang.StoryType, m_oDoc)
                        oStoryRang.Start = oSelRang.End
                        bStoryStart = True
                        bStartFirst = True
                        nResult = FontCheckTransactionAtStory(oStoryRang, bStartFirst, bStoryEnd, oSelRang)
                        m_storyName = GetStoryName(CInt(oStoryRang.StoryType))
                    ElseIf True = bStoryStart Then
                        m_oUtility.ChangeView(oStoryRang.StoryType, m_oDoc)
                        nResult = FontCheckTransactionAtStory(oStoryRang, bStartFirst, bStoryEnd, oSelRang)
                        m_storyName = GetStoryName(CInt(oStoryRang.StoryType))
                    End If
                    If ERR_NORMAL <> nResult Then
                        Exit Function
                    End If
                Loop
            Next
            '   ヘッダー内テキストボックス
            m_storyName = "ヘッダー・フッター内テキストボックス"   ' 20100726 ADD
            ' Text in shapes of the first section's primary header is checked character by
            ' character. A violation is selected and shown at once; Yes continues with the next
            ' character and No ends the search with ERR_ABORT.
            For Each shape As Microsoft.Office.Interop.Word.Shape In m_oDoc.Sections(1).Headers(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Shapes
                If shape.TextFrame.HasText Then
                    For Each character In shape.TextFrame.TextRange.Characters
                        nResult = FontCheckTransactionAtCharacter(character)
                        '   置換が１つでもあった場合抜ける
                        If ERR_NORMAL <> nResult Then
                            shape.TextFrame.TextRange.Select()
                            character.GoTo() : character.Select()
                            '   エラー種類別処理
                            If False = FontErrDisplay(nResult) Then
                                nResult = ERR_ABORT
                                Exit Function
                            End If
                        End If
                    Next
                End If
            Next
            '   始端ロケーションから末端ストーリーの終わりまでのチェック終了後
            ' 20100528 MOD BEGIN
            nMessage = _
                MsgBox(MSG_FONTCHK_FIN_UPTOEND & vbCrLf & MSG_FONTCHK_CONFIRM_GOTO_TOP, MsgBoxStyle.YesNo Or MsgBoxStyle.Information, MSG_TITLE)
            ' 20100528 MOD END
            'Continueを選んだ場合
            If DialogResult.No = nMessage Then
                ' MsgBox returns 7 for No, the same value as DialogResult.No, so declining the
                ' wrap gives ERR_ABORT and FontCheckUnique stops without the completion message.
                nResult = ERR_ABORT
            Else
                'ストーリー単位のループ
                For Each oStoryRang In m_oDoc.StoryRanges
                    nResult = ERR_NORMAL                 'チェック結果
                    bStartFirst = False
                    bStoryEnd = False

                    ' On this pass each story before the one holding the selection is checked in
                    ' full; the header shapes are not visited again.
                    m_oUtility.ChangeView(oStoryRang.StoryType, m_oDoc)    ' 20100528 MOV

                    ' For the story holding the selection, the range is cut to end at the
                    ' selection end and bStoryEnd is set, so that story is the last one checked.
                    ' Example: with the selection ending at 125, the main text story becomes 0–125
                    ' and the search ends after it.
                    If oSelRang.InStory(oStoryRang) Then
                        'レンジ内にオートテキスト、ヘッダー、フッター、フットエンドノート、などの存在
                        'ストーリーの含まれる文字列終端から選択範囲終端までのレンジ
                        oStoryRang.End = oSelRang.End
                        bStoryEnd = True
                    Else
                        bStoryEnd = False
                    End If

                    nResult = FontCheckTransactionAtStory(oStoryRang, bStartFirst, bStoryEnd, oSelRang)

                    m_storyName = GetStoryName(CInt(oStoryRang.StoryType)) ' 20101012 ADD

                    '   エラー発生もしくは選択範囲の終端までたどり着いた場合
                    If (ERR_NORMAL <> nResult) Or (True = bStoryEnd) Then
                        ' Ends on a violation or once the selection's story has been checked; with
                        ' no violation ERR_NORMAL is returned and FontErrDisplay shows the
                        ' completion message.
                        Exit Function
                    End If

                    'レンジ内にあるストーリー数が２つ以上の場合次のストーリーの取得
                    Do While Not oStoryRang.NextStoryRange Is Nothing
                        oStoryRang = oStoryRang.NextStoryRange

                        If oSelRang.InStory(oStoryRang) Then
                            oStoryRang.End = oSelRang.End
                            bStoryEnd = True
                        Else
                            bStoryEnd = False
                        End If

                        nResult = FontCheckTransactionAtStory(oStoryRang, bStartFirst, bStoryEnd, oSelRang)

                        m_storyName = GetStoryName(CInt(oStoryRang.StoryType))

                        If (ERR_NORMAL <> nResult) Or (True = bStoryEnd) Then
                            Exit Function
                        End If
                    Loop

                Next
            End If

            Return nResult

        Catch ex As Exception
            ' Shows a fixed notice before rethrowing, so the exception still travels up through
            ' FontCheckUnique and FontCheckControl.
            MessageBox.Show("ファイルにエラーがあり終了します。FontCheckTransaction")
            Throw ex
        Finally
            ' Because the return value is assigned here, every Exit Function above returns the
            ' current nResult.
            FontCheckTransaction = nResult
        End Try

    End Function

    '   ストーリー単位のフォントチェック処理
    '-----------------------------------------------------------------------------
    '機能：フォントチェック処理
    '機能：Private
    '引数：
    '       Range           チェック対象ストーリー
    '戻値：Integer           エラー情報ID
    '機能説明：フォント不一致チェック。
    '補足説明：
    '履歴：2010/04/15 新規作成
    '-----------------------------------------------------------------------------
    Private Function FontCheckTransactionAtStory(ByVal storyRange As Microsoft.Office.Interop.Word.Range, _
                                                 ByVal bStart As Boolean, _
                                                 ByVal bEnd As Boolean, _
                                                 ByVal startSelRang As Microsoft.Office.Interop.Word.Range) _
        As Integer

        ' Checks one story range, whole or trimmed at the selection end, and returns the first
        ' violation's code with that character selected, or ERR_NORMAL when the story has none.
        Dim oCharacter As Microsoft.Office.Interop.Word.Range    '段落内文字カウンタ
        Dim nResult As Integer = ERR_NORMAL                        'チェック結果
        Dim oFont As Microsoft.Office.Interop.Word.Font          '箇所別フォント情報
        Dim oParagraph As Microsoft.Office.Interop.Word.Paragraph     '段落情報
        Dim sText As String                                      ' 段落内文字列

        Try
            '       段落ループ
            For Each oParagraph In storyRange.Paragraphs
                oFont = oParagraph.Range.Font
                sText = oParagraph.Range.Text                       ' 段落内文字列

                ' Each paragraph is screened as a whole before any character is read. An empty
                ' Font.Name, which Word returns when a range mixes fonts, a paragraph containing
                ' an ideographic space or a no-break space, and a paragraph holding a field are
                ' all forced into the character scan. A paragraph whose single font passes
                ' FontCheckDBCollation is skipped.
                nResult = ERR_NORMAL
                ' 20100528 ADD BEGIN
                If (bStart Or bEnd) And (startSelRang.End >= oParagraph.Range.Start And startSelRang.End <= oParagraph.Range.End) Then
                    Dim tempRange As Microsoft.Office.Interop.Word.Range = oParagraph.Range
                    If bStart Then
                        tempRange.Start = startSelRang.End
                    ElseIf bEnd Then
                        tempRange.End = startSelRang.End
                    End If
                    For Each oCharacter In (tempRange.Characters)
                        nResult = FontCheckTransactionAtCharacter(oCharacter)
                        '   違反の場合
                        If ERR_NORMAL <> nResult Then
                            ' Selecting the character makes it the range FontErrDisplay describes
                            ' and the point after which the next search starts.
                            oCharacter.GoTo() : oCharacter.Select()
                            Exit Function
                        End If
                    Next
                    ' 20100528 ADD END
                ElseIf "" = oFont.Name Or 0 <> InStr(sText, ChrW(12288)) Or 0 <> InStr(sText, ChrW(160)) Then ' 20100222 ADD
                    ' 段落内にフォント名が存在しない全角スペースが含まれている または半角スペースが含まれる場合
                    nResult = ERR_FONT
                ElseIf True = IsField(oParagraph.Range) Then
                    nResult = ERR_FONT      ' フィールドある場合 -> ERR_FONTエラー
                Else
                    '   フォントチェック DBレコードを参照する
                    nResult = FontCheckDBCollation(oFont.Name, oFont)
                End If
                ' A failed screen only marks the paragraph for scanning. The code returned is that
                ' of the first violating character, and if every character passes, the paragraph
                ' counts as clean.
                If ERR_NORMAL <> nResult Then
                    For Each oCharacter In (oParagraph.Range.Characters)
                        '   フォントチェック文字単位
                        nResult = FontCheckTransactionAtCharacter(oCharacter)
                        '   違反の場合
                        If ERR_NORMAL <> nResult Then
                            oParagraph.Range.Select()
                            oCharacter.GoTo() : oCharacter.Select()
                            Exit Function
                        End If
                    Next
                End If
            Next
        Catch eCom As Exception
            Throw eCom
        Finally
            ' Assigning the return value here makes each early exit return the violating
            ' character's code.
            FontCheckTransactionAtStory = nResult
        End Try
    End Function

    '   エラー表示
    '-----------------------------------------------------------------------------
    '機能：フォントチェック結果表示
    '機能：Private
    '引数：
    '       nResult         エラー情報ID
    '戻値：Boolean         チェック続行 True
    '機能説明：エラー種類別にメッセージを表示し、続行の有無を取得する。
    '-----------------------------------------------------------------------------
    Private Function FontErrDisplay(ByVal nResult As Integer) As Boolean
        ' Shows the message for one result code and returns True only when the user answers Yes to
        ' continue. ERR_ABORT ends without a message and ERR_NORMAL shows the completion message.
        ' The details are read from the current selection, which the check left on the violating
        ' character.
        Dim bContinue As Boolean = True
        Dim oSelRang As Microsoft.Office.Interop.Word.Range
        Dim strMsg As String = String.Empty
        Try
            oSelRang = m_oDoc.ActiveWindow.Selection.Range
            Select Case nResult
                Case ERR_ABORT
                    bContinue = False
                Case ERR_NORMAL
                    m_yesno = MsgBox(MSG_FONTCHK_FIN & vbCrLf & MSG_FONTCHK_ERR_NOT_EXISTS, MsgBoxStyle.Information, MSG_TITLE)
                    bContinue = False
                ' Field results list the East Asian and ASCII font names and the size of the
                ' selection; ERR_FIELD_FONT_UNKNOWN is handled with the unknown codes instead.
                Case ERR_FIELD_FONT, ERR_FIELD_FONT_ASCII, _
                        ERR_FIELD_FONT_FAREAST, ERR_FIELD_FONT_BOTH
                    strMsg = MSG_FONTCHK_ERR_FIELD_EXISTS & vbCrLf & vbCrLf
                    strMsg = strMsg & MSG_FONTCHK_FONT_FAREAST & vbTab & "：" & oSelRang.Font.NameFarEast & vbCrLf
                    strMsg = strMsg & MSG_FONTCHK_FONT_ASCII & vbTab & "：" & oSelRang.Font.NameAscii & vbCrLf
                    strMsg = strMsg & MSG_FONTCHK_SIZE & vbTab & vbTab & "：" & CStr(oSelRang.Font.Size) & vbCrLf & vbCrLf
                    strMsg = strMsg & MSG_FONTCHK_ERR_FIELD_CONFIRM & vbCrLf & vbCrLf & MSG_FONTCHK_CONFIRM_GOTO_NEXT
                    m_yesno = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, MSG_TITLE)
                    If MsgBoxResult.No = m_yesno Then
                        bContinue = False
                    End If
                ' The unknown message names only the parts that read as empty: the font name for
                ' ERR_FONT_UNKNOWN, and the East Asian and ASCII names for ERR_FIELD_FONT_UNKNOWN.
                ' Example: a field character with both names empty lists both labels one after the
                ' other.
                Case ERR_FONT_UNKNOWN, ERR_FIELD_FONT_UNKNOWN
                    strMsg = MSG_FONTCHK_ERR_UNKNOWN_EXISTS & vbCrLf & vbCrLf
                    strMsg = strMsg & ChrW(12288) & MSG_FONTCHK_UNKNOWN & "："
                    If ERR_FONT_UNKNOWN = nResult Then
                        If "" = oSelRang.Font.Name Then
                            strMsg = strMsg & MSG_FONTCHK_FONT & ChrW(12288)
                        End If
                    Else
                        If "" = oSelRang.Font.NameFarEast Then
                            strMsg = strMsg & MSG_FONTCHK_FONT_FAREAST
                        End If
                        If "" = oSelRang.Font.NameAscii Then
                            strMsg = strMsg & MSG_FONTCHK_FONT_ASCII
                        End If
                    End If
                    strMsg = strMsg & vbCrLf & MSG_FONTCHK_ERR_FONT_CONFIRM & vbCrLf & vbCrLf & MSG_FONTCHK_CONFIRM_GOTO_NEXT
                    m_yesno = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, MSG_TITLE)
                    If MsgBoxResult.No = m_yesno Then
                        bContinue = False
                    End If
                ' Each remaining code, including ERR_FONT_SIZE and ERR_FONT_COLOR, gets the
                ' violation message with m_storyName as its location; the inner Select adds a kind
                ' line only for the three font codes it lists.
                Case Else
                    strMsg = MSG_FONTCHK_ERR_FONT_EXISTS & vbCrLf & "場所 : " & m_storyName & vbCrLf & vbCrLf
                    Select Case nResult
                        Case ERR_FONT
                            strMsg = strMsg & MSG_FONTCHK_FONT_VIOLATION & vbTab & "：" & MSG_FONTCHK_FONT & vbCrLf
                        Case ERR_FONT_SIZE
                            strMsg = strMsg & MSG_FONTCHK_FONT_VIOLATION & vbTab & "：" & MSG_FONTCHK_SIZE & vbCrLf
                        Case ERR_FONT_COLOR
                            strMsg = strMsg & MSG_FONTCHK_FONT_VIOLATION & vbTab & "：" & MSG_FONTCHK_COLOR & vbCrLf
                    End Select
                    strMsg = strMsg & MSG_FONTCHK_CHARACTER & vbTab & "：" & oSelRang.Text & vbCrLf
                    strMsg = strMsg & MSG_FONTCHK_FONT & vbTab & "：" & oSelRang.Font.Name & vbCrLf
                    strMsg = strMsg & MSG_FONTCHK_SIZE & vbTab & "：" & CStr(oSelRang.Font.Size) & vbCrLf & vbCrLf & MSG_FONTCHK_CONFIRM_GOTO_NEXT
                    m_yesno = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSG_TITLE)
                    If MsgBoxResult.No = m_yesno Then
                        bContinue = False
                    End If
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            FontErrDisplay = bContinue
        End Try
    End Function

    ''' <summary>
    ''' Builds the batch summary: a heading for a finished or stopped run, the total of the five
    ''' counted categories, a highlight legend for each category that occurred, and the list of
    ''' offending font names. lngRet is reused, first for that total and then as the list index.
    ''' </summary>
    Private Sub FontErrAllDisplay(ByVal lngSyori As Long)
        Dim strMsg As String = String.Empty
        Dim lngRet As Long = 0
        Try
            If SYORI_STOP = lngSyori Then
                strMsg = MSG_FONTCHK_ALL_CANCEL
            Else
                strMsg = MSG_FONTCHK_ALL_FIN
            End If
            ' Example: 3 font, 2 size and 1 field violation give 6, which is shown before
            ' MSG_FONTCHK_ALL_ERR_EXISTS; m_OtherErrorCount is not part of the total.
            lngRet = m_FontErrorCount + m_SizeErrorCount + m_ColorErrorCount + m_FieldErrorCount + m_UnknownErrorCount  ' 20100702 MOD
            If 0 = lngRet Then
                MsgBox(strMsg & MSG_FONTCHK_ALL_ERR_NOT_EXISTS, MsgBoxStyle.Information, MSG_TITLE)
                Exit Sub
            End If
            strMsg = strMsg & lngRet & MSG_FONTCHK_ALL_ERR_EXISTS
            If 0 < m_FontErrorCount Then
                strMsg = strMsg & MSG_FONTCHK_FONT & vbTab & MSG_FONTCHK_FONT_HIGHLIGHT
            End If
            If 0 < m_SizeErrorCount Then
                strMsg = strMsg & MSG_FONTCHK_SIZE & vbTab & MSG_FONTCHK_SIZE_HIGHLIGHT
            End If
            If 0 < m_ColorErrorCount Then
                strMsg = strMsg & MSG_FONTCHK_COLOR & vbTab & MSG_FONTCHK_COLOR_HIGHLIGHT
            End If
            If 0 < m_FieldErrorCount Then
                strMsg = strMsg & MSG_FONTCHK_FIELD & MSG_FONTCHK_FIELD_HIGHLIGHT
            End If
            If 0 < m_UnknownErrorCount Then
                strMsg = strMsg & MSG_FONTCHK_UNKNOWN_HIGHLIGHT
            End If
            ' 違反フォント
            If 0 = m_FontErrorCount Then
                strMsg = strMsg & MSG_FONTCHK_ALL_ERRFONT_NOT_EXISTS
            Else
                strMsg = strMsg & MSG_FONTCHK_ALL_ERRFONT_EXISTS
                ' Stops before UBound because the last slot is empty. Names are joined with a
                ' full-width comma and a space, and each index divisible by 3 after the first
                ' starts a new indented line, giving three names per line. Example: four names
                ' print as "A, B, C," and then "D" on the next line.
                For lngRet = 0 To UBound(m_strFontErrorName) - 1
                    If 0 <> lngRet Then
                        strMsg = strMsg & ChrW(65292) & ChrW(32)
                        If 0 = lngRet Mod 3 Then
                            strMsg = strMsg & vbCrLf & ChrW(12288)
                        End If
                    End If
                    ' Theme font references such as +mn-lt are shown under the same substitute
                    ' name that FontCheckDBCollation checks them as; the array entry itself is
                    ' overwritten.
                    If Trim(m_strFontErrorName(lngRet)) = "+mn-lt" OrElse _
                    Trim(m_strFontErrorName(lngRet)) = "+mj-ea" OrElse _
                    Trim(m_strFontErrorName(lngRet)) = "+mn-ea" Then
                        m_strFontErrorName(lngRet) = "ＭＳ Ｐゴシック"
                    End If
                    strMsg = strMsg & m_strFontErrorName(lngRet)
                Next
            End If
            MsgBox(strMsg, MsgBoxStyle.Information, MSG_TITLE)
        Catch ex As Exception
            Throw ex
        Finally
        End Try
    End Sub

    ' 20100415 ADD BEGIN
    Private Sub AddErrorFontName(ByVal fontName As String)
        ' Adds a font name once, after searching slots 0 to UBound - 1 for an equal name. A new
        ' name goes into the empty last slot and the array then grows by one, so a fresh empty
        ' slot remains. Example: after ReDim (0) the array has one empty slot; adding a name fills
        ' slot 0 and grows the array to two slots. The array must already exist, which
        ' FontCheckBatch ensures.
        Dim flag As Boolean = False
        Dim lngRet As Long = 0
        Try
            For lngRet = 0 To UBound(m_strFontErrorName) - 1
                If m_strFontErrorName(lngRet) = fontName Then
                    flag = True
                    Exit For
                End If
            Next
            If False = flag Then
                lngRet = UBound(m_strFontErrorName)
                ReDim Preserve m_strFontErrorName(lngRet + 1)
                m_strFontErrorName(lngRet) = fontName
            End If
        Catch ex As Exception
            Throw ex
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Changes the view back to the main text story and collapses the selection to the start of the
    ''' document after a batch run; Finally makes the result False whenever it completes.
    ''' </summary>
    Private Function MoveToHead() As Boolean
        Try
            ' 本文ビュー
            m_oUtility.ChangeView(Word.WdStoryType.wdMainTextStory, m_oDoc)
            m_oDoc.Range(0, 0).Select()
            m_oUtility.ChangeView(Word.WdStoryType.wdMainTextStory, m_oDoc)
        Catch ex As Exception
            Throw ex
        Finally
            MoveToHead = False
        End Try
    End Function

    ''' <summary>
    ''' Removes highlighting from every story, including the linked stories reached through
    ''' NextStoryRange, and from the text of shapes in the first section's primary header. Text
    ''' frame stories are also cleared character by character: each paragraph's character count is
    ''' read once and the characters are indexed from 1 to that count. The result is always False
    ''' when the method completes.
    ''' </summary>
    Public Function ClearHighlight() As Boolean
        Dim lngRet As Long = 0
        Dim lngIdx As Long = 0
        Try
            lngRet = 0
            Dim tmpRange As Microsoft.Office.Interop.Word.Range
            Dim tmpShape As Microsoft.Office.Interop.Word.Shape
            For Each tmpRange In m_oDoc.StoryRanges
                tmpRange.HighlightColorIndex = Word.WdColorIndex.wdNoHighlight
                If tmpRange.StoryType = Word.WdStoryType.wdTextFrameStory Then
                    For Each item In tmpRange.Paragraphs
                        lngRet = item.Range.Characters.Count
                        For lngIdx = 1 To lngRet
                            item.Range.Characters(lngIdx).HighlightColorIndex = Word.WdColorIndex.wdNoHighlight
                        Next
                    Next
                End If
                Do While (Not tmpRange.NextStoryRange() Is Nothing)
                    tmpRange = tmpRange.NextStoryRange()
                    tmpRange.HighlightColorIndex = Word.WdColorIndex.wdNoHighlight
                    If tmpRange.StoryType = Word.WdStoryType.wdTextFrameStory Then
                        For Each item In tmpRange.Paragraphs
                            lngRet = item.Range.Characters.Count
                            For lngIdx = 1 To lngRet
                                item.Range.Characters(lngIdx).HighlightColorIndex = Word.WdColorIndex.wdNoHighlight
                            Next
                        Next
                    End If
                Loop
            Next tmpRange
            For Each tmpShape In m_oDoc.Sections(1).Headers(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Shapes
                If tmpShape.TextFrame.HasText Then
                    For Each tmpRange In tmpShape.TextFrame.TextRange.Characters
                        tmpRange.HighlightColorIndex = Word.WdColorIndex.wdNoHighlight
                    Next
                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally
            ClearHighlight = False
        End Try
    End Function

    ''' <summary>
    ''' Records one violating character for the batch summary. The counter for its category goes up,
    ''' font names are collected for font and field results, and the highlight colour matches the
    ''' legend text in FontErrAllDisplay: pink for font, yellow for size, turquoise for colour,
    ''' bright green for fields and red for unknown. Any exception is swallowed and the result is
    ''' always False, and the batch callers do not read it.
    ''' </summary>
    Private Function SetHighlight(ByVal oCharacter As Microsoft.Office.Interop.Word.Range, ByVal nResult As Integer) As Boolean
        Try
            Select Case nResult
                Case ERR_FONT
                    m_FontErrorCount = m_FontErrorCount + 1
                    AddErrorFontName(oCharacter.Font.Name)
                    oCharacter.HighlightColorIndex = Word.WdColorIndex.wdPink
                Case ERR_FONT_SIZE
                    m_SizeErrorCount = m_SizeErrorCount + 1
                    oCharacter.HighlightColorIndex = Word.WdColorIndex.wdYellow
                Case ERR_FONT_COLOR
                    m_ColorErrorCount = m_ColorErrorCount + 1
                    oCharacter.HighlightColorIndex = Word.WdColorIndex.wdTurquoise
                Case ERR_FIELD_FONT, ERR_FIELD_FONT_ASCII, _
                        ERR_FIELD_FONT_FAREAST, ERR_FIELD_FONT_BOTH
                    m_FieldErrorCount = m_FieldErrorCount + 1
                    ' A field whose two script fonts both fail adds both names, so one character
                    ' can add two list entries while counting once.
                    If nResult = ERR_FIELD_FONT_FAREAST Or nResult = ERR_FIELD_FONT_BOTH Then
                        AddErrorFontName(oCharacter.Font.NameFarEast)
                    End If
                    If nResult = ERR_FIELD_FONT_ASCII Or nResult = ERR_FIELD_FONT_BOTH Then
                        AddErrorFontName(oCharacter.Font.NameAscii)
                    End If
                    oCharacter.HighlightColorIndex = Word.WdColorIndex.wdBrightGreen
                Case ERR_FONT_UNKNOWN, ERR_FIELD_FONT_UNKNOWN
                    m_UnknownErrorCount = m_UnknownErrorCount + 1
                    oCharacter.HighlightColorIndex = Word.WdColorIndex.wdRed
                ' Codes outside the known groups go to m_OtherErrorCount and are highlighted
                ' black; that counter is not part of the summary total.
                Case Else
                    m_OtherErrorCount = m_OtherErrorCount + 1
                    oCharacter.HighlightColorIndex = Word.WdColorIndex.wdBlack
            End Select
        Catch ex As Exception
            Return False
        Finally
            SetHighlight = False
        End Try
    End Function

    '   ストーリー単位のフォント一括チェック処理
    '-----------------------------------------------------------------------------
    '機能：フォントチェック処理
    '機能：Private
    '引数：
    '       Range           チェック対象ストーリー
    '戻値：Integer           エラー情報ID
    '機能説明：フォント不一致チェック。
    '補足説明：
    '履歴：2010/04/15 新規作成
    '-----------------------------------------------------------------------------
    Private Function FontCheckBatchAtStory(ByVal storyRange As Microsoft.Office.Interop.Word.Range) As Integer

        ' Batch counterpart of FontCheckTransactionAtStory: it applies the same paragraph screen
        ' and character scan to a whole story but highlights every violation through SetHighlight
        ' instead of stopping at the first. Progress goes to the story bar per paragraph and to
        ' the paragraph bar per character, and cancellation is checked once per paragraph.
        Dim oCharacter As Microsoft.Office.Interop.Word.Range    '段落内文字カウンタ
        Dim nResult As Integer = ERR_NORMAL           'チェック結果
        Dim oFont As Microsoft.Office.Interop.Word.Font          '箇所別フォント情報
        Dim oParagraph As Microsoft.Office.Interop.Word.Paragraph     '段落情報
        Dim sText As String = String.Empty          ' 段落内文字列
        Dim bcnt As Long = 1                          ' バーカウンタ
        ' Both maxima start as the paragraph count; sbarmaxchar is reset to each paragraph's
        ' character count before it is used.
        Dim bmax As Long = storyRange.Paragraphs.Count ' バーカウンタMAX
        Dim sbarcntchar As Long = 0                   ' サブバーカウンタ
        Dim sbarmaxchar As Long = storyRange.Paragraphs.Count ' サブバーカウンタMAX

        Try
            m_oUtility.ChangeView(CInt(storyRange.StoryType), m_oDoc)
            SubProgress(PB_STORY, CInt(bmax), CInt(bcnt), GetStoryName(CInt(storyRange.StoryType))) ' 20100726 ADD
            '       段落ループ
            For Each oParagraph In storyRange.Paragraphs

                nResult = ERR_NORMAL

                'キャンセル処理
                If True = m_bw.CancellationPending Then
                    ' Returning here leaves the highlights already added in place, and the rest of
                    ' the story's paragraphs are not checked.
                    Exit Function
                End If

                oFont = oParagraph.Range.Font
                sText = oParagraph.Range.Text                       ' 段落内文字列

                sbarcntchar = 0
                sbarmaxchar = oParagraph.Range.Characters.Count         ' サブバーカウンタMAX
                SubProgress(PB_PARAGRAPH, CInt(sbarmaxchar), CInt(sbarcntchar))
                ' Same screen as in FontCheckTransactionAtStory; a paragraph that passes is not
                ' read character by character and its bar is filled at once.
                If "" = oFont.Name Or 0 <> InStr(sText, ChrW(12288)) Or 0 <> InStr(sText, ChrW(160)) Then ' 20100222 ADD
                    ' 段落内にフォント名が存在しない全角スペースが含まれている または半角スペースが含まれる場合
                    nResult = ERR_FONT
                ElseIf True = IsField(oParagraph.Range) Then
                    nResult = ERR_FONT      ' フィールドある場合 -> ERR_FONTエラー
                Else
                    '   フォントチェック DBレコードを参照する
                    nResult = FontCheckDBCollation(oFont.Name, oFont)
                End If
                If ERR_NORMAL <> nResult Then
                    For Each oCharacter In (oParagraph.Range.Characters)
                        '   フォントチェック文字単位
                        nResult = FontCheckTransactionAtCharacter(oCharacter)
                        '   違反の場合
                        If ERR_NORMAL <> nResult Then
                            SetHighlight(oCharacter, nResult)
                        End If
                        sbarcntchar = sbarcntchar + 1
                        SubProgress(PB_PARAGRAPH, CInt(sbarmaxchar), CInt(sbarcntchar))
                    Next
                    SubProgress(PB_PARAGRAPH, CInt(sbarmaxchar), CInt(sbarmaxchar))
                Else
                    sbarcntchar = sbarmaxchar
                    SubProgress(PB_PARAGRAPH, CInt(sbarmaxchar), CInt(sbarcntchar))
                End If
                bcnt = bcnt + 1
                SubProgress(PB_STORY, CInt(bmax), CInt(bcnt), GetStoryName(CInt(storyRange.StoryType))) ' 20100726 ADD
            Next
            SubProgress(PB_STORY, CInt(bmax), CInt(bmax), GetStoryName(CInt(storyRange.StoryType))) ' 20100726 ADD
        Catch eCom As Exception
            Throw eCom
        Finally
            ' The summary does not use this return value; the findings are in the counters that
            ' SetHighlight updates.
            FontCheckBatchAtStory = nResult
        End Try
    End Function
    ' 20100415 ADD END

    Private Function FontCheckAll() As Integer
        ' The check runs only after SaveDocument(1) has produced a copy. It then runs inside the
        ' progress dialog through FontCheckAllRealProcess, and the dialog's result chooses the
        ' summary. The return value is ERR_NORMAL on every path.
        FontCheckAll = ERR_NORMAL
        Dim progressDialog1 As welsaVan.ProgressDialog = Nothing
        Try
            ' After SaveAs, the open document refers to the copy's file, so the highlights added
            ' by the batch check go into that document rather than into the original file. With no
            ' copy saved (declined or cancelled) the check does not run.
            If False = SaveDocument(1) Then Exit Function
            ' The same StoryRanges.Count is what FontCheckBatch reports as the document bar
            ' maximum.
            progressDialog1 = New welsaVan.ProgressDialog( _
                    PB_MSG_TITLE, _
                    AddressOf FontCheckAllRealProcess, _
                    m_oDoc.StoryRanges.Count)
            Select Case progressDialog1.ShowDialog()
                Case DialogResult.OK
                    Call FontErrAllDisplay(SYORI_END)
                Case DialogResult.Cancel
                    Call FontErrAllDisplay(SYORI_STOP)
                ' On Abort only the message of the dialog's Error is shown, and no summary
                ' follows.
                Case DialogResult.Abort
                    Dim ex As Exception = progressDialog1.Error
                    MessageBox.Show("フォントチェック　エラー: " & ex.Message)
                Case Else
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            If Not progressDialog1 Is Nothing Then
                progressDialog1.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' DoWork handler for the dialog's BackgroundWorker. The worker is stored in m_bw before
    ''' anything else because SubProgress and every cancellation check below go through that field.
    ''' </summary>
    Private Sub FontCheckAllRealProcess(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        '       処理
        Try
            m_bw = CType(sender, System.ComponentModel.BackgroundWorker)
            If True = m_bw.CancellationPending Then
                ' Setting e.Cancel marks the run as cancelled in the worker's completion event
                ' arguments.
                e.Cancel = True
                Exit Sub
            End If
            ' 文章ユニーク処理
            Call FontCheckBatch(sender, e)
        Catch ex As Exception
            Throw ex
        Finally
        End Try
    End Sub

    '   フォントチェック一括処理
    '-----------------------------------------------------------------------------
    '機能：フォントチェック処理 一括処理処理
    '機能：Private
    '引数：無し
    '戻値：Integer     エラー情報
    '機能説明：
    '補足説明：
    '履歴：2010/31/212 新規作成
    '-----------------------------------------------------------------------------
    Private Function FontCheckBatch(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) As Integer
        ' Checks every story and linked story, then the shapes in the first section's primary
        ' header, highlighting each violation. The counters and the font name list are reset
        ' first, so each run summarises only itself. The document bar moves once per StoryRanges
        ' entry, so a chain of linked stories counts as one step.
        Dim oStoryRang As Microsoft.Office.Interop.Word.Range   'ストーリー取得用
        Dim nResult As Integer = ERR_NORMAL                      'チェック結果
        Dim barcntStory As Long = 1                      ' バーカウンタ
        Dim barmaxStory As Long                          ' バーカウンタMAX

        nResult = ERR_NORMAL
        FontCheckBatch = ERR_NORMAL

        Try

            barmaxStory = m_oDoc.StoryRanges.Count
            m_FontErrorCount = 0
            m_SizeErrorCount = 0
            m_ColorErrorCount = 0
            m_FieldErrorCount = 0
            m_UnknownErrorCount = 0
            m_OtherErrorCount = 0
            ' ReDim to index 0 creates the single empty slot that AddErrorFontName relies on.
            ReDim m_strFontErrorName(0)
            SubProgress(PB_DOCUMENT, CInt(barmaxStory), CInt(barcntStory)) ' 20100726 ADD

            '           ストーリー範囲指定
            For Each oStoryRang In m_oDoc.StoryRanges
                ' Cancellation is checked before each story and before each linked story; Exit Try
                ' skips the header shapes and MoveToHead but still runs Finally.
                If m_bw.CancellationPending Then
                    e.Cancel = True
                    Exit Try
                End If
                nResult = FontCheckBatchAtStory(oStoryRang)
                While Not oStoryRang.NextStoryRange Is Nothing
                    If m_bw.CancellationPending Then
                        e.Cancel = True
                        Exit Try
                    End If
                    oStoryRang = oStoryRang.NextStoryRange
                    nResult = FontCheckBatchAtStory(oStoryRang)
                End While
                barcntStory = barcntStory + 1
                SubProgress(PB_DOCUMENT, CInt(barmaxStory), CInt(barcntStory)) ' 20100726 ADD
            Next

            '   ヘッダー内テキストボックス
            For Each shape As Microsoft.Office.Interop.Word.Shape In m_oDoc.Sections(1).Headers(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Shapes
                If shape.TextFrame.HasText Then
                    For Each character In shape.TextFrame.TextRange.Characters
                        nResult = FontCheckTransactionAtCharacter(character)
                        '   違反があった場合蛍光ペンを付加する
                        If ERR_NORMAL <> nResult Then
                            SetHighlight(character, nResult)
                        End If
                    Next
                End If
            Next
            ' The document bar is set to its maximum before the selection moves to the start of
            ' the document.
            SubProgress(PB_DOCUMENT, CInt(barmaxStory), CInt(barmaxStory)) ' 20100726 ADD
            MoveToHead()                                                    ' 20100726 ADD
        Catch e1 As Exception
            Throw e1
        Finally
            FontCheckBatch = nResult
        End Try

    End Function

    ''' <summary>
    ''' Maps a Word WdStoryType value to the name used in messages and progress labels: 1 main text,
    ''' 2 and 3 footnotes and endnotes, 4 comments, 5 text frames, 6, 7 and 10 headers, 8, 9 and 11
    ''' footers; any other type gets the generic name.
    ''' </summary>
    Public Function GetStoryName(ByVal iStoryType As Integer) As String
        Dim sStoryName As String = String.Empty     ' ストーリー名

        Try

            Select Case iStoryType
                Case 1
                    sStoryName = STORY_MAINTEXT             ' 本文
                Case 2, 3
                    sStoryName = STORY_ENDNOTES             ' 脚注、文末脚注
                Case 4
                    sStoryName = STORY_COMMENTS             ' コメント
                Case 5
                    sStoryName = STORY_TEXTFRAME             ' テキストボックス
                Case 6, 7, 10
                    sStoryName = STORY_HEADER             ' ヘッダー
                Case 8, 9, 11
                    sStoryName = STORY_FOOTER             ' フッター
                Case Else
                    sStoryName = STORY_OTHER             ' その他
            End Select

        Catch ex As Exception
            Throw ex
        Finally
            GetStoryName = sStoryName
        End Try
    End Function

    ' 20100415 ADD BEGIN
    '   プログレスバーサブ処理
    '-----------------------------------------------------------------------------
    '機能：プログレスバーサブ処理
    '機能：Private
    '引数：無し
    '戻値：無し
    '機能説明：プログレスバーをコントロールする。
    '補足説明：
    '履歴：2010/04/20 新規作成
    '-----------------------------------------------------------------------------
    Public Sub SubProgress(ByVal intKbn As Integer, _
                ByVal intMax As Integer, _
                ByVal intValue As Integer, _
                Optional ByVal strLabel As String = "")

        ' Sends one progress update through m_bw and encodes the target bar in the user state:
        ' "B:" plus the maximum for the document bar, "S:" plus the maximum and story label for
        ' the story bar, "C:" plus the maximum for the paragraph bar. The counter goes as the
        ' percentage argument. Example: PB_STORY with maximum 40, value 3 and the main text label
        ' sends 3 with "S:40:" and the label. m_bw must already be set by FontCheckAllRealProcess.
        Try
            Select Case intKbn
                Case PB_DOCUMENT    '文書の設定
                    m_bw.ReportProgress(intValue, "B:" & CStr(intMax))

                Case PB_STORY       '節の設定
                    m_bw.ReportProgress(intValue, "S:" & CStr(intMax) & ":" & strLabel)

                Case PB_PARAGRAPH   '段落の設定
                    m_bw.ReportProgress(intValue, "C:" & CStr(intMax))

                ' Any other kind sends nothing.
                Case Else

            End Select
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ' 20100415 ADD END
    '   上書き保存 & ファイル列挙 & 保存      ' 20100528 MOD
    '-----------------------------------------------------------------------------
    '機能：上書き保存 & ファイル列挙 & 保存      ' 20100528 MOD
    '機能：Private
    '引数：無し
    '戻値：無し
    '機能説明：
    '履歴：2010/04/14 新規作成
    '-----------------------------------------------------------------------------
    Public Function SaveDocument(ByVal flag As Integer) As Boolean
        ' Prepares the batch check. It saves pending edits, asks before writing the results to a
        ' copy, builds an unused copy name next to the document and saves the document under the
        ' path picked in the save dialog. Returns True only when SaveAs ran; a No answer, a
        ' read-only file, an exhausted name limit or an empty dialog result return False.
        Dim lngCode As Integer
        Dim flgSuccess As Boolean = False

        'フォントチェック対象のファイルを保存する。
        'チェックの結果がファイルに出力されるため
        Dim orgFilename = String.Empty
        Dim filename = String.Empty
        Dim fullpathname = String.Empty
        Dim dispname = String.Empty

        Dim iFilecount As Long = 0
        Dim dirpath = String.Empty

        Try
            ' Unsaved changes have to be saved to the file first; a read-only document cannot be
            ' saved, so the user is pointed to Save As and the check does not start.
            If Not m_oDoc.Saved Then
                m_yesno = MsgBox(MSG_SAVEDOCUMENT_CONFIRM, _
                                 MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                                 MSG_TITLE)
                If MsgBoxResult.No = m_yesno Then
                    Exit Function
                End If
                ' 20100608 ADD BEGIN
                If m_oDoc.ReadOnly Then
                    m_yesno = MsgBox(Dir(m_oDoc.FullName) & MSG_READONLY_CONFIRM, _
                                     MsgBoxStyle.Information, _
                                     MSG_TITLE)
                    Exit Function
                End If
                ' 20100608 ADD END
                m_oDoc.Save()
            End If

            ' The copy step is confirmed separately, even when nothing needed saving.
            m_yesno = MsgBox(MSG_RESULT_SAVEAS_CONFIRM, _
                         MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                         MSG_TITLE)

            If MsgBoxResult.No = m_yesno Then
                Exit Function
            End If

            ' An unsaved new document has FullName equal to Name, so there is no folder and the
            ' copy name has no path. Otherwise Dir returns the file name part and dirpath is the
            ' rest, including the trailing separator. Example: folder\a.docx gives a.docx and
            ' folder\.
            If m_oDoc.FullName = m_oDoc.Name() Then
                dirpath = String.Empty
                orgFilename = m_oDoc.Name()
            Else
                orgFilename = Dir(m_oDoc.FullName)
                dirpath = Left(m_oDoc.FullName, Len(m_oDoc.FullName) - Len(orgFilename))
            End If

            '   ファイル単位ループ
            Dim pattern As String
            ' Flag 1 names the copy after the check form: character codes 0 to 31 are removed from
            ' m_FormName and an underscore is put in front. Any other flag uses the list label and
            ' clears m_FormName. The field keeps the changed value after this call.
            If 1 = flag Then
                pattern = ""
                For lngCode = 0 To 31
                    m_FormName = Replace(m_FormName, Chr(lngCode), "")
                Next
                m_FormName = "_" & m_FormName
            Else
                pattern = ChrW(19968) & ChrW(35239) ' "一覧"
                m_FormName = ""
            End If
            ' 2010/05/28 MOD ファイル重複対応
            If COPYFILE_NAMEHEADER = Left(orgFilename, Len(COPYFILE_NAMEHEADER)) And _
                0 <> InStr(orgFilename, " ～ ") Then
                ' A document that is itself a copy has the prefix and everything up to " ～ "
                ' removed, so a copy of a copy is named after the original file; the + 3 skips the
                ' three characters of " ～ ". Example: "<prefix>_A ～ doc.docx" becomes "doc.docx".
                orgFilename = Mid(orgFilename, InStr(orgFilename, " ～ ") + 3)
            End If
            filename = orgFilename
            fullpathname = dirpath
            ' Tries up to COPYFILE_MAX names and keeps the first one that Dir reports as missing.
            ' Str puts a leading space before positive numbers, so the second name reads
            ' "<prefix>_A ( 2) ～ doc.docx". If every name exists, the loop ends with iFilecount at
            ' COPYFILE_MAX + 1, which the check below catches.
            For iFilecount = 1 To COPYFILE_MAX
                If 1 = iFilecount Then
                    filename = COPYFILE_NAMEHEADER & pattern & m_FormName & " ～ " & orgFilename
                Else
                    filename = COPYFILE_NAMEHEADER & pattern & m_FormName & " (" & Str(iFilecount) & ") ～ " & orgFilename
                End If
                fullpathname = dirpath & filename
                '   アクセスを試みる http://msdn.microsoft.com/ja-jp/library/09f4kc8e.aspx
                If "" = Dir(fullpathname) Then
                    Exit For
                End If
            Next iFilecount
            ' 4.置き換え先のファイル名を取得する（文字列を返す）
            '      - 既存のファイル名に重複がある場合は、重複しないまでカウントアップする
            If COPYFILE_MAX < iFilecount Then
                ' Reaching the limit leaves no copy, and the batch does not start.
                MsgBox(MSG_RESULT_SAVEAS_FILEMAX_CONFIRM, MsgBoxStyle.Information, MSG_TITLE)
                Exit Function
            End If

            ' 7.「名前を付けてコピーしたファイル」の保存先フォルダ：選択されたフォルダを保存する
            dispname = m_oUtility.ShowFileDialog(filename, System.IO.Path.GetDirectoryName(fullpathname), DLG_EXTENSION_FILTER, DLG_TITLE_NAME, welsaVan.Utility.DIALOG_SAVEAS)    ' 20100528 MOD
            ' 2010/05/28 ADD
            If "" <> dispname Then
                ' An empty string from the dialog is treated as cancelled, leaving flgSuccess
                ' False.
                m_oDoc.SaveAs(dispname)
                flgSuccess = True
            Else
                flgSuccess = False
            End If
        Catch ex As Exception
            Throw ex
        Finally
            ' Assigning the result here makes every early exit above return False.
            SaveDocument = flgSuccess

        End Try
    End Function

    '   フォント種別チェック DBから順次呼び出す
    '-----------------------------------------------------------------------------
    '機能：フォントチェック処理
    '機能：Private
    '引数：
    '       Character       チェック対象文字
    '戻値：Integer           エラー情報ID
    '機能説明：フォント不一致チェック。
    '補足説明：
    '履歴：2010/04/15 MOD
    '-----------------------------------------------------------------------------
    Private Function FontCheckTransactionAtCharacter(ByVal character As Microsoft.Office.Interop.Word.Range) As Integer
        ' Classifies one character. Characters IsTarget rejects, including paragraph marks, return
        ' ERR_NORMAL. A character outside a field is checked by its font name, or marked unknown
        ' when the name is empty. A field character that fails on its single name gets
        ' ERR_FIELD_FONT; when that name is empty, the ASCII and East Asian names are checked
        ' separately.
        Dim _nResult As Integer = ERR_NORMAL ' エラー種別
        Dim _oFont As Microsoft.Office.Interop.Word.Font                               ' 作業用フォント
        Dim _sCharacterName As String                   ' 作業用文字
        Dim nameasciicode As Integer                    ' 作業用フォント比較 ascii
        Dim namefarcode As Integer                      ' 作業用フォント比較

        _oFont = character.Font
        _sCharacterName = character.Text

        Try
            If True = IsTarget(_sCharacterName) Then

                If False = IsField(character) Then
                    '   フィールドでない場合の処理
                    '   空の場合 "取得できなかった情報"
                    If "" <> _oFont.Name Then
                        _nResult = FontCheckDBCollation(_oFont.Name, _oFont)
                    Else
                        _nResult = ERR_FONT_UNKNOWN
                    End If
                Else
                    ' フィールドの処理
                    If "" <> _oFont.Name Then
                        _nResult = FontCheckDBCollation(_oFont.Name, _oFont)
                        If ERR_NORMAL <> _nResult Then
                            _nResult = ERR_FIELD_FONT
                        End If
                    ElseIf ("" <> _oFont.NameAscii) And ("" <> _oFont.NameFarEast) Then
                        '   設定名
                        nameasciicode = FontCheckDBCollation(_oFont.NameAscii, _oFont)
                        namefarcode = FontCheckDBCollation(_oFont.NameFarEast, _oFont)
                        ' Only an ERR_FONT result for a script font counts here; a size or colour
                        ' mismatch on either name ends as ERR_NORMAL. Example: an unregistered
                        ' ASCII name (ERR_FONT) with a registered but too small East Asian name
                        ' (ERR_FONT_SIZE) gives ERR_FIELD_FONT_ASCII.
                        If ERR_FONT = nameasciicode And ERR_FONT <> namefarcode Then
                            _nResult = ERR_FIELD_FONT_ASCII
                        ElseIf ERR_FONT <> nameasciicode And ERR_FONT = namefarcode Then
                            _nResult = ERR_FIELD_FONT_FAREAST
                        ElseIf ERR_FONT = nameasciicode And ERR_FONT = namefarcode Then
                            _nResult = ERR_FIELD_FONT_BOTH
                        Else
                            _nResult = ERR_NORMAL
                        End If
                    Else
                        '   空の場合 "取得できなかった情報"
                        _nResult = ERR_FIELD_FONT_UNKNOWN
                    End If
                End If
            Else
                '   空白を対象外とする場合  現在対象外とする
                _nResult = ERR_NORMAL
            End If
        Catch ex As Exception
            Throw ex
        Finally
            FontCheckTransactionAtCharacter = _nResult
        End Try
    End Function

    '   フォントチェック DBデータとの比較
    '-----------------------------------------------------------------------------
    '機能：フォントチェック処理
    '機能：Private
    '引数：
    '       Font_Name       チェック対象フォント名
    '       Font            チェック対象フォント
    '戻値：Integer           エラー情報ID
    '機能説明：フォント不一致チェック。
    '補足説明：
    '履歴：2010/04/15 新規作成
    '       2020/04/22     変更
    '-----------------------------------------------------------------------------
    Private Function FontCheckDBCollation(ByVal Font_Name As String, _
                                          ByVal Font As Microsoft.Office.Interop.Word.Font) _
        As Integer
        ' Decides the code for one font against the registered rows. The first pass returns
        ' ERR_NORMAL for any row whose name, size and colour all match. The second pass returns
        ' ERR_FONT_COLOR for a row matching name and size, since only the colour can be wrong.
        ' Otherwise a name that matched some row gives ERR_FONT_SIZE, and no name match gives
        ' ERR_FONT. Example: with one row for font X at 10.5 and condition 0, X at 9 gives
        ' ERR_FONT_SIZE and font Y gives ERR_FONT.
        Dim _nResult As Integer = ERR_NORMAL
        Dim cb As Byte
        Dim cg As Byte
        Dim cr As Byte
        Dim iCheck As Integer
        Dim iNameMatched As Integer
        Try


            ' 2010/05/28 ADD BEGIN
            If "+mn-lt" = Trim(Font_Name) OrElse _
            "+mj-ea" = Trim(Font_Name) OrElse _
            "+mn-ea" = Trim(Font_Name) Then
                ' Word theme font references are checked under the substitute name, so they pass
                ' when that font is registered.
                Font_Name = "ＭＳ Ｐゴシック"
            End If
            ' 2010/05/28 ADD END

            For iCheck = 0 To m_FontdataSet.Tables(0).Rows.Count - 1
                If Not IsDBNull(m_FontdataSet.Tables(0).Rows(iCheck).Item("FontColor")) Then
                    ' Color.FromArgb splits the stored integer into channels, and RGB rebuilds
                    ' them with red in the low byte, the order Word's Font.Color uses. Example: a
                    ' stored &HFF0000 gives R 255, G 0 and B 0, and RGB yields 255, Word's value
                    ' for red. A null colour leaves the previous row's channels in place, but the
                    ' IIf below passes DBNull for such a row.
                    cr = Color.FromArgb(CInt(m_FontdataSet.Tables(0).Rows(iCheck).Item("FontColor"))).R
                    cg = Color.FromArgb(CInt(m_FontdataSet.Tables(0).Rows(iCheck).Item("FontColor"))).G
                    cb = Color.FromArgb(CInt(m_FontdataSet.Tables(0).Rows(iCheck).Item("FontColor"))).B
                End If
                '  文字名と文字サイズ、文字色のチェック

                If True = _
                    (NameMatching(m_FontdataSet.Tables(0).Rows(iCheck).Item("FontName"), Font_Name) _
                    And SizeMatching(m_FontdataSet.Tables(0).Rows(iCheck).Item("FontSize"), CDec(Font.Size)) _
                    And ColorMatching(IIf(IsDBNull(m_FontdataSet.Tables(0).Rows(iCheck).Item("FontColor")), DBNull.Value, RGB(cr, cg, cb)), CDec(Font.Color))) _
                        Then
                    _nResult = ERR_NORMAL
                    Exit Function
                End If
            Next

            iNameMatched = 0 'レコード中にフォントデータあり？なし
            For iCheck = 0 To m_FontdataSet.Tables(0).Rows.Count - 1

                If True = NameMatching(m_FontdataSet.Tables(0).Rows(iCheck).Item("FontName"), Font_Name) Then
                    iNameMatched = 1     '　あった場合、サイズを比較した結果一致すれば色のエラー

                    If True = SizeMatching(m_FontdataSet.Tables(0).Rows(iCheck).Item("FontSize"), CDec(Font.Size)) Then
                        _nResult = ERR_FONT_COLOR
                        Exit Function
                    End If

                End If
            Next

            If iNameMatched = 0 Then         ' 名称が一致しないので ERR_FONT
                _nResult = ERR_FONT
            Else
                _nResult = ERR_FONT_SIZE
            End If

        Catch ex As Exception
            Throw ex
        Finally
            FontCheckDBCollation = _nResult
        End Try
    End Function

    '   フィールド判定
    '-----------------------------------------------------------------------------
    '機能：フィールド台別チェック。"filter関数"不可能のため検出のみにする。置き換え無し。
    '機能：Private
    '引数：
    '       Character           チェック対象文字
    '戻値：Boolean     エラー情報
    '機能説明：フォント不一致チェック。
    '補足説明：
    '履歴：2010/04/07 新規作成
    '-----------------------------------------------------------------------------
    Public Function IsField(ByVal character As Microsoft.Office.Interop.Word.Range) As Boolean
        ' True when Fields.Count of the range is above zero; the story checks apply it to whole
        ' paragraphs, and FontCheckTransactionAtCharacter applies it to single characters.
        Dim blResult As Boolean = False        ' 実行経過<->結果戻り

        If 0 < (character.Fields.Count) Then
            blResult = True
        End If
        IsField = blResult
    End Function

    '   置き換え対象の文字か否か
    '-----------------------------------------------------------------------------
    '機能：文字のチェック対象フラグ取得
    '機能：Private
    '引数：
    '       strText         文字列データ
    '戻値：True/False     チェック対象 True
    '機能説明：文字列から置き換え対象か否かを判定する。
    '補足説明：
    '履歴：2010/04/14 新規作成
    '-----------------------------------------------------------------------------
    Public Function IsTarget(ByVal strText As String) As Boolean
        ' An empty string counts as a target and is checked. A string whose first character code
        ' is below 32, such as the carriage return of a paragraph mark or a tab, is skipped. Only
        ' the first character is examined.
        Dim blTarget As Boolean = True        ' 実行経過<->結果戻り

        If "" = strText Then
        ElseIf 0 <= AscW(strText) And 32 > AscW(strText) Then
            blTarget = False
        End If
        IsTarget = blTarget
    End Function

    '   フォント名判定
    '-----------------------------------------------------------------------------
    '機能：フォント名判定
    '機能：Private
    '引数：
    '       DB_NAME         DBデータ
    '       FONT_NAME       対象フォント
    '戻値：True/False     適合/不適合
    '機能説明：文字列から置き換え対象か否かを判定する。
    '補足説明：
    '履歴：2010/04/23 新規作成
    '-----------------------------------------------------------------------------
    Private Function NameMatching(ByVal DB_NAME As Object, ByVal FONT_NAME As String) As Boolean
        ' An empty registered name matches any font, so such a row limits only size and colour;
        ' otherwise the two names must be equal.
        Dim blTarget As Boolean = False        ' 実行経過<->結果戻り

        Try
            If DB_NAME = "" Then
                blTarget = True
                Exit Try
            ElseIf DB_NAME = FONT_NAME Then
                blTarget = True
            End If
        Catch ex As Exception
            Throw ex
        Finally
            NameMatching = blTarget
        End Try
    End Function

    '   カラー比較判定
    '-----------------------------------------------------------------------------
    '機能：文字列から置き換え対象か否かを判定する。
    '機能：Private
    '引数：
    '       DB_Color        DBデータ
    '       FONT_COLOR      対象文字カラー
    '戻値：True/False     適合/不適合
    '機能説明：
    '補足説明：
    '履歴：2010/04/23 新規作成
    '-----------------------------------------------------------------------------
    Private Function ColorMatching(ByVal DB_COLOR As Object, ByVal FONT_COLOR As Decimal) As Boolean
        Dim blTarget As Boolean = False        ' 実行経過<->結果戻り

        Try
            ' A null registered colour accepts any colour. Otherwise the registered colour, as RGB
            ' (red in the low byte, as Word gives it), must equal Word's Font.Color exactly, and
            ' Word reports the automatic colour as its own value, not as black.
            If True = IsDBNull(DB_COLOR) Then
                blTarget = True
                Exit Try
            ElseIf DB_COLOR = FONT_COLOR Then
                blTarget = True
            End If
        Catch ex As Exception
            Throw ex
        Finally
            ColorMatching = blTarget
        End Try
    End Function

    '   サイズ比較判定
    '-----------------------------------------------------------------------------
    '機能：フォントサイズ判定
    '機能：Private
    '引数：
    '       DB_SIZE         DBデータ
    '       FONT_SIZE       対象フォント
    '戻値：True/False     適合/不適合
    '機能説明：フォントサイズ判定
    '補足説明：
    '履歴：2010/04/23 新規作成
    '-----------------------------------------------------------------------------
    Private Function SizeMatching(ByVal DB_SIZE As Object, ByVal FONT_SIZE As Decimal) As Boolean
        Dim blTarget As Boolean = False        ' 実行経過<->結果戻り

        Try
            ' A null registered size accepts any size. A range of mixed sizes, which Word reports
            ' as wdUndefined, matches no size, so its characters are checked one by one.
            If True = IsDBNull(DB_SIZE) Then
                blTarget = True
                Exit Try
            ElseIf Word.WdConstants.wdUndefined = FONT_SIZE Then
                Exit Try
            End If
            ' Example with a registered size of 10.5: condition 0 accepts 10.5 and 12 but not 9,
            ' condition 1 accepts only 10.5, and condition 2 accepts 9 and 10.5 but not 12.
            Select Case m_FontCondition
                Case 0  ' 規定サイズ以下
                    If DB_SIZE <= FONT_SIZE Then
                        blTarget = True
                    End If
                Case 1  ' 規定サイズと同じ
                    If DB_SIZE = FONT_SIZE Then
                        blTarget = True
                    End If
                Case 2  ' 規定サイズ以上
                    If DB_SIZE >= FONT_SIZE Then
                        blTarget = True
                    End If
                Case Else
                    ' Any other condition value rejects every set size, so FontCheckDBCollation
                    ' returns ERR_FONT_SIZE for a registered name unless one of its rows has a
                    ' null size.
                    blTarget = False
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            SizeMatching = blTarget
        End Try
    End Function

End Class
