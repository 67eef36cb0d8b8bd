' Checks and marks the fonts used in worksheet headers, footers and shapes. FontSetHF rewrites one
' header or footer section so that text in each checked font gets that font's colour code, while
' text after it returns to the Normal style colour. getHFCtrlName turns control codes into
' bracketed labels. FontErrDisplayHF reports one violation and asks whether to go on.
' FontCheckTransactionAtShapes walks the text boxes, the text boxes inside groups, and the
' comments, and either checks or colours each one depending on m_FontchkList.
Option Explicit On

Imports Microsoft.VisualBasic
Imports Microsoft.Office.Core.MsoTriState
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class FontCheck
    Implements IDisposable


    '定数定義


#Region "変数定義・プロパティ定義"

#Region "変数定義"
#End Region



#End Region


#Region "内部関数"

    ''' <summary>
    ''' チェック対象のフォントの文字にヘッダー・フッタの色指定を挿入する
    ''' </summary>
    ''' <param name="strHF">文字列</param>
    ''' <param name="string1">文字列１</param>
    ''' <param name="string2">文字列２</param>
    ''' <param name="HdFdname">ヘッダーフッターの名前</param>
    Private Sub FontSetHF(ByRef strHF As Object, ByVal string1 As String, ByVal string2 As String, ByVal HdFdname As String)

        ' index holds where the font name was found, and kagion holds the closing quote of the
        ' font code that follows it.
        Dim index As Integer
        Dim kagion As Integer
        Dim fontname As String
        Dim fontnameNo As String
        Dim hasInserted As Boolean
        Dim IndexK As Integer
        Dim IndexFont As Integer
        Dim IndexEndEx As Integer

        ' An empty section has no font codes, so it is left untouched.
        If strHF = "" Then
            Exit Sub
        End If

        '変数の初期値設定
        Dim strstr As String = CStr(strHF)
        ' The Normal style's font and colour are the defaults that text outside the checked fonts
        ' returns to.
        fontnameNo = m_thisbook.Styles("Normal").Font.Name
        Dim intColor As Integer = m_thisbook.Styles("Normal").Font.Color
        Dim strColor As String = intColor.ToString("X6")

        ' Excel stores colours with red in the low byte, so the hex pairs are reversed; for
        ' example 255 gives "0000FF", which becomes "&KFF0000", an 8-character code, which is why
        ' codes are removed 8 characters at a time.
        strColor = "&K" + Mid(strColor, 5, 2) + Mid(strColor, 3, 2) + Mid(strColor, 1, 2)

        hasInserted = False

        ' Each checked row of the ribbon's grid is applied in turn to the same string, so later
        ' rows see codes inserted by earlier ones.
        For k As Integer = 0 To Ribbon.DGridCount - 1

            If Ribbon.CheckBox(k) Then
                fontname = Ribbon.Fontnametbl(k)
                index = strstr.IndexOf(fontname)
                ' The font name is not written out, so it can only apply by default when it is the
                ' Normal font.
                If 0 > index Then
                    If fontnameNo = fontname Then
                        ' The start of the text is in the Normal font only when the section does
                        ' not open with a font code.
                        If strstr.StartsWith("&""") Then
                        Else
                            strstr = strstr.Insert(0, HedColorselect(Ribbon.ColorNotbl(k)))
                            hasInserted = True
                            kagion = 0
                            GoTo JUMP1
                        End If
                    End If
                    GoTo JUMP3
                Else
                    ' The colour code goes right after the closing quote of the font code.
                    kagion = strstr.IndexOf("""", index + Len(fontname))
                End If
                '先頭にフォント指定が無い場合は追加する
                GoTo JUMP2
JUMP0:
                strstr = strstr.Insert(kagion + 1, HedColorselect(Ribbon.ColorNotbl(k)))
                hasInserted = True
                ' A default colour code 10 characters before the name sits directly in front of
                ' the font code ("&K"+6+"&\"" = 10). It is dropped so it cannot sit next to the
                ' new colour.
                If 0 <= (index - 10) Then
                    IndexK = strstr.IndexOf(strColor, index - 10)
                    If index - 10 = (IndexK) Then
                        strstr = strstr.Remove(IndexK, 8)
                        kagion = kagion - 8
                    End If
                End If

JUMP1:
                Do
                    ' Searching from kagion + 8 steps past the colour code inserted at kagion + 1.
                    IndexK = strstr.IndexOf("&K", kagion + 8)
                    IndexFont = strstr.IndexOf("&""", kagion + 8)
                    ' If no colour codes follow, the default colour is restored before the next
                    ' font code, so only the checked font's run changes colour.
                    If 0 > IndexK Then
                        If 0 <= IndexFont Then
                            strstr = strstr.Insert(IndexFont, strColor)
                        End If
                        Exit Do
                    ElseIf 0 > IndexFont Then
                        While 0 <= IndexK
                            strstr = strstr.Remove(IndexK, 8)
                            IndexK = strstr.IndexOf("&K", IndexK)
                        End While
                        Exit Do
                    ElseIf IndexK < IndexFont Then
                        strstr = strstr.Remove(IndexK, 8)
                    Else
                        IndexEndEx = strstr.IndexOf("""", IndexFont + 2)
                        ' Mid is 1-based, so IndexEndEx + 2 is the character right after the
                        ' quote; the default colour is added only when no code already follows the
                        ' font code.
                        If 0 <= IndexEndEx AndAlso "&" <> Mid(strstr, IndexEndEx + 2, 1) Then
                            strstr = strstr.Insert(IndexFont, strColor)
                        End If
                        Exit Do
                    End If
                Loop

                If 0 <= IndexFont Then
                    ' The next match is searched for from the next font code, past any colour code
                    ' placed before it, so each occurrence of the font gets its own colour.
                    index = strstr.IndexOf(fontname, IndexFont)
                    kagion = strstr.IndexOf("""", index + Len(fontname))
                Else
                    index = -1
                End If

JUMP2:
                ' This loops back until no further occurrence of the font remains.
                If 0 <= index Then
                    GoTo JUMP0
                End If
            End If

JUMP3:
        Next

        If hasInserted Then
            '文字数チェック
            If Len(strstr) + Len(string1) + Len(string2) > 255 Then
                MessageBox.Show(HdFdname & "文字数が超えました。チェックは行えません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                strHF = strstr
            End If
        End If

    End Sub
    ''' <summary>
    ''' 制御文字をコントロール名に変換する
    ''' </summary>
    ''' <param name="ctrlchar">入力制御文字</param>
    Private Function getHFCtrlName(ByVal ctrlchar As String) As String
        Dim strName As String = String.Empty
        Try
            Dim RegExpClass As Object
            ' Late-bound VBScript regex objects match page-number codes with an optional signed
            ' offset.
            RegExpClass = CreateObject("VBScript.RegExp")
            ' 検索対象となる正規表現パターンを設定
            RegExpClass.Pattern = "\&P(\+\d+)|\&P(\-\d+)|\&P"
            ' 検索対象を検索する際に、すべてを見つける
            RegExpClass.Global = True
            ' 検索を行う際に、小文字と大文字を区別する
            RegExpClass.IgnoreCase = False

            ' Fixed codes are compared exactly, and any other code gives an empty string.
            If ctrlchar = "&D" Then '  日付挿入
                strName = "&[日付]"
            ElseIf ctrlchar = "&T" Then '  時刻挿入
                strName = "&[時刻]"
            ElseIf ctrlchar = "&F" Then '  ファイル名挿入
                strName = "&[ファイル名]"
            ElseIf ctrlchar = "&A" Then '  シート名挿入
                strName = "&[シート名]"
            ElseIf RegExpClass.Test(ctrlchar) Then '  ページ数挿入
                Dim Matches
                Matches = RegExpClass.Execute(ctrlchar)
                ' Only one group can match, so for example "&P+1" gives "&[ページ数]+1".
                strName = "&[ページ数]" & Matches.Item(0).SubMatches(0) & Matches.Item(0).SubMatches(1)
            ElseIf ctrlchar = "&N" Then '  総ページ数挿入
                strName = "&[総ページ数]"
            ElseIf ctrlchar = "&&" Then '  ＆
                strName = "&"
            ElseIf ctrlchar = "&Z" Then '  ブック・パス
                strName = "&[パス]"
            Else
                strName = ""
            End If

        Catch ex As Exception
            Throw ex
        Finally
            ' The label is assigned in Finally, so it is set even when the exception is rethrown.
            getHFCtrlName = strName
        End Try
    End Function
    ''' <summary>
    ''' 対象のヘッダー・フッタを選択する
    ''' </summary>
    ''' <param name="nResult">違反中身</param>
    ''' <param name="strHFName">対象ヘッダー・フッタ名</param>
    ''' <param name="strMoji">違反文字</param>
    ''' <param name="strFont">違反フォント</param>
    ''' <param name="strSize">違反フォントサイズ</param>
    ''' <returns>True   :検索を続行する
    '''          False  :検索中止</returns>
    Private Function FontErrDisplayHF(ByVal nResult As Integer, ByVal strHFName As String, ByVal strMoji As String, ByVal strFont As String, ByVal strSize As String) As Boolean

        Dim blnResult As Boolean = True
        Dim strMessage As String = String.Empty
        Try

            strMessage = MSG_FONTCHK_ERR_FONT_EXISTS & vbCrLf & vbCrLf
            strMessage = strMessage & MSG_FONTCHK_FONT_POSITION & vbTab & "：" & strHFName & vbCrLf
            ' An nResult other than the three known values adds no violation line.
            Select Case nResult
                Case ERR_FONT
                    strMessage = strMessage & MSG_FONTCHK_FONT_VIOLATION & vbTab & "：フォント" & vbCrLf
                Case ERR_FONT_SIZE
                    strMessage = strMessage & MSG_FONTCHK_FONT_VIOLATION & vbTab & "：サイズ" & vbCrLf
                Case ERR_FONT_COLOR
                    strMessage = strMessage & MSG_FONTCHK_FONT_VIOLATION & vbTab & "：色" & vbCrLf
            End Select
            strMessage = strMessage & MSG_FONTCHK_CHARACTER & vbTab & "：" & strMoji & vbCrLf
            strMessage = strMessage & MSG_FONTCHK_FONT & vbTab & "：" & strFont & vbCrLf
            strMessage = strMessage & MSG_FONTCHK_SIZE & vbTab & "：" & strSize & vbCrLf & vbCrLf & MSG_FONTCHK_CONFIRM_GOTO_NEXT

            'strMessageの内容をパネルに表示し,ボタンがクリックされたとき戻り値を取得
            m_yesno = MsgBox(strMessage, (MsgBoxStyle.YesNo Or MsgBoxStyle.Question), MSG_TITLE)
            ' The answer is also kept in m_yesno, and choosing No stops the search.
            If m_yesno = MsgBoxResult.No Then
                '検索中止
                blnResult = False
            End If

        Catch ex As Exception
            Throw ex
        Finally
            FontErrDisplayHF = blnResult
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when every shape has been processed; an aborted check leaves it False
    ''' through Exit Try.
    ''' </summary>
    Private Function FontCheckTransactionAtShapes(ByVal xlSheet As Object, ByRef DIC As Dictionary(Of String, String)) As Boolean
        Dim blnResult As Boolean = False
        Dim i As Long
        Dim objDrawing As New Object
        Dim intShape As Long
        Try

            blnResult = False
            'テキストボックス
            For intShape = 1 To xlSheet.Shapes.Count
                ' Shapes are 1-based, and each type branch ends with Continue For, so a shape is
                ' handled at most once.
                If xlSheet.Shapes.Item(intShape).Type = Microsoft.Office.Core.MsoShapeType.msoTextBox Then
                    objDrawing = xlSheet.Shapes.Item(intShape).DrawingObject
                    ' When m_FontchkList is 0, checkChara checks the shape; otherwise FontSet
                    ' applies the colouring using DIC.
                    If m_FontchkList = 0 Then
                        If Not checkChara(objDrawing, EXCEL_ITEM_TEXTBOX) Then Exit Try
                    Else
                        FontSet(m_FontchkList, objDrawing.Text, objDrawing, DIC)
                    End If
                    Continue For
                End If
                'グループ内のテキストボックス
                If xlSheet.Shapes.Item(intShape).Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
                    ' Only text boxes directly inside a group are visited, not those in nested
                    ' groups.
                    For i = 1 To xlSheet.Shapes.Item(intShape).GroupItems.Count
                        If xlSheet.Shapes.Item(intShape).GroupItems(i).type = Microsoft.Office.Core.MsoShapeType.msoTextBox Then
                            objDrawing = xlSheet.Shapes.Item(intShape).GroupItems(i).DrawingObject
                            If m_FontchkList = 0 Then
                                If Not checkChara(objDrawing, EXCEL_ITEM_TEXTBOX) Then Exit Try
                            Else
                                FontSet(m_FontchkList, objDrawing.Text, objDrawing, DIC)
                            End If
                        End If
                    Next i
                    Continue For
                End If
                'コメント
                If xlSheet.Shapes.Item(intShape).Type = Microsoft.Office.Core.MsoShapeType.msoComment Then
                    objDrawing = xlSheet.Shapes.Item(intShape).DrawingObject
                    If m_FontchkList = 0 Then
                        If Not checkChara(objDrawing, EXCEL_ITEM_COMMENT) Then Exit Try
                    Else
                        FontSet(m_FontchkList, objDrawing.Text, objDrawing, DIC)
                    End If
                    Continue For
                End If

            Next intShape

            blnResult = True
        Catch ex As Exception
            Throw ex
        Finally
            FontCheckTransactionAtShapes = blnResult
        End Try
    End Function
#End Region


End Class
