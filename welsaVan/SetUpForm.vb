' Lists the check templates stored in a SQL Server Compact file and lets the user add, rename,
' delete and copy them, or open SetUpFormDetail for one. ComboBox1 chooses the file to use: index
' 0 is the local file under the application data folder, and index 1 is the server file whose path
' is kept in the current-user registry key. That choice is written back to the registry and to the
' Utility instance's _ConnectionDB. GridDisplay rebuilds the combo from the registry and sets its
' index, and ComboBox1_SelectedIndexChanged then loads the grid, so every refresh goes through
' that pair. Button handlers read the chosen row's hidden column 0 as CriteriaID and its column 1
' as the template name.
Option Explicit On

Imports Microsoft.Win32
Imports System
Imports System.Text
Imports System.Data.SqlServerCe
Imports System.Drawing

''' <summary>
''' The bound table in DataGridView1 is the form's only in-memory copy of the templates. Add,
''' rename, delete and copy write to the database first and then reload through GridDisplay, so the
''' grid reflects the file rather than local edits.
''' </summary>
Public Class SetUpForm
    ''' <summary>
    ''' ユーティリティクラス 
    ''' </summary>
    Private Property m_oUtility As Utility = Utility.GetInstance
    ''' <summary>
    ''' These four properties hold registry value names, not data: Load fills them from My.Settings,
    ''' and the code passes them to GetValue and SetValue on the current-user key under
    ''' My.Resources.RKEYNAME.
    ''' </summary>
    Private Property r_DBlo As String = String.Empty
    Private Property r_DBFolder As String = String.Empty
    ''' <summary>
    ''' The values named by r_DBid and r_DBidname are set to empty every time the database file or
    ''' its local/server type is changed in this form.
    ''' </summary>
    Private Property r_DBid As String = String.Empty
    Private Property r_DBidname As String = String.Empty
    ''' <summary>
    ''' GridDisplay fills this from the local-machine key before it changes ComboBox1.SelectedIndex,
    ''' so the combo handler already sees the current value when it decides which edit buttons to
    ''' hide.
    ''' </summary>
    Private Property appType As String = String.Empty
    ''' <summary>
    ''' This is the grid's own vertical scroll bar, found among its child controls in Load; it is
    ''' Nothing until then.
    ''' </summary>
    Private Property vsBar As VScrollBar

    ''' <summary>
    ''' The limit applies to added names, renamed names and copy names after FORM_COPY_SUFFIX is
    ''' appended; MSG_FORM_LIMIT states the same 50.
    ''' </summary>
    Private Const NAME_MAX_LENGTH As Integer = 50

    '-----------------------------------------------------------
    '　メッセージ関係
    '-----------------------------------------------------------
    '様式設定コピー時メッセージ
    Private Const TITLE As String = "様式名称"
    ''' <summary>
    ''' This is appended to copied template names and quoted in the copy messages.
    ''' </summary>
    Private Const FORM_COPY_SUFFIX As String = "コピー"
    Private Const MSG_FORM_REG_CONFIRM As String = "新しいチェック様式を登録しますか？"
    Private Const MSG_FORM_REG_FAILED As String = "登録に失敗しました。"
    Private Const MSG_FORM_REG_SELECT As String = "詳細設定を行う様式名称を選択してください。"
    Private Const MSG_FORM_BLANK As String = "様式名称を入力して下さい。"
    Private Const MSG_FORM_LIMIT As String = "様式名称は50文字以内で入力して下さい。"
    Private Const MSG_FORM_SAME As String = "同じ名称で既に登録済みです。"
    ''' <summary>
    ''' The copy handler uses MSG_FORM_CHANGE1 and MSG_FORM_CHANGE2 together, each after the quoted
    ''' copy name, on two lines.
    ''' </summary>
    Private Const MSG_FORM_CHANGE1 As String = "という様式名称が存在します。"
    Private Const MSG_FORM_CHANGE2 As String = "の名称を先に変更して下さい。"
    Private Const MSG_FORM_DEL_CONFIRM As String = "を削除してもよろしいですか？"
    Private Const MSG_FORM_DEL_FAILED As String = "削除に失敗しました。"
    Private Const MSG_FORM_DEL_SELECT As String = "削除する様式名称を選択してください。"
    Private Const MSG_FORM_UPD_CONFIRM As String = "様式名称を更新してもよろしいですか？"
    Private Const MSG_FORM_UPD_FAILED As String = "様式名称の更新に失敗しました。"
    Private Const MSG_FORM_UPD_SELECT As String = "更新する様式名称を選択してください。"
    ''' <summary>
    ''' The copy confirmation is CONFIRM1, the quoted new name, CONFIRM2, a line break, then
    ''' CONFIRM3.
    ''' </summary>
    Private Const MSG_FORM_COP_CONFIRM1 As String = "選択されたチェック様式を"
    Private Const MSG_FORM_COP_CONFIRM2 As String = "という名称でコピーします。"
    Private Const MSG_FORM_COP_CONFIRM3 As String = "よろしいですか？"
    Private Const MSG_FORM_COP_SELECT As String = "コピーする様式名称を選択してください。"
    Private Const MSG_TITLE As String = "チェック様式設定"

    ''' <summary>コンストラクタ</summary>
    Public Sub New()
        Try
            ' この呼び出しは、Windows フォームデザイナで必要です。
            InitializeComponent()
        Catch ex As Exception
            Throw ex
        End Try

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    ''' <summary>
    ''' The registry value names must be set before GridDisplay runs, because it reads the server
    ''' path and storage type through them.
    ''' </summary>
    Private Sub SetUpForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When the host is Utility.APPNAME_EXCEL the XL-prefixed settings are used; any other
        ' value of _ThisApp takes the WD-prefixed ones.
        If Utility.APPNAME_EXCEL = m_oUtility._ThisApp Then
            r_DBlo = My.Settings.XLdblocation
            r_DBFolder = My.Settings.XLoptionalpath
            r_DBid = My.Settings.XLselectid
            r_DBidname = My.Settings.XLselectform
        Else
            r_DBlo = My.Settings.WDdblocation
            r_DBFolder = My.Settings.WDoptionalpath
            r_DBid = My.Settings.WDselectid
            r_DBidname = My.Settings.WDselectform
        End If

        'テーブルの内容をコンボに表示
        GridDisplay()
        ' The loop keeps the last VScrollBar among the grid's children and attaches
        ' vsBar_VisibleChanged to it, so the bar can be put back whenever the grid hides it.
        Dim ctrl As Control
        For Each ctrl In Me.DataGridView1.Controls
            If TypeOf ctrl Is VScrollBar Then
                vsBar = CType(ctrl, VScrollBar)

                'VisibleChangedイベントにイベントハンドラを追加する
                AddHandler vsBar.VisibleChanged, New EventHandler(AddressOf vsBar_VisibleChanged)
            End If
        Next

        ' This line assumes the loop found a scroll bar. Showing it after the handler is attached
        ' means a later hide by the grid is handled at once.
        vsBar.Show()
    End Sub

    ''' <summary>
    ''' Shown runs after Load's data binding, so clearing the current cell here leaves no row
    ''' current when the form first appears.
    ''' </summary>
    Private Sub SetUpForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        'グリッド未選択
        DataGridView1.CurrentCell = Nothing
    End Sub

    ''' <summary>
    ''' Reads the application type and the stored storage choice from the registry, then rebuilds
    ''' ComboBox1. Changing SelectedIndex after the list is cleared is what makes
    ''' ComboBox1_SelectedIndexChanged run and reload the grid.
    ''' </summary>
    Private Sub GridDisplay()
        Try

            Dim regkey As RegistryKey
            ' The application type comes from the local-machine key, using the value name in
            ' My.Settings.EError. The storage settings that follow come from the current-user key.
            regkey = Registry.LocalMachine.OpenSubKey(My.Resources.RKEYNAME)
            appType = CType(regkey.GetValue(My.Settings.EError), String)
            regkey.Close()

            ComboBox1.Visible = True
            ' For the standard type the combo and the switch button are hidden. The user then
            ' cannot change storage here, and the grid follows whatever type the registry holds.
            If appType = My.Resources.REG_APPTYPE_STD Then
                btnDbChange.Visible = False
                ComboBox1.Visible = False
            End If

            ' The list is rebuilt on each call, so the server entry's label always shows the path
            ' currently stored in the registry.
            ComboBox1.Items.Clear()
            ComboBox1.Items.Add("ローカル")

            Dim chkoptpath As String
            Dim chkserver As String
            regkey = Registry.CurrentUser.OpenSubKey(My.Resources.RKEYNAME)
            chkoptpath = CType(regkey.GetValue(r_DBFolder), String)
            chkserver = CType(regkey.GetValue(r_DBlo), String)
            regkey.Close()
            ' In VB a Nothing string compares equal to "", so a missing path value gives the plain
            ' server label without parentheses.
            If "" <> chkoptpath Then
                ComboBox1.Items.Add("サーバ　(" + chkoptpath + ")")
            Else
                ComboBox1.Items.Add("サーバ")
            End If

            ' If the stored type equals REG_DBTYPE_OPTIONAL, index 1 (server) is chosen. Any other
            ' value, including a missing one, selects index 0 (local).
            If chkserver = My.Resources.REG_DBTYPE_OPTIONAL Then
                ComboBox1.SelectedIndex = 1
            Else
                ComboBox1.SelectedIndex = 0
            End If

        Catch ex As Exception
            Throw ex
        Finally
        End Try
    End Sub

    ''' <summary>追加ボタンクリックイベント</summary>
    Private Sub btnAddForm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddForm.Click
        '-----------------------------------------------------------
        'オブジェクト
        '-----------------------------------------------------------
        Dim db As DataAccess = New DataAccess(m_oUtility._ConnectionDB)
        ' The checks run in order (empty name, length over 50, duplicate in the grid, then user
        ' confirmation), and nothing touches the database until all of them pass.
        Dim cmd As SqlCeCommand = New SqlCeCommand()
        Dim sql As StringBuilder = New StringBuilder()
        Dim oSetUpFormDetail As SetUpFormDetail = Nothing

        Dim iID As Integer
        '-----------------------------------------------------------
        '　二重登録チェック用DataGridViewRow
        '-----------------------------------------------------------
        Dim rowOld As DataGridViewRow = Nothing

        Try
            '-----------------------------------------------------------
            '　様式名称が未入力だった場合、警告を表示し、処理を終了します。
            '-----------------------------------------------------------
            If "" = Me.txtFormName.Text Then
                MessageBox.Show(MSG_FORM_BLANK, MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            '-----------------------------------------------------------
            '　様式名称が長すぎた場合、警告を表示し、処理を終了します。
            '-----------------------------------------------------------
            If Me.txtFormName.Text.Length > NAME_MAX_LENGTH Then
                MessageBox.Show(MSG_FORM_LIMIT, MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If


            '-----------------------------------------------------------
            '　様式名称が被っている場合、警告を表示し、処理を終了します。
            '-----------------------------------------------------------
            For Each row As DataGridViewRow In DataGridView1.Rows
                ' The check is made against column 1 of the rows loaded in the grid, not against
                ' the database, so it only sees names from the file that is currently bound.
                If DataGridView1(1, row.Index).Value = Me.txtFormName.Text Then
                    MessageBox.Show(MSG_FORM_SAME, MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    rowOld = Nothing
                    Exit Sub
                End If
            Next
            rowOld = Nothing
            '-----------------------------------------------------------
            '登録確認_メッセージ
            '不要であればNoの場合RETURN
            '-----------------------------------------------------------
            If DialogResult.No = MessageBox.Show(MSG_FORM_REG_CONFIRM, MSG_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Information) Then Exit Sub

            ' GetCommand supplies a command tied to the current _ConnectionDB. The INSERT and the
            ' identity query both use it, so they run on one connection.
            cmd = db.GetCommand()
            '-----------------------------------------------------------
            'INSERT
            '-----------------------------------------------------------
            sql.Append("insert into " & m_oUtility.GetSetupTableName() & "(CriteriaName,Select_Form,FontSizeDefine,PageSetupDefine)" & vbCrLf)
            ' A new template starts with Select_Form, FontSizeDefine and PageSetupDefine all at 0,
            ' and no font or page rows are created for it here.
            sql.Append(" values(@CriteriaName,0,0,0);" & vbCrLf)
            cmd.CommandText = sql.ToString
            cmd.Parameters.AddWithValue("@CriteriaName", Me.txtFormName.Text)
            ' The result of the INSERT is assigned but then replaced by the identity query two
            ' steps later.
            iID = CType(cmd.ExecuteScalar, Integer)
            cmd.Parameters.Clear()

            '登録された様式コードを取得する
            sql.Length = 0
            ' @@IDENTITY returns the last identity generated on this connection, which is why it
            ' must run on the same cmd before CloseConnection.
            sql.Append("SELECT @@IDENTITY AS TEMPNAME;")
            cmd.CommandText = sql.ToString

            iID = CType(cmd.ExecuteScalar, Integer)
            db.CloseConnection(cmd)

            '-----------------------------------------------------------
            '登録の失敗_メッセージ
            'Insert失敗の場合RETURN
            '-----------------------------------------------------------
            If 0 = iID Then
                ' A zero identity is treated as a failed insert, and the detail screen is not
                ' opened.
                MessageBox.Show(MSG_FORM_REG_FAILED, MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            '-----------------------------------------------------------
            'チェック様式設定_チェック項目節設定1_項目設定を表示
            '-----------------------------------------------------------
            oSetUpFormDetail = New SetUpFormDetail(iID)
            ' If the detail dialog returns OK, this form closes as well. On any other result the
            ' grid is reloaded so the new row appears, since its insert was already committed.
            If DialogResult.OK = oSetUpFormDetail.ShowDialog(Me) Then
                oSetUpFormDetail.Dispose()
                Me.Close()
                Me.Dispose()
            Else
                oSetUpFormDetail.Dispose()
                GridDisplay()
            End If

        Catch ex As Exception
            Throw ex
        Finally
            ' This Dispose runs again after the branches above have already disposed the dialog.
            If oSetUpFormDetail IsNot Nothing Then oSetUpFormDetail.Dispose()
            sql = Nothing
            cmd = Nothing
            db = Nothing
        End Try
    End Sub

    ''' <summary>詳細設定ボタンクリックイベント</summary>
    Private Sub btnEditForm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEditForm.Click
        '-----------------------------------------------------------
        'チェック用変数
        '-----------------------------------------------------------
        Dim index As Integer = -1
        Dim changeID As Integer = -1
        '-----------------------------------------------------------
        'オブジェクト
        '-----------------------------------------------------------
        Dim oSetUpFormDetail As SetUpFormDetail = Nothing
        Dim row As DataGridViewRow

        Try
            ' When several rows are selected, the last one enumerated wins; with no selection,
            ' index stays -1.
            For Each row In DataGridView1.SelectedRows
                '-----------------------------------------------------------
                'indexを保存(様式設定_詳細選択時の行番号)
                '-----------------------------------------------------------
                index = row.Index
            Next
            row = Nothing

            '-----------------------------------------------------------
            '更新行が選択されていない場合、エラー
            '-----------------------------------------------------------
            If index = -1 Then
                MessageBox.Show(MSG_FORM_REG_SELECT, MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            '-----------------------------------------------------------
            'チェック様式設定_項目詳細設定_表示用ID設定
            '-----------------------------------------------------------
            changeID = CInt(DataGridView1(0, index).Value)

            '-----------------------------------------------------------
            'チェック様式設定_チェック項目節設定1_項目設定を表示
            '-----------------------------------------------------------
            oSetUpFormDetail = New SetUpFormDetail(changeID)
            ' Unlike adding, a non-OK result here leaves the grid as it is and does not reload.
            If DialogResult.OK = oSetUpFormDetail.ShowDialog(Me) Then
                oSetUpFormDetail.Dispose()
                Me.Close()
                Me.Dispose()
            Else
                oSetUpFormDetail.Dispose()
            End If

        Catch ex As Exception
            Throw ex
        Finally
            If oSetUpFormDetail IsNot Nothing Then oSetUpFormDetail.Dispose()
        End Try
    End Sub

    ''' <summary>削除ボタンクリックイベント</summary>
    Private Sub btnDeleteForm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteForm.Click
        '-----------------------------------------------------------
        'オブジェクト
        '-----------------------------------------------------------
        Dim db As DataAccess = New DataAccess(m_oUtility._ConnectionDB)
        Dim cmd As SqlCeCommand = New SqlCeCommand()

        '-----------------------------------------------------------
        '戻り値
        '-----------------------------------------------------------
        Dim iResult As Integer
        '-----------------------------------------------------------
        'チェック値
        '-----------------------------------------------------------
        Dim idx As Integer = -1
        Dim changeID As Integer = -1
        Dim row As DataGridViewRow
        Dim strSQL As String

        Try
            '-----------------------------------------------------------
            'Row番号を取得
            '-----------------------------------------------------------
            For Each row In DataGridView1.SelectedRows
                ' As in the edit handler, only the last enumerated selected row is used, and -1
                ' means nothing is selected.
                idx = row.Index
            Next
            row = Nothing

            '-----------------------------------------------------------
            '行が選択されていない場合は削除できない
            '-----------------------------------------------------------
            If idx = -1 Then
                MessageBox.Show(MSG_FORM_DEL_SELECT, MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            '-----------------------------------------------------------
            'changeIDをDatagrid1(0,indexより取得
            '-----------------------------------------------------------
            changeID = CInt(DataGridView1(0, idx).Value)

            ' The prompt is the selected row's name followed by MSG_FORM_DEL_CONFIRM, so a row
            ' named A shows A followed by the question.
            If DialogResult.No = MessageBox.Show(DataGridView1(1, idx).Value & MSG_FORM_DEL_CONFIRM, MSG_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Information) Then Exit Sub

            '-----------------------------------------------------------
            'DELETE
            '-----------------------------------------------------------
            cmd = db.GetCommand()
            ' changeID is an Integer taken from hidden column 0, so only a number is joined into
            ' the statement.
            strSQL = "delete from " & m_oUtility.GetSetupTableName() & " where CriteriaID = " & changeID
            cmd.CommandText = strSQL
            ' ExecuteNonQuery returns the rows deleted. Zero means no row had that CriteriaID, for
            ' example if another user already removed it.
            iResult = cmd.ExecuteNonQuery()
            db.CloseConnection(cmd)

            '-----------------------------------------------------------
            '登録の失敗_メッセージ
            'Delete失敗の場合RETURN
            '-----------------------------------------------------------
            If 0 = iResult Then
                MessageBox.Show(MSG_FORM_DEL_FAILED, MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                '-----------------------------------------------------------
                'チェック様式設定_様式選択に更新
                '-----------------------------------------------------------
                Me.GridDisplay()
            End If

        Catch ex As Exception
            Throw ex
        Finally
            strSQL = Nothing
            cmd = Nothing
            db = Nothing
        End Try
    End Sub

    ''' <summary>更新ボタンクリックイベント</summary>
    Private Sub btnChangeFormName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnChangeFormName.Click
        '-----------------------------------------------------------
        'オブジェクト
        '-----------------------------------------------------------
        Dim db As DataAccess = New DataAccess(m_oUtility._ConnectionDB)
        Dim cmd As SqlCeCommand = New SqlCeCommand()

        '-----------------------------------------------------------
        '戻り値
        '-----------------------------------------------------------
        Dim iResult As Integer
        '-----------------------------------------------------------
        'チェック値
        '-----------------------------------------------------------
        Dim idx As Integer = -1
        Dim changeID As Integer = -1
        Dim row As DataGridViewRow
        Dim strSQL As String

        Try
            '-----------------------------------------------------------
            'Row番号を取得
            '-----------------------------------------------------------
            For Each row In DataGridView1.SelectedRows
                ' The same last-selected-row rule applies as in delete; the row gives the ID to
                ' rename, and txtFormName gives the new name.
                idx = row.Index
            Next
            row = Nothing

            '-----------------------------------------------------------
            '行が選択されていない場合は更新できない
            '-----------------------------------------------------------
            If idx = -1 Then
                MessageBox.Show(MSG_FORM_UPD_SELECT, MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            '-----------------------------------------------------------
            'changeIDをDatagrid1(0,indexより取得
            '-----------------------------------------------------------
            changeID = CInt(DataGridView1(0, idx).Value)

            '-----------------------------------------------------------
            '様式名称が未入力だった場合、警告を表示し、処理を終了します。
            '-----------------------------------------------------------
            If "" = Me.txtFormName.Text Then
                MessageBox.Show(MSG_FORM_BLANK, MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            '-----------------------------------------------------------
            '様式名称が長すぎた場合、警告を表示し、処理を終了します。
            '-----------------------------------------------------------
            If Me.txtFormName.Text.Length > NAME_MAX_LENGTH Then
                MessageBox.Show(MSG_FORM_LIMIT, MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            '-----------------------------------------------------------
            '様式名称が既に登録済みだった場合、警告を表示し、処理を終了します。
            '-----------------------------------------------------------
            For Each row In DataGridView1.Rows
                ' The selected row itself is excluded by its ID. Saving row 3 named A as A again
                ' passes, but naming row 3 after row 5's name is refused.
                If DataGridView1(1, row.Index).Value = Me.txtFormName.Text And changeID <> DataGridView1(0, row.Index).Value Then
                    MessageBox.Show(MSG_FORM_SAME, MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    row = Nothing
                    Exit Sub
                End If
            Next
            row = Nothing

            If DialogResult.No = MessageBox.Show(MSG_FORM_UPD_CONFIRM, MSG_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Information) Then Exit Sub

            '-----------------------------------------------------------
            'UPDATE
            '-----------------------------------------------------------
            cmd = db.GetCommand()
            ' The ID is joined into the text while the new name is passed as @CriteriaName, so
            ' quotes in the name need no escaping.
            strSQL = "update " & m_oUtility.GetSetupTableName() & " set CriteriaName = @CriteriaName where CriteriaID = " & changeID
            cmd.CommandText = strSQL
            cmd.Parameters.AddWithValue("@CriteriaName", Me.txtFormName.Text)
            ' A count of zero means no row matched the ID, and this is reported as a failed
            ' update.
            iResult = cmd.ExecuteNonQuery()
            db.CloseConnection(cmd)

            '-----------------------------------------------------------
            '更新の失敗_メッセージ
            'Update失敗の場合RETURN
            '-----------------------------------------------------------
            If 0 = iResult Then
                MessageBox.Show(MSG_FORM_UPD_FAILED, MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                '-----------------------------------------------------------
                'チェック様式設定_様式選択に更新
                '-----------------------------------------------------------
                Me.GridDisplay()
            End If

        Catch ex As Exception
            Throw ex
        Finally
            strSQL = Nothing
            cmd = Nothing
            db = Nothing
        End Try

    End Sub

    ''' <summary>終了ボタンクリックイベント</summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        '-----------------------------------------------------------
        '画面を閉じる
        '-----------------------------------------------------------
        Try
            ' Closing only this form; any database change has already been written by the other
            ' handlers.
            Me.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>DataGrid1セルクリックイベント</summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        '-----------------------------------------------------------
        'クリックイベント
        '-----------------------------------------------------------
        Try
            ' A click on the column header arrives with RowIndex -1 and is ignored.
            If -1 <> e.RowIndex Then
                ' The text comes from the clicked column. Because initGrid hides every column but
                ' 1, a click on any visible cell copies the template name into txtFormName.
                Me.txtFormName.Text = CType(DataGridView1(e.ColumnIndex, e.RowIndex).Value, String)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>コピーボタンクリックイベント</summary>
    Private Sub btnCopyForm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCopyForm.Click
        '-----------------------------------------------------------
        'オブジェクト
        '-----------------------------------------------------------
        Dim db As DataAccess = New DataAccess(m_oUtility._ConnectionDB)
        Dim cmd As SqlCeCommand = New SqlCeCommand()
        Dim sql As StringBuilder = New StringBuilder()

        '-----------------------------------------------------------
        'チェック値
        '-----------------------------------------------------------
        Dim Form As String = String.Empty

        Dim idx As Integer = -1
        Dim changeID As Integer = -1
        Dim iID As Integer = -1
        Dim row As DataGridViewRow

        '-----------------------------------------------------------
        '　二重登録チェック用DataGridViewRow
        '-----------------------------------------------------------
        Dim rowOld As DataGridViewRow = Nothing
        Try
            '-----------------------------------------------------------
            'Row番号を取得
            '-----------------------------------------------------------
            For Each row In DataGridView1.SelectedRows
                ' The last enumerated selected row is the source template; -1 means no row is
                ' selected.
                idx = row.Index
            Next
            row = Nothing

            '-----------------------------------------------------------
            '行が選択されていない場合はコピーできない
            '-----------------------------------------------------------
            If idx = -1 Then
                MessageBox.Show(MSG_FORM_COP_SELECT, MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            '-----------------------------------------------------------
            'changeIDをDatagrid1(0,indexより取得
            '-----------------------------------------------------------
            changeID = CInt(Me.DataGridView1(0, idx).Value)
            '-----------------------------------------------------------
            'FormをDataGridView1から取得
            '-----------------------------------------------------------
            Form = CType(Me.DataGridView1(1, idx).Value & FORM_COPY_SUFFIX, String)
            ' The limit is checked on the name after the suffix is added, which is 3 characters
            ' long: a 48-character name becomes 51 and is refused.
            If Form.Length > NAME_MAX_LENGTH Then
                MessageBox.Show(MSG_FORM_LIMIT, MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            '-----------------------------------------------------------
            '　二重登録チェック
            '　様式名称が被った場合、警告を表示し、処理を終了します。
            '-----------------------------------------------------------
            For Each row In DataGridView1.Rows
                ' The copy name is the source name plus FORM_COPY_SUFFIX, so "A" becomes
                ' "Aコピー". Copies are not numbered, so a second copy of the same template stops
                ' here until the first copy is renamed.
                If Form = DataGridView1(1, row.Index).Value Then
                    MessageBox.Show("『" + Form + "』" + MSG_FORM_CHANGE1 + vbCrLf + "『" + Form + "』" + MSG_FORM_CHANGE2, MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    rowOld = Nothing
                    Exit Sub
                End If
            Next
            rowOld = Nothing

            ' The user sees the final copy name before anything is written, and answering No ends
            ' with no database change.
            If DialogResult.No = MessageBox.Show(MSG_FORM_COP_CONFIRM1 & "『" + Form + "』" & MSG_FORM_COP_CONFIRM2 + vbCrLf + MSG_FORM_COP_CONFIRM3, MSG_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Information) Then Exit Sub

            cmd = db.GetCommand()
            '-----------------------------------------------------------
            'INSERT(チェック様式)
            '-----------------------------------------------------------
            sql = New StringBuilder()
            ' INSERT ... SELECT creates the new template from the source row, copying
            ' FontSizeDefine and PageSetupDefine and resetting Select_Form to 0.
            sql.Append("insert into " & m_oUtility.GetSetupTableName() & "(CriteriaName,Select_Form,FontSizeDefine,PageSetupDefine)" & vbCrLf)
            ' The name is placed inline with each single quote doubled, so a'b is written as
            ' 'a''b'. The source is filtered by the integer changeID.
            sql.Append(" select  '" & Form.Replace("'", "''") & "',0,FontSizeDefine,PageSetupDefine from " & m_oUtility.GetSetupTableName() & " where CriteriaID = " & changeID & vbCrLf)
            cmd.CommandText = sql.ToString
            iID = CType(cmd.ExecuteScalar, Integer)

            '登録された様式コードを取得する
            sql.Length = 0
            sql.Append("SELECT @@IDENTITY AS TEMPNAME;")
            cmd.CommandText = sql.ToString
            ' This returns the new CriteriaID on the same connection as the INSERT. The font and
            ' page copies below rely on it as their foreign key.
            iID = CType(cmd.ExecuteScalar, Integer)

            '-----------------------------------------------------------
            'INSERT(項目)
            '-----------------------------------------------------------
            sql = New StringBuilder()
            ' Every font row of the source template is duplicated under the new ID. If the source
            ' has none, zero rows are added and no error is raised.
            sql.Append("insert into " & m_oUtility.GetFontTableName() & "(CriteriaID,FontName,FontSize,FontColor,FontStyle)" & vbCrLf)
            sql.Append(" select  " & iID & ",FontName,FontSize,FontColor,FontStyle from " & m_oUtility.GetFontTableName() & " where CriteriaID = " & changeID)
            cmd.CommandText = sql.ToString
            Dim afRows As Integer = cmd.ExecuteNonQuery()

            '-----------------------------------------------------------
            'INSERT(ページ設定)
            '-----------------------------------------------------------
            sql = New StringBuilder()
            ' Page settings are copied the same way, with every margin column taken from the
            ' source template's rows.
            sql.Append("insert into " & m_oUtility.GetPageTableName() & "(CriteriaID,PaperSize,Orientation,TopMargin,BottomMargin,LeftMargin,RightMargin,HeaderMargin,FooterMargin)" & vbCrLf)
            sql.Append(" select  " & iID & ",PaperSize,Orientation,TopMargin,BottomMargin,LeftMargin,RightMargin,HeaderMargin,FooterMargin from " & m_oUtility.GetPageTableName() & " where CriteriaID = " & changeID)
            cmd.CommandText = sql.ToString
            afRows = cmd.ExecuteNonQuery()

            ' All four statements run on one connection before it is closed here, and the grid is
            ' reloaded only after every copy succeeded.
            db.CloseConnection(cmd)

            '-----------------------------------------------------------
            'チェック様式設定_様式選択に更新
            '-----------------------------------------------------------
            Me.GridDisplay()

        Catch ex As Exception
            Throw ex
        Finally
            sql = Nothing
            ' The command has a connection only after GetCommand, so this covers exceptions thrown
            ' between GetCommand and the CloseConnection above.
            If cmd.Connection IsNot Nothing Then db.CloseConnection(cmd)
            cmd = Nothing
            db = Nothing
        End Try
    End Sub

    ''' <summary>切り替えボタンクリックイベント</summary>
    Private Sub btnDbChange_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDbChange.Click
        '-----------------------------------------------------------
        ' 変数の宣言
        '-----------------------------------------------------------
        Dim strFileName As String = String.Empty '選択されたファイル(フルパス)
        Dim res As Boolean = True
        Dim indb As DataAccess

        Try
            '-----------------------------------------------------------
            ' ファイルを開くダイアログ ボックスを表示
            '-----------------------------------------------------------
            strFileName = m_oUtility.ShowFileDialog(Utility.DB_CONNECTION, "c:\", "SDFファイル(*.sdf;*.sdf)|*.sdf;*.sdf|すべてのファイル(*.*)|*.*", "チェック様式ファイルを選択してください", Utility.DIALOG_OPEN)

            '-----------------------------------------------------------
            ' チェック様式ファイルを選択されたか?
            '-----------------------------------------------------------
            If "" <> strFileName Then
                ' The chosen file is opened only for the IsEnable check; it becomes the working
                ' database only if that check passes.
                indb = New DataAccess(strFileName)

                '-----------------------------------------------------------
                ' チェック様式用DBかチェック
                '-----------------------------------------------------------
                res = indb.IsEnable()

                '-----------------------------------------------------------
                ' チェック様式DBだったら 
                ' グローバル変数とレジストリに値を書く
                '-----------------------------------------------------------
                If res Then
                    ' The shared connection switches first, so any DataAccess created afterward
                    ' uses the new file.
                    m_oUtility._ConnectionDB = strFileName
                    '-----------------------------------------------------------
                    'Registryにホルダ・名称を書き込む dbfolder
                    '-----------------------------------------------------------
                    Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(My.Resources.RKEYNAME, True)
                    ' The new path goes into the value named by r_DBFolder, and the stored
                    ' selected template name and id are cleared.
                    key.SetValue(r_DBFolder, strFileName)
                    key.SetValue(r_DBidname, String.Empty)
                    key.SetValue(r_DBid, String.Empty)
                    key.Close()

                    '-----------------------------------------------------------
                    ' チェック様式_様式選択 画面を再表示
                    '-----------------------------------------------------------
                    Me.GridDisplay()

                Else
                    '-----------------------------------------------------------
                    ' チェック様式DBでなければ警告メッセージを表示
                    '-----------------------------------------------------------
                    MessageBox.Show("『" + System.IO.Path.GetFileName(strFileName) + "』は、チェック様式DBとして使用できません。" + vbCr + vbCr + "別のファイルを選択して下さい。", MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If
        Catch ex As Exception
            Throw ex
        Finally
            indb = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' チェック様式設定_様式選択 グリッド初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initGrid()
        '-----------------------------------------------------------
        'オブジェクト
        '-----------------------------------------------------------
        Dim iColumn As DataGridViewColumn
        Try
            '-----------------------------------------------------------
            'グリッドにタイトルを指定
            '-----------------------------------------------------------
            DataGridView1.ColumnHeadersHeight = 20
            ' initGrid expects the bound table to have at least five columns. Only column 1 is
            ' shown, while column 0 (the ID) stays readable for the handlers.
            DataGridView1.RowHeadersVisible = False 'カーソル左の非表示
            DataGridView1.Columns(0).Visible = False '非対象
            DataGridView1.Columns(1).HeaderText = TITLE
            DataGridView1.Columns(2).Visible = False '非対象
            DataGridView1.Columns(3).Visible = False '非対象
            DataGridView1.Columns(4).Visible = False '非対象

            '-----------------------------------------------------------
            ' 列幅の設定
            '-----------------------------------------------------------
            DataGridView1.Columns(1).Width = 280

            ' Sorting is disabled on every column, so rows stay in the CriteriaID order of the
            ' query.
            For Each iColumn In DataGridView1.Columns
                iColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        Catch ex As Exception
            Throw ex
        Finally
            iColumn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The grid hides its own vertical bar when all rows fit. This handler moves it back to the
    ''' right edge, 2 pixels shorter than the client area, and shows it again. A client height of
    ''' 164 gives a 162-pixel bar. Show raises this event once more with Visible True, which does
    ''' nothing. Mono's grid hides the bar again on each repaint, and showing it repaints the grid,
    ''' so under Mono the bar is left hidden; re-showing it there would repaint without end.
    ''' </summary>
    Private Sub vsBar_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'Visibleが変更された時
        If vsBar.Visible = False AndAlso Type.GetType("Mono.Runtime") Is Nothing Then
            Dim space As Integer = 2

            'VScrollBerの位置と大きさを設定
            vsBar.Location = New Point(DataGridView1.ClientRectangle.Width - vsBar.Width, 0)
            vsBar.Size = New Size(vsBar.Width, DataGridView1.ClientRectangle.Height - space)
            vsBar.Show()
        End If
    End Sub

    ''' <summary>コンボボックスのセレクトチェンジ時に様式選択グリッド更新</summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        ' This handler decides which database file is used, updates the registry and the buttons
        ' to match, and then reloads the grid. GridDisplay relies on it for every refresh.
        Dim newconn As SqlCeConnection = New SqlCeConnection
        Dim res As Boolean = True
        Dim db As DataAccess = New DataAccess(m_oUtility._ConnectionDB)
        Dim ds As DataSet
        Dim sql As StringBuilder = New StringBuilder()
        Dim chkserver As String 'サーバ保持
        Dim chkoptpath As String  '出力パス保持

        ' The DataSet is created before the Try block so the Finally can always release it.
        ds = New DataSet()

        Try

            Dim regkey As RegistryKey
            ' The type and path are read fresh from the registry on each change, so they reflect
            ' writes made by the other handlers.
            regkey = Registry.CurrentUser.OpenSubKey(My.Resources.RKEYNAME)
            chkserver = CType(regkey.GetValue(r_DBlo), String)
            chkoptpath = CType(regkey.GetValue(r_DBFolder), String)
            regkey.Close()

            ' Any index other than 0 is taken as the server choice.
            If 0 <> ComboBox1.SelectedIndex Then
                db = New DataAccess(chkoptpath)
                ' The stored server path is tested first, and the user is asked for a file only
                ' when it cannot be used.
                res = db.IsEnable()

                If res = False Then

                    ' ユーザーが設定したフォルダが読み込めないのでアラート表示
                    MsgBox("参照する様式設定ファイルを選択して下さい。", MsgBoxStyle.Information, Utility.MSG_TITLE)
                    '-----------------------------------------------------------
                    ' ファイルを開くダイアログ ボックスを表示
                    '-----------------------------------------------------------
                    chkoptpath = m_oUtility.ShowFileDialog(Utility.DB_CONNECTION, "c:\", "SDFファイル(*.sdf;*.sdf)|*.sdf;*.sdf|すべてのファイル(*.*)|*.*", "チェック様式ファイルを選択してください", Utility.DIALOG_OPEN)

                    ' On cancel, GridDisplay rebuilds the combo and selects the entry for the
                    ' stored type, which runs this handler again with the registry unchanged.
                    If chkoptpath = "" Then
                        GridDisplay()
                        Exit Sub
                    End If

                    ' The newly chosen file becomes the server database and is stored in the
                    ' registry without a separate IsEnable check.
                    db = New DataAccess(chkoptpath)
                    '-----------------------------------------------------------
                    'チェック様式 DB格納可能
                    'チェック様式修正
                    'DB場所のレジストリにユーザが選択した様式ファイルパスを書き込む
                    '-----------------------------------------------------------
                    m_oUtility._ConnectionDB = chkoptpath
                    regkey = Registry.CurrentUser.OpenSubKey(My.Resources.RKEYNAME, True)
                    regkey.SetValue(r_DBFolder, chkoptpath)
                    regkey.Close()

                    ' The list is rebuilt so that the server entry shows the new path in its
                    ' label.
                    ComboBox1.Items.Clear()
                    ComboBox1.Items.Add("ローカル")
                    ComboBox1.Items.Add("サーバ　(" + chkoptpath + ")")
                    ComboBox1.Text = ComboBox1.GetItemText(ComboBox1.Items.Item(1))

                End If

                ' Moving from local to server records REG_DBTYPE_OPTIONAL and clears the stored
                ' selected template name and id. If the type was already server, they are kept.
                If chkserver = My.Resources.REG_DBTYPE_LOCAL Then
                    '-----------------------------------------------------------
                    'DB格納場所を"オプション 変更
                    '-----------------------------------------------------------
                    regkey = Registry.CurrentUser.OpenSubKey(My.Resources.RKEYNAME, True)
                    regkey.SetValue(r_DBlo, My.Resources.REG_DBTYPE_OPTIONAL)
                    regkey.SetValue(r_DBidname, String.Empty)
                    regkey.SetValue(r_DBid, String.Empty)
                    regkey.Close()
                End If

                ' From here the grid loads from chkoptpath, which is either the stored path or the
                ' file just chosen.
                db = New DataAccess(chkoptpath)
                m_oUtility._ConnectionDB = chkoptpath
                btnDbChange.Visible = True

                ' For the client application type the add, rename, delete and copy buttons are
                ' hidden, so server templates can only be viewed or opened in detail.
                If appType = My.Resources.REG_APPTYPE_CLIENT Then
                    btnAddForm.Visible = False
                    btnChangeFormName.Visible = False
                    btnDeleteForm.Visible = False
                    btnCopyForm.Visible = False
                End If
            Else
                ' Moving to local writes REG_DBTYPE_LOCAL and clears the stored selection. The
                ' local file is the application data folder joined with Utility.DB_CONNECTION.
                If chkserver <> My.Resources.REG_DBTYPE_LOCAL Then
                    '-----------------------------------------------------------
                    'DB格納場所を"オプション 変更
                    '-----------------------------------------------------------
                    regkey = Registry.CurrentUser.OpenSubKey(My.Resources.RKEYNAME, True)
                    regkey.SetValue(r_DBlo, My.Resources.REG_DBTYPE_LOCAL)
                    regkey.SetValue(r_DBidname, String.Empty)
                    regkey.SetValue(r_DBid, String.Empty)
                    regkey.Close()
                End If

                ' Local mode always shows every edit button and hides the switch button, whatever
                ' the application type.
                db = New DataAccess(m_oUtility._AppDataFolder & Utility.DB_CONNECTION)
                m_oUtility._ConnectionDB = m_oUtility._AppDataFolder & Utility.DB_CONNECTION
                btnDbChange.Visible = False
                '-----------------------------------------------------------
                'ユーザーモード表示
                '-----------------------------------------------------------
                btnAddForm.Visible = True
                btnChangeFormName.Visible = True
                btnDeleteForm.Visible = True
                btnCopyForm.Visible = True
            End If

            ' The grid loads on a separate connection from DataAccess, which is closed straight
            ' after Fill.
            newconn = db.GetConnection()
            newconn.Open()

            ' Ordering by CriteriaID gives a stable row order, and initGrid keeps it by turning
            ' off column sorting.
            sql.Append("select * from " & m_oUtility.GetSetupTableName() & " order by CriteriaID asc")
            Using da As SqlCeDataAdapter = New SqlCeDataAdapter(sql.ToString, newconn)
                da.Fill(ds)

            End Using

            newconn.Close()
            ' The first table of the DataSet is bound, and initGrid is called afterward because
            ' the columns exist only after binding.
            DataGridView1.DataSource = ds.Tables(0)

            initGrid()
            'グリッド未選択
            DataGridView1.CurrentCell = Nothing

            'テキストクリア
            txtFormName.Text = ""

        Catch ex As Exception
            ' The error is shown here, then rethrown to the caller.
            MessageBox.Show("SetUpForm 1002 エラー " + ex.Message)
            Throw ex
        Finally
            ds = Nothing
            sql = Nothing
            db = Nothing
            ' The connection may already be closed at this point. Calling Close again on an
            ' ADO.NET connection has no effect, so it is simply closed once more.
            newconn.Close()
            newconn = Nothing
        End Try
    End Sub
End Class
