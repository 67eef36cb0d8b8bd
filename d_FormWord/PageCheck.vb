' Checks each section of the active Word document against a set of allowed page settings and
' reports every section that matches none of them. Execute loads the selected check form and its
' allowed-page rows through the shared Utility instance. Check then walks the sections, calling
' CheckDBCollation for each section and ErrDisplay for each violation. CheckDBCollation converts
' the section's margins from points to millimetres into m_Margin, and ErrDisplay reads them back
' for its message, so the two must run in that order for the same section. Size_Match compares one
' margin with a row value using the mode held in m_PageCondition.
Imports Microsoft.Office.Interop
Imports welsaVan

''' <summary>
''' ページ設定チェッククラス
''' </summary>
Public Class PageCheck
    Implements IDisposable

    ''' <summary>
    ''' Shared Utility instance that supplies the check criteria, the allowed page rows and the
    ''' paper-size name table used by ErrDisplay.
    ''' </summary>
    Private m_oUtility As Utility = Utility.GetInstance
    Private m_oDoc As Word.Document = Nothing
    ''' <summary>
    ''' Holds the answer to the most recent Yes/No dialog; both ErrDisplay and Check overwrite it.
    ''' </summary>
    Private m_yesno As MsgBoxResult
    Private m_FormID As Long = 0
    Private m_FormName As String = String.Empty
    ''' <summary>
    ''' Comparison mode read by Size_Match: 0 accepts a margin at least the stored value, 1 requires
    ''' equality, and 2 accepts a margin at most the stored value. Any other value makes every
    ''' non-null margin fail.
    ''' </summary>
    Private m_PageCondition As Integer = 0
    ''' <summary>
    ''' Typed as Object, so Tables, Rows and Item below are resolved by late binding at run time.
    ''' </summary>
    Private m_PagedataSet As Object = New DataSet
    ''' <summary>
    ''' Millimetre margins of the section most recently passed to CheckDBCollation; ErrDisplay
    ''' prints these values.
    ''' </summary>
    Private m_Margin As New PrintSetting()

    'ミリをポイントに変換するための定数.
    Public Const MILLI_TO_POINT As Single = 2.835
    Private Const POINT_TO_CENTIMETER As Single = 0.0353

    '定数値
    Private Const MSG_TITLE As String = "ページ設定チェック"
    ''' <summary>
    ''' ERR_NORMAL means the section matched an allowed page setting, and ERR_PAGE means it did
    ''' not.
    ''' </summary>
    Private Const ERR_NORMAL As Integer = 100
    Private Const ERR_PAGE As Integer = 300

    '共通戻り
    Private Const MSG_PAGECHK_FIN As String = "文書の末尾までページ設定チェックが終了しました。"

    '用紙サイズ
    Private Const MSG_PAGECHK_ERR_NOT_EXISTS As String = "違反はありませんでした。"
    Private Const MSG_PAGECHK_ERR_EXISTS As String = "許可されたページ設定ではありません。"
    Private Const MSG_PAGECHK_ERR_CONFIRM_GOTO_NEXT As String = "次を検索しますか？"
    Private Const MSG_PAGECHK_ERR_CONFIRM_GOTO_TOP As String = "文書の先頭に戻りページ設定チェックを続行しますか？"
    Private Const MSG_PAGECHK_PAPERSIZE As String = "用紙サイズ 　"
    Private Const MSG_PAGECHK_DIRECTION As String = "印刷の向き 　"
    Private Const MSG_PAGECHK_MARGIN_T As String = "上マージン 　"
    Private Const MSG_PAGECHK_MARGIN_B As String = "下マージン 　"
    Private Const MSG_PAGECHK_MARGIN_R As String = "右マージン 　"
    Private Const MSG_PAGECHK_MARGIN_L As String = "左マージン 　"
    Private Const MSG_PAGECHK_MARGIN_H As String = "ﾍｯﾀﾞﾏｰｼﾞﾝ 　"
    Private Const MSG_PAGECHK_MARGIN_F As String = "ﾌｯﾀﾏｰｼﾞﾝ 　"
    Private Const MSG_PAGECHK_DIRECTION_HORIZONTAL As String = "横"
    Private Const MSG_PAGECHK_DIRECTION_VERTICAL As String = "縦"
    Private Const MSG_PAGECHK_UNIT As String = " mm"
    Private Const MSG_ERR_FILE_NOTHING As String = "開かれている文書はありません。" & vbCrLf & "終了します。"
    Private Const MSG_ERR_CRITERIA_NOTHING As String = "チェック様式の登録が無いかまたは選択されていません。"
    Private Const MSG_ERR_CRITERIA_SELECT As String = "チェック様式選択画面にて、様式を選択してください。"
    Private Const MSG_ERR_PAGESETTING_NOTHING As String = "使用許可ページが登録されていません。"
    Private Const MSG_ERR_PAGESETTING_SELECT As String = "チェック様式設定画面にて、使用許可ページを登録してください。"

    ''' <summary>
    ''' Releases the DataSet of allowed page rows.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            MyBase.Finalize()
            If m_PagedataSet IsNot Nothing Then
                m_PagedataSet.Dispose()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Function Execute() As Integer
        ' The early exits below still return ERR_NORMAL, so a caller cannot tell them apart
        ' from a check that found no violation.
        Dim iRet As Integer = ERR_NORMAL
        Try
            ' A document must be open before ActiveDocument is read.
            If Globals.ThisAddIn.Application.Documents.Count < 1 Then
                MsgBox(MSG_ERR_FILE_NOTHING, MsgBoxStyle.Information, MSG_TITLE)
                Exit Function
            End If

            m_oDoc = Globals.ThisAddIn.Application.ActiveDocument

            ' After this call, an ID of -1 or a Nothing name is treated as no selected check form,
            ' and the check stops with a notice.
            m_oUtility.SetCriteriadata(m_FormID, m_FormName, m_PageCondition, 1)
            If -1 = m_FormID Or m_FormName Is Nothing Then
                MsgBox(MSG_ERR_CRITERIA_NOTHING & vbCrLf & MSG_ERR_CRITERIA_SELECT, MsgBoxStyle.Information, MSG_TITLE)
                Exit Function
            End If

            ' Rows are loaded for the selected form ID; CheckDBCollation reads them from the first
            ' table of m_PagedataSet.
            m_oUtility.SetPagedata(CInt(m_FormID), m_PagedataSet)
            If m_PagedataSet Is Nothing Then
                MsgBox(MSG_ERR_PAGESETTING_NOTHING & vbCrLf & MSG_ERR_PAGESETTING_SELECT, MsgBoxStyle.Information, MSG_TITLE)
                Exit Function
            End If

            iRet = Check()
        Catch ex As Exception
            Throw ex
        Finally
            Execute = iRet
        End Try
    End Function

    Private Function Check() As Integer
        Dim iRet As Integer = ERR_NORMAL
        Try
            Dim oSection As Word.Section
            Dim bFound As Boolean

            ' Places the cursor at the start of the document so each run begins from the top.
            m_oDoc.Range(0, 0).Select()

            ' Each pass checks every section. After a pass that found violations, the user is
            ' offered a fresh pass from the top, so the loop ends only when a pass finds nothing
            ' or the user answers No.
            Do
                bFound = False
                For Each oSection In m_oDoc.Sections
                    iRet = CheckDBCollation(oSection.PageSetup)
                    If ERR_NORMAL <> iRet Then
                        bFound = True
                        ' Selecting the section shows the user which part of the document the next
                        ' dialog refers to.
                        oSection.Range.Select()
                        ' ErrDisplay must follow CheckDBCollation for this section, because it
                        ' reports the margins that call just left in m_Margin. A No answer ends
                        ' the whole check, not just this pass.
                        If Not ErrDisplay(oSection) Then
                            Exit Do
                        End If
                    End If
                Next

                If Not bFound Then
                    MsgBox(MSG_PAGECHK_FIN & vbCrLf & MSG_PAGECHK_ERR_NOT_EXISTS, MsgBoxStyle.Information, MSG_TITLE)
                    Exit Do
                Else
                    m_yesno = MsgBox(MSG_PAGECHK_FIN & vbCrLf & MSG_PAGECHK_ERR_CONFIRM_GOTO_TOP, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSG_TITLE)
                    If MsgBoxResult.No = m_yesno Then
                        Exit Do
                    End If
                End If
            Loop

            ' Returns the cursor to the start of the document whichever way the loop ended.
            m_oDoc.Range(0, 0).Select()
        Catch ex As Exception
            Throw ex
        Finally
            ' The value returned is the result of the last CheckDBCollation call made, so it is
            ' ERR_PAGE when the user stops at a violation.
            Check = iRet
        End Try
    End Function

    ''' <summary>
    ''' Returns ERR_NORMAL as soon as one row accepts the section and ERR_PAGE if no row does,
    ''' including when the table has no rows.
    ''' </summary>
    Public Function CheckDBCollation(ByVal pageSetupInfo As Word.PageSetup) As Integer
        Dim idx As Object
        Dim iOrientation As Integer
        Dim iPaperSize As Integer = -1
        iOrientation = -1
        Dim iRet As Integer = ERR_NORMAL
        Try
            ' A fresh PrintSetting is built on each call, so values from a previous section are
            ' not carried over.
            m_Margin = New PrintSetting()
            With pageSetupInfo
                iPaperSize = CInt(.PaperSize)
                iOrientation = CInt(.Orientation)
                ' Points are divided by 2.835 points per millimetre and rounded half-to-even to
                ' two decimals. For example, a 72-point margin gives 72 / 2.835 = 25.397, stored
                ' as 25.4.
                m_Margin._Top = Math.Round(.TopMargin / MILLI_TO_POINT, 2, MidpointRounding.ToEven)
                m_Margin._Bottom = Math.Round(.BottomMargin / MILLI_TO_POINT, 2, MidpointRounding.ToEven)
                m_Margin._Left = Math.Round(.LeftMargin / MILLI_TO_POINT, 2, MidpointRounding.ToEven)
                m_Margin._Right = Math.Round(.RightMargin / MILLI_TO_POINT, 2, MidpointRounding.ToEven)
                ' Header and footer distances are rounded to one decimal instead of two; a
                ' 36-point distance gives 12.698, stored as 12.7.
                m_Margin._Header = Math.Round(.HeaderDistance / MILLI_TO_POINT, 1, MidpointRounding.ToEven)
                m_Margin._Footer = Math.Round(.FooterDistance / MILLI_TO_POINT, 1, MidpointRounding.ToEven)
            End With

            For idx = 0 To m_PagedataSet.Tables(0).Rows.Count - 1
                ' A value of -1 in PaperSize or Orientation matches any section, and each margin
                ' test goes through Size_Match. Because And does not short-circuit, all six
                ' Size_Match calls run for every row.
                If (m_PagedataSet.Tables(0).Rows(idx).Item("PaperSize") = -1 OrElse m_PagedataSet.Tables(0).Rows(idx).Item("PaperSize") = iPaperSize) _
                    And (m_PagedataSet.Tables(0).Rows(idx).Item("Orientation") = -1 OrElse m_PagedataSet.Tables(0).Rows(idx).Item("Orientation") = iOrientation) _
                    And Size_Match(m_PagedataSet.Tables(0).Rows(idx).Item("TopMargin"), m_Margin._Top) _
                    And Size_Match(m_PagedataSet.Tables(0).Rows(idx).Item("BottomMargin"), m_Margin._Bottom) _
                    And Size_Match(m_PagedataSet.Tables(0).Rows(idx).Item("LeftMargin"), m_Margin._Left) _
                    And Size_Match(m_PagedataSet.Tables(0).Rows(idx).Item("RightMargin"), m_Margin._Right) _
                    And Size_Match(m_PagedataSet.Tables(0).Rows(idx).Item("HeaderMargin"), m_Margin._Header) _
                    And Size_Match(m_PagedataSet.Tables(0).Rows(idx).Item("FooterMargin"), m_Margin._Footer) Then
                    iRet = ERR_NORMAL
                    Return iRet
                End If
            Next

            iRet = ERR_PAGE
        Catch ex As Exception
            Throw ex
        Finally
            CheckDBCollation = iRet
        End Try
    End Function

    Private Function ErrDisplay(ByVal oSection As Object) As Boolean
        Dim bRet As Boolean = False
        Dim strDirection As String = String.Empty
        Dim strPaperSize As String = String.Empty
        Dim strMsg As String = String.Empty
        Try
            Dim idx As Integer

            With oSection.PageSetup
                With m_oUtility._PaperSize
                    For idx = 0 To .Count - 1
                        ' The displayed paper-size name is the key whose value equals the
                        ' section's PaperSize. If no entry matches, the message shows an empty
                        ' paper size.
                        If oSection.PageSetup.PaperSize = .Get(idx) Then
                            strPaperSize = .GetKey(idx)
                            Exit For
                        End If
                    Next
                End With

                ' Any orientation other than landscape is reported as portrait.
                If .Orientation = Word.WdOrientation.wdOrientLandscape Then
                    strDirection = MSG_PAGECHK_DIRECTION_HORIZONTAL
                Else
                    strDirection = MSG_PAGECHK_DIRECTION_VERTICAL
                End If
            End With

            ' The margin lines come from m_Margin, so they show the millimetre values computed for
            ' this section by the preceding CheckDBCollation call.
            strMsg = "[セクション：" & oSection.Index & " ]は" & MSG_PAGECHK_ERR_EXISTS & vbCrLf & vbCrLf
            strMsg = strMsg & MSG_PAGECHK_PAPERSIZE & vbTab & "：" & strPaperSize & vbCrLf
            strMsg = strMsg & MSG_PAGECHK_DIRECTION & vbTab & "：" & strDirection & vbCrLf
            strMsg = strMsg & MSG_PAGECHK_MARGIN_T & vbTab & "：" & CStr(m_Margin._Top) & MSG_PAGECHK_UNIT & vbCrLf
            strMsg = strMsg & MSG_PAGECHK_MARGIN_B & vbTab & "：" & CStr(m_Margin._Bottom) & MSG_PAGECHK_UNIT & vbCrLf
            strMsg = strMsg & MSG_PAGECHK_MARGIN_L & vbTab & "：" & CStr(m_Margin._Left) & MSG_PAGECHK_UNIT & vbCrLf
            strMsg = strMsg & MSG_PAGECHK_MARGIN_R & vbTab & "：" & CStr(m_Margin._Right) & MSG_PAGECHK_UNIT & vbCrLf
            strMsg = strMsg & MSG_PAGECHK_MARGIN_H & vbTab & "：" & CStr(m_Margin._Header) & MSG_PAGECHK_UNIT & vbCrLf
            strMsg = strMsg & MSG_PAGECHK_MARGIN_F & vbTab & "：" & CStr(m_Margin._Footer) & MSG_PAGECHK_UNIT & vbCrLf
            strMsg &= vbCrLf & MSG_PAGECHK_ERR_CONFIRM_GOTO_NEXT

            ' Yes returns True so Check moves on to the next section; No returns False and ends
            ' the check.
            m_yesno = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSG_TITLE)
            If MsgBoxResult.No = m_yesno Then
                bRet = False
                Exit Function
            End If

            bRet = True
        Catch ex As Exception
            Throw ex
        Finally
            ErrDisplay = bRet
        End Try
    End Function

    ''' <summary>
    ''' Compares a stored margin in millimetres with a section's margin; the Object-to-Double
    ''' comparisons are resolved at run time.
    ''' </summary>
    Private Function Size_Match(ByVal DB_SIZE As Object, ByVal Margin As Double) As Boolean
        Dim bRet As Boolean = False
        Try
            ' A null column means the row places no limit on this margin.
            If IsDBNull(DB_SIZE) Then
                bRet = True
                Exit Function
            End If

            ' Example: with a stored 20 and an actual 25.4, mode 0 matches because 20 <= 25.4.
            ' Modes 1 and 2 do not match, and a mode outside 0 to 2 leaves bRet False.
            Select Case m_PageCondition
                Case 0
                    If DB_SIZE <= Margin Then
                        bRet = True
                    End If
                Case 1
                    If DB_SIZE = Margin Then
                        bRet = True
                    End If
                Case 2
                    If DB_SIZE >= Margin Then
                        bRet = True
                    End If
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            Size_Match = bRet
        End Try
    End Function
End Class
