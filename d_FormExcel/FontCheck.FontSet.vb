' Collects the fonts used in an object's text, or recolors text in fonts the user has ticked, and
' maps a color number to an "&K" color string. FontSet works on the whole object when it gets no
' text, and character by character otherwise. In both cases it turns three theme placeholder names
' into "ＭＳ Ｐゴシック" before using the name. It then either adds the name to DIC or looks it up in the
' shared Ribbon tables (DGridCount, CheckBox, Fontnametbl, ColorNotbl) that FontchkExcel fills
' from its grid before the recolor pass. HedColorselect is a fixed lookup that does not depend on
' FontSet.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Excel
Partial Public Class FontCheck : Implements IDisposable
#Region " Fontチェック "
    ''=========================================================================
    ''	機能：Font指定チェック処理
    ''	引数：nResult      ：   1  ListBox一覧用
    ''                         　2  全てチェック用（文字単位チェック）
    ''        strText     ：　　チェック対象の文字列
    ''        DIC  　     :　　ディクショナリ
    ''  戻値：なし
    ''=========================================================================
    Private Sub FontSet(ByVal nResult As Integer, _
                        ByVal strText As String, _
                        ByVal objItem As Object, _
                        ByRef DIC As Dictionary(Of String, String))
        ' Holds a one-character range of objItem, replaced on each pass of the per-character loop.
        Dim l_Characters As Characters
        Dim l_strChar As String = String.Empty
        ' The Catch is empty, so any exception ends the method silently. Colors already applied
        ' and names already added to DIC stay as they are.
        Try
            ' An empty strText means the object is handled as a whole through objItem.Font, with
            ' no per-character pass.
            If strText = "" Then
                l_strChar = objItem.Font.Name

                ' These three names are replaced by "ＭＳ Ｐゴシック", so the list and the Fontnametbl
                ' lookup use that name instead of the placeholder.
                If Trim(objItem.Font.Name) = "+mn-lt" OrElse _
                   Trim(objItem.Font.Name) = "+mj-ea" OrElse _
                   Trim(objItem.Font.Name) = "+mn-ea" Then
                    l_strChar = "ＭＳ Ｐゴシック"
                End If

                ' Mode 1 only records distinct names; the value is always empty and ContainsKey
                ' keeps repeated fonts from raising on Add. Any other value recolors.
                If nResult = 1 Then
                    If DIC.ContainsKey(l_strChar) = False Then
                        DIC.Add(l_strChar, "")
                    End If
                Else
                    Dim i As Integer
                    ' Only rows 0 to DGridCount-1 are scanned, and unticked rows are ignored. Exit
                    ' For makes the first ticked row with a matching name win: if rows 0 and 3
                    ' both hold "Arial", row 0's ColorNotbl is used.
                    For i = 0 To Ribbon.DGridCount - 1
                        If Ribbon.CheckBox(i) Then
                            If Ribbon.Fontnametbl(i) = l_strChar Then
                                objItem.Font.ColorIndex = Ribbon.ColorNotbl(i)
                                Exit For
                            End If
                        End If
                    Next
                End If
                ' Returning here keeps the whole-object case from falling into the per-character
                ' loop.
                Exit Sub
            End If

            ' Characters uses 1-based positions, so for "ab" the loop reads Start:=1 and Start:=2,
            ' each with Length 1.
            Dim intLen As Integer = Len(strText)
            For intCnt As Integer = 1 To intLen
                l_Characters = objItem.Characters(Start:=intCnt, Length:=1)
                ' Progress is reported for every non-null character, skipped blanks included, with
                ' intCnt out of Len(strText).
                If Not IsNothing(l_Characters) Then
                    ' Empty text, half-width spaces and full-width spaces are skipped, as are
                    ' characters IsTarget rejects. Because And does not short-circuit, IsTarget is
                    ' still called for the blank ones.
                    If Not l_Characters.Text = "" And _
                       Not l_Characters.Text = " " And _
                       Not l_Characters.Text = "　" And _
                       IsTarget(l_Characters.Text) = True Then
                        l_strChar = l_Characters.Font.Name
                        ' This applies the same placeholder-to-"ＭＳ Ｐゴシック" mapping as the
                        ' whole-object branch, but per character.
                        If Trim(l_Characters.Font.Name) = "+mn-lt" OrElse _
                             Trim(l_Characters.Font.Name) = "+mj-ea" OrElse _
                             Trim(l_Characters.Font.Name) = "+mn-ea" Then

                            l_strChar = "ＭＳ Ｐゴシック"
                        End If
                        If nResult = 1 Then
                            If DIC.ContainsKey(l_strChar) = False Then
                                DIC.Add(l_strChar, "")
                            End If
                        Else
                            Dim i As Integer
                            For i = 0 To Ribbon.DGridCount - 1
                                If Ribbon.CheckBox(i) Then
                                    If Ribbon.Fontnametbl(i) = l_strChar Then
                                        ' Only this one character is recolored, so text that mixes
                                        ' fonts gets a different color for each ticked font.
                                        l_Characters.Font.ColorIndex = Ribbon.ColorNotbl(i)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                    End If
                    'プログレス・メッセージ処理
                    SubProgress(PB_CELL, Len(strText), intCnt, "")
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''=========================================================================
    ''	機能：カラー選択処理
    ''	引数：BackColor     ：カラー番号
    ''  戻値："&Kxxxxxx"         ：カラー値
    ''=========================================================================
    Private Function HedColorselect(ByVal BackColor As Integer) As String
        Dim s As String
        ' Each number from 1 to 56 has its own entry, but some entries share a string. For
        ' example, 11 and 25 both give "&K000080", and 5 and 32 both give "&K0000FF".
        Select Case BackColor
            Case 1 : s = "&K000000"
            Case 2 : s = "&KFFFFFF"
            Case 3 : s = "&KFF0000"
            Case 4 : s = "&K00FF00"
            Case 5 : s = "&K0000FF"
            Case 6 : s = "&KFFFF00"
            Case 7 : s = "&KFF00FF"
            Case 8 : s = "&K00FFFF"
            Case 9 : s = "&K800000"
            Case 10 : s = "&K008000"
            Case 11 : s = "&K000080"
            Case 12 : s = "&K808000"
            Case 13 : s = "&K800080"
            Case 14 : s = "&K008080"
            Case 15 : s = "&KC0C0C0"
            Case 16 : s = "&K808080"
            Case 17 : s = "&K9999FF"
            Case 18 : s = "&K993366"
            Case 19 : s = "&KFFFFCC"
            Case 20 : s = "&KCCFFFF"
            Case 21 : s = "&K660066"
            Case 22 : s = "&KFF8080"
            Case 23 : s = "&K0066CC"
            Case 24 : s = "&KCCCCFF"
            Case 25 : s = "&K000080"
            Case 26 : s = "&KFF00FF"
            Case 27 : s = "&KFFFF00"
            Case 28 : s = "&K00FFFF"
            Case 29 : s = "&K800080"
            Case 30 : s = "&K800000"
            Case 31 : s = "&K008080"
            Case 32 : s = "&K0000FF"
            Case 33 : s = "&K00CCFF"
            Case 34 : s = "&KCCFFFF"
            Case 35 : s = "&KCCFFCC"
            Case 36 : s = "&KFFFF99"
            Case 37 : s = "&K99CCFF"
            Case 38 : s = "&KFF99CC"
            Case 39 : s = "&KCC99FF"
            Case 40 : s = "&KFFCC99"
            Case 41 : s = "&K3366FF"
            Case 42 : s = "&K33CCCC"
            Case 43 : s = "&K99CC00"
            Case 44 : s = "&KFFCC00"
            Case 45 : s = "&KFF9900"
            Case 46 : s = "&KFF6600"
            Case 47 : s = "&K666699"
            Case 48 : s = "&K969696"
            Case 49 : s = "&K003366"
            Case 50 : s = "&K339966"
            Case 51 : s = "&K003300"
            Case 52 : s = "&K333300"
            Case 53 : s = "&K993300"
            Case 54 : s = "&K993366"
            Case 55 : s = "&K333399"
            Case 56 : s = "&K333333"
            ' Any number outside 1–56, such as 0 or 57, gives "&KFFFFFF", the same string as 2.
            Case Else
                s = "&KFFFFFF"
        End Select

        Return s
    End Function
#End Region


End Class
