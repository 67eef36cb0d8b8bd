' Lets the user jump to a part of the open document from a grid: double-clicking a row reads the
' number in its first column and selects that sheet of the workbook when Utility reports Excel, or
' that section of the document otherwise. The caller must set m_thisbook or m_oDoc to match before
' rows are used.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Public Class PagechkForm
    Private Property m_oUtility As Utility = Utility.GetInstance()
    Public Property m_thisbook() As Microsoft.Office.Interop.Excel.Workbook = Nothing
    Public Property m_oDoc() As Microsoft.Office.Interop.Word.Document = Nothing

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DataGridView6_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView6.CellDoubleClick
        If -1 <> e.RowIndex Then
            If Not (IsDBNull(DataGridView6(0, e.RowIndex).Value)) Then
                ' The cell must hold integer text; anything else throws. Office collections start
                ' at 1, so n = 1 is the first sheet or section.
                Dim n As Integer = Integer.Parse(CStr(DataGridView6(0, e.RowIndex).Value))
                If Utility.APPNAME_EXCEL = Me.m_oUtility._ThisApp Then
                    Dim oSheet As Object = Nothing
                    oSheet = Me.m_thisbook.Sheets(n)
                    oSheet.Select()
                Else
                    Me.m_oDoc.Sections(n).Range.Select()
                End If
            End If
        End If
    End Sub
End Class
