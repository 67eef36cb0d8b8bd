''' <summary>
''' Runs a settings dialog for one check form, where the user maintains two lists kept in a SQL
''' Server CE database: permitted fonts (name, size, color) and permitted page setups (paper size,
''' orientation, six margins). It also keeps one comparison choice per list in the setup table. Load
''' fills the combo boxes, binds both grids through GridSetFont and GridSetPage, and reads the form
''' name and the saved choices through GetFormName. Each add, update or delete handler validates the
''' entry boxes, checks the grid for a duplicate, asks for confirmation, runs SQL text from
''' ComposedFontSettingCmd or ComposedPageSettingCmd, and then rebinds its grid. The font, page and
''' setup tables are read and written only for rows whose CriteriaID equals the form ID given to the
''' constructor.
''' </summary>
Public Class SetUpFormDetail

#Region "メンバー変数"
    ''' <summary>
    ''' ID of the check form being edited. Every settings SELECT, UPDATE and DELETE in this class
    ''' filters on CriteriaID equal to this value, and each INSERT writes it as the row's
    ''' CriteriaID.
    ''' </summary>
    Private _m_FormID As Integer
    ''' <summary>
    ''' Obtained from Utility.GetInstance when the form is created. It supplies the connection
    ''' string, the table names, the paper size name/number collection and the host application name
    ''' that the SQL builders and grids depend on.
    ''' </summary>
    Private _m_oUtility As Utility = Utility.GetInstance
    ''' <summary>
    ''' Holds the vertical scroll bar found among DataGridView1's child controls during Load, so it
    ''' can be made visible.
    ''' </summary>
    Private _vsBar As VScrollBar
#End Region

#Region "メンバープロパティ"
    ''' <summary>
    ''' Set once in the constructor and concatenated into every SQL string this class builds.
    ''' </summary>
    Private Property m_FormID() As Integer
        Get
            Return _m_FormID
        End Get
        Set(ByVal Value As Integer)
            _m_FormID = Value
        End Set
    End Property

    Private Property m_oUtility() As Utility
        Get
            Return _m_oUtility
        End Get
        Set(ByVal Value As Utility)
            _m_oUtility = Value
        End Set
    End Property

    Private Property vsBar() As VScrollBar
        Get
            Return _vsBar
        End Get
        Set(ByVal Value As VScrollBar)
            _vsBar = Value
        End Set
    End Property
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' Stores the form ID after the designer controls exist. The ID must be in place before the
    ''' form is shown, because Load's grid queries and GetFormName filter on it.
    ''' </summary>
    Public Sub New(ByVal intFormID As Integer)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Try
            InitializeComponent()

            ' InitializeComponent() 呼び出しの後で初期化を追加します。
            m_FormID = intFormID

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "コントロールイベントプロシージャ"
    ''' <summary>
    ''' Fills the fixed combo lists first, then the installed fonts and the paper size names,
    ''' prepares and binds both grids, and only then calls GetFormName. That order matters because
    ''' GetFormName sets SelectedIndex on cmbCond and cmbCondYohaku, and those indexes only mean
    ''' something once their DataSource arrays are attached. Registry values read at the end decide
    ''' whether the editing buttons stay visible.
    ''' </summary>
    Private Sub SetUpFormDetail_Load(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                        Handles MyBase.Load

        '--DB接続文字列
        Dim _strDB As String
        '--レジストリのデータベースパス
        Dim _dbLocation As String

        'ローカルマシンのエラーメール設定
        Dim _ErrorMail As String

        '変数宣言
        Dim oFamilies As FontFamily() = FontFamily.Families
        Dim oFamily As FontFamily = Nothing

        ' Name/number collection from Utility: each key is a paper size name shown to the user,
        ' and each value is the number stored in the page table.
        Dim PaperSizeName As Collections.Specialized.NameValueCollection

        Dim i As Integer

        '--フォントサイズコンボボックスの設定値
        Dim _tmpFontSize() As String = {"", "8", "9", "10", "10.5", "11", "12", "14", "16", "18", _
                                         "20", "22", "24", "26", "28", "36", "48", "72"}

        '--比較演算子（以上)コンボボックスの設定値
        Dim _tmpCondition() As String = {"以上の", "と等しい", "以下の"}
        ' Kept as a separate array from _tmpCondition so the two comparison combo boxes get
        ' separate data sources. If both used one array as DataSource they would share one binding
        ' position and selecting in one would move the other.
        Dim _tmpCondYohaku() As String = {"以上の", "と等しい", "以下の"}

        '--印刷方向コンボボックスの設定値
        Dim _tmpDirect() As String = {"", "縦", "横"}

        ' The empty first entries in the size and direction lists let the user choose "no size" or
        ' "no orientation". ComposedFontSettingCmd writes null for an empty size, and
        ' ComposedPageSettingCmd writes -1 for an empty direction. Each comparison list has three
        ' entries, so the indexes saved as FontSizeDefine and PageSetupDefine run from 0 to 2.
        Try
            '***** フォントサイズコンボボックス *****
            '--フォントコンボボックスにフォントサイズ設定値をセット
            cmbSize.DataSource = _tmpFontSize

            '--色コンボボックスの背景色初期設定
            txtColor.BackColor = Color.Lavender

            '***** 比較条件コンボボックス *****
            '--比較条件コンボボックスに設定値をセット
            cmbCond.DataSource = _tmpCondition

            '***** 印刷方向コンボボックス *****
            '--印刷方向コンボボックスに設定値をセット
            cmbPrint.DataSource = _tmpDirect

            '***** 余白の設定値コンボボックス *****
            '--余白の設定コンボボックスに設定値をセット
            cmbCondYohaku.DataSource = _tmpCondYohaku


            '***** PC上の使用可能なフォント名称コンボボックス *****
            '--使用可能なフォント一覧をコンボボックスにセット
            cmbFont.Items.Clear()

            ' Offers each installed font family name. Later code reads cmbFont.Text rather than
            ' the selected index, so the duplicate check and the SQL both work from the visible
            ' text.
            For Each oFamily In oFamilies
                cmbFont.Items.Add(oFamily.Name)
            Next

            '***** 用紙サイズコンボボックス **********************************
            cmbPaperSize.Items.Clear()

            ' The same collection is read again by GridSetPage and ComposedPageSettingCmd to
            ' convert between paper size names and numbers.
            PaperSizeName = m_oUtility._PaperSize

            ' Keys are added in collection index order, so combo index i corresponds to collection
            ' entry i. ComposedPageSettingCmd relies on this when it calls
            ' Get(cmbPaperSize.SelectedIndex) to find the number to store.
            For i = 0 To PaperSizeName.Count - 1 Step 1
                cmbPaperSize.Items.Add(PaperSizeName.GetKey(i))
            Next
            '***************************************************************

            initGridFont()
            ' initGridFont and initGridPage run here before any data is bound; with no columns
            ' they only set the header height and hide row headers. GridSetFont and GridSetPage
            ' call them again after binding, and that second call formats the columns.
            initGridPage()

            '***** フォントサイズ設定用のグリッドを表示 *****
            GridSetFont()

            '***** 用紙サイズ設定用のグリッドを表示 *****
            GridSetPage()

            '***** デフォルトのセルを未選択に *****
            DataGridView1.CurrentCell = Nothing
            ' Clears the current cell so no row looks chosen at start. The delete and update
            ' handlers read SelectedRows, so the user has to click a row before acting on one.
            DataGridView2.CurrentCell = Nothing

            '***** チェック様式名を表示 *****
            GetFormName()

            ' The settings name holding the registry value name depends on whether the host
            ' application is Excel or Word.
            If Utility.APPNAME_EXCEL = m_oUtility._ThisApp Then
                _dbLocation = My.Settings.XLdblocation
            Else
                _dbLocation = My.Settings.WDdblocation
            End If

            ' Reads the database type from the current user's registry key and, below, the
            ' application type from the local machine key. Both keys use the same subkey name from
            ' the resources.
            Dim key As Microsoft.Win32.RegistryKey = _
              Microsoft.Win32.Registry.CurrentUser.OpenSubKey(My.Resources.RKEYNAME)

            _strDB = key.GetValue(_dbLocation)

            key.Close()

            ' The same key variable is reused for the local machine hive after the first key is
            ' closed.
            key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(My.Resources.RKEYNAME)

            'レジストリからエラーメールの設定値を取得する
            _ErrorMail = key.GetValue(My.Settings.EError)

            key.Close()

            ' When both registry values equal the resource constants, the add, update and delete
            ' buttons of both lists and the two comparison-save buttons are hidden. The grids and
            ' entry boxes still respond, but nothing can be written from this dialog.
            If _ErrorMail = My.Resources.REG_APPTYPE_CLIENT And _
                  _strDB = My.Resources.REG_DBTYPE_OPTIONAL Then

                'フォントの追加・更新・削除用ボタンを非表示にする
                btnFontAdd.Visible = False
                btnFontUpdate.Visible = False
                btnFontDelete.Visible = False

                '余白設定_フォント設定の更新ボタンを非表示にする
                FontSizeUpdate.Visible = False

                'ページの追加・更新・削除用ボタンを非表示にする
                btnPageAdd.Visible = False
                btnPageUpdate.Visible = False
                btnPageDelete.Visible = False

                '余白設定_余白のサイズ設定値更新ボタンを非表示にする
                YohakuSizeUpdate.Visible = False

            End If

            ' The grid's scroll bar is one of its child controls. The loop keeps the last
            ' VScrollBar it finds, and Show makes that bar visible.
            Dim c As Control
            For Each c In DataGridView1.Controls
                If TypeOf (c) Is VScrollBar Then
                    vsBar = CType(c, VScrollBar)
                End If
            Next
            vsBar.Show()

        Catch ex As Exception
            Throw ex
        Finally
            PaperSizeName = Nothing
            oFamily = Nothing
            oFamilies = Nothing
        End Try
    End Sub
    '*************************************************************************************
    '* 機能  : チェック様式名を表示するためのメソッドです。
    '*－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－＊
    '* 戻り値: None                                                                      *
    '*－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－＊
    '* 機能説明：選択されたチェック様式名をDBから取得し、ラベルに表示します。　          *
    '*************************************************************************************
    Private Sub GetFormName()

        '--DB接続変数のインスタンス化
        Dim _dB As New DataAccess(m_oUtility._ConnectionDB)

        'SELECT文作成用StringBuilder
        Dim _strBuilder As New System.Text.StringBuilder

        'DBコマンドの宣言
        Dim _cmd As New SqlServerCe.SqlCeCommand

        'SqlDBデータリーダー
        Dim _dtReader As SqlServerCe.SqlCeDataReader

        ' Opens a command through DataAccess and reads the setup row for this form ID. It copies
        ' the name into the label and the two saved comparison indexes into the combo boxes. If
        ' several rows match, the values of the last row read win; if none match, the controls
        ' keep their earlier values. The stored numbers are used directly as SelectedIndex, so
        ' they must be between 0 and 2 to fit the three-entry comparison lists.
        Try
            _cmd = _dB.GetCommand()

            'SQL文組み立て
            _strBuilder.Append("select CriteriaName, FontSizeDefine, PageSetupDefine" & vbCrLf)
            _strBuilder.Append("from " & m_oUtility.GetSetupTableName() & vbCrLf)
            ' The integer ID is concatenated as text; for example, ID 5 gives "where CriteriaID
            ' =5".
            _strBuilder.Append("where CriteriaID =" & m_FormID)

            '--コネクション、トランザクション、SQL文の設定
            _cmd.CommandText = _strBuilder.ToString()

            _dtReader = _cmd.ExecuteReader()
            While _dtReader.Read()
                lblFormName.Text = _dtReader("CriteriaName")
                ' FontSizeUpdate_Click writes this value from cmbCond.SelectedIndex, and
                ' YohakuSizeUpdate_Click writes PageSetupDefine the same way, so the index makes a
                ' round trip.
                cmbCond.SelectedIndex = _dtReader("FontSizeDefine")
                cmbCondYohaku.SelectedIndex = _dtReader("PageSetupDefine")
            End While

            _dB.CloseConnection(_cmd)

        Catch ex As Exception
            Throw ex
        Finally
            _strBuilder = Nothing
            _dtReader = Nothing
            _cmd = Nothing
            _dB = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Closes the dialog without setting DialogResult, unlike btnClose_Click, so a caller that
    ''' checks the result can tell the two buttons apart.
    ''' </summary>
    Private Sub btnToSelectForm_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                        Handles btnToSelectForm.Click
        Try
            Me.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Sets OK before closing so a caller using ShowDialog receives DialogResult.OK.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                                   Handles btnClose.Click

        Try
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "フォントサイズ"

#Region "定数宣言"
    ''' <summary>
    ''' Caption for every font-side message box. The FONT_INDEX constants below follow the SELECT
    ''' column order in GridSetFont (FontID, FontName, FontSize, FontColor, FontStyle), so changing
    ''' that column list means changing these indexes.
    ''' </summary>
    Private Const TITLE_FONT As String = "使用許可フォント設定"
    '******************************
    ' フォント設定用SetUpFontグリッッドのカラムインデックス用定数
    '******************************
    '--FontIDカラムインデックス用定数
    Private Const FONT_INDEX_ID As Integer = 0
    '--FontNameカラムインデックス用定数
    Private Const FONT_INDEX_NAME As Integer = 1
    '--FontSizeカラムインデックス用定数
    Private Const FONT_INDEX_SIZE As Integer = 2
    '--FontColorカラムインデックス用定数
    Private Const FONT_INDEX_COLOR As Integer = 3
    '--FontStyleカラムインデックス用定数
    Private Const FONT_INDEX_STYLE As Integer = 4

    '******************************
    ' SQLコマンド種別用定数
    '******************************
    Private Const COMMAND_INSERT As Integer = 1
    ''' <summary>
    ''' The SQL builders are called with these values for insert, update and delete.
    ''' </summary>
    Private Const COMMAND_UPDATE As Integer = 2
    ''' <summary>
    ''' Any value other than these three makes both SQL builders return an empty string.
    ''' </summary>
    Private Const COMMAND_DELETE As Integer = 3

    '******************************
    ' フォント設定用 メッセージ宣言
    '******************************
    '--フォント名称が無い場合のエラーメッセージ
    Private Const MSG_FORM_FONT_BLANK As String = "フォント名を入力して下さい。"
    '--同じフォーム種別にフォントが設定されている場合のエラーメッセージ
    Private Const MSG_FORM_FONT_SAME As String = "同じ設定があります。重複登録はできません。"
    '--設定値が未登録の場合、新規登録を聞くメッセージ
    Private Const MSG_FORM_FONT_REG_CONFIRM As String = "新しいフォントを登録しますか？"
    '--フォント登録失敗メッセージ
    Private Const MSG_FORM_FONT_REG_FAILED As String = "登録に失敗しました。"
    '--削除確認メッセージ
    Private Const MSG_FORM_FONT_DEL_CONFIRM As String = "を削除してもよろしいですか？"
    '--フォント削除失敗用メッセージ
    Private Const MSG_FORM_FONT_DEL_FAILED As String = "削除に失敗しました。"
    '--フォント削除用目的設定値の選択時のエラーメッセージ
    Private Const MSG_FORM_FONT_DEL_SELECT As String = "削除するフォントを選択してください。"
    '--フォント更新用目的設定値の選択時の更新メッセージ
    Private Const MSG_FORM_FONT_UPD_CONFIRM As String = "フォントを更新してもよろしいですか？"
    '--フォント更新失敗用メッセージ
    Private Const MSG_FORM_FONT_UPD_FAILED As String = "フォントの更新に失敗しました。"
    '--フォント更新用目的設定値未選択時のエラーメッセージ
    Private Const MSG_FORM_FONT_UPD_SELECT As String = "更新するフォントを選択してください。"
    '--フォントサイズ設定値更新用の更新メッセージ
    Private Const MSG_FORM_FONT_UPD_CONFIRMS As String = "フォントサイズ設定値を更新してもよろしいですか？"
    '--フォントサイズ設定値更新失敗用メッセージ
    Private Const MSG_FORM_FONT_UPD_FAILEDS As String = "フォントサイズ設定値の更新に失敗しました。"

