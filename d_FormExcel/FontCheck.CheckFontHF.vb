' Checks a text's font name, size and hex color against the rows of the first table in
' m_FontdataSet. A first pass looks for a row that accepts all three. A second pass then ignores
' color, which separates a color mismatch from a size or name mismatch.
Imports excel = Microsoft.Office.Interop.Excel
Imports vb = Microsoft.VisualBasic
Imports welsaVan
Imports System.Drawing

Partial Public Class FontCheck : Implements IDisposable

    Public Function checkFontHF(ByVal strMoji As String, ByVal strFontName As String, ByVal strFontSize As String, ByVal strFontColor As Object) As Integer

        Dim strCheckFont As String
        Dim igSize As Integer
        Dim i As Integer, rcnt As Integer, intColor As Integer
        Dim C_R As Byte, C_G As Byte, C_B As Byte

        checkFontHF = ERR_NORMAL

        igSize = 0
        Try

            ' The color string is read as base 16, so "FF" gives 255; a value that is not hex
            ' throws, and the Catch rethrows it.
            intColor = Convert.ToInt32(CStr(strFontColor), 16)
            Dim FONTNAME As String = strFontName
            ' These theme font tokens are compared as a fixed font name instead.
            If "+mn-lt" = Trim(strFontName) OrElse "+mj-ea" = Trim(strFontName) OrElse "+mn-ea" = Trim(strFontName) Then
                FONTNAME = "ＭＳ Ｐゴシック"
            End If
            For i = 0 To m_FontdataSet.Tables(0).Rows.Count - 1

                strCheckFont = m_FontdataSet.Tables(0).Rows(i)("FontName").ToString
                ' When a row has no color, C_R, C_G and C_B keep the previous row's values, but
                ' the match then accepts any color through IsDBNull.
                If Not IsDBNull(m_FontdataSet.Tables(0).Rows(i)("FontColor")) Then
                    C_R = System.Drawing.Color.FromArgb(CInt(m_FontdataSet.Tables(0).Rows(i)("FontColor"))).R
                    C_G = System.Drawing.Color.FromArgb(CInt(m_FontdataSet.Tables(0).Rows(i)("FontColor"))).G
                    C_B = System.Drawing.Color.FromArgb(CInt(m_FontdataSet.Tables(0).Rows(i)("FontColor"))).B
                End If

                ' A row with an empty FontName accepts any font, and the first row that matches
                ' everything wins.
                If (strCheckFont = "" Or FONTNAME = strCheckFont) And _
                SizeMatching(m_FontdataSet.Tables(0).Rows(i)("FontSize"), CDec(strFontSize)) = True And _
                 (IsDBNull(m_FontdataSet.Tables(0).Rows(i)("FontColor")) Or intColor = RGB(C_R, C_G, C_B)) Then
                    checkFontHF = ERR_NORMAL
                    GoTo PROC_EXIT

                End If

            Next

            ' 一致する項目がない場合
            For rcnt = 0 To m_FontdataSet.Tables(0).Rows.Count - 1
                strCheckFont = m_FontdataSet.Tables(0).Rows(rcnt)("FontName").ToString
                ' igSize records that at least one row matched by name, whatever its size.
                If strCheckFont = "" Or FONTNAME = strCheckFont Then
                    igSize = 1
                    If SizeMatching(m_FontdataSet.Tables(0).Rows(rcnt)("FontSize"), CDec(strFontSize)) = True Then
                        checkFontHF = ERR_FONT_COLOR
                        GoTo PROC_EXIT

                    End If
                End If
            Next
            ' 名前が一致しない
            If igSize = 0 Then
                ' No row matched the name.
                checkFontHF = ERR_FONT
                GoTo PROC_EXIT

            Else
                ' A row matched the name, but none matched the size.
                checkFontHF = ERR_FONT_SIZE
                GoTo PROC_EXIT

            End If


PROC_EXIT:
            Exit Try
        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
