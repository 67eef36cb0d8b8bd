' Finds, highlights and counts font, size and color violations in Excel character ranges, then
' reports the totals and offers to save the checked workbook as a copy. checkChara and checkChara2
' walk text one character at a time and collate each candidate with FontCheckDBCollation. In
' UNI_CHECK mode each finding goes to FontErrDisplay; otherwise it goes to SetHighlight, which
' recolors the character and updates the shared counters and distinct-name arrays.
' FontErrAllDisplay builds its summary only from those counters and arrays, so it has to run after
' every finding is recorded. SaveDocument makes sure the workbook is saved, picks an unused copy
' name and shows a save-as dialog, while SubProgress forwards progress to the background worker
' m_bw.
Option Explicit On
Imports excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms

Partial Public Class FontCheck : Implements IDisposable
    ' メッセージボックス属性 
    '名前を付けて保存用ダイアログ

    '一括チェック時、中断・終了メッセージ用
    ' [スレッドセーフファイルチェック状態]
    '上書き保存確認メッセージ（実行前）
    '上書き保存確認メッセージ（実行前読み取り専用）
    '別ファイル保存確認メッセージ（実行前）
    '様式名称
    '書式違反カウント


    ''' <summary>
    ''' Function Name   :FontErrAllDisplay
    ''' Function Outline:Document the font error items in Microsoft Excel 97, and display the information to user when check all files.
    ''' Date            :2005.06.24
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FontErrAllDisplay(ByVal lngSyori As Long)

        Dim strMsg As String = String.Empty
        Dim lngTotalErrKensu As Long = 0
        Try

            '累積数の印字
            If SYORI_STOP = lngSyori Then
                strMsg = MSG_FONTCHK_ALL_CANCEL
            Else  ' 2 = Syori
                strMsg = MSG_FONTCHK_ALL_FIN
            End If
            ' The three category counters include header/footer findings, because SetHighlight
            ' increments them for both body and header calls.
            lngTotalErrKensu = m_FontErrorCount + m_SizeErrorCount + m_ColorErrorCount
            ' With zero findings only the no-violation message is shown, and the detailed sections
            ' below are skipped.
            If 0 = lngTotalErrKensu Then
                MsgBox(strMsg & MSG_FONTCHK_ALL_ERR_NOT_EXISTS, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, MSG_TITLE)
                Exit Sub
            Else
                strMsg = strMsg & CStr(lngTotalErrKensu) & MSG_FONTCHK_ALL_ERR_EXISTS
                ' The body count is the total minus the header/footer count. For example, font 3,
                ' size 1 and color 0 give a total of 4; with 1 header hit, 3 body hits remain and
                ' the color legend is printed. Each color line appears only when that category's
                ' body count (its counter minus its header counter) is positive.
                If 0 < lngTotalErrKensu - m_HeadErrorCount Then
                    strMsg = strMsg & vbCrLf & "違反箇所(ヘッダー・フッターを除く)は以下のとおり" & vbCrLf
                    strMsg = strMsg & "文字色が変更されています。" & vbCrLf
                    If 0 < m_FontErrorCount - m_HeadFontErrorCount Then
                        strMsg = strMsg & " フォント" & vbTab & "： ピンク" & vbCrLf
                    End If
                    If 0 < m_SizeErrorCount - m_HeadSizeErrorCount Then
                        strMsg = strMsg & " サイズ" & vbTab & "： 黄色" & vbCrLf
                    End If
                    If 0 < m_ColorErrorCount - m_HeadColorErrorCount Then
                        strMsg = strMsg & " 色" & vbTab & "： 水色" & vbCrLf
                    End If
                Else
                    strMsg = strMsg & vbCrLf & "本文の違反はありませんでした。" & vbCrLf
                End If
                ' m_HeadErrorCount grows on every SetHighlight call that has a non-empty pFont, so
                ' locations and categories are listed whenever any header/footer hit was recorded.
                If 0 < m_HeadErrorCount Then
                    '次に帳票ヘッダーエラーの印字
                    strMsg = strMsg & vbCrLf & "検出したヘッダー・フッターの違反は以下のとおりです。" & vbCrLf
                    strMsg = strMsg & " 場所" & vbTab & "： "
                    Dim i As Integer
                    ' The loop stops at UBound - 1 because SetHighlight always leaves the slot at
                    ' UBound as an unused spare. Items are joined with "， ", and a line break plus
                    ' an ideographic-space indent goes before every third item. With five items,
                    ' the break falls before item index 3.
                    For i = 0 To UBound(m_strHeadErrorIchi) - 1
                        If 0 <> i Then
                            strMsg = strMsg & "， "
                            If 0 = i Mod 3 Then strMsg = strMsg & vbCrLf & " " & vbTab & ChrW(12288) & " "
                        End If
                        strMsg = strMsg & m_strHeadErrorIchi(i)
                    Next i

                    strMsg = strMsg & vbCrLf & " 箇所" & vbTab & "： "
                    Dim j As Integer
                    For j = 0 To UBound(m_strHeadErrorName) - 1
                        If 0 <> j Then
                            strMsg = strMsg & "， "
                            If 0 = j Mod 3 Then strMsg = strMsg & vbCrLf & ChrW(12288)
                        End If
                        strMsg = strMsg & m_strHeadErrorName(j)
                    Next j
                Else
                    strMsg = strMsg & vbCrLf & "ヘッダー・フッターの違反はありませんでした。"
                End If
                ''次にフォントの印字
                strMsg = strMsg & vbCrLf
                ' The font section uses m_FontErrorCount, which includes header/footer font hits,
                ' not just body hits.
                If 0 = m_FontErrorCount Then

                    strMsg = strMsg & MSG_FONTCHK_ALL_ERRFONT_NOT_EXISTS
                Else
                    strMsg = strMsg & MSG_FONTCHK_ALL_ERRFONT_EXISTS
                    Dim k As Integer
                    For k = 0 To UBound(m_strFontErrorName) - 1
                        If 0 <> k Then
                            strMsg = strMsg & "， "
                            If 0 = k Mod 3 Then strMsg = strMsg & vbCrLf & ChrW(12288)
                        End If
                        ' Theme font tokens such as "+mn-lt" are replaced with ＭＳ Ｐゴシック for
                        ' display. This writes into m_strFontErrorName itself, so later
                        ' comparisons in SetHighlight see the replaced name.
                        If "+mn-lt" = Trim(m_strFontErrorName(k)) OrElse _
                           "+mj-ea" = Trim(m_strFontErrorName(k)) OrElse _
                           "+mn-ea" = Trim(m_strFontErrorName(k)) Then
                            m_strFontErrorName(k) = "ＭＳ Ｐゴシック"
                        End If
                        strMsg = strMsg & m_strFontErrorName(k)
                    Next k

                End If
                MsgBox(strMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, MSG_TITLE)
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub


    '=================================================================
    ' 処理名    ：不正文字属性設定処理  
    ' 機能説明  ：不正文字に色を付ける
    ' 注意点    ：なし
    ' 返り値    ：なし
    '=================================================================
    ''' <summary>
    ''' Function Name   :SetHighlight
    ''' Function Outline:Document the font error items in Microsoft Excel 97, and re-display the document data as a different color.
    ''' Date            :2005.06.24
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetHighlight(ByVal nResult As Integer, Optional ByVal objChar As Object = Nothing, Optional ByVal pFont As String = "", Optional ByVal strHFName As String = "")
        Dim bCheck As Boolean = False
        Dim i As Int64 = 0
        Dim strFont As String = String.Empty
        Try
            ' With no Excel character (the header/footer path), the font name comes from pFont;
            ' otherwise it is read from the character's Font.Name.
            If IsNothing(objChar) Then

                strFont = pFont
            Else
                strFont = objChar.Font.name

            End If
            ' Each known result recolors the character through ColorIndex, but only when a
            ' character range was passed, and increments that category's counter.
            Select Case nResult
                Case ERR_FONT
                    If Not IsNothing(objChar) Then
                        objChar.Font.ColorIndex = COLOR_ERR_FONT ' pink
                    End If
                    m_FontErrorCount = m_FontErrorCount + 1

                    bCheck = False
                    ' m_strFontErrorName holds distinct names only. A new name goes into the spare
                    ' slot at UBound, and the array is then grown by one. For example, with UBound
                    ' 0 the search runs no iterations, the name is stored at index 0 and UBound
                    ' becomes 1.
                    For i = 0 To UBound(m_strFontErrorName) - 1
                        If m_strFontErrorName(i) = strFont Then
                            bCheck = True
                            Exit For
                        End If

                    Next i
                    '存在チェック
                    If Not bCheck Then

                        i = UBound(m_strFontErrorName)
                        ReDim Preserve m_strFontErrorName(i + 1)
                        m_strFontErrorName(i) = strFont
                    End If

                    'v4.0.0 フォントエラーの場合,ヘッダ・フッタへの書きも行う。
                    If pFont <> "" Then
                        bCheck = False
                        For i = 0 To UBound(m_strHeadErrorName) - 1
                            If m_strHeadErrorName(i) = MSG_FONTCHK_FONT Then
                                bCheck = True
                                Exit For
                            End If
                        Next i
                        '存在チェック
                        If Not bCheck Then
                            i = UBound(m_strHeadErrorName)
                            ReDim Preserve m_strHeadErrorName(i + 1)
                            m_strHeadErrorName(i) = MSG_FONTCHK_FONT
                        End If
                    End If
                Case ERR_FONT_SIZE
                    If Not IsNothing(objChar) Then
                        objChar.Font.ColorIndex = COLOR_ERR_FONTSIZE ' yellow
                    End If
                    m_SizeErrorCount = m_SizeErrorCount + 1

                    'v4.0.0 フォントエラーの場合,ヘッダ・フッタへの書きも行う。
                    If pFont <> "" Then
                        bCheck = False
                        For i = 0 To UBound(m_strHeadErrorName) - 1
                            If m_strHeadErrorName(i) = MSG_FONTCHK_SIZE Then
                                bCheck = True
                                Exit For
                            End If
                        Next i
                        '存在チェック
                        If Not bCheck Then
                            i = UBound(m_strHeadErrorName)
                            ReDim Preserve m_strHeadErrorName(i + 1)
                            m_strHeadErrorName(i) = MSG_FONTCHK_SIZE
                        End If
                    End If
                Case ERR_FONT_COLOR
                    If Not IsNothing(objChar) Then
                        objChar.Font.ColorIndex = COLOR_ERR_FONTCOLOR ' light blue
                    End If
                    m_ColorErrorCount = m_ColorErrorCount + 1

                    'v4.0.0 フォントエラーの場合,ヘッダ・フッタへの書きも行う。
                    If pFont <> "" Then
                        bCheck = False
                        For i = 0 To UBound(m_strHeadErrorName) - 1
                            If m_strHeadErrorName(i) = MSG_FONTCHK_COLOR Then
                                bCheck = True
                                Exit For
                            End If
                        Next i
                        '存在チェック
                        If Not bCheck Then
                            i = UBound(m_strHeadErrorName)
                            ReDim Preserve m_strHeadErrorName(i + 1)
                            m_strHeadErrorName(i) = MSG_FONTCHK_COLOR
                        End If
                    End If
                ' Unrecognized results only turn the character green and touch no category
                ' counter. The header/footer step below still counts them when pFont is given.
                Case Else
                    If Not IsNothing(objChar) Then
                        objChar.Font.ColorIndex = COLOR_ERR_OTHER ' green
                    End If
            End Select

            ' Every header/footer call adds one to m_HeadErrorCount, but each location name
            ' strHFName is stored only once.
            If pFont <> "" Then
                m_HeadErrorCount = m_HeadErrorCount + 1
                bCheck = False
                For i = 0 To UBound(m_strHeadErrorIchi) - 1
                    If m_strHeadErrorIchi(i) = strHFName Then
                        bCheck = True
                        Exit For
                    End If
                Next i
                '存在チェック
                If Not bCheck Then
                    i = UBound(m_strHeadErrorIchi)
                    ReDim Preserve m_strHeadErrorIchi(i + 1)
                    m_strHeadErrorIchi(i) = strHFName
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Progress is passed to m_bw as the percentage argument plus a tag string: "B:max" for a book,
    ''' "S:max:label" for a sheet, "C:max" for a cell. The ProgressChanged handler has to parse
    ''' these tags. An unrecognized intKbn reports nothing.
    ''' </summary>
    Public Sub SubProgress(ByVal intKbn As Integer, ByVal intMax As Integer, ByVal intValue As Integer, Optional ByVal strLabel As String = "")
        Try
            Select Case intKbn
                Case PB_BOOK
                    m_bw.ReportProgress(intValue, "B:" & CStr(intMax))
                Case PB_SHEET
                    m_bw.ReportProgress(intValue, "S:" & CStr(intMax) & ":" & strLabel)
                Case PB_CELL
                    m_bw.ReportProgress(intValue, "C:" & CStr(intMax))
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only after SaveAs has run. Every early exit and every dialog cancel leaves
    ''' bReturn False, and the Finally block assigns it.
    ''' </summary>
    Public Function SaveDocument(ByVal flag As Integer) As Boolean
        Dim bReturn As Boolean = False
        Dim strFilename As String = String.Empty
        Dim strSaveDirectory As String = String.Empty
        Dim strSaveFileName As String = String.Empty
        Dim strSaveFullName As String = String.Empty

        Dim lngPathNo As Long = 0
        Dim CheckSheet As String
        Dim iLoop As Integer
        Try
            '保存がされているか確認
            If m_thisbook.Saved = False Then

                '前処理の確認
                m_yesno = MsgBox(MSG_SAVEDOCUMENT_CONFIRM, MsgBoxStyle.Question + MsgBoxStyle.YesNo, MSG_TITLE)
                If MsgBoxResult.No = m_yesno Then
                    Exit Function

                Else
                    If m_thisbook.ReadOnly = True Then
                        m_yesno = MsgBox(Dir(m_thisbook.FullName) & MSG_READONLY_CONFIRM, MsgBoxStyle.Information, MSG_TITLE)
                        Exit Function
                    Else
                        '保存の処理
                        m_thisbook.Save()
                    End If

                End If

            End If
            '別ファイル保存の確認 
            m_yesno = MsgBox(MSG_RESULT_SAVEAS_CONFIRM, MsgBoxStyle.Question + MsgBoxStyle.YesNo, MSG_TITLE)
            If MsgBoxResult.No = m_yesno Then
                Exit Function
            Else
                ' A workbook that has never been saved has FullName equal to Name, so no directory
                ' is used. Otherwise FullName is split into its file-name part and a directory
                ' part that keeps its trailing separator.
                If m_thisbook.FullName = m_thisbook.Name Then
                    strSaveDirectory = String.Empty
                    strSaveFileName = m_thisbook.Name
                Else
                    strSaveFileName = Dir(m_thisbook.FullName)
                    strSaveDirectory = Left(m_thisbook.FullName, Len(m_thisbook.FullName) - Len(strSaveFileName))
                End If
                ' 入力ファイル名の変更
                If flag = 1 Then
                    CheckSheet = ""
                    For iLoop = 0 To 31
                        m_FormName = Replace(m_FormName, Chr(iLoop), "")
                    Next iLoop
                    m_FormName = "_" + m_FormName
                Else
                    CheckSheet = "一覧"
                    m_FormName = ""
                End If

                ' If the name already carries the copy prefix and " ～ ", only the text after that
                ' separator is kept, so saving a copy again does not stack prefixes. The +3 skips
                ' the three characters of " ～ ".
                If (COPYFILE_NAMEHEADER = Left(strSaveFileName, Len(COPYFILE_NAMEHEADER))) And (0 <> InStr(strSaveFileName, " ～ ")) Then
                    strSaveFileName = Mid(strSaveFileName, InStr(strSaveFileName, " ～ ") + 3)
                End If
                strFilename = strSaveFileName
                strSaveFullName = strSaveDirectory

                ' The first candidate has no number. Later ones add " ( 2)" and so on, since Str
                ' puts a leading space before positive numbers. The loop stops at the first name
                ' that Dir cannot find.
                For lngPathNo = 1 To COPYFILE_MAX
                    If 1 = lngPathNo Then
                        strFilename = COPYFILE_NAMEHEADER & CheckSheet & m_FormName & " ～ " & strSaveFileName
                    Else
                        strFilename = COPYFILE_NAMEHEADER & CheckSheet & m_FormName & " (" & Str(lngPathNo) & ") ～ " & strSaveFileName
                    End If
                    strSaveFullName = strSaveDirectory & strFilename
                    ' ファイルが存在しないときは、処理を抜ける
                    If "" = Dir(strSaveFullName) Then Exit For
                Next
                ' When no free name was found, the loop leaves lngPathNo at COPYFILE_MAX + 1, and
                ' this branch reports that the limit was reached.
                If COPYFILE_MAX < lngPathNo Then

                    MsgBox(MSG_RESULT_SAVEAS_FILEMAX_CONFIRM, MsgBoxStyle.Information, MSG_TITLE)
                    Exit Function
                Else
                    ' The dialog is seeded with the proposed name and folder. An empty returned
                    ' path means the user cancelled, and nothing is written.
                    Dim strfpath As String = m_oUtility.ShowFileDialog(strFilename, System.IO.Path.GetDirectoryName(strSaveFullName), DLG_EXTENSION_FILTER, DLG_TITLE_NAME, welsaVan.Utility.DIALOG_SAVEAS)
                    If "" = strfpath Then
                        bReturn = False
                    Else
                        m_thisbook.SaveAs(strfpath)
                        bReturn = True

                    End If

                End If
            End If
        Catch ex As Exception
            Throw ex
        Finally
            SaveDocument = bReturn
        End Try
    End Function


    '=================================================================
    ' 処理名    ：不正文字チェック      
    ' 機能説明  ：不正文字の有無をチェックする
    ' 返り値    ：True:正常、False:不正文字有り
    '=================================================================
    Private Function checkChara(ByVal character As Object, ByVal nCode As Integer) As Boolean
        ' The result stays True unless FontErrDisplay returns False, which stops the scan at once.
        ' The Finally block still assigns the result on that early exit.
        Dim bRet As Boolean = True
        Dim i As Integer
        Dim ch As Object
        Dim result As Integer
        ch = Nothing
        result = ERR_NORMAL
        Try
            ' 1文字ごとに調べる
            For i = 1 To Len(character.Text)
                result = ERR_NORMAL
                ch = character.Characters(Start:=i, Length:=1)

                ' 外字かどうかのチェック
                If ch.text <> "" And ch.text <> " " And ch.text <> "　" And IsTarget(ch.text) Then
                    result = FontCheckDBCollation(ch)
                End If
                If result <> ERR_NORMAL Then

                    ' In UNI_CHECK mode each finding is passed to FontErrDisplay with kind 3 and
                    ' the position i. In other modes the character is only highlighted and
                    ' counted.
                    If m_Check = UNI_CHECK Then
                        If Not FontErrDisplay(3, result, ch, Nothing, i, nCode) Then
                            bRet = False
                            Exit Function
                        End If
                    Else
                        Call SetHighlight(result, ch)

                    End If
                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally
            checkChara = (bRet)
        End Try
    End Function

    ''' <summary>
    ''' Works like checkChara, except that the loop length comes from strText instead of
    ''' character.Text. The caller therefore decides how many leading characters of the range are
    ''' examined.
    ''' </summary>
    Private Function checkChara2(ByVal strText As String, ByVal character As Object, ByVal nCode As Integer) As Boolean
        Dim bRet As Boolean = True
        Dim i As Integer
        Dim ch As Object
        Dim result As Integer
        ch = Nothing
        result = ERR_NORMAL
        Try
            ' 1文字ごとに調べる
            For i = 1 To Len(strText)
                result = ERR_NORMAL
                ch = character.Characters(Start:=i, Length:=1)

                ' 外字かどうかのチェック
                If ch.text <> "" And ch.text <> " " And ch.text <> "　" And IsTarget(ch.text) Then
                    result = FontCheckDBCollation(ch)
                End If
                If result <> ERR_NORMAL Then

                    If m_Check = UNI_CHECK Then
                        If Not FontErrDisplay(3, result, ch, Nothing, i, nCode) Then
                            bRet = False
                            Exit Function
                        End If
                    Else
                        Call SetHighlight(result, ch)

                    End If
                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally
            checkChara2 = (bRet)
        End Try
    End Function

End Class