#End Region

#Region "グリッドの表示"
    ''' <summary>
    ''' Formats the bound font columns: it hides the ID and style columns, sets titles and widths,
    ''' centers the size, and turns sorting off so rows keep the query's order of name, size and
    ''' color.
    ''' </summary>
    Private Sub initGridFont()

        Dim _tmpColumn As DataGridViewColumn = Nothing

        Try
            DataGridView1.ColumnHeadersHeight = 20
            DataGridView1.RowHeadersVisible = False
            ' Columns(FONT_INDEX_ID) needs bound columns to exist, so the column settings wait
            ' until GridSetFont has set the DataSource and calls this method again.
            If 0 < DataGridView1.Columns.Count Then
                'FontSettingIDを非表示に
                DataGridView1.Columns(FONT_INDEX_ID).Visible = False

                '--列幅設定
                'フォント名称
                DataGridView1.Columns(FONT_INDEX_NAME).HeaderText = "フォント名"
                DataGridView1.Columns(FONT_INDEX_NAME).Width = 220
                'フォントサイズ
                DataGridView1.Columns(FONT_INDEX_SIZE).HeaderText = "サイズ"
                DataGridView1.Columns(FONT_INDEX_SIZE).Width = 62
                DataGridView1.Columns(FONT_INDEX_SIZE).DefaultCellStyle.Alignment = _
                    DataGridViewContentAlignment.MiddleCenter
                'フォント色
                DataGridView1.Columns(FONT_INDEX_COLOR).HeaderText = "色"
                ' The color column is narrow because GridSetFont paints it as a color swatch
                ' rather than showing the stored number.
                DataGridView1.Columns(FONT_INDEX_COLOR).Width = 61
                'フォントスタイル
                DataGridView1.Columns(FONT_INDEX_STYLE).Visible = False

                'グリッドのソート機能を無効にセット
                For Each _tmpColumn In DataGridView1.Columns
                    _tmpColumn.SortMode = DataGridViewColumnSortMode.NotSortable
                Next
            End If
        Catch ex As Exception
            Throw ex
        Finally
            _tmpColumn = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' Loads this form's font rows into a DataSet, binds the first table to DataGridView1, paints
    ''' each color cell, and then formats the columns. The connection is opened explicitly and
    ''' closed as soon as Fill returns; the Finally closes it again when an exception skips that
    ''' step.
    ''' </summary>
    Private Sub GridSetFont()

        '--データベースアクセスの宣言
        Dim _dbConnect As New SqlServerCe.SqlCeConnection
        Dim _dB As New DataAccess(m_oUtility._ConnectionDB)

        Dim _strBuilder As New System.Text.StringBuilder
        Dim _dataSet As New DataSet

        '--行数
        Dim _count As Integer = 0
        Dim _colorID As Integer

        Dim _color As Long = -1

        Try
            '--データベースコネクションの設定
            _dbConnect = _dB.GetConnection()

            _dbConnect.Open()

            '--SQL文組み立て
            _strBuilder.Append("select FontID, FontName, FontSize, FontColor, FontStyle" & vbCrLf)
            _strBuilder.Append("from " & m_oUtility.GetFontTableName() & vbCrLf)
            _strBuilder.Append("where CriteriaID =" & m_FormID & vbCrLf)
            ' Sorting by name, size and color keeps rows for the same font next to each other, and
            ' sorting is turned off in the grid so this order stays.
            _strBuilder.Append("order by FontName, FontSize, FontColor")

            Using _dbAdapter As New SqlServerCe.SqlCeDataAdapter(_strBuilder.ToString(), _dbConnect)
                _dbAdapter.Fill(_dataSet)
            End Using

            _dbConnect.Close()

            ' Binding replaces all grid rows, so the per-cell styles set below must be applied
            ' again after each reload.
            DataGridView1.DataSource = _dataSet.Tables(0)

            ' Paints each color cell from its row's FontColor. A null color gives white on white,
            ' which looks empty. Otherwise the stored integer is treated as an ARGB value and used
            ' for the background, foreground and both selection colors, so the number is hidden
            ' and the cell shows only the swatch. Example: a stored -65536 gives
            ' Color.FromArgb(-65536), opaque red, in all four styles.
            For _count = 0 To _dataSet.Tables(0).Rows.Count - 1
                If IsDBNull(_dataSet.Tables(0).Rows(_count).Item("FontColor")) Then
                    _colorID = 1
                Else
                    _color = _dataSet.Tables(0).Rows(_count).Item("FontColor")
                    _colorID = 0
                End If
                If _colorID = 1 Then
                    DataGridView1.Item(FONT_INDEX_COLOR, _count).Style.BackColor = Color.White
                    DataGridView1.Item(FONT_INDEX_COLOR, _count).Style.ForeColor = Color.White
                    DataGridView1.Item(FONT_INDEX_COLOR, _count).Style.SelectionBackColor = Color.White
                    DataGridView1.Item(FONT_INDEX_COLOR, _count).Style.SelectionForeColor = Color.White
                Else
                    DataGridView1.Item(FONT_INDEX_COLOR, _count).Style.BackColor = Color.FromArgb(CInt(_color))
                    DataGridView1.Item(FONT_INDEX_COLOR, _count).Style.ForeColor = Color.FromArgb(CInt(_color))
                    DataGridView1.Item(FONT_INDEX_COLOR, _count).Style.SelectionBackColor = Color.FromArgb(CInt(_color))
                    DataGridView1.Item(FONT_INDEX_COLOR, _count).Style.SelectionForeColor = Color.FromArgb(CInt(_color))
                End If
            Next

            If 0 < _dataSet.Tables(0).Rows.Count Then
                ' Binding leaves the first row selected. Clearing that keeps SelectedRows empty,
                ' so delete and update ask the user to pick a row instead of acting on row 0.
                DataGridView1.Rows(0).Selected = False
            End If

            ' Called after binding so the columns now exist and can be hidden, titled and sized.
            initGridFont()

        Catch ex As Exception
            MessageBox.Show("SetUpFormDetail 491 " & ex.Message)
            Throw ex
        Finally
            _dataSet = Nothing
            _strBuilder = Nothing
            _dB = Nothing
            ' Second close in the Finally so the connection is closed on the error path as well.
            _dbConnect.Close()
            _dbConnect = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Resets the font entry boxes. Lavender is the "no color" marker that ComposedFontSettingCmd
    ''' turns into a null FontColor and that IsFontSettingOverlap matches against rows whose color
    ''' is null.
    ''' </summary>
    Private Sub initFont()
        cmbFont.Text = ""
        cmbSize.Text = ""
        txtColor.BackColor = Color.Lavender
    End Sub

    ''' <summary>
    ''' Opens the color dialog preset to the current swatch. OK stores the chosen color as
    ''' txtColor's background, which is where IsFontSettingOverlap and ComposedFontSettingCmd read
    ''' the font color from. Cancel resets it to Lavender, so cancelling clears the color for the
    ''' next save.
    ''' </summary>
    Private Sub cmbColor_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                    Handles cmbColor.Click

        '--色設定ダイアログの呼び出し
        '（クリックイベントでコンボボックスが縮小されてしまうため）
        Try

            '--フォントカラーのデフォルト設定をセット
            ColorDialog1.Color = txtColor.BackColor

            '--色設定ダイアログのプロバティ設定
            ColorDialog1.AllowFullOpen = True       'カラーエリア初期表示
            ColorDialog1.AnyColor = False           '表示できる色すべて表示
            ColorDialog1.SolidColorOnly = True      '純色のみ
            ColorDialog1.ShowHelp = False           'ヘルプなし

            ' ShowDialog blocks until the user closes the dialog, and its result decides between
            ' the chosen color and the Lavender "no color" marker.
            If Windows.Forms.DialogResult.OK = ColorDialog1.ShowDialog Then
                Me.txtColor.BackColor = ColorDialog1.Color
            Else
                Me.txtColor.BackColor = Color.Lavender
            End If

            ColorDialog1.Dispose()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Copies the clicked font row into the entry boxes, so an update starts from the row's current
    ''' values. Clicks on the column header report RowIndex -1 and are ignored.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, _
                                         ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                            Handles DataGridView1.CellClick
        Try
            If e.RowIndex <> -1 Then
                '選択された行数を取得
                If IsDBNull(DataGridView1.Item(FONT_INDEX_NAME, e.RowIndex).Value) Then
                    cmbFont.Text = ""
                Else
                    cmbFont.Text = DataGridView1.Item(FONT_INDEX_NAME, e.RowIndex).Value
                End If

                If IsDBNull(DataGridView1.Item(FONT_INDEX_SIZE, e.RowIndex).Value) Then
                    cmbSize.Text = ""
                Else
                    ' Parsing and re-formatting normalizes the stored size, so a value held as
                    ' 10.50 displays as "10.5" and matches the combo list entry.
                    cmbSize.Text = _
                        Double.Parse(CType(DataGridView1.Item(FONT_INDEX_SIZE, e.RowIndex).Value, String)).ToString
                End If

                If IsDBNull(DataGridView1.Item(FONT_INDEX_COLOR, e.RowIndex).Value) Then
                    txtColor.BackColor = Color.Lavender
                Else
                    ' Takes the color from the cell style painted by GridSetFont rather than from
                    ' the raw number. A non-null value therefore gives back exactly the swatch
                    ' shown.
                    txtColor.BackColor = _
                        DataGridView1.Item(FONT_INDEX_COLOR, e.RowIndex).Style.BackColor
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
#End Region

#Region "追加処理"
    ''' <summary>
    ''' Adds the entered font for this form. The steps are a duplicate check against the grid, a
    ''' confirmation, the INSERT, a check of the new identity value, a grid reload, and GetFormName
    ''' to re-read the label and saved comparison choices.
    ''' </summary>
    Private Sub btnFontAdd_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                        Handles btnFontAdd.Click

        '--データベースアクセスの宣言
        Dim _dB As New DataAccess(m_oUtility._ConnectionDB)

        Dim _tmpCmd As New SqlServerCe.SqlCeCommand

        '--MarginSettingのPK
        Dim _settingID As Integer = 0

        Try
            ' Called with the default ID of -1, so every grid row takes part in the duplicate
            ' comparison.
            If IsFontSettingOverlap() Then
                Exit Sub
            End If

            If System.Windows.Forms.DialogResult.No = _
                MessageBox.Show(MSG_FORM_FONT_REG_CONFIRM, _
                                    TITLE_FONT, _
                                        MessageBoxButtons.YesNo, _
                                            MessageBoxIcon.Information) Then

                Exit Sub

            Else
                _tmpCmd = _dB.GetCommand()

                '--コネクション、トランザクション、SQL文の設定
                _tmpCmd.CommandText = ComposedFontSettingCmd(COMMAND_INSERT)

                ' The value returned by the INSERT is overwritten right away; only the identity
                ' query below decides success.
                _settingID = CType(_tmpCmd.ExecuteScalar, Integer)

                ' Reuses the same command, and so the same connection, because @@IDENTITY reports
                ' the last identity value created on that connection.
                _tmpCmd.CommandText = "SELECT @@IDENTITY AS TEMPNAME;"

                _settingID = CType(_tmpCmd.ExecuteScalar, Integer)

                ' An identity of 0 is treated as a failed insert. The user is told, the connection
                ' is closed and the grid is not reloaded.
                If 0 = _settingID Then
                    MessageBox.Show(MSG_FORM_FONT_REG_FAILED, _
                        TITLE_FONT, _
                            MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)

                    _dB.CloseConnection(_tmpCmd)
                    Exit Sub
                End If

                _dB.CloseConnection(_tmpCmd)

                GridSetFont()

                ' The reload selects a cell again, so the current cell is cleared to leave no row
                ' chosen, as Load does.
                DataGridView1.CurrentCell = Nothing
                GetFormName()
            End If
        Catch ex As Exception
            MessageBox.Show("SetUpFormDetail　702　エラー")
            Throw ex
        Finally
            ' Closes the connection when the command still holds one, which also covers an
            ' exception thrown by ExecuteScalar before the normal close.
            If _tmpCmd.Connection IsNot Nothing Then _dB.CloseConnection(_tmpCmd)
            _tmpCmd = Nothing
            _dB = Nothing
        End Try
    End Sub
