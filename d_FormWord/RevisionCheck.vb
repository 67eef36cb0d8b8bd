' Counts tracked revisions in every story of the active Word document and, when any exist, offers
' to open Word's accept/reject changes dialog. RevisionCheckControl stores the active document in
' m_oDoc, which Check reads. RevisionCheckControl clears m_oDoc again in its Finally block, so
' Check works only while RevisionCheckControl is running.
Imports Word = Microsoft.Office.Interop.Word
Imports welsaVan

Public Class RevisionCheck
    Implements IDisposable

    Private m_oUtility As Utility = Utility.GetInstance()
    Private WithEvents m_oDoc As Word.Document = Nothing

    Private Const MSG_CHANGE_HISTORY_NOT_EXISTS As String = "変更履歴はありませんでした。"
    Private Const MSG_CHANGE_HISTORY_EXISTS As String = "文書中に変更履歴の存在を検出しました。"
    Private Const MSG_CHANGE_HISTORY_CONFIRM As String = "変更箇所の確認を行いますか？"
    Private Const MSG_ERR_FILE_NOTHING As String = "開かれている文書はありません。" & ControlChars.CrLf & "終了します。"
    Private Const MSG_TITLE As String = "変更履歴のチェック"

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            MyBase.Finalize()
        Catch oExcept As Exception
            Throw oExcept
        Finally
            m_oUtility = Nothing
            m_oDoc = Nothing
        End Try
    End Sub

    Public Function RevisionCheckControl()
        Dim lCntChange As Long = 0
        ' It starts as MsgBoxResult.No, so the dialog opens only when Yes is chosen.
        Dim vBtn As Integer = MsgBoxResult.No

        Try
            If Globals.ThisAddIn.Application.Documents.Count < 1 Then
                MsgBox(MSG_ERR_FILE_NOTHING, MsgBoxStyle.Information, MSG_TITLE)
                Exit Function
            End If

            m_oDoc = Globals.ThisAddIn.Application.ActiveDocument
            ' Check returns 0 when m_oDoc is Nothing, which leads to the no-revisions message.
            lCntChange = Check()

            If lCntChange > 0 Then
                vBtn = MsgBox(MSG_CHANGE_HISTORY_EXISTS & ControlChars.CrLf & MSG_CHANGE_HISTORY_CONFIRM _
                    , MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, MSG_TITLE)
            Else
                vBtn = MsgBox(MSG_CHANGE_HISTORY_NOT_EXISTS, MsgBoxStyle.Information, MSG_TITLE)
                Exit Function
            End If

            If vBtn = MsgBoxResult.Yes Then
                Globals.ThisAddIn.Application.Dialogs(Word.WdWordDialog.wdDialogToolsAcceptRejectChanges).Show()
            End If

        Catch oExcept As Exception
            ' An exception whose message is exactly this text is ignored; any other exception is
            ' rethrown to the caller.
            If oExcept.Message = "変更箇所が見つかりません。" Then
            Else
                Throw oExcept
            End If
        Finally
            m_oDoc = Nothing
        End Try
    End Function

    Private Function Check() As Long
        Dim lCntChange As Long = 0
        Dim mainRange As Word.Range

        Try
            If IsNothing(m_oDoc) Then
                Exit Function
            End If

            ' The selection is moved to the start of the document both before and after the scan.
            m_oDoc.Range(0, 0).Select()

            ' StoryRanges yields the first story of each type. Linked stories of the same type,
            ' such as the header of a second section, are reached through NextStoryRange. Example:
            ' main text with 3 revisions plus two headers with 1 each gives a total of 5.
            For Each mainRange In m_oDoc.StoryRanges
                m_oUtility.ChangeView(mainRange.StoryType, m_oDoc)
                lCntChange += mainRange.Revisions.Count

                Do Until IsNothing(mainRange.NextStoryRange) = True
                    mainRange = mainRange.NextStoryRange
                    lCntChange += mainRange.Revisions.Count
                Loop
            Next

            m_oDoc.Range(0, 0).Select()

        Catch oExcept As Exception
            Throw oExcept
        Finally
            mainRange = Nothing
            ' The total is assigned as the return value in the Finally block.
            Check = lCntChange
        End Try

    End Function

End Class
