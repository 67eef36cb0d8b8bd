' Checks the fonts used in an Excel sheet against rows of allowed fonts in m_FontdataSet, and
' handles the sheet state that decides whether a sheet is checked at all. FontCheckDBCollation
' compares one character's font name, size and colour with each row, using SizeMatching and the
' shared m_FontCondition to judge size, and returns an error code. FontCheckTransactionAtHF sends
' the six page-setup header and footer sections either to FontSetHF or to checkHF, depending on
' m_FontchkList. IsProtected and IsVisible ask the user whether to skip or reveal a locked or
' hidden sheet, and IsTarget filters out strings that begin with a control character.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Partial Public Class FontCheck
    Implements IDisposable

#Region "定数の定義"

#End Region

#Region "変数の定義"
#End Region

#Region "メソッド"
    Private Function FontCheckTransactionAtHF(ByVal xlSheet As Object, ByRef DIC As Generic.Dictionary(Of String, String)) As Boolean
        '機能      : ヘッダ/フッタのチェック
        '
        '返り値    :
        '					True  - 正常終了
        '					False - エラー終了
        '
        '機能説明  :
        '
        '備考      :
        Dim blnRet As Boolean = False

        Try

            ' PageSetup holds the six header and footer strings, so it is read once and used for
            ' every section.
            Dim xlParentSheet As Object = xlSheet.PageSetup

            ' When m_FontchkList is 2, FontSetHF gets each section together with the other two
            ' sections of the same header or footer row and a message prefix; any other value
            ' validates each section through checkHF and DIC.
            If (m_FontchkList = 2) Then

                FontSetHF(xlParentSheet.LeftHeader, xlParentSheet.CenterHeader, xlParentSheet.RightHeader, "左ヘッダのカラーで")

                FontSetHF(xlParentSheet.CenterHeader, xlParentSheet.LeftHeader, xlParentSheet.RightHeader, "中央ヘッダのカラーで")

                FontSetHF(xlParentSheet.RightHeader, xlParentSheet.CenterHeader, xlParentSheet.LeftHeader, "右ヘッダのカラーで")

                FontSetHF(xlParentSheet.LeftFooter, xlParentSheet.CenterFooter, xlParentSheet.RightFooter, "左フッタのカラーで")

                FontSetHF(xlParentSheet.CenterFooter, xlParentSheet.LeftFooter, xlParentSheet.RightFooter, "中央フッタのカラーで")

                FontSetHF(xlParentSheet.RightFooter, xlParentSheet.CenterFooter, xlParentSheet.LeftFooter, "右フッタのカラーで")

            Else
                'フォントの確認 - ParentSheet
                If checkHF(xlParentSheet.LeftHeader, "左ヘッダ", DIC) = False Then Exit Try
                ' The checkHF calls run in order, and the first False leaves via Exit Try with
                ' blnRet still False, so later sections are not checked and the caller receives
                ' False.
                If checkHF(xlParentSheet.CenterHeader, "中央ヘッダ", DIC) = False Then Exit Try
                If checkHF(xlParentSheet.RightHeader, "右ヘッダ", DIC) = False Then Exit Try
                If checkHF(xlParentSheet.LeftFooter, "左フッタ", DIC) = False Then Exit Try
                If checkHF(xlParentSheet.CenterFooter, "中央フッタ", DIC) = False Then Exit Try
                If checkHF(xlParentSheet.RightFooter, "右フッタ", DIC) = False Then Exit Try
            End If

            '初期化
            xlParentSheet = Nothing
            ' Reached only when no early exit happened; the FontSetHF branch has no early exit, so
            ' it always arrives here unless an exception is thrown.
            blnRet = True
        Catch ex As Exception
            Throw ex
        Finally
            ' Setting the result in Finally makes the early Exit Try paths return the current
            ' blnRet as well.
            FontCheckTransactionAtHF = blnRet
        End Try

    End Function
    Public Function FontCheckDBCollation(ByVal character As Object) As Integer
        Dim result As Integer = ERR_NORMAL
        Dim tmpFontName As String
        Dim RFont As Byte
        Dim GFont As Byte
        Dim BFont As Byte
        Dim sw As Integer = 0

        Try
            Dim i As Integer
            Dim fontName As String = character.Font.name

            ' Theme font tokens are not real font names, so they are replaced with a fixed name
            ' that can be compared against the table.
            If "+mn-lt" = Trim(fontName) OrElse "+mj-ea" = Trim(fontName) OrElse "+mn-ea" = Trim(fontName) Then
                fontName = "ＭＳ Ｐゴシック"
            End If

            ' First pass: a row accepts the character when its name is empty or equal,
            ' SizeMatching passes and its colour is null or equal; one such row is enough for
            ' ERR_NORMAL.
            For i = 0 To m_FontdataSet.Tables(0).Rows.Count - 1
                tmpFontName = m_FontdataSet.Tables(0).Rows(i)("FontName").ToString()

                If IsDBNull(m_FontdataSet.Tables(0).Rows(i)("FontColor")) = False Then
                    ' Color.FromArgb splits the stored integer into bytes and RGB rebuilds them in
                    ' Excel's order, e.g. stored &HFF0000 gives R=255, G=0, B=0 and RGB gives 255,
                    ' Excel's red; a null colour keeps the previous row's bytes, but the IsDBNull
                    ' test already accepts that row.
                    RFont = Color.FromArgb(CInt(m_FontdataSet.Tables(0).Rows(i)("FontColor"))).R
                    GFont = Color.FromArgb(CInt(m_FontdataSet.Tables(0).Rows(i)("FontColor"))).G
                    BFont = Color.FromArgb(CInt(m_FontdataSet.Tables(0).Rows(i)("FontColor"))).B
                End If

                ' 取得したフォント種類と条件に当てはまるか確認
                If ((tmpFontName = "" Or fontName = tmpFontName) And _
                SizeMatching(m_FontdataSet.Tables(0).Rows(i)("FontSize"), _
                             character.Font.size)) _
                    And (IsDBNull(m_FontdataSet.Tables(0).Rows(i)("FontColor")) Or character.Font.Color = RGB(RFont, GFont, BFont)) Then
                    'NULLか色が一致していればＯＫ
                    result = ERR_NORMAL
                    Exit Try
                End If
            Next

            ' Reached only when no row matched all three conditions; this pass decides which
            ' condition failed.
            For i = 0 To m_FontdataSet.Tables(0).Rows.Count - 1
                tmpFontName = m_FontdataSet.Tables(0).Rows(i)("FontName").ToString()

                '正しいフォントがないかを確認
                If (tmpFontName = "" Or fontName = tmpFontName) Then
                    ' Marks that at least one row accepts the font name, so a later failure is
                    ' about size rather than about the font itself.
                    sw = 1
                    If SizeMatching(m_FontdataSet.Tables(0).Rows(i)("FontSize"), _
                                    character.Font.size) Then

                        ' Name and size fit, so colour is the only condition that failed in the
                        ' first pass.
                        result = ERR_FONT_COLOR
                        Exit Try
                    End If
                End If
            Next
            ' Example: one row "Meiryo" size 10 with m_FontCondition 1, character Meiryo 11pt,
            ' gives sw=1 and no size match, so ERR_FONT_SIZE.
            If sw = 0 Then
                result = ERR_FONT
            Else
                result = ERR_FONT_SIZE
            End If
        Catch ex As Exception
            Throw ex
        Finally
            FontCheckDBCollation = result
        End Try

    End Function

    '機能      : シートの保護のチェック
    '
    '返り値    : 
    '
    '機能説明  : 
    '
    '備考      :
    Public Function IsProtected(ByVal xlSheet As Object) As Integer
        ' Returns 0 when the sheet is not protected, 1 when the user chose to skip it, and 2 when
        ' the user chose to stop.
        Dim target As Integer = 0

        Try
            Dim answer As Long

            If xlSheet.ProtectContents = True Then

                answer = MsgBox("[" & xlSheet.Name & "]" & "　シートが保護されています。" & ControlChars.CrLf & _
                           "保護を解除してから再度チェックを行ってください。" & ControlChars.CrLf & "シートをスキップしますか？" _
                           & ControlChars.CrLf & ControlChars.CrLf _
                           & "[はい] : このシートでの検索を行わず、次のシートから検索を実行します。" & ControlChars.CrLf _
                           & "[いいえ] : 中断します。 ", _
                             MsgBoxStyle.Information + MsgBoxStyle.YesNo, MSG_TITLE)


                ' The dialog offers only Yes and No, so target is always 1 or 2 on this path.
                Select Case answer
                    Case vbYes : target = 1
                        '保護されている場合の選択
                    Case vbNo : target = 2
                End Select

            Else
                target = 0
            End If

        Catch ex As Exception
            Throw ex
        Finally
            IsProtected = target
        End Try

    End Function

    '機能      : シートの表示状態チェック
    '
    '返り値    : 
    '
    '機能説明  : 
    '
    '備考      :
    Public Function IsVisible(ByVal xlSheet As Object) As Boolean
        '機能      : シートの表示状態チェック
        '
        '返り値    : True  - 表示している
        '						False - 表示していない
        '
        '機能説明  : 
        '
        '備考      :
        Dim blnRet As Boolean = False
        ' blnRetl records whether the sheet should be checked, and blnRet, which is returned,
        ' follows it.
        Dim blnRetl As Boolean = True

        Try

            ' xlSheetHidden is 0 and so equals False, which means plainly hidden sheets get the
            ' prompt; xlSheetVeryHidden (2) does not equal False and falls to the ElseIf.
            If xlSheet.Visible = False Then

                m_yesno = MsgBox("[" & xlSheet.Name & "]" & "シートは現在非表示になっています。表示モードに切替えて検索を行いますか？" & ControlChars.CrLf & ControlChars.CrLf & _
                                 "[はい]: このシートを表示させ検索を実行します。" & ControlChars.CrLf & ControlChars.CrLf & _
                                 "[いいえ]: このシートでの検索を行わず、次のシートから検索を実行します。", _
                             MsgBoxStyle.Question + MsgBoxStyle.YesNo, MSG_TITLE)


                ' The answer is stored in the field m_yesno, so it is still available after this
                ' call returns.
                If MsgBoxResult.Yes = m_yesno Then
                    ' The sheet is made visible in the workbook itself, and it stays visible after
                    ' the check.
                    xlSheet.Visible = True
                    blnRetl = True
                Else
                    blnRetl = False
                End If

            ElseIf _
                xlSheet.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVeryHidden Or _
                xlSheet.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden Then
                ' Very hidden sheets are skipped without asking the user.
                blnRetl = False
            End If

            'チェック対象かをリターン
            'チェック対象と判断後、非表示になっていてユーザが表示しないことを
            'を選択した場合を配慮
            If blnRetl = True Then blnRet = True

        Catch ex As Exception
            Throw ex
        Finally
            IsVisible = blnRet
        End Try

    End Function

    '機能      : 対象文字列かの判定
    '返り値    : True  - 範囲外
    '						False - 範囲内
    '機能説明  : 
    '
    Public Function IsTarget(ByVal strText As String) As Boolean

        ' An empty string returns True; otherwise the result depends only on the first character,
        ' e.g. a tab (9) gives False and "A" (65) gives True.
        Dim bRet As Boolean = True

        If strText <> "" Then
            If (0 <= AscW(strText)) And (32 > AscW(strText)) Then
                bRet = False
            End If
        End If

        IsTarget = bRet

    End Function