#End Region

#Region "削除処理"
    ''' <summary>
    ''' Deletes the selected font row after a confirmation that names the font. The DELETE is tied
    ''' to both this form's ID and the row's FontID.
    ''' </summary>
    Private Sub btnFontDelete_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                    Handles btnFontDelete.Click

        '--データベースアクセスの宣言
        Dim _dB As New DataAccess(m_oUtility._ConnectionDB)

        Dim _tmpCmd As New SqlServerCe.SqlCeCommand

        '--影響行数
        Dim _affectedRowCount As Integer = 0

        '--選択された行数
        Dim _tmpRowNumber As Integer = -1

        '--削除する目的設定値の主キー
        Dim _deleteID As Integer = -1
        Try
            ' The loop keeps the index of the last row it visits, and -1 after the loop means
            ' nothing is selected. For example, with only the row at index 3 selected,
            ' _tmpRowNumber becomes 3.
            For Each _tmpRow As DataGridViewRow In DataGridView1.SelectedRows
                _tmpRowNumber = _tmpRow.Index
            Next
            If -1 = _tmpRowNumber Then
                MessageBox.Show(MSG_FORM_FONT_DEL_SELECT, _
                    TITLE_FONT, _
                        MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
                Exit Sub
            End If
            ' FontID comes from hidden column 0, which stays in the grid even though initGridFont
            ' hides it.
            _deleteID = DataGridView1.Item(FONT_INDEX_ID, _tmpRowNumber).Value

            If System.Windows.Forms.DialogResult.No = _
                MessageBox.Show(DataGridView1.Item(FONT_INDEX_NAME, _
                                    _tmpRowNumber).Value & MSG_FORM_FONT_DEL_CONFIRM, _
                         TITLE_FONT, _
                            MessageBoxButtons.YesNo, _
                                MessageBoxIcon.Information) Then

                Exit Sub
            Else
                _tmpCmd = _dB.GetCommand()

                '--コネクション、トランザクション、SQL文の設定
                _tmpCmd.CommandText = ComposedFontSettingCmd(COMMAND_DELETE, _deleteID)
                _affectedRowCount = _tmpCmd.ExecuteNonQuery()
                _dB.CloseConnection(_tmpCmd)

                ' Zero affected rows means no row matched both IDs. The grid is then left
                ' unchanged and not reloaded.
                If 0 = _affectedRowCount Then
                    MessageBox.Show(MSG_FORM_FONT_DEL_FAILED, _
                        TITLE_FONT, _
                            MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)
                    Exit Sub
                End If

                GridSetFont()

            End If
        Catch ex As Exception
            Throw ex
        Finally
            _tmpCmd = Nothing
            _dB = Nothing
        End Try
    End Sub
#End Region

#Region "更新処理"
    ''' <summary>
    ''' Overwrites the selected font row with the entry box values. The grid is reloaded afterwards,
    ''' and GetFormName re-reads the form name and saved choices.
    ''' </summary>
    Private Sub btnFontUpdate_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                        Handles btnFontUpdate.Click

        '--データベースアクセスの宣言
        Dim _dB As DataAccess = New DataAccess(m_oUtility._ConnectionDB)

        Dim _tmpCmd As New SqlServerCe.SqlCeCommand

        '--影響行数
        Dim _affectedRowCount As Integer = 0

        '--選択された行数
        Dim _tmpRowNumber As Integer = -1

        '--更新する設定値の主キー
        Dim _updateID As Integer = -1

        Try
            For Each _tmpRow As DataGridViewRow In DataGridView1.SelectedRows
                _tmpRowNumber = _tmpRow.Index
            Next

            If -1 = _tmpRowNumber Then
                MessageBox.Show(MSG_FORM_FONT_UPD_SELECT, _
                    TITLE_FONT, _
                        MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The row's ID is read before the duplicate check so that row can be excluded. Without
            ' that, saving a row with unchanged values would match itself and be reported as a
            ' duplicate.
            _updateID = _
                CType(DataGridView1.Item(FONT_INDEX_ID, _tmpRowNumber).Value, Integer)

            ' Passing the row's own FontID makes IsFontSettingOverlap skip that row and compare
            ' only against the others.
            If IsFontSettingOverlap(_updateID) Then
                Exit Sub
            End If

            If System.Windows.Forms.DialogResult.No = _
                MessageBox.Show(MSG_FORM_FONT_UPD_CONFIRM, _
                        TITLE_FONT, _
                            MessageBoxButtons.YesNo, _
                                MessageBoxIcon.Information) Then

                Exit Sub
            Else
                _tmpCmd = _dB.GetCommand()

                '--コネクション、トランザクション、SQL文の設定
                _tmpCmd.CommandText = ComposedFontSettingCmd(COMMAND_UPDATE, _updateID)

                _affectedRowCount = _tmpCmd.ExecuteNonQuery()

                If 0 = _affectedRowCount Then
                    MessageBox.Show(MSG_FORM_FONT_UPD_FAILED, _
                        TITLE_FONT, _
                            MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)

                    _dB.CloseConnection(_tmpCmd)
                    Exit Sub
                End If

                _dB.CloseConnection(_tmpCmd)

                '--フォントグリッドの表示処理
                GridSetFont()

                '--フォーム情報の表示
                GetFormName()

            End If

        Catch ex As Exception
            MessageBox.Show("SetUpFormDetail　867　エラー")
            Throw ex
        Finally
            _tmpCmd = Nothing
            _dB = Nothing
        End Try

    End Sub
#End Region

#Region "バリデーションチェック"
    '*************************************************************************************
    '* 機能  : 使用許可フォントの重複チェックを行うためのメソッドです。
    '*－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－＊
    '* 戻り値: True      入力データ重複あり
    '*         False     入力データ重複なし
    '*－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－＊
    '* 機能説明：使用許可フォントの装飾を除くすべての項目を利用して重複チェックを行なって　*
    '*      います。
    '*************************************************************************************
    '****************************
    'フォント設定の重複チェック
    '****************************
    Private Function IsFontSettingOverlap( _
                        Optional ByVal nFontID As Integer = -1) As Boolean

        ' Holds the result. The Finally copies it into the function's return value, so every exit,
        ' including Exit Function inside the loop, returns it.
        Dim _isOverlap As Boolean = False

        '--フォントサイズ（入力値）用
        Dim _Size As Double

        '--フォントサイズ（グリッド）用
        Dim _gridSize As Double

        '--フォント色（入力値）用
        Dim _formColor As Long

        '--フォント色（グリッド）用
        Dim _tmpColor As Long

        '--グリッドの行
        Dim _tmpGridRow As DataGridViewRow = Nothing
        ' -1 marks a blank or non-numeric size on both sides, so an entry without a size matches a
        ' row without a size.
        _Size = -1
        _gridSize = -1

        'フォント色初期設定
        _formColor = Color.Lavender.ToArgb()
        ' Lavender's ARGB value is the "no color" value on both sides of the comparison.
        _tmpColor = Color.Lavender.ToArgb()

        Try
            If Not "" = Trim(cmbSize.Text) Then
                ' StrConv with vbNarrow turns full-width characters into half-width ones before
                ' parsing. For example, full-width "１０．５" becomes "10.5" and parses to 10.5.
                If IsNumeric(StrConv(cmbSize.Text, vbNarrow, 0)) Then
                    _Size = Double.Parse(StrConv(cmbSize.Text, vbNarrow, 0))
                End If
            End If

            '--色設定があればコンボから色を設定
            _formColor = txtColor.BackColor.ToArgb()

            ' Compares against the rows currently shown in the grid, not against the database, so
            ' the check relies on GridSetFont having loaded the latest rows.
            For Each _tmpGridRow In DataGridView1.Rows

                _gridSize = -1

                ' A null size cell turns into an empty string here, so _gridSize stays -1 for that
                ' row.
                If Not "" = Trim(DataGridView1.Item(FONT_INDEX_SIZE, _tmpGridRow.Index).Value.ToString()) Then
                    If IsNumeric(StrConv(DataGridView1.Item(FONT_INDEX_SIZE, _tmpGridRow.Index).Value.ToString, vbNarrow, 0)) Then
                        _gridSize = Double.Parse(StrConv(DataGridView1.Item(FONT_INDEX_SIZE, _tmpGridRow.Index).Value.ToString, vbNarrow, 0))
                    End If
                End If


                _tmpColor = Color.Lavender.ToArgb()

                ' A null color cell also turns into an empty string and keeps Lavender's value. A
                ' stored number is parsed as the ARGB integer written by ComposedFontSettingCmd.
                If Not "" = Trim(DataGridView1.Item(FONT_INDEX_COLOR, _tmpGridRow.Index).Value.ToString()) Then
                    If IsNumeric(StrConv(DataGridView1.Item(FONT_INDEX_COLOR, _tmpGridRow.Index).Value.ToString, vbNarrow, 0)) Then
                        _tmpColor = Long.Parse(StrConv(DataGridView1.Item(FONT_INDEX_COLOR, _tmpGridRow.Index).Value.ToString, vbNarrow, 0))
                    End If
                End If

                ' A duplicate needs the same font name text, the same size, the same color and a
                ' different FontID. Example: entry FontA, 10.5, no color, against a row FontA,
                ' 10.5, null color gives name equal, 10.5 = 10.5 and Lavender = Lavender, so it is
                ' a duplicate unless that row's ID is nFontID.
                If DataGridView1.Item(FONT_INDEX_NAME, _tmpGridRow.Index).Value.ToString = cmbFont.Text _
                    And _gridSize = _Size And _tmpColor = _formColor _
                        And DataGridView1.Item(FONT_INDEX_ID, _tmpGridRow.Index).Value <> nFontID Then

                    MessageBox.Show(MSG_FORM_FONT_SAME, _
                            TITLE_FONT, _
                                MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
                    _isOverlap = True
                    Exit Function
                End If
            Next

        Catch ex As Exception
            Throw ex
        Finally
            _tmpGridRow = Nothing
            IsFontSettingOverlap = _isOverlap
        End Try
    End Function
#End Region

#Region "SQL文の組み立て"
    '*************************************************************************************
    '* 機能  : 目的設定値の追加・更新・削除に使用するSQL文を作成するためのメソッドです。
    '*－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－＊
    '* 戻り値: strSql    使用するSQL文を返します。
    '*－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－＊
    '* 機能説明：各ボタン押下時イベントより呼び出され、引数に指定された種類のSQL文の　　　*
    '*      作成を行ないます。                                                               *
    '* 処理：    各パラメータを取得し、引数に指定されたSQL文を作成・戻り値として返します。　　*
    '*************************************************************************************
    '****************************
    'フォント設定用SQL文の設定
    '****************************
    Private Function ComposedFontSettingCmd(ByVal nCmdType As Integer, _
                            Optional ByVal nFontID As Integer = -1) As String

        ' Builds the INSERT, UPDATE or DELETE text for the font table from the entry boxes; the
        ' caller executes it. Values are concatenated into the SQL, so an empty size and the
        ' no-color marker are written as the bare word null.
        Dim _strSQL As String = String.Empty
        Dim _strBuilder As New System.Text.StringBuilder

        '--フォント色（文字列）用
        Dim _formColor As String

        '--フォントサイズ用
        Dim _Size As String

        '初期設定
        _formColor = "null"
        ' Both start as the SQL literal null and are replaced only when the user supplied a value.
        _Size = "null"

        Try
            Select Case nCmdType
                Case COMMAND_INSERT, COMMAND_UPDATE
                    If Not "" = Trim(cmbSize.Text) Then
                        ' cmbSize.Text must parse as a number once narrowed, or Double.Parse
                        ' throws to the caller. Parsing and re-formatting turns "１２" into "12" and
                        ' "10.50" into "10.5".
                        _Size = Double.Parse(StrConv(cmbSize.Text, vbNarrow, 0)).ToString
                    End If

                    ' Lavender means no color and keeps null. Any other color is written as its
                    ' ARGB integer; pure red, for example, is stored as -65536, which GridSetFont
                    ' paints back as red.
                    If Color.Lavender <> txtColor.BackColor Then
                        _formColor = _
                            Long.Parse(txtColor.BackColor.ToArgb).ToString
                    End If

                    'SQL文組み立て
                    If COMMAND_INSERT = nCmdType Then
                        _strBuilder.Append("insert into " & m_oUtility.GetFontTableName() & _
                            "(CriteriaID,FontName,FontSize,FontColor)" & vbCrLf)

                        ' Single quotes in the font name are doubled so the name stays one SQL
                        ' string literal; for example, O'X becomes 'O''X'.
                        _strBuilder.Append(" values(" & m_FormID & ",'" & _
                                cmbFont.Text.Replace("'", "''") & "'," & vbCrLf)

                        ' With form 5, name FontA, no size and red, the statement ends
                        ' "values(5,'FontA', null, -65536);" over several lines.
                        _strBuilder.Append(_Size & "," & vbCrLf & _
                            _formColor & ");" & vbCrLf)

                    ElseIf COMMAND_UPDATE = nCmdType Then
                        _strBuilder.Append("update " & m_oUtility.GetFontTableName() & _
                            " set FontName = '" & cmbFont.Text.Replace("'", "''") & "', " & vbCrLf)

                        _strBuilder.Append("FontSize =  " & _Size & "," & vbCrLf)

                        _strBuilder.Append("FontColor =  " & _formColor & vbCrLf)

                        ' The update is limited to one row by both this form's ID and the given
                        ' FontID.
                        _strBuilder.Append(" where CriteriaID = " & m_FormID & _
                            " and FontID =" & nFontID)
                    End If

                    _strSQL = _strBuilder.ToString()

                ' Deletes by form ID and FontID. The delete handler passes the selected row's ID
                ' from the hidden ID column.
                Case COMMAND_DELETE
                    _strSQL = "delete from " & m_oUtility.GetFontTableName() & _
                            " where CriteriaID = " & m_FormID & _
                            " and FontID =" & nFontID

                ' An unknown command type yields an empty string rather than an exception.
                Case Else
                    _strSQL = ""
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            _strBuilder = Nothing
            ' Assigned in the Finally so the function returns _strSQL both on the normal path and
            ' after the Select.
            ComposedFontSettingCmd = _strSQL
        End Try

    End Function
#End Region

#Region "フォントサイズ設定用更新処理"
    ''' <summary>
    ''' Saves the comparison choice in cmbCond to FontSizeDefine as its index: 0 for 以上の, 1 for
    ''' と等しい, 2 for 以下の. GetFormName later reads it back as SelectedIndex.
    ''' </summary>
    Private Sub FontSizeUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontSizeUpdate.Click

        '--データベースアクセスの宣言
        Dim _dB As DataAccess = New DataAccess(m_oUtility._ConnectionDB)

        Dim _tmpCmd As New SqlServerCe.SqlCeCommand

        '--影響行数
        Dim _affectedRowCount As Integer = 0

        Try
            If System.Windows.Forms.DialogResult.No = MessageBox.Show _
               (MSG_FORM_FONT_UPD_CONFIRMS, TITLE_FONT, MessageBoxButtons.YesNo, MessageBoxIcon.Information) Then

                Exit Sub
            Else
                ' The index is written as a bare integer, so with the third entry chosen and form
                ' 5 the statement sets FontSizeDefine = 2 where CriteriaID = 5.
                _tmpCmd = _dB.GetCommand()

                '--コネクション、トランザクション、SQL文の設定
                _tmpCmd.CommandText = "update " & m_oUtility.GetSetupTableName() & _
                     " set FontSizeDefine = " & cmbCond.SelectedIndex & vbCrLf & _
                    " where CriteriaID = " & m_FormID

                '--更新と件数チェック
                _affectedRowCount = _tmpCmd.ExecuteNonQuery
                _dB.CloseConnection(_tmpCmd)

                ' Zero affected rows means the setup table has no row for this form ID.
                If 0 = _affectedRowCount Then
                    MessageBox.Show(MSG_FORM_FONT_UPD_FAILEDS, _
                        TITLE_FONT, _
                            MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("SetUpFormDetail　1086　エラー")
            Throw ex
        Finally
            _dB = Nothing
        End Try
    End Sub
#End Region

#End Region

#Region "ページサイズ"

#Region "定数宣言"
    ''' <summary>
    ''' Caption for every page-side message box. The PAGE_INDEX constants follow the SELECT order in
    ''' GridSetPage: pageID 0, PaperSize 1, Orientation 2, and the six margins at 3 to 8. Indexes 9
    ''' and 10 are the text columns GridSetPage appends after Fill.
    ''' </summary>
    Private Const TITLE_PAGE As String = "使用許可ページ設定"
    '******************************
    'ページ設定用SetUpFontグリッッドのカラムインデックス用定数
    '******************************
    '--PageID用カラムインデックス定数
    Private Const PAGE_INDEX_ID As Integer = 0

    'ツールチップ用隠しデータ用の定数
    '--sizeNum用カラムインデックス定数
    Private Const PAGE_INDEX_SIZE_NUM As Integer = 1
    '--directionNum用カラムインデックス定数
    Private Const PAGE_INDEX_DIRECTION_NUM As Integer = 2

    '--余白のカラムインデックス定数（上下左右ヘッダーフッター）
    Private Const PAGE_INDEX_MARGIN_T As Integer = 3
    Private Const PAGE_INDEX_MARGIN_B As Integer = 4
    Private Const PAGE_INDEX_MARGIN_L As Integer = 5
    Private Const PAGE_INDEX_MARGIN_R As Integer = 6
    Private Const PAGE_INDEX_MARGIN_H As Integer = 7
    Private Const PAGE_INDEX_MARGIN_F As Integer = 8

    '--sizeName用カラムインデックス定数
    Private Const PAGE_INDEX_SIZE_NAME As Integer = 9

    '--directionName用カラムインデックス定数
    Private Const PAGE_INDEX_DIRECTION_NAME As Integer = 10

    '******************************
    ' ページ設定用 メッセージ宣言
    '******************************
    '--用紙サイズが無い場合のエラーメッセージ
    Private Const MSG_FORM_PAGE_BLANK As String = "使用許可ページ設定の用紙サイズを選択してください。"
    '--数値ではない場合のエラーメッセージ
    Private Const MSG_FORM_PAGE_NUMERIC As String = "数値を入力してください。"
    '--入力値が負の数の場合のエラーメッセージ
    Private Const MSG_FORM_PAGE_ACTIVE_NUMBER As String = "正数を入力してください。"
    '--入力値が小数点2位より大きい場合のエラーメッセージ
    Private Const MSG_FORM_PAGE_DIGITS As String = "小数点以下の桁数は2桁までです。"
    '--入力値が有効範囲外の場合のエラーメッセージ
    Private Const MSG_FORM_PAGE_EFFECTIVE_NUMBER As String = "余白の値が大きすぎます。"
    '--同じフォーム種別にページ設定がされている場合のエラーメッセージ
    Private Const MSG_FORM_PAGE_SAME As String = "同じ設定があります。重複登録はできません。"
    '--設定値が未登録の場合、新規登録を聞くメッセージ
    Private Const MSG_FORM_PAGE_REG_CONFIRM As String = "新しい使用許可ページ情報を登録しますか？"
    '--ページ設定登録失敗メッセージ
    Private Const MSG_FORM_PAGE_REG_FAILED As String = "登録に失敗しました。"
    '--削除確認メッセージ
    Private Const MSG_FORM_PAGE_DEL_CONFIRM As String = "を削除してもよろしいですか？"
    '--ページ設定削除失敗用メッセージ
    Private Const MSG_FORM_PAGE_DEL_FAILED As String = "削除に失敗しました。"
    '--ページ設定削除用目的設定値の選択時のエラーメッセージ
    Private Const MSG_FORM_PAGE_DEL_SELECT As String = "削除するページ設定情報を選択してください。"
    '--ページ設定更新用目的設定値の選択時の更新メッセージ
    Private Const MSG_FORM_PAGE_UPD_CONFIRM As String = "使用許可ページ情報を更新しますか？"
    '--ページ設定更新失敗用メッセージ
    Private Const MSG_FORM_PAGE_UPD_FAILED As String = "使用許可ページ情報の更新に失敗しました。"
    '--ページ設定更新用目的設定値未選択時のエラーメッセージ
    Private Const MSG_FORM_PAGE_UPD_SELECT As String = "更新するページ情報を選択してください。"
    '--余白のサイズ設定値更新用の更新メッセージ
    Private Const MSG_FORM_PAGE_UPD_CONFIRMS As String = "余白のサイズ設定値を更新しますか？"
    '--余白のサイズ設定値更新失敗用メッセージ
    Private Const MSG_FORM_PAGE_UPD_FAILEDS As String = "余白のサイズ設定値の更新に失敗しました。"

#End Region

#Region "グリッドの表示"
    ''' <summary>
    ''' Formats the bound page columns. It hides the ID and the raw paper size and orientation
    ''' numbers, titles and centers the margins, moves the two text columns to the front, and turns
    ''' off sorting. Column work is skipped while nothing is bound.
    ''' </summary>
    Private Sub initGridPage()

        Dim _tmpColumn As DataGridViewColumn = Nothing

        Try
            DataGridView2.ColumnHeadersHeight = 20
            DataGridView2.RowHeadersVisible = False
            If 0 < DataGridView2.Columns.Count Then
                '--PageIDの非表示
                DataGridView2.Columns(PAGE_INDEX_ID).Visible = False
                ' The numeric paper size and orientation stay in the table but are hidden; the
                ' readable text columns at 9 and 10 are shown instead.
                DataGridView2.Columns(PAGE_INDEX_SIZE_NUM).Visible = False
                DataGridView2.Columns(PAGE_INDEX_DIRECTION_NUM).Visible = False



                '--列幅設定
                '上余白
                DataGridView2.Columns(PAGE_INDEX_MARGIN_T).HeaderText = "上余白"
                DataGridView2.Columns(PAGE_INDEX_MARGIN_T).Width = 50
                DataGridView2.Columns(PAGE_INDEX_MARGIN_T).DefaultCellStyle.Alignment = _
                    DataGridViewContentAlignment.MiddleCenter
                '下余白
                DataGridView2.Columns(PAGE_INDEX_MARGIN_B).HeaderText = "下余白"
                DataGridView2.Columns(PAGE_INDEX_MARGIN_B).Width = 50
                DataGridView2.Columns(PAGE_INDEX_MARGIN_B).DefaultCellStyle.Alignment = _
                    DataGridViewContentAlignment.MiddleCenter
                '左余白
                DataGridView2.Columns(PAGE_INDEX_MARGIN_L).HeaderText = "左余白"
                DataGridView2.Columns(PAGE_INDEX_MARGIN_L).Width = 50
                DataGridView2.Columns(PAGE_INDEX_MARGIN_L).DefaultCellStyle.Alignment = _
                    DataGridViewContentAlignment.MiddleCenter
                '右余白
                DataGridView2.Columns(PAGE_INDEX_MARGIN_R).HeaderText = "右余白"
                DataGridView2.Columns(PAGE_INDEX_MARGIN_R).Width = 50
                DataGridView2.Columns(PAGE_INDEX_MARGIN_R).DefaultCellStyle.Alignment = _
                    DataGridViewContentAlignment.MiddleCenter
                'ヘッダー余白
                DataGridView2.Columns(PAGE_INDEX_MARGIN_H).HeaderText = "ヘッダー余白"
                DataGridView2.Columns(PAGE_INDEX_MARGIN_H).Width = 75
                DataGridView2.Columns(PAGE_INDEX_MARGIN_H).DefaultCellStyle.Alignment = _
                    DataGridViewContentAlignment.MiddleCenter
                'フッター余白
                DataGridView2.Columns(PAGE_INDEX_MARGIN_F).HeaderText = "フッター余白"
                DataGridView2.Columns(PAGE_INDEX_MARGIN_F).Width = 70
                DataGridView2.Columns(PAGE_INDEX_MARGIN_F).DefaultCellStyle.Alignment = _
                    DataGridViewContentAlignment.MiddleCenter
                '用紙サイズ
                DataGridView2.Columns(PAGE_INDEX_SIZE_NAME).HeaderText = "用紙サイズ"
                DataGridView2.Columns(PAGE_INDEX_SIZE_NAME).Width = 108
                ' Only the display order changes. Code still addresses this column by index 9, and
                ' the orientation text by index 10.
                DataGridView2.Columns(PAGE_INDEX_SIZE_NAME).DisplayIndex = 0
                '印刷方向
                DataGridView2.Columns(PAGE_INDEX_DIRECTION_NAME).HeaderText = "印刷方向"
                DataGridView2.Columns(PAGE_INDEX_DIRECTION_NAME).Width = 60
                DataGridView2.Columns(PAGE_INDEX_DIRECTION_NAME).DefaultCellStyle.Alignment = _
                    DataGridViewContentAlignment.MiddleCenter
                DataGridView2.Columns(PAGE_INDEX_DIRECTION_NAME).DisplayIndex = 1

                'グリッドのソート機能を無効にセット
                For Each _tmpColumn In DataGridView2.Columns
                    _tmpColumn.SortMode = DataGridViewColumnSortMode.NotSortable
                Next

            End If
        Catch ex As Exception
            Throw ex
        Finally
            _tmpColumn = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' Loads this form's page rows, adds text columns for paper size and orientation, fills them
    ''' from the stored numbers, binds the table to DataGridView2, and formats the columns. It also
    ''' sets Label9 to the margin unit of the host application.
    ''' </summary>
    Private Sub GridSetPage()

        '--データベースアクセスの宣言
        Dim _dbConnect As New SqlServerCe.SqlCeConnection
        Dim _dB As New DataAccess(m_oUtility._ConnectionDB)

        Dim _strBuilder As New System.Text.StringBuilder
        Dim _dataSet As New DataSet

        '--行数とレジストリ用行数
        Dim _rowCount As Integer = 0
        Dim _count As Integer = 0
        'レジストリから取得する数値取得用
        Dim _oValue As Long = -1
        ' Holds the orientation number of the row being converted, and -1 before any row has been
        ' read.
        Dim _lOrientation As Long = -1

        Dim PaperSizeName As Collections.Specialized.NameValueCollection
        Dim strOrientation As String = String.Empty


        Try
            '--データベースコネクションの設定
            _dbConnect = _dB.GetConnection()
            _dbConnect.Open()

            '--SQL文組み立て
            _strBuilder.Append("select pageID, PaperSize, Orientation, TopMargin, " & _
                        "BottomMargin, LeftMargin, RightMargin, HeaderMargin, FooterMargin " & vbCrLf)
            _strBuilder.Append("from " & m_oUtility.GetPageTableName() & vbCrLf)
            _strBuilder.Append("where CriteriaID =" & m_FormID & vbCrLf)
            _strBuilder.Append("order by PaperSize, Orientation")

            Using _dbAdapter As New SqlServerCe.SqlCeDataAdapter(_strBuilder.ToString(), _dbConnect)
                _dbAdapter.Fill(_dataSet)
            End Using

            _dbConnect.Close()

            '印刷サイズ用カラムを追加
            _dataSet.Tables(0).Columns.Add("PaperSizeText", Type.GetType("System.String"))
            ' Added after Fill so the two new columns land at indexes 9 and 10, behind the nine
            ' queried columns.
            _dataSet.Tables(0).Columns.Add("OrientationText", Type.GetType("System.String"))

            For _count = 0 To _dataSet.Tables(0).Rows.Count - 1
                ' Reset for each row, so a null PaperSize gives -1 and an empty PaperSizeText.
                _oValue = -1
                If Not IsDBNull(_dataSet.Tables(0).Rows(_count).Item("PaperSize")) Then
                    _oValue = _dataSet.Tables(0).Rows(_count).Item("PaperSize")
                End If

                _dataSet.Tables(0).Rows(_count).Item("PaperSizeText") = ""
                If -1 <> _oValue Then
                    PaperSizeName = m_oUtility._PaperSize

                    For _rowCount = 0 To PaperSizeName.Count - 1
                        ' Looks the stored number up among the collection values and uses the
                        ' matching key as display text. For example, if entry index 2 has value 7
                        ' under key K, a row with PaperSize 7 shows K. A number not found in the
                        ' collection leaves the text empty.
                        If _oValue = PaperSizeName.Get(_rowCount) Then
                            _dataSet.Tables(0).Rows(_count).Item("PaperSizeText") = _
                                    PaperSizeName.GetKey(_rowCount)

                            Exit For
                        End If
                    Next
                End If
                If Not IsDBNull(_dataSet.Tables(0).Rows(_count).Item("Orientation")) Then
                    _lOrientation = _dataSet.Tables(0).Rows(_count).Item("Orientation")
                End If


                ' Orientation codes depend on the host: Excel rows use 1 for 縦 and 2 for 横, and
                ' Word rows use 0 for 縦 and 1 for 横. ComposedPageSettingCmd writes the same codes,
                ' so both mappings must change together. Any other code or host shows an empty
                ' orientation.
                Select Case m_oUtility._ThisApp
                    Case Utility.APPNAME_EXCEL
                        If 1 = _lOrientation Then
                            strOrientation = "縦"
                        ElseIf 2 = _lOrientation Then
                            strOrientation = "横"
                        Else
                            strOrientation = String.Empty
                        End If

                        ' The margin unit label is set inside the row loop, so it changes only
                        ' when at least one page row exists.
                        Label9.Text = "余白(単位 ㎝)"

                    Case Utility.APPNAME_WORD
                        If 0 = _lOrientation Then
                            strOrientation = "縦"
                        ElseIf 1 = _lOrientation Then
                            strOrientation = "横"
                        Else
                            strOrientation = String.Empty
                        End If

                        Label9.Text = "余白(単位 mm)"

                    Case Else
                        strOrientation = String.Empty

                End Select

                _dataSet.Tables(0).Rows(_count).Item("OrientationText") = strOrientation

            Next

            DataGridView2.DataSource = _dataSet.Tables(0)

            If 0 < _dataSet.Tables(0).Rows.Count Then
                ' Clears the selection that binding puts on the first row, so delete and update
                ' need a deliberate click.
                DataGridView2.Rows(0).Selected = False
            End If

            initGridPage()

        Catch ex As Exception
            MessageBox.Show("SetUpFormDetail 1248 " & ex.Message)
            Throw ex
        Finally
            PaperSizeName = Nothing
            _dataSet = Nothing
            _strBuilder = Nothing
            _dB = Nothing
            _dbConnect.Close()
            _dbConnect = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Resets all page entry boxes to empty, which checkFormat accepts and the SQL builder leaves
    ''' unassigned.
    ''' </summary>
    Private Sub initPage()
        cmbPaperSize.Text = ""
        cmbPrint.Text = ""
        txtTop.Text = ""
        txtBottom.Text = ""
        txtLeft.Text = ""
        txtRight.Text = ""
        txtHeader.Text = ""
        txtFooter.Text = ""
    End Sub

    ''' <summary>
    ''' Copies the clicked page row into the entry boxes. Paper size and orientation are copied as
    ''' their display text, not as numbers, and ComposedPageSettingCmd maps them back to codes.
    ''' Header clicks (row -1) are ignored.
    ''' </summary>
    Private Sub DataGridView2_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellClick
        Try
            If e.RowIndex <> -1 Then
                '--ページ設定グリッド
                If IsDBNull(DataGridView2.Item(PAGE_INDEX_SIZE_NAME, e.RowIndex).Value) Then
                    cmbPaperSize.Text = ""
                Else
                    ' The text comes from the PaperSizeText column built by GridSetPage, so it is
                    ' one of the collection keys or empty.
                    cmbPaperSize.Text = DataGridView2.Item(PAGE_INDEX_SIZE_NAME, e.RowIndex).Value
                End If

                If IsDBNull(DataGridView2.Item(PAGE_INDEX_DIRECTION_NAME, e.RowIndex).Value) Then
                    cmbPrint.Text = ""
                Else
                    cmbPrint.Text = DataGridView2.Item(PAGE_INDEX_DIRECTION_NAME, e.RowIndex).Value
                End If

                If IsDBNull(DataGridView2.Item(PAGE_INDEX_MARGIN_T, e.RowIndex).Value) Then
                    txtTop.Text = ""
                Else
                    txtTop.Text = DataGridView2.Item(PAGE_INDEX_MARGIN_T, e.RowIndex).Value
                End If

                If IsDBNull(DataGridView2.Item(PAGE_INDEX_MARGIN_B, e.RowIndex).Value) Then
                    txtBottom.Text = ""
                Else
                    txtBottom.Text = DataGridView2.Item(PAGE_INDEX_MARGIN_B, e.RowIndex).Value
                End If

                If IsDBNull(DataGridView2.Item(PAGE_INDEX_MARGIN_L, e.RowIndex).Value) Then
                    txtLeft.Text = ""
                Else
                    txtLeft.Text = DataGridView2.Item(PAGE_INDEX_MARGIN_L, e.RowIndex).Value
                End If

                If IsDBNull(DataGridView2.Item(PAGE_INDEX_MARGIN_R, e.RowIndex).Value) Then
                    txtRight.Text = ""
                Else
                    txtRight.Text = DataGridView2.Item(PAGE_INDEX_MARGIN_R, e.RowIndex).Value
                End If

                If IsDBNull(DataGridView2.Item(PAGE_INDEX_MARGIN_H, e.RowIndex).Value) Then
                    txtHeader.Text = ""
                Else
                    txtHeader.Text = DataGridView2.Item(PAGE_INDEX_MARGIN_H, e.RowIndex).Value
                End If

                If IsDBNull(DataGridView2.Item(PAGE_INDEX_MARGIN_F, e.RowIndex).Value) Then
                    txtFooter.Text = ""
                Else
                    txtFooter.Text = DataGridView2.Item(PAGE_INDEX_MARGIN_F, e.RowIndex).Value
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "追加処理"
    ''' <summary>
    ''' Adds the entered page setup for this form. The steps are input validation, a duplicate
    ''' check, a confirmation, the INSERT, an identity check, a grid reload and GetFormName.
    ''' </summary>
    Private Sub btnPageAdd_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                        Handles btnPageAdd.Click

        '--データベースアクセスの宣言
        Dim _dB As New DataAccess(m_oUtility._ConnectionDB)

        Dim _tmpCmd As New SqlServerCe.SqlCeCommand

        '--MarginSettingのPK
        Dim _settingID As Integer

        Try

            ' Validation runs before the duplicate check because IsPageSettingOverlap skips
            ' margins that are not numeric, and ComposedPageSettingCmd parses them without
            ' checking.
            If Not subInputCheck_Page() Then
                Exit Sub
            End If

            If IsPageSettingOverlap() Then
                Exit Sub
            End If

            If System.Windows.Forms.DialogResult.No = _
                MessageBox.Show(MSG_FORM_PAGE_REG_CONFIRM, _
                                    TITLE_PAGE, _
                                        MessageBoxButtons.YesNo, _
                                            MessageBoxIcon.Information) Then

                Exit Sub
            Else
                _tmpCmd = _dB.GetCommand()

                '--コネクション、トランザクション、SQL文の設定
                _tmpCmd.CommandText = ComposedPageSettingCmd(COMMAND_INSERT)

                _settingID = CType(_tmpCmd.ExecuteScalar, Integer)

                ' Same command and connection as the INSERT, so @@IDENTITY returns the new row's
                ' identity. An identity of 0 is reported as a failed insert.
                _tmpCmd.CommandText = "SELECT @@IDENTITY AS TEMPNAME;"

                _settingID = CType(_tmpCmd.ExecuteScalar, Integer)

                If 0 = _settingID Then
                    MessageBox.Show(MSG_FORM_PAGE_REG_FAILED, _
                        TITLE_PAGE, _
                            MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)

                    _dB.CloseConnection(_tmpCmd)
                    Exit Sub
                End If

                _dB.CloseConnection(_tmpCmd)

                GridSetPage()

                DataGridView2.CurrentCell = Nothing
                GetFormName()
            End If
        Catch ex As Exception
            MessageBox.Show("SetUpFormDetail　1491　エラー")
            Throw ex
        Finally
            _tmpCmd = Nothing
            _dB = Nothing
        End Try
    End Sub
#End Region

#Region "削除処理"
    ''' <summary>
    ''' Deletes the selected page row after a confirmation that shows its paper size text. The
    ''' DELETE is tied to this form's ID and the row's PageID.
    ''' </summary>
    Private Sub btnPageDelete_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                    Handles btnPageDelete.Click

        '--データベースアクセスの宣言
        Dim _dB As New DataAccess(m_oUtility._ConnectionDB)

        Dim _tmpCmd As New SqlServerCe.SqlCeCommand

        '--影響行数
        Dim _affectedRowCount As Integer = 0

        '--選択された行数
        Dim _tmpRowNumber As Integer = -1

        '--削除する目的設定値の主キー
        Dim _deleteID As Integer = -1
        Try
            For Each _tmpRow As DataGridViewRow In DataGridView2.SelectedRows
                _tmpRowNumber = _tmpRow.Index
            Next
            If -1 = _tmpRowNumber Then
                MessageBox.Show(MSG_FORM_PAGE_DEL_SELECT, _
                    TITLE_PAGE, _
                        MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
                Exit Sub
            End If
            ' PageID comes from hidden column 0. The selection loop above works like the font
            ' delete: the last selected row visited wins, and -1 means none.
            _deleteID = DataGridView2.Item(PAGE_INDEX_ID, _tmpRowNumber).Value

            If System.Windows.Forms.DialogResult.No = _
                MessageBox.Show(DataGridView2.Item(PAGE_INDEX_SIZE_NAME, _
                                    _tmpRowNumber).Value & MSG_FORM_PAGE_DEL_CONFIRM, _
                         TITLE_PAGE, _
                            MessageBoxButtons.YesNo, _
                                MessageBoxIcon.Information) Then

                Exit Sub

            Else
                _tmpCmd = _dB.GetCommand()

                '--コネクション、トランザクション、SQL文の設定
                _tmpCmd.CommandText = ComposedPageSettingCmd(COMMAND_DELETE, _deleteID)
                _affectedRowCount = _tmpCmd.ExecuteNonQuery()
                _dB.CloseConnection(_tmpCmd)

                If 0 = _affectedRowCount Then
                    MessageBox.Show(MSG_FORM_PAGE_DEL_FAILED, _
                        TITLE_PAGE, _
                            MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)
                    Exit Sub
                End If

                GridSetPage()

            End If
        Catch ex As Exception
            Throw ex
        Finally
            _tmpCmd = Nothing
            _dB = Nothing
        End Try
    End Sub
#End Region

#Region "更新処理"
    ''' <summary>
    ''' Overwrites the selected page row with the entry box values after validation and a duplicate
    ''' check that excludes the row itself.
    ''' </summary>
    Private Sub btnPageUpdate_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                        Handles btnPageUpdate.Click

        '--データベースアクセスの宣言
        Dim _dB As DataAccess = New DataAccess(m_oUtility._ConnectionDB)

        Dim _tmpCmd As New SqlServerCe.SqlCeCommand

        '--影響行数
        Dim _affectedRowCount As Integer = 0

        '--選択された行数
        Dim _tmpRowNumber As Integer = -1

        '--更新する設定値の主キー
        Dim _updateID As Integer = -1

        Try
            For Each _tmpRow As DataGridViewRow In DataGridView2.SelectedRows
                _tmpRowNumber = _tmpRow.Index
            Next

            If -1 = _tmpRowNumber Then
                MessageBox.Show(MSG_FORM_PAGE_UPD_SELECT, _
                    TITLE_PAGE, _
                        MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The ID is read first so IsPageSettingOverlap can skip this row; otherwise saving
            ' unchanged values would match itself.
            _updateID = _
                CType(DataGridView2.Item(PAGE_INDEX_ID, _tmpRowNumber).Value, Integer)

            ' The same validation as for adding, so the margins reaching the SQL builder are blank
            ' or numbers from 0 to 100 with at most two decimals.
            If Not subInputCheck_Page() Then
                Exit Sub
            End If

            If IsPageSettingOverlap(_updateID) Then
                Exit Sub
            End If

            If System.Windows.Forms.DialogResult.No = _
                MessageBox.Show(MSG_FORM_PAGE_UPD_CONFIRM, _
                        TITLE_PAGE, _
                            MessageBoxButtons.YesNo, _
                                MessageBoxIcon.Information) Then

                Exit Sub
            Else
                _tmpCmd = _dB.GetCommand()

                '--コネクション、トランザクション、SQL文の設定
                _tmpCmd.CommandText = ComposedPageSettingCmd(COMMAND_UPDATE, _updateID)

                _affectedRowCount = _tmpCmd.ExecuteNonQuery()

                If 0 = _affectedRowCount Then
                    MessageBox.Show(MSG_FORM_PAGE_UPD_FAILED, _
                        TITLE_PAGE, _
                            MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)

                    _dB.CloseConnection(_tmpCmd)
                    Exit Sub
                End If

                _dB.CloseConnection(_tmpCmd)

                '--ページグリッドの表示処理
                GridSetPage()

            End If

        Catch ex As Exception
            Throw ex
        Finally
            _tmpCmd = Nothing
            _dB = Nothing
        End Try

    End Sub
#End Region

#Region "バリデーションチェック"
    ''' <summary>
    ''' Checks the six margins in screen order. The first one that fails checkFormat gets the focus
    ''' and stops the check; checkFormat has already shown the message. The result is returned
    ''' through the Finally assignment.
    ''' </summary>
    Private Function subInputCheck_Page() As Boolean

        Dim _isInputOK As Boolean = False

        Try
            If Not checkFormat(txtTop.Text) Then
                txtTop.Select()
                Exit Function
            End If

            If Not checkFormat(txtBottom.Text) Then
                txtBottom.Select()
                Exit Function
            End If

            If Not checkFormat(txtLeft.Text) Then
                txtLeft.Select()
                Exit Function
            End If

            If Not checkFormat(txtRight.Text) Then
                txtRight.Select()
                Exit Function
            End If

            If Not checkFormat(txtHeader.Text) Then
                txtHeader.Select()
                Exit Function
            End If

            If Not checkFormat(txtFooter.Text) Then
                txtFooter.Select()
                Exit Function
            End If


            ' Fails only when paper size, orientation and all six margins are empty. Any one
            ' filled field passes; for example, only 上余白 = 10 with no paper size is accepted.
            If "" = cmbPaperSize.Text And "" = cmbPrint.Text _
                            And "" = Trim(txtTop.Text) And "" = Trim(txtBottom.Text) _
                            And "" = Trim(txtLeft.Text) And "" = Trim(txtRight.Text) _
                            And "" = Trim(txtHeader.Text) And "" = Trim(txtFooter.Text) Then

                MessageBox.Show(MSG_FORM_PAGE_BLANK, _
                            TITLE_PAGE, _
                                MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
                Exit Function
            Else
                _isInputOK = True
                Exit Function
            End If

        Catch ex As Exception
            Throw ex
        Finally
            subInputCheck_Page = _isInputOK
        End Try
    End Function

    ''' <summary>
    ''' Accepts blank text. Otherwise the value must be numeric, zero or more, have at most two
    ''' digits after the point once normalized, and be no more than 100. Each rejection shows its
    ''' own message box. Examples: "1.50" passes, "-1" fails as negative, "1.234" fails on digits,
    ''' and "150" fails as too large.
    ''' </summary>
    Private Function checkFormat(ByVal strData As String) As Boolean

        Dim _isCheckOK As Boolean = False
        Dim ZenConvert As String = String.Empty

        Try
            If "" = Trim(strData) Then
                _isCheckOK = True
                checkFormat = _isCheckOK
                Exit Function
            End If

            ' IsNumeric is applied to the raw text, before full-width characters are converted.
            If Not IsNumeric(strData) Then
                MsgBox(MSG_FORM_PAGE_NUMERIC, MsgBoxStyle.Information, TITLE_PAGE)
                _isCheckOK = False
                checkFormat = _isCheckOK
                Exit Function
            End If

            ' CSng compares the value with zero; 0 itself is allowed.
            If 0 > CSng(strData) Then
                MsgBox(MSG_FORM_PAGE_ACTIVE_NUMBER, MsgBoxStyle.Information, TITLE_PAGE)
                _isCheckOK = False
                checkFormat = _isCheckOK
                Exit Function
            End If

            ' Narrowing and then parsing and re-formatting drops trailing zeros, so "2.50" becomes
            ' "2.5" and counts only one decimal digit.
            ZenConvert = StrConv(strData, vbNarrow, 0)

            If IsNumeric(ZenConvert) Then
                ZenConvert = Double.Parse(ZenConvert).ToString
            End If

            ' Counts the characters after the first point. For "1.234", Mid returns "234", whose
            ' length of 3 is over the limit of 2.
            If InStr(ZenConvert, ".") > 0 Then
                If 2 < Len(Mid(ZenConvert, InStr(ZenConvert, ".") + 1)) Then
                    MsgBox(MSG_FORM_PAGE_DIGITS, MsgBoxStyle.Information, TITLE_PAGE)
                    _isCheckOK = False
                    checkFormat = _isCheckOK
                    Exit Function
                End If
            End If

            ' The limit is inclusive: 100 passes and 100.01 fails.
            If 100 < CSng(strData) Then
                MsgBox(MSG_FORM_PAGE_EFFECTIVE_NUMBER, MsgBoxStyle.Information, TITLE_PAGE)
                _isCheckOK = False
                checkFormat = _isCheckOK
                Exit Function
            End If

            _isCheckOK = True
            Exit Function

        Catch ex As Exception
            Throw ex
        Finally
            ' The Finally sets the return value on every path, including the early Exit Function
            ' calls above.
            checkFormat = _isCheckOK
        End Try


    End Function
#End Region

#Region "SQL文の組み立て"

    ''' <summary>
    ''' Builds a PrintSetting from the entry boxes and one for each grid row, then compares paper
    ''' size text, orientation text and the six margins in PrintSetting's string form. A margin that
    ''' is blank or not numeric is not assigned, so on both sides it keeps PrintSetting's initial
    ''' value and blank margins compare equal. The row whose PageID is nPageID is skipped, and -1
    ''' compares against every row.
    ''' </summary>
    Private Function IsPageSettingOverlap( _
                        Optional ByVal nPageID As Integer = -1) As Boolean

        Dim _isOverlap As Boolean = False

        '--設定値同士の比較用
        Dim _compareSetting As PrintSetting
        Dim _formatSetting As PrintSetting

        '--グリッドの行
        Dim _tmpGridRow As DataGridViewRow = Nothing

        _formatSetting = Nothing
        _compareSetting = Nothing

        Try
            _formatSetting = New PrintSetting

            If Not "" = Trim(txtTop.Text) Then
                If IsNumeric(StrConv(txtTop.Text, vbNarrow, 0)) Then
                    _formatSetting._Top = Double.Parse(StrConv(txtTop.Text, vbNarrow, 0))
                End If
            End If

            If Not "" = Trim(txtBottom.Text) Then
                If IsNumeric(StrConv(txtBottom.Text, vbNarrow, 0)) Then
                    _formatSetting._Bottom = Double.Parse(StrConv(txtBottom.Text, vbNarrow, 0))
                End If
            End If

            If Not "" = Trim(txtLeft.Text) Then
                If IsNumeric(StrConv(txtLeft.Text, vbNarrow, 0)) Then
                    _formatSetting._Left = Double.Parse(StrConv(txtLeft.Text, vbNarrow, 0))
                End If
            End If

            If Not "" = Trim(txtRight.Text) Then
                If IsNumeric(StrConv(txtRight.Text, vbNarrow, 0)) Then
                    _formatSetting._Right = Double.Parse(StrConv(txtRight.Text, vbNarrow, 0))
                End If
            End If

            If Not "" = Trim(txtHeader.Text) Then
                If IsNumeric(StrConv(txtHeader.Text, vbNarrow, 0)) Then
                    _formatSetting._Header = Double.Parse(StrConv(txtHeader.Text, vbNarrow, 0))
                End If
            End If

            If Not "" = Trim(txtFooter.Text) Then
                If IsNumeric(StrConv(txtFooter.Text, vbNarrow, 0)) Then
                    _formatSetting._Footer = Double.Parse(StrConv(txtFooter.Text, vbNarrow, 0))
                End If
            End If


            ' A new PrintSetting is created for each row so margin values from the previous row
            ' cannot carry over.
            For Each _tmpGridRow In DataGridView2.Rows

                _compareSetting = New PrintSetting
                If Not "" = Trim(DataGridView2.Item(PAGE_INDEX_MARGIN_T, _tmpGridRow.Index).Value.ToString) Then
                    If IsNumeric(StrConv(DataGridView2.Item(PAGE_INDEX_MARGIN_T, _tmpGridRow.Index).Value.ToString, vbNarrow, 0)) Then
                        ' The grid value is parsed without narrowing because it comes from the
                        ' database rather than from typed text.
                        _compareSetting._Top = Double.Parse(DataGridView2.Item(PAGE_INDEX_MARGIN_T, _tmpGridRow.Index).Value.ToString)
                    End If
                End If

                If Not "" = Trim(DataGridView2.Item(PAGE_INDEX_MARGIN_B, _tmpGridRow.Index).Value.ToString) Then
                    If IsNumeric(StrConv(DataGridView2.Item(PAGE_INDEX_MARGIN_B, _tmpGridRow.Index).Value.ToString, vbNarrow, 0)) Then
                        _compareSetting._Bottom = Double.Parse(DataGridView2.Item(PAGE_INDEX_MARGIN_B, _tmpGridRow.Index).Value.ToString)
                    End If
                End If

                If Not "" = Trim(DataGridView2.Item(PAGE_INDEX_MARGIN_L, _tmpGridRow.Index).Value.ToString) Then
                    If IsNumeric(StrConv(DataGridView2.Item(PAGE_INDEX_MARGIN_L, _tmpGridRow.Index).Value.ToString, vbNarrow, 0)) Then
                        _compareSetting._Left = Double.Parse(DataGridView2.Item(PAGE_INDEX_MARGIN_L, _tmpGridRow.Index).Value.ToString)
                    End If
                End If

                If Not "" = Trim(DataGridView2.Item(PAGE_INDEX_MARGIN_R, _tmpGridRow.Index).Value.ToString) Then
                    If IsNumeric(StrConv(DataGridView2.Item(PAGE_INDEX_MARGIN_R, _tmpGridRow.Index).Value.ToString, vbNarrow, 0)) Then
                        _compareSetting._Right = Double.Parse(DataGridView2.Item(PAGE_INDEX_MARGIN_R, _tmpGridRow.Index).Value.ToString)
                    End If
                End If

                If Not "" = Trim(DataGridView2.Item(PAGE_INDEX_MARGIN_H, _tmpGridRow.Index).Value.ToString) Then
                    If IsNumeric(StrConv(DataGridView2.Item(PAGE_INDEX_MARGIN_H, _tmpGridRow.Index).Value.ToString, vbNarrow, 0)) Then
                        _compareSetting._Header = Double.Parse(DataGridView2.Item(PAGE_INDEX_MARGIN_H, _tmpGridRow.Index).Value.ToString)
                    End If
                End If

                If Not "" = Trim(DataGridView2.Item(PAGE_INDEX_MARGIN_F, _tmpGridRow.Index).Value.ToString) Then
                    If IsNumeric(StrConv(DataGridView2.Item(PAGE_INDEX_MARGIN_F, _tmpGridRow.Index).Value.ToString, vbNarrow, 0)) Then
                        _compareSetting._Footer = Double.Parse(DataGridView2.Item(PAGE_INDEX_MARGIN_F, _tmpGridRow.Index).Value.ToString)
                    End If
                End If

                ' A duplicate needs equal paper size and orientation text, six equal margin
                ' strings, and a different PageID. Example: entry A, 縦, top 10, other margins
                ' blank, against a row A, 縦, top 10, other margins null is a duplicate unless that
                ' row is the one being updated.
                If DataGridView2.Item(PAGE_INDEX_SIZE_NAME, _tmpGridRow.Index).Value.ToString = cmbPaperSize.Text _
                    And DataGridView2.Item(PAGE_INDEX_DIRECTION_NAME, _tmpGridRow.Index).Value.ToString = cmbPrint.Text _
                        And _compareSetting._strTop = _formatSetting._strTop _
                            And _compareSetting._strBottom = _formatSetting._strBottom _
                                And _compareSetting._strLeft = _formatSetting._strLeft _
                                    And _compareSetting._strRight = _formatSetting._strRight _
                                        And _compareSetting._strHeader = _formatSetting._strHeader _
                                            And _compareSetting._strFooter = _formatSetting._strFooter _
                                                And DataGridView2.Item(PAGE_INDEX_ID, _tmpGridRow.Index).Value <> nPageID Then

                    MessageBox.Show(MSG_FORM_PAGE_SAME, _
                            TITLE_PAGE, _
                                MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
                    _isOverlap = True
                    Exit Function
                End If
            Next


        Catch ex As Exception
            Throw ex
        Finally
            _formatSetting = Nothing
            _compareSetting = Nothing
            _tmpGridRow = Nothing
            ' The result is returned through this Finally assignment, including the Exit Function
            ' inside the loop.
            IsPageSettingOverlap = _isOverlap
        End Try
    End Function

    ''' <summary>
    ''' Builds the INSERT, UPDATE or DELETE text for the page table. Paper size and orientation are
    ''' turned back into numeric codes, and each margin is written through PrintSetting's string
    ''' properties.
    ''' </summary>
    Private Function ComposedPageSettingCmd(ByVal nCmdType As Integer, _
                            Optional ByVal nPageID As Integer = -1) As String

        Dim _strSQL As String = String.Empty
        Dim _strBuilder As New System.Text.StringBuilder

        Dim _sizeNumTemp As Integer = -1
        Dim _directionTemp As Integer = -1

        Dim _tmpPrintSetting As PrintSetting = Nothing

        Dim _paperSizeTemp As Collections.Specialized.NameValueCollection

        Try
            Select Case nCmdType
                Case COMMAND_INSERT, COMMAND_UPDATE

                    _paperSizeTemp = m_oUtility._PaperSize
                    ' No selection writes -1. Index i writes the collection value at index i,
                    ' which is valid because Load filled cmbPaperSize with the collection keys in
                    ' index order.
                    If Not -1 = cmbPaperSize.SelectedIndex Then
                        _sizeNumTemp = _paperSizeTemp.Get(cmbPaperSize.SelectedIndex)
                    End If

                    ' Uses the same host-specific codes that GridSetPage reads: Excel 1 and 2,
                    ' Word 0 and 1, for 縦 and 横. A blank or other text, or an unknown host, writes
                    ' -1.
                    Select Case m_oUtility._ThisApp
                        Case Utility.APPNAME_EXCEL
                            If "縦" = cmbPrint.Text Then
                                _directionTemp = 1
                            ElseIf "横" = cmbPrint.Text Then
                                _directionTemp = 2
                            Else
                                _directionTemp = -1
                            End If

                        Case Utility.APPNAME_WORD
                            If "縦" = cmbPrint.Text Then
                                _directionTemp = 0
                            ElseIf "横" = cmbPrint.Text Then
                                _directionTemp = 1
                            Else
                                _directionTemp = -1
                            End If

                        Case Else
                            _directionTemp = -1

                    End Select

                    ' Margins are assigned only when filled, so blank ones keep PrintSetting's
                    ' initial value and its string form. Filled ones were already checked by
                    ' checkFormat, so Double.Parse receives numeric text.
                    _tmpPrintSetting = New PrintSetting

                    If Not "" = Trim(txtTop.Text) Then
                        _tmpPrintSetting._Top = Double.Parse(StrConv(txtTop.Text, vbNarrow, 0))
                    End If

                    If Not "" = Trim(txtBottom.Text) Then
                        _tmpPrintSetting._Bottom = Double.Parse(StrConv(txtBottom.Text, vbNarrow, 0))
                    End If

                    If Not "" = Trim(txtLeft.Text) Then
                        _tmpPrintSetting._Left = Double.Parse(StrConv(txtLeft.Text, vbNarrow, 0))
                    End If

                    If Not "" = Trim(txtRight.Text) Then
                        _tmpPrintSetting._Right = Double.Parse(StrConv(txtRight.Text, vbNarrow, 0))
                    End If

                    If Not "" = Trim(txtHeader.Text) Then
                        _tmpPrintSetting._Header = Double.Parse(StrConv(txtHeader.Text, vbNarrow, 0))
                    End If

                    If Not "" = Trim(txtFooter.Text) Then
                        _tmpPrintSetting._Footer = Double.Parse(StrConv(txtFooter.Text, vbNarrow, 0))
                    End If

                    'SQL文組み立て
                    If COMMAND_INSERT = nCmdType Then
                        _strBuilder.Append("insert into " & m_oUtility.GetPageTableName())
                        _strBuilder.Append("(CriteriaID, PaperSize, Orientation, TopMargin, " & _
                                "BottomMargin, LeftMargin, RightMargin, HeaderMargin, " & _
                                "FooterMargin)" & vbCrLf)

                        ' The values follow the column list in order. For example, form 5, paper
                        ' code 7, Excel 横 gives "values(5, 7, 2," followed by the six margin
                        ' strings.
                        _strBuilder.Append(" values(" & m_FormID & "," & vbCrLf & _
                            _sizeNumTemp & "," & vbCrLf & _
                            _directionTemp & "," & vbCrLf)

                        _strBuilder.Append(_tmpPrintSetting._strTop & "," & vbCrLf & _
                            _tmpPrintSetting._strBottom & "," & vbCrLf)

                        _strBuilder.Append(_tmpPrintSetting._strLeft & "," & vbCrLf & _
                            _tmpPrintSetting._strRight & "," & vbCrLf)

                        _strBuilder.Append(_tmpPrintSetting._strHeader & "," & vbCrLf & _
                            _tmpPrintSetting._strFooter & ");")

                    ElseIf COMMAND_UPDATE = nCmdType Then
                        _strBuilder.Append("update " & m_oUtility.GetPageTableName() & _
                        " set PaperSize = " & _sizeNumTemp & vbCrLf & _
                        ", Orientation = " & _directionTemp & "," & vbCrLf)

                        _strBuilder.Append("TopMargin =  " & _tmpPrintSetting._strTop & "," & vbCrLf)

                        _strBuilder.Append("BottomMargin =  " & _tmpPrintSetting._strBottom & "," & vbCrLf)

                        _strBuilder.Append("LeftMargin =  " & _tmpPrintSetting._strLeft & "," & vbCrLf)

                        _strBuilder.Append("RightMargin =  " & _tmpPrintSetting._strRight & "," & vbCrLf)

                        _strBuilder.Append("HeaderMargin =  " & _tmpPrintSetting._strHeader & "," & vbCrLf)

                        _strBuilder.Append("FooterMargin =  " & _tmpPrintSetting._strFooter & vbCrLf)

                        ' The update is limited to one row by this form's ID and the given PageID.
                        _strBuilder.Append(" where CriteriaID = " & m_FormID & _
                            " and PageID =" & nPageID)
                    End If

                    _strSQL = _strBuilder.ToString()

                ' Deletes by form ID and PageID. The delete handler passes the ID from the
                ' selected row's hidden column.
                Case COMMAND_DELETE
                    _strSQL = "delete from " & m_oUtility.GetPageTableName() & _
                            " where CriteriaID = " & m_FormID & _
                            " and PageID =" & nPageID

                Case Else
                    _strSQL = ""
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            _strBuilder = Nothing
            _paperSizeTemp = Nothing
            _tmpPrintSetting = Nothing
            ComposedPageSettingCmd = _strSQL
        End Try

    End Function
#End Region

#Region "更新処理"
    ''' <summary>
    ''' Saves the comparison choice in cmbCondYohaku to PageSetupDefine as its index from 0 to 2.
    ''' GetFormName restores it as SelectedIndex when the form loads.
    ''' </summary>
    Private Sub YohakuSizeUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YohakuSizeUpdate.Click
        Dim _dB As DataAccess = New DataAccess(m_oUtility._ConnectionDB)

        Dim _tmpCmd As New SqlServerCe.SqlCeCommand

        Dim _affectedRowCount As Integer = 0

        Try
            If System.Windows.Forms.DialogResult.No = MessageBox.Show _
               (MSG_FORM_PAGE_UPD_CONFIRMS, TITLE_PAGE, MessageBoxButtons.YesNo, MessageBoxIcon.Information) Then

                Exit Sub
            Else

                _tmpCmd = _dB.GetCommand()

                '--コネクション、トランザクション、SQL文の設定
                _tmpCmd.CommandText = "update " & m_oUtility.GetSetupTableName() & _
                     " set PageSetupDefine = " & cmbCondYohaku.SelectedIndex & vbCrLf & _
                    " where CriteriaID = " & m_FormID

                '--更新と件数チェック
                _affectedRowCount = _tmpCmd.ExecuteNonQuery
                _dB.CloseConnection(_tmpCmd)

                ' Zero affected rows means no setup row exists for this form ID, so nothing was
                ' saved.
                If 0 = _affectedRowCount Then
                    MessageBox.Show(MSG_FORM_PAGE_UPD_FAILEDS, _
                        TITLE_PAGE, _
                            MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("SetUpFormDetail　2097　エラー")
            Throw ex
        Finally
            _dB = Nothing
        End Try
    End Sub
#End Region

#End Region

End Class
