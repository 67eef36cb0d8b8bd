' Checks the page setup of each sheet in the workbook that was active when the object was built,
' comparing it against a list of allowed page settings and asking the user what to do at each
' protected, hidden or nonconforming sheet. PageCheckControl loads the criteria and the allowed
' rows through the shared welsaVan.Utility instance, then Check walks the sheets from the active
' one and wraps to the first sheet when the user asks. For each sheet it checks, CheckDBCollation
' converts the margins to centimetres into m_Margin and tests them against every row through
' Size_Match. ErrDisplay then reads that same m_Margin, so it must run right after
' CheckDBCollation on the same sheet.
Imports Microsoft.VisualBasic

Public Class PageCheck
    Implements System.IDisposable
#Region " メンバー定義"
    Private m_oUtility As welsaVan.Utility
    ''' <summary>
    ''' Captured once in the constructor, so a run checks the workbook that was active at
    ''' construction, not at call time.
    ''' </summary>
    Private m_thisbook As Microsoft.Office.Interop.Excel.Workbook
    ''' <summary>
    ''' Shared answer holder for the hidden-sheet, wrap-around and error dialogs; each dialog
    ''' overwrites it before it is read.
    ''' </summary>
    Private m_yesno As MsgBoxResult

    ''帳票定義情報
    Private m_FormID As Long        ''帳票ＩＤ
    Private m_FormName As String    ''帳票名称
    ''ページ設定情報
    Private m_PageCondition As Integer              ''使用許可ページの条件
    ''' <summary>
    ''' Untyped, so access is late bound. It holds a DataSet whose first table needs PaperSize,
    ''' Orientation, TopMargin, BottomMargin, LeftMargin, RightMargin, HeaderMargin and FooterMargin
    ''' columns.
    ''' </summary>
    Private m_PagedataSet                           ''使用許可ページ
    ''' <summary>
    ''' Rebuilt for each checked sheet by CheckDBCollation and read by ErrDisplay to build the
    ''' message, so it always reflects the last sheet compared.
    ''' </summary>
    Private m_Margin As welsaVan.PrintSetting  ''ページ設定

    ''' <summary>
    ''' A point is 1/72 inch, about 0.03528 cm, so 72 pt gives 72 × 0.0353 = 2.5416, which rounds to
    ''' 2.54 cm after Math.Round(…, 2).
    ''' </summary>
    Private Const POINT_TO_CENTIMETER As Single = 0.0353F

    Private Const MSG_TITLE As String = "ページ設定チェック"

    'エラーレベル定義
    Private Const ERR_NORMAL As Integer = 100
    Private Const ERR_PAGE As Integer = 300

    Private Const MSG_PAGECHK_FIN As String = "最終シートまで検索しました。"               'ページ設定チェック
    Private Const MSG_PAGECHK_ERR_EXISTS As String = "許可されたページ設定ではありません。"     'ページ設定チェック
    Private Const MSG_PAGECHK_ERR_CONFIRM_GOTO_NEXT As String = "次を検索しますか？"        'ページ設定チェック
    Private Const MSG_PAGECHK_ERR_CONFIRM_GOTO_TOP As String = "先頭のシートから検索しますか？"     'ページ設定チェック
    Private Const MSG_PAGECHK_SHEET_PROTECT As String = "シートが保護されています。保護を解除してから再度チェックを行ってください。" & vbCrLf & "パスワードの入力を要求されることもあります｡このシートをスキップしますか？" & vbCrLf & vbCrLf & "[はい] : このシートでの検索を行わず、次のシートから検索を実行します。" & vbCrLf & "[いいえ] : 中断します。 "
    Private Const MSG_PAGECHK_SHEET_DISABLE As String = "シートは現在非表示になっています。表示モードに切替えて検索を行いますか？" & vbCrLf & vbCrLf & "[はい]　: このシートを表示させ検索を実行します。" & vbCrLf & "[いいえ]: このシートでの検索を行わず、次のシートから検索を実行します。"

    Private Const MSG_PAGECHK_PAPERSIZE As String = "用紙サイズ　"                          ''エラーメッセージ出力用
    Private Const MSG_PAGECHK_DIRECTION As String = "印刷の向き　"                          ''エラーメッセージ出力用
    Private Const MSG_PAGECHK_MARGIN_T As String = "上マージン　"                            ''エラーメッセージ出力用
    Private Const MSG_PAGECHK_MARGIN_B As String = "下マージン　"                            ''エラーメッセージ出力用
    Private Const MSG_PAGECHK_MARGIN_R As String = "右マージン　"                            ''エラーメッセージ出力用
    Private Const MSG_PAGECHK_MARGIN_L As String = "左マージン　"                            ''エラーメッセージ出力用
    Private Const MSG_PAGECHK_MARGIN_H As String = "ﾍｯﾀﾞﾏｰｼﾞﾝ　 "                        ''エラーメッセージ出力用
    Private Const MSG_PAGECHK_MARGIN_F As String = "ﾌｯﾀﾏｰｼﾞﾝ　 "                          ''エラーメッセージ出力用
    Private Const MSG_PAGECHK_DIRECTION_HORIZONTAL As String = "横"                        ''エラーメッセージ出力用
    Private Const MSG_PAGECHK_DIRECTION_VERTICAL As String = "縦"                          ''エラーメッセージ出力用
    Private Const MSG_PAGECHK_UNIT As String = " cm"

    Private Const MSG_ERR_FILE_NOTHING As String = "ブックが選択されていません。終了します。"
    Private Const MSG_ERR_CRITERIA_NOTHING As String = _
        "チェック様式の登録が無いかまたは選択されていません。"

    Private Const MSG_ERR_CRITERIA_SELECT As String = _
        "チェック様式選択画面にて、様式を選択してください。"

    Private Const MSG_ERR_PAGESETTING_NOTHING As String = _
        "使用許可ページが登録されていません。"

    Private Const MSG_ERR_PAGESETTING_SELECT As String = _
        "チェック様式設定画面にて、使用許可ページを登録してください。"

#End Region

#Region " Constructer"

    Public Sub New()
        m_oUtility = welsaVan.Utility.GetInstance
        ' Nothing when no workbook is open, in which case PageCheckControl shows a message and
        ' stops.
        m_thisbook = Globals.ThisAddIn.Application.ActiveWorkbook

        m_FormID = 0
        m_FormName = String.Empty
        m_PageCondition = 0
        m_PagedataSet = New DataSet
        m_Margin = New welsaVan.PrintSetting

    End Sub

#End Region

#Region " IDisposable "

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Try
            MyBase.Finalize()
            If m_PagedataSet IsNot Nothing Then
                m_PagedataSet.Dispose()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "チェック処理"

    ''' <summary>
    ''' Returns ERR_NORMAL (100) when the run stops early, otherwise the result of the last sheet
    ''' checked. ERR_PAGE (300) means that sheet matched no allowed page setting.
    ''' </summary>
    Public Function PageCheckControl() As Integer
        Dim code As Integer = ERR_NORMAL

        Dim defaultPaperSizeType As Integer = 1


        Try
            '選択シート情報がない場合
            If IsNothing(m_thisbook) Then
                'ファイル選択なし
                MsgBox(MSG_ERR_FILE_NOTHING, MsgBoxStyle.Information, MSG_TITLE)
                ' Exit Function still runs Finally, so the return value is ERR_NORMAL.
                Exit Function
            End If

            'チェック基準様式情報の取得処理
            m_oUtility.SetCriteriadata(m_FormID, m_FormName, _
                                        m_PageCondition, defaultPaperSizeType)

            ' Or evaluates both sides; an ID of -1 or a Nothing name is treated as no criteria
            ' registered or selected.
            If -1 = m_FormID Or m_FormName Is Nothing Then
                'エラー　該当なし
                MsgBox(MSG_ERR_CRITERIA_NOTHING & vbCrLf & _
                       MSG_ERR_CRITERIA_SELECT, _
                       MsgBoxStyle.Information, MSG_TITLE)
                Exit Function
            End If

            'ページ設定情報の取得処理
            m_oUtility.SetPagedata(m_FormID, _
                                    m_PagedataSet)

            ' Only Nothing is rejected here. A DataSet with an empty first table passes, and then
            ' every sheet fails in CheckDBCollation.
            If m_PagedataSet Is Nothing Then
                'エラー　該当なし
                MsgBox(MSG_ERR_PAGESETTING_NOTHING & vbCrLf & _
                       MSG_ERR_PAGESETTING_SELECT, _
                       MsgBoxStyle.Information, MSG_TITLE)
                Exit Function
            End If

            'ページ設定チェック処理
            code = Check()

        Catch ex As Exception
            ' Shown for any exception raised during the run, before the exception is rethrown to
            ' the caller.
            System.Windows.Forms.MessageBox.Show("セルの選択を解除してください。")
            Throw ex
        Finally
            PageCheckControl = code
        End Try
    End Function

    ''' <summary>
    ''' Walks the sheets and returns the code of the last sheet actually compared, or ERR_NORMAL if
    ''' none was compared.
    ''' </summary>
    Private Function Check() As Integer

        Dim sheetIndex As Integer = 0
        Dim PrintFlg As Boolean = False

        Dim sheets As Microsoft.Office.Interop.Excel.Sheets = Nothing
        Dim sheet
        sheet = Nothing
        Dim sheetCount As Integer = 0
        Dim StartIndex As Integer = 0

        Dim code As Integer = ERR_NORMAL

        Try
            Dim protectAnswer As Long

            sheets = m_thisbook.Sheets
            sheetCount = m_thisbook.Sheets.Count()

            ' Starts at the active sheet, so sheets before it are reached only after the user
            ' accepts the wrap-around at the last sheet.
            StartIndex = m_thisbook.ActiveSheet.Index

            'シート数分処理を行う
            For sheetIndex = StartIndex To sheetCount
                sheet = sheets(sheetIndex)

                '処理対象判定
                'シート保護されている場合
                If True = sheet.ProtectContents Then
                    '保護を解除してから再度チェックを行ってください。
                    '許可する場合、パスワードの入力を要求されますがﾁｪｯｸ処理は全てのシートに
                    '行わなければならないため、一旦処理をスキップして先へ進む。
                    protectAnswer = MsgBox("[" & sheet.Name & "]" & _
                                     MSG_PAGECHK_SHEET_PROTECT, _
                                     MsgBoxStyle.Information + MsgBoxStyle.YesNo, _
                                     MSG_TITLE)

                    Select Case protectAnswer
                        ' Skipping with Continue For also skips the last-sheet prompt below, so
                        ' the loop ends if the protected sheet was the last one.
                        Case MsgBoxResult.Yes
                            'このシートをスキップして次のシートへ
                            Continue For

                        Case MsgBoxResult.No
                            Exit For
                    End Select
                End If

                PrintFlg = True

                ' Visible is an XlSheetVisibility value. xlSheetHidden (0) equals False and gets
                ' this prompt, while xlSheetVeryHidden fails this test and falls to the ElseIf,
                ' where it is skipped without asking.
                If False = sheet.Visible Then
                    'それでもシートを検索する場合は、シートを表示させる。
                    m_yesno = MsgBox("[" & sheet.Name & "]" & _
                                     MSG_PAGECHK_SHEET_DISABLE, _
                                     MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                                     MSG_TITLE)

                    If MsgBoxResult.Yes = m_yesno Then
                        'シートを表示して、シートをチェック対象に
                        sheet.Visible = True
                        PrintFlg = True
                    Else
                        'チェックしない
                        PrintFlg = False
                    End If

                ElseIf (Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVeryHidden = sheet.Visible) _
                    Or (Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden = sheet.Visible) Then

                    ' Any remaining hidden state is left unchecked.
                    PrintFlg = False
                End If

                If True = PrintFlg Then
                    ' Activates the sheet so the user sees it behind any error dialog; this also
                    ' makes it the starting sheet for the next run.
                    sheet.Select()
                    code = CheckDBCollation(sheet.PageSetup)
                    If ERR_NORMAL <> code Then
                        ' A No answer in ErrDisplay stops the walk and leaves code at ERR_PAGE;
                        ' Yes keeps going, and a later matching sheet resets code to ERR_NORMAL.
                        If False = ErrDisplay(sheet) Then
                            Exit For
                        End If
                    End If
                End If

                If sheetCount = sheetIndex Then
                    '最終シートの場合、先頭シートから処理継続の確認
                    m_yesno = MsgBox(MSG_PAGECHK_FIN & vbCr & MSG_PAGECHK_ERR_CONFIRM_GOTO_TOP, MsgBoxStyle.Question + MsgBoxStyle.YesNo, MSG_TITLE)
                    If MsgBoxResult.No = m_yesno Then
                        Exit For
                    Else
                        ' Set to 0 because the Next statement then increments it to 1, so the loop
                        ' continues from the first sheet without ending.
                        sheetIndex = 0
                    End If
                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally
            ' Assigned in Finally, so the value is set whether the loop ended, exited early or
            ' threw.
            Check = code
        End Try

    End Function

    ''' <summary>
    ''' Converts the sheet's margins to cm in m_Margin and compares them with each allowed row.
    ''' Returns ERR_NORMAL on the first match, otherwise ERR_PAGE.
    ''' </summary>
    Public Function CheckDBCollation(ByVal pageSetupInfo As _
                    Microsoft.Office.Interop.Excel.PageSetup) As Integer
        Dim xlPaperSize As Integer = -1
        Dim xlOriented As Integer = -1
        Dim code As Integer = ERR_NORMAL

        Try
            ' A fresh object on every call, so ErrDisplay never shows margins left over from an
            ' earlier sheet.
            m_Margin = New welsaVan.PrintSetting
            '用紙サイズ・印刷の向き・マージン
            With pageSetupInfo
                'エクセル定数
                xlPaperSize = .PaperSize
                xlOriented = .Orientation
                '　cm単位へ変換…できるだけ誤差がないようにROUNDは入れる
                m_Margin._Top = Math.Round(.TopMargin * POINT_TO_CENTIMETER, 2)
                m_Margin._Bottom = Math.Round(.BottomMargin * POINT_TO_CENTIMETER, 2)
                m_Margin._Left = Math.Round(.LeftMargin * POINT_TO_CENTIMETER, 2)
                m_Margin._Right = Math.Round(.RightMargin * POINT_TO_CENTIMETER, 2)
                m_Margin._Header = Math.Round(.HeaderMargin * POINT_TO_CENTIMETER, 2)
                m_Margin._Footer = Math.Round(.FooterMargin * POINT_TO_CENTIMETER, 2)

            End With
            Dim i
            ' A row matches when its PaperSize and Orientation are -1 (any value) or equal to the
            ' sheet's values, and all six Size_Match calls pass. And does not short-circuit, so
            ' every margin test runs even after one fails.
            For i = 0 To m_PagedataSet.Tables(0).Rows.Count - 1

                '用紙サイズ（-1は指定なし）、印刷の向き（-1は指定なし）、
                '上・下・左・右マージン、ﾍｯﾀﾞﾏｰｼﾞﾝ、ﾌｯﾀﾏｰｼﾞﾝがすべて一致するか
                If (m_PagedataSet.Tables(0).Rows(i).Item("PaperSize") = -1 OrElse _
                    m_PagedataSet.Tables(0).Rows(i).Item("PaperSize") = xlPaperSize) _
                   And (m_PagedataSet.Tables(0).Rows(i).Item("Orientation") = -1 OrElse _
                    m_PagedataSet.Tables(0).Rows(i).Item("Orientation") = xlOriented) _
                   And Size_Match(m_PagedataSet.Tables(0).Rows(i).Item("TopMargin"), m_Margin._Top) _
                   And Size_Match(m_PagedataSet.Tables(0).Rows(i).Item("BottomMargin"), m_Margin._Bottom) _
                   And Size_Match(m_PagedataSet.Tables(0).Rows(i).Item("LeftMargin"), m_Margin._Left) _
                   And Size_Match(m_PagedataSet.Tables(0).Rows(i).Item("RightMargin"), m_Margin._Right) _
                   And Size_Match(m_PagedataSet.Tables(0).Rows(i).Item("HeaderMargin"), m_Margin._Header) _
                   And Size_Match(m_PagedataSet.Tables(0).Rows(i).Item("FooterMargin"), m_Margin._Footer) Then
                    code = ERR_NORMAL
                    Return code
                End If
            Next
            ' Reached only when no row matched, including when the table has no rows.
            code = ERR_PAGE
        Catch ex As Exception
            Throw ex
        Finally
            CheckDBCollation = code
        End Try
    End Function

    ''' <summary>
    ''' Shows the sheet's paper size, orientation and m_Margin values, then returns True when the
    ''' user chooses to continue (Yes) and False to stop (No).
    ''' </summary>
    Private Function ErrDisplay(ByVal xlSheet As Object) As Boolean

        Dim ret As Boolean = False

        Dim paperSizes As System.Collections.Specialized.NameValueCollection
        Dim paperSizeName As String
        Dim orientationText As String

        Dim msgval As String
        msgval = String.Empty
        paperSizeName = String.Empty
        orientationText = String.Empty

        Try

            Dim pageSetupInfo As Object = xlSheet.PageSetup
            '用紙サイズ
            paperSizes = m_oUtility._PaperSize
            Dim i As Integer
            ' Finds the name whose value equals the sheet's PaperSize code; if no entry matches,
            ' the name stays empty in the message.
            For i = 0 To paperSizes.Count - 1
                If xlSheet.PageSetup.PaperSize = paperSizes.Get(i) Then
                    paperSizeName = paperSizes.GetKey(i)
                    Exit For
                End If
            Next
            paperSizes = Nothing
            '印刷の向き
            If pageSetupInfo.Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape Then
                orientationText = MSG_PAGECHK_DIRECTION_HORIZONTAL
            Else
                orientationText = MSG_PAGECHK_DIRECTION_VERTICAL
            End If

            pageSetupInfo = Nothing

            msgval = MSG_PAGECHK_ERR_EXISTS & vbCrLf & vbCrLf

            msgval = msgval & MSG_PAGECHK_PAPERSIZE & vbTab & "：" & paperSizeName & vbCrLf
            msgval = msgval & MSG_PAGECHK_DIRECTION & vbTab & "：" & orientationText & vbCrLf
            ' These margins come from m_Margin as filled by the preceding CheckDBCollation call,
            ' already rounded to two decimals.
            msgval = msgval & MSG_PAGECHK_MARGIN_T & vbTab & "：" & m_Margin._Top & MSG_PAGECHK_UNIT & vbCrLf
            msgval = msgval & MSG_PAGECHK_MARGIN_B & vbTab & "：" & m_Margin._Bottom & MSG_PAGECHK_UNIT & vbCrLf
            msgval = msgval & MSG_PAGECHK_MARGIN_L & vbTab & "：" & m_Margin._Left & MSG_PAGECHK_UNIT & vbCrLf
            msgval = msgval & MSG_PAGECHK_MARGIN_R & vbTab & "：" & m_Margin._Right & MSG_PAGECHK_UNIT & vbCrLf
            msgval = msgval & MSG_PAGECHK_MARGIN_H & vbTab & "：" & m_Margin._Header & MSG_PAGECHK_UNIT & vbCrLf
            msgval = msgval & MSG_PAGECHK_MARGIN_F & vbTab & "：" & m_Margin._Footer & MSG_PAGECHK_UNIT & vbCrLf

            msgval = msgval & vbCrLf & MSG_PAGECHK_ERR_CONFIRM_GOTO_NEXT
            m_yesno = MsgBox(msgval, MsgBoxStyle.Question + MsgBoxStyle.YesNo, MSG_TITLE)
            If MsgBoxResult.No = m_yesno Then
                ret = False
            Else
                ret = True
            End If

        Catch ex As Exception
            Throw ex
        Finally
            ErrDisplay = ret
        End Try
    End Function

    '上限、固定、下限の条件でサイズチェック
    Private Function Size_Match(ByVal DB_SIZE As Object, ByVal Margin As Double) As Boolean


        ' Compares one stored margin with the sheet's margin in cm, using the mode in
        ' m_PageCondition.
        Dim ret As Boolean = False

        Try

            ' A null column means no constraint on that margin, so it always matches.
            If IsDBNull(DB_SIZE) Then
                ret = True
            Else

                ' Example with a stored value of 1.5 and a sheet margin of 1.91: mode 0 passes
                ' because 1.5 <= 1.91, mode 1 fails because the values are not equal, and mode 2
                ' fails because 1.5 is less than 1.91.
                Select Case Me.m_PageCondition
                    '上限
                    Case 0
                        If DB_SIZE <= Margin Then
                            ret = True
                        End If
                        '固定
                    Case 1
                        If DB_SIZE = Margin Then
                            ret = True
                        End If
                        '下限
                    Case 2
                        If DB_SIZE >= Margin Then
                            ret = True
                        End If
                End Select

            End If
        Catch ex As Exception
            Throw ex
        Finally
            Size_Match = ret
        End Try

    End Function

#End Region

End Class