#End Region

#Region "内部関数"

    Private Function NameMatching(ByVal DB_NAME As Object, _
                                 ByVal FONT_NAME As String) As Boolean

        Dim result As Boolean = False

        Try
            ' A null column counts as a wildcard and matches any font name.
            If (IsDBNull(DB_NAME)) Then result = True : Return result

            ' The comparison is late-bound between the column value and the font name string.
            If (DB_NAME = FONT_NAME) Then
                result = True
            End If

        Catch ex As Exception
            Throw ex
        Finally
            NameMatching = result
        End Try

    End Function

    Private Function ColorMatching(ByVal DB_COLOR As Object, _
                                 ByVal FONT_COLOR As Decimal) As Boolean

        Dim result As Boolean = False

        Try

            ' A null colour column matches any font colour.
            If (IsDBNull(DB_COLOR)) Then result = True : Return result

            If (DB_COLOR = FONT_COLOR) Then
                result = True
            End If


        Catch ex As Exception

            Throw ex

        Finally
            ColorMatching = result
        End Try

    End Function

    ''' <summary>
    ''' A null size matches any size; otherwise m_FontCondition 0 treats the table size as a
    ''' minimum, 1 requires equality and 2 treats it as a maximum, e.g. table 10 against font 9
    ''' passes only under 2, and any other condition value fails.
    ''' </summary>
    Private Function SizeMatching(ByVal DB_SIZE As Object, _
                                 ByVal FONT_SIZE As Decimal) As Boolean

        Dim result As Boolean = False

        Try

            If (IsDBNull(DB_SIZE)) Then result = True : Return result

            Select Case m_FontCondition
                Case Is = 0
                    If (DB_SIZE <= FONT_SIZE) Then
                        result = True
                    End If
                Case Is = 1
                    If (DB_SIZE = FONT_SIZE) Then
                        result = True
                    End If
                Case Is = 2
                    If (DB_SIZE >= FONT_SIZE) Then
                        result = True
                    End If
                Case Else
                    result = False
            End Select


        Catch ex As Exception

            Throw ex

        Finally
            SizeMatching = result
        End Try

    End Function

#End Region
End Class
