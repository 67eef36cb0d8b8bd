' Lets the user choose one criteria entry from the setup table and remembers that choice in the
' current user's registry. On load, the form picks a pair of registry value names: the Excel
' settings when the running app is the Excel one, otherwise the Word-side settings. It then shows
' the stored name in the label and fills the combo box from the table. Choosing a name that
' differs from the label looks up its CriteriaID and writes both name and ID under the same key,
' using the value names set during load.
Imports System.Data.Common
Imports System.Data.SqlServerCe
Imports Microsoft.Win32
Public Class SelectForm
    Private Property m_oUtility As Utility = Utility.GetInstance
    ''' <summary>
    ''' Registry value name for the selected CriteriaID; the next field names the value for the
    ''' CriteriaName. Both are assigned in Load.
    ''' </summary>
    Private Property r_DBid As String = String.Empty
    Private Property r_DBidname As String = String.Empty

    Public Sub New()
        Try
            '基本デザイナの必要なメソッド
            InitializeComponent()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub SelectForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objData As New DataAccess(m_oUtility._ConnectionDB) : Dim concedb As New SqlCeConnection : Dim ds As New DataSet : Dim readstr As String = String.Empty : Dim RegPath As String = String.Empty
        Try
            If Utility.APPNAME_EXCEL = m_oUtility._ThisApp Then
                r_DBid = My.Settings.XLselectid : r_DBidname = My.Settings.XLselectform
            Else
                r_DBid = My.Settings.WDselectid : r_DBidname = My.Settings.WDselectform
            End If
            Dim regkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(My.Resources.RKEYNAME)
            Dim Setitem As String = regkey.GetValue(r_DBidname)
            regkey.Close()
            concedb = objData.GetConnection
            concedb.Open()
            ' Rows with the highest Select_Form come first, and ties are ordered by CriteriaID, so
            ' the combo box lists items in that order.
            readstr = "select CriteriaID,CriteriaName,Select_Form from " + m_oUtility.GetSetupTableName() + " order by Select_Form desc,CriteriaID asc"
            Using da As New SqlCeDataAdapter(readstr, concedb)
                da.Fill(ds)
            End Using
            concedb.Close()

            ' A missing registry value comes back as Nothing, which VB treats as equal to "", so
            ' the prompt text is shown instead.
            If Setitem = "" Then
                lblForm.Text = "様式を選択してください。"
            Else
                lblForm.Text = Setitem
            End If
            Dim ii As Integer
            ' Only names are added; the matching ID is looked up by name when a selection is made.
            For ii = 0 To ds.Tables(0).Rows.Count - 1
                cmbForm.Items.Add(ds.Tables(0).Rows(ii).Item("CriteriaName").ToString)
            Next
        Catch ex As Exception
            MessageBox.Show("SelectForm  162 " + ex.Message)
            Throw ex
        Finally
            concedb.Close()
            ds = Nothing : objData = Nothing : concedb = Nothing

        End Try
    End Sub

    Private Sub cmbForm_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbForm.SelectedIndexChanged
        Dim objData As New DataAccess(m_oUtility._ConnectionDB)
        Dim cmd As New SqlCeCommand
        Dim subdr As SqlCeDataReader
        Dim sb As New System.Text.StringBuilder
        Dim itemid As String = String.Empty

        Try
            If 0 <= cmbForm.SelectedIndex Then
                ' Re-selecting the name already in the label skips both the query and the registry
                ' write.
                If Trim(lblForm.Text) = Trim(cmbForm.Text) Then
                Else
                    cmd = objData.GetCommand()
                    sb.Append("select CriteriaID,CriteriaName" & ControlChars.CrLf)
                    sb.Append("from " + m_oUtility.GetSetupTableName + ControlChars.CrLf)
                    sb.Append("where CriteriaName = @CriteriaName" & ControlChars.CrLf)
                    cmd.CommandText = sb.ToString()
                    cmd.Parameters.AddWithValue("@CriteriaName", Trim(cmbForm.Text))
                    subdr = cmd.ExecuteReader()
                    ' Only the first matching row is read; if none match, itemid stays empty and
                    ' an empty ID is stored.
                    While subdr.Read()
                        itemid = subdr.Item("CriteriaID")
                        Exit While
                    End While
                    objData.CloseConnection(cmd)
                    lblForm.Text = cmbForm.Text

                    ' Opened with write access, which SetValue requires.
                    Dim regkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(My.Resources.RKEYNAME, True)
                    regkey.SetValue(r_DBidname, cmbForm.Text)
                    regkey.SetValue(r_DBid, itemid)
                    regkey.Close()

                End If
            End If
        Catch ex As Exception
            MessageBox.Show("SelectForm  271 " + ex.Message)
            Throw ex
        Finally
            If cmd.Connection IsNot Nothing Then objData.CloseConnection(cmd)
            cmd = Nothing : objData = Nothing
        End Try
    End Sub
End Class
