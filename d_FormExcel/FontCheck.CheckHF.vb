' Checks the fonts used in one Excel header or footer string, or collects their names, depending
' on m_FontchkList. With VBScript regular expressions it finds the string's ampersand codes. It
' then walks them in order to split the string into text runs, tagging each run with the font
' name, size, attribute text and color in effect there, starting from the workbook's Normal style.
' In check mode each run goes through checkFontHF, and failures go to FontErrDisplayHF or
' SetHighlight depending on m_Check. In list mode each run's font name is added to Dic. The result
' is False only when FontErrDisplayHF rejects an error; otherwise it is True.
Option Explicit On


Imports Microsoft.Office.Interop
Imports System.Collections.Generic

Partial Public Class FontCheck

    ''' <summary>
    ''' シート名、列名のftrftr, hdrhdrのフォントチェック
    ''' </summary>
    ''' <param name="strHF">シート名、列名のフッター、ヘッダーのデータ</param>
    ''' <param name="strHFname">シート名、列名</param>
    ''' <param name="Dic">使用フォントリストの格納先</param>
    ''' <returns>戻り値</returns>
    Private Function checkHF(ByVal strHF As Object, ByVal strHFname As String, ByRef Dic As Dictionary(Of String, String)) As Boolean
        ' flg is never changed, so every path that does not return False directly ends by
        ' returning True.
        Dim checkErr As Integer = 0
        Dim flg As Boolean = True
        '空はチェックしない
        If strHF = "" Then
            Return flg
        End If
        Try

            '']カメラマーク　\\パス　&Gファイルを入れる場合NG

            Dim FontName() As String = New String(0) {}
            Dim FontTrim() As String
            Dim FontSize() As String = New String(0) {}
            Dim FontAttr() As String = New String(0) {}
            Dim BaseName As String
            Dim BaseSize As String
            Dim BaseColor As String
            Dim BaseAttr As String

            ' HFFontName, FontName, FontSize, FontAttr and HFFontcolor are parallel arrays: index
            ' n holds the nth run's text, font name, size, attribute text and color. Each starts
            ' with one element, so when no run is recorded, the check loop still sees one Nothing
            ' element; it equals "" and is skipped.
            Dim HFFontName() As String = New String(0) {}
            Dim HFFontcolor() As String = New String(0) {}

            ' Matchhf holds reg's matches; the splitting loop relies on each match's zero-based
            ' FirstIndex and its Length.
            Dim Matchhf As Object
            Dim fontList As Object
            Dim refont As String
            Dim resize As String
            Dim recolor As String
            Dim reBold As String

            Dim newcell As Integer
            Dim idx As Integer
            Dim nLen As Integer
            Dim i As Integer
            Dim bHFMatch As Boolean
            Dim reFontTrim As String   '文字列から抽出したフォントのトリム
            Dim reFontsize As String    '文字列から抽出したフォントサイズ
            Dim reFontColor As String   '文字列から抽出したフォントの色
            Dim reFontAttr As String    '文字列から抽出した書式 BIUの順に"太字 斜体"

            Dim reg As Object = CreateObject("VBScript.RegExp")

            Dim reg1 As Object = CreateObject("VBScript.RegExp")
            Dim reg2 As Object = CreateObject("VBScript.RegExp")

            Dim reg3 As Object = CreateObject("VBScript.RegExp")

            Dim regColor As Object = CreateObject("VBScript.RegExp")
            ' VBScript alternation takes the first branch that matches, so the longer &P+n and
            ' &P-n branches must stay ahead of the bare &P. &K must be followed by exactly six
            ' characters. Codes listed here but not in reg1, reg2, reg3 or regColor (&P, &D, &T, &F,
            ' &A, &N, &&, &G, &Z) become text runs of their own.
            reg.Pattern = "\&""(.+?)""|\&(\d+)|\&P\+\d+|\&P\-\d+|\&D|\&T|\&F|\&A|\&P|\&N|\&\&|\&E|\&U|\&S|\&L|\&C|\&R|\&B|\&I|\&O|\&H|\&X|\&Y|&Z|&G|\&K......"
            '&PO or &PE or &P+99 or &P-99
            reg.Global = True
            reg.IgnoreCase = False

            ' reg1 only classifies a match as a font-name code; the name itself is read from
            ' SubMatches(0) of reg's match, because reg's first group captures the same quoted
            ' text.
            reg1.Pattern = "\&""(.+?)"""
            reg1.Global = True
            reg1.IgnoreCase = False

            ' reg2 classifies a size code; the digits are read from reg's second group,
            ' SubMatches(1).
            reg2.Pattern = "\&(\d+)"
            reg2.Global = True
            reg2.IgnoreCase = False


            reg3.Pattern = "\&E|\&U|\&S|\&L|\&C|\&R|\&B|\&I|\&O|\&H|\&X|\&Y"
            reg3.Global = True
            reg3.IgnoreCase = False


            ''\\ファイル名 &Fなど含んでいた場合NG
            regColor.Pattern = "\&K......"
            regColor.Global = True
            regColor.IgnoreCase = False

            ' reg is Global, so Execute returns every code in left-to-right order, which the
            ' position tracking below depends on.
            Matchhf = reg.Execute(strHF)   'シート名

            ''シートフォントの標準値を変数に代入
            With CType(m_thisbook.Styles("Normal"), Excel.Style).Font
                BaseName = CType(.Name, String)
                BaseSize = CStr(.Size)
                BaseColor = CType(.Color, String)

                '太字属性のを変数に代入
                BaseAttr = ""
                If .Bold = True Then
                    If BaseAttr = String.Empty Then
                        BaseAttr = "太字"
                    Else
                        BaseAttr = BaseAttr & " " & "太字"
                    End If

                End If
                If .Italic = True Then
                    If BaseAttr = String.Empty Then
                        BaseAttr = "斜体"
                    Else
                        BaseAttr = BaseAttr & " " & "斜体"
                    End If
                End If

            End With
            ''ヘッダーフッターにフォントの指定がない場合
            '' 当該セルのフォントをチェックする
            If Matchhf.count = 0 Then
                If m_FontchkList = 0 Then

                    checkErr = checkFontHF(strHF, BaseName, BaseSize, BaseColor)

                    '正常
                    If checkErr = ERR_NORMAL Then
                        ' An accepted result jumps to the end, so the method returns True.
                        GoTo NextRec

                    ElseIf m_Check = UNI_CHECK Then

                        ' If FontErrDisplayHF returns False, the whole check aborts with False; if
                        ' it returns True, the method carries on.
                        If FontErrDisplayHF(checkErr, strHFname, strHF, BaseName, BaseSize) Then
                            'OK
                            GoTo NextRec
                        Else
                            'NG
                            Return False
                        End If
                    Else
                        ' In the other check modes the error is recorded with no cell reference
                        ' rather than shown.
                        SetHighlight(checkErr, Nothing, BaseName, strHFname)
                    End If
                ElseIf m_FontchkList = 1 Then  '使用フォントリスト出し
                    Dim fn As String = BaseName
                    ' These three theme font names are replaced by one fixed font name, so that
                    ' Dic receives a concrete name.
                    If Trim(BaseName) = "+mn-lt" OrElse Trim(BaseName) = "+mj-ea" OrElse Trim(BaseName) = "+mn-ea" Then
                        fn = "ＭＳ Ｐゴシック"
                    End If

                    ' Dic acts as a set: each font name is added once with an empty value, and
                    ' duplicates are ignored.
                    If Not Dic.ContainsKey(fn) Then
                        Dic.Add(fn, "")
                    End If
                End If

            Else
                ''▼新フォントルールの一致
                ''フォント名、サイズ、色をfontListに入れる
                newcell = 0
                i = 1
                nLen = 1

                '素材フォント
                reFontTrim = BaseName
                ' The reFont* variables are the running state; each code changes them for the text
                ' that follows it.
                reFontsize = BaseSize
                reFontAttr = BaseAttr
                reFontColor = BaseColor


                For idx = 0 To Matchhf.count - 1

                    bHFMatch = False 'フォント
                    '素材フォント
                    refont = reFontTrim
                    resize = reFontsize
                    reBold = reFontAttr
                    recolor = reFontColor

                    fontList = Matchhf.Item(idx) ''フォント色　サイズ入りリスト
                    If reg1.Test(fontList.Value) Then
                        ' For &"Name,Style" the name replaces the running font name and Style
                        ' replaces the attribute text outright, rather than being appended. An
                        ' empty part, as in &",Style", keeps the previous value.
                        FontTrim = Split(fontList.SubMatches(0), ",")
                        If UBound(FontTrim) > -1 Then
                            If FontTrim(0) <> "" Then
                                reFontTrim = FontTrim(0)
                            End If
                            If UBound(FontTrim) > 0 Then
                                If FontTrim(1) <> "" Then
                                    reFontAttr = FontTrim(1)
                                End If
                            End If
                        End If
                        bHFMatch = True
                    ElseIf reg2.Test(fontList.Value) Then    '&サイズ
                        reFontsize = fontList.SubMatches(1)
                        bHFMatch = True

                    ElseIf reg3.Test(fontList.Value) Then    '&B &U &I &S
                        If fontList.Value = "&B" Then
                            If reFontAttr = "" Then
                                reFontAttr = "太字"
                            Else
                                reFontAttr = reFontAttr & " " & "太字"
                            End If

                        ElseIf fontList.Value = "&I" Then
                            If reFontAttr = "" Then
                                reFontAttr = "斜体"
                            Else
                                reFontAttr = reFontAttr & " " & "斜体"
                            End If
                        End If
                        bHFMatch = True
                    ElseIf regColor.Test(fontList.Value) Then    '&K 色指定
                        ' The three two-character pairs after &K are reversed: &K112233 becomes
                        ' 332211.
                        reFontColor = Mid(fontList.Value, 7, 2) & Mid(fontList.Value, 5, 2) & Mid(fontList.Value, 3, 2)
                        bHFMatch = True
                    Else
                        '上記以外は参照不要
                        bHFMatch = False

                    End If

                    ' Since i starts at 1, this branch is taken only when the first code starts at
                    ' position 1. After that, i holds the previous code's start, so each later
                    ' code falls into the next branch.
                    If i = fontList.FirstIndex + 1 Then

                        i = fontList.FirstIndex + 1
                        nLen = i + fontList.Length

                        ' Codes that change no font state, such as &P or &D, are kept as runs of
                        ' their own with the current state.
                        If bHFMatch = False Then
                            ReDim Preserve HFFontName(newcell)
                            ReDim Preserve FontName(newcell)
                            ReDim Preserve FontSize(newcell)
                            ReDim Preserve FontAttr(newcell)
                            ReDim Preserve HFFontcolor(newcell)

                            HFFontName(newcell) = Mid(strHF, i, fontList.Length)
                            FontName(newcell) = reFontTrim
                            FontSize(newcell) = reFontsize
                            FontAttr(newcell) = reFontAttr
                            HFFontcolor(newcell) = reFontColor
                            newcell = newcell + 1
                        End If
                    ElseIf i < fontList.FirstIndex + 1 Then   '属性の前の文字列

                        ' The text between the end of the previous code and the start of this one
                        ' is recorded with the saved pre-code state. When two codes are adjacent,
                        ' the recorded text has zero length, and the check below skips it.
                        i = nLen
                        ' Example: "ab&Bcd" has &B at FirstIndex 2. i=1 is less than 3, so i
                        ' becomes 1 and nLen becomes 3. The run is Mid("ab&Bcd",1,2)="ab" with the
                        ' saved state, and then i=3 and nLen=5.
                        nLen = fontList.FirstIndex + 1
                        '&B～&B　間の文字列抽出

                        ReDim Preserve HFFontName(newcell)
                        ReDim Preserve FontName(newcell)
                        ReDim Preserve FontSize(newcell)
                        ReDim Preserve FontAttr(newcell)
                        ReDim Preserve HFFontcolor(newcell)

                        HFFontName(newcell) = Mid(strHF, i, fontList.FirstIndex + 1 - i)

                        FontName(newcell) = refont
                        FontSize(newcell) = resize
                        FontAttr(newcell) = reBold
                        HFFontcolor(newcell) = recolor


                        ''''''''''''''''''''''''''''''''''''
                        newcell = newcell + 1

                        i = fontList.FirstIndex + 1
                        ' nLen now points just past this code, which is where the next text run,
                        ' or the trailing text, starts.
                        nLen = i + fontList.Length

                        If bHFMatch = False Then
                            ReDim Preserve HFFontName(newcell)
                            ReDim Preserve FontName(newcell)
                            ReDim Preserve FontSize(newcell)
                            ReDim Preserve FontAttr(newcell)
                            ReDim Preserve HFFontcolor(newcell)

                            HFFontName(newcell) = Mid(strHF, i, fontList.Length)

                            FontName(newcell) = reFontTrim
                            FontSize(newcell) = reFontsize
                            FontAttr(newcell) = reFontAttr
                            HFFontcolor(newcell) = reFontColor
                            newcell = newcell + 1
                        End If

                    End If
                Next

                '文字列の最後の属性以降の文字列を配列に入れる
                If nLen < Len(strHF) + 1 Then
                    ReDim Preserve HFFontName(newcell)
                    ReDim Preserve FontName(newcell)
                    ReDim Preserve FontSize(newcell)
                    ReDim Preserve FontAttr(newcell)
                    ReDim Preserve HFFontcolor(newcell)
                    i = nLen
                    HFFontName(newcell) = Mid(strHF, i, Len(strHF) + 1 - i)

                    FontName(newcell) = reFontTrim
                    FontSize(newcell) = reFontsize
                    FontAttr(newcell) = reFontAttr
                    HFFontcolor(newcell) = reFontColor
                End If

                'チェック実行。

                For idx = 0 To UBound(HFFontName)
                    ' Picture placeholders and pieces with no characters carry no font and are skipped.
                    If HFFontName(idx) = "&G" OrElse HFFontName(idx) = "" Then
                        Continue For
                    End If

                    ' When getHFCtrlName returns a non-empty string for a run, that string, not
                    ' the raw run text, is what gets checked and reported.
                    If getHFCtrlName(HFFontName(idx)) <> "" Then
                        Dim gethfname As String = getHFCtrlName(HFFontName(idx))

                        If m_FontchkList = 0 Then

                            ' The same accept, display-or-abort and highlight outcomes as for a
                            ' code-free string apply here to each run.
                            checkErr = checkFontHF(gethfname, FontName(idx), FontSize(idx), HFFontcolor(idx))

                            '正常
                            If checkErr = ERR_NORMAL Then
                                Continue For
                            ElseIf m_Check = UNI_CHECK Then
                                If FontErrDisplayHF(checkErr, strHFname, gethfname, FontName(idx), FontSize(idx)) Then
                                    'OK
                                    Continue For
                                Else
                                    'NG
                                    Return False
                                End If
                            Else
                                SetHighlight(checkErr, Nothing, FontName(idx), strHFname)
                            End If
                        ElseIf m_FontchkList = 1 Then  '使用フォントリスト出し
                            Dim fn As String = FontName(idx)
                            If Trim(fn) = "+mn-lt" OrElse Trim(fn) = "+mj-ea" OrElse Trim(fn) = "+mn-ea" Then
                                fn = "ＭＳ Ｐゴシック"
                            End If

                            If Not Dic.ContainsKey(fn) Then
                                Dic.Add(fn, "")
                            End If
                        End If
                    Else
                        If m_FontchkList = 0 Then

                            ' For runs that getHFCtrlName does not recognize, the raw text is
                            ' checked together with the font state recorded for it.
                            checkErr = checkFontHF(HFFontName(idx), FontName(idx), FontSize(idx), HFFontcolor(idx))

                            '正常
                            If checkErr = ERR_NORMAL Then
                                Continue For
                            ElseIf m_Check = UNI_CHECK Then
                                If FontErrDisplayHF(checkErr, strHFname, HFFontName(idx), FontName(idx), FontSize(idx)) Then
                                    'OK
                                    Continue For
                                Else
                                    'NG
                                    Return False
                                End If
                            Else
                                SetHighlight(checkErr, Nothing, FontName(idx), strHFname)
                            End If
                        ElseIf m_FontchkList = 1 Then  '使用フォントリスト出し
                            Dim fn As String = FontName(idx)
                            If Trim(fn) = "+mn-lt" OrElse Trim(fn) = "+mj-ea" OrElse Trim(fn) = "+mn-ea" Then
                                fn = "ＭＳ Ｐゴシック"
                            End If

                            If Not Dic.ContainsKey(fn) Then
                                Dic.Add(fn, "")
                            End If
                        End If
                    End If
                Next
            End If
NextRec:

        Catch ex As Exception
            ' Any exception is rethrown to the caller; nothing is handled here.
            Throw ex
        Finally

        End Try
        ' Reached after every run is handled, or through NextRec.
        Return flg
    End Function

End Class
