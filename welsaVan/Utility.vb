' Utility is a single shared object that is set up for either the Excel or the Word host. It then
' supplies the paper-size table, the settings-database path and the table names for that host, and
' reads page, font and criteria rows from a SQL Server Compact database. Initialize must be called
' first: until then m_ThisApp is Nothing, so the table-name lookups return empty strings, and
' m_ConnectionDB is empty, so the data methods have no database to open. isTrialLimit decides from
' registry values, application settings and an hour count whether the program may run, and
' LicenseError follows a refusal. ChangeView and ShowFileDialog are independent helpers for Word
' windows and file dialogs.
Imports System.Data.SqlServerCe
Imports System.IO
Imports Microsoft.Win32
Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word

''' <summary>
''' The constructor is private, so callers reach state only through the shared instance from
''' GetInstance, and every caller sees the host chosen by the most recent Initialize call.
''' </summary>
Public Class Utility
#Region " 定数定義 "
  'アプリケーション
  Public Const APPNAME_EXCEL As String = "Microsoft Excel"
  ''' <summary>
  ''' Initialize, InitializePaperSize and the table-name lookups compare the host name to these
  ''' strings exactly, so a caller must pass one of these constants and not a variant spelling.
  ''' </summary>
  Public Const APPNAME_WORD As String = "Microsoft Word"

    'If LICENSE_TYPE = True Then 販売ライセンス
  Public LICENSE_TYPE As Boolean = True

  'データベース接続文字列
  Public Const DB_CONNECTION As String = "settings.sdf"

    'テーブル名
    'Excel
    Private Const TABLE_NAME_SETUP_EXCEL As String = "xlSetName"
    ''' <summary>
    ''' GetSetupTableName, GetFontTableName and GetPageTableName choose among these names by host,
    ''' so each host keeps its settings in its own tables of the same database.
    ''' </summary>
    Private Const TABLE_NAME_FONT_EXCEL As String = "xlFont"
    Private Const TABLE_NAME_PAGE_EXCEL As String = "xlPage"
    'Word
    Private Const TABLE_NAME_SETUP_WORD As String = "wdSetName"
    Private Const TABLE_NAME_FONT_WORD As String = "wdFont"
    Private Const TABLE_NAME_PAGE_WORD As String = "wdPage"

  'ダイアログ
  Public Const DIALOG_OPEN As Integer = 0
  ''' <summary>
  ''' ShowFileDialog builds a save dialog only for DIALOG_SAVEAS; any other number, not just
  ''' DIALOG_OPEN, produces an open dialog.
  ''' </summary>
  Public Const DIALOG_SAVEAS As Integer = 1

  'メッセージ関連
  Public Const MSG_TITLE As String = "welsaVan Pro"
#End Region

#Region " set/get定義 "
  ''' <summary>
  ''' The instance is created when the type is first used, so the private constructor runs once and
  ''' the shared state lives for the whole process.
  ''' </summary>
  Private Shared m_Instance As New Utility

  ''' <summary>
  ''' The constructor sets this path and it ends in a backslash, so a bare file name can be appended
  ''' to it directly.
  ''' </summary>
  Private Property m_AppDataFolder As String
  Friend ReadOnly Property _AppDataFolder As String
    Get
      Return m_AppDataFolder
    End Get
  End Property

  Private Property m_ThisApp As String
  Friend Property _ThisApp() As String
    Get
      Return m_ThisApp
    End Get
    Set(ByVal Value As String)
      m_ThisApp = Value
    End Set
  End Property

  ''' <summary>
  ''' This stays empty until Initialize runs. Initialize then sets it either to the local database
  ''' file or to a path stored in the user's registry, and every DataAccess created here receives
  ''' it.
  ''' </summary>
  Private Property m_ConnectionDB As String
  Friend Property _ConnectionDB As String
    Get
      Return m_ConnectionDB
    End Get
    Set(ByVal Value As String)
      m_ConnectionDB = Value
    End Set
  End Property

  ''' <summary>
  ''' NameValueCollection stores strings, so the integer codes passed to Set are read back as text,
  ''' for example "9" rather than 9.
  ''' </summary>
  Private Property m_PaperSize As System.Collections.Specialized.NameValueCollection
  Public ReadOnly Property _PaperSize As System.Collections.Specialized.NameValueCollection
    Get
      Return m_PaperSize
    End Get
  End Property

#End Region

#Region " コンストラクタ "
  ''' <summary>
  ''' インスタンス取得
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetInstance() As Utility
    Return m_Instance
  End Function

  ''' <summary>
  ''' コンストラクタ
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub New()
    ' CommonApplicationData is shared by all Windows users, so the local settings database is
    ' common to every account on the machine.
    m_AppDataFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\lorroVan\welsaVan Pro\"
    m_ConnectionDB = String.Empty
  End Sub
#End Region

#Region "Initialize..."
  ''' <summary>
  ''' 初期化
  ''' </summary>
  ''' <param name="strThisApp">Excel or Word(string定数)</param>
  ''' <remarks></remarks>
  Public Sub Initialize(ByVal strThisApp As String)
    Try
      Dim sErrorType As String = String.Empty         'エラー　if String.Empty = "Yes"  ->  エラー
      Dim sDBType As String = String.Empty            'DB種類　Local || Share
      Dim sOptionalPathKey As String = String.Empty   'RegistryKey Path
      Dim sSelectIDKey As String = String.Empty       'RegistryKey  SelectID 1(default)
      Dim sSelectFormKey As String = String.Empty     'RegistryKey Form Name
      Dim sDBlocation As String = String.Empty        'RegistryKey

      ' Any value other than APPNAME_EXCEL takes the Word settings here, but the table-name and
      ' paper-size lookups treat unknown names as neither app.
      m_ThisApp = strThisApp
      If m_ThisApp = APPNAME_EXCEL Then
        sDBlocation = My.Settings.XLdblocation
        sOptionalPathKey = My.Settings.XLoptionalpath
        sSelectIDKey = My.Settings.XLselectid
        sSelectFormKey = My.Settings.XLselectform
      Else
        sDBlocation = My.Settings.WDdblocation
        sOptionalPathKey = My.Settings.WDoptionalpath
        sSelectIDKey = My.Settings.WDselectid
        sSelectFormKey = My.Settings.WDselectform
      End If

      '用紙サイズ初期設定
      InitializePaperSize()

      '特殊機能制限確認
      Dim RegistryKey As RegistryKey = Registry.LocalMachine.OpenSubKey(My.Resources.RKEYNAME)
      ' This value is machine-wide and decides further down whether the optional database type is
      ' allowed for the standard edition.
      sErrorType = RegistryKey.GetValue(My.Settings.EError)
      RegistryKey.Close()

      'バージョン確認 -- ユーザーレジストリ
      RegistryKey = Registry.CurrentUser.OpenSubKey(My.Resources.RKEYNAME)
      ' When the user key is missing (first run for this user), the key is created and the Excel
      ' and Word location values are both seeded with the local type, so the read below finds a
      ' value.
      If RegistryKey Is Nothing Then
        RegistryKey = Registry.CurrentUser.CreateSubKey(My.Resources.RKEYNAME)
        RegistryKey.SetValue(My.Settings.XLdblocation, My.Resources.REG_DBTYPE_LOCAL)
        RegistryKey.SetValue(My.Settings.WDdblocation, My.Resources.REG_DBTYPE_LOCAL)
      End If
      ' The value name was chosen by host above, so Excel and Word can each point to a different
      ' database type.
      sDBType = RegistryKey.GetValue(sDBlocation)
      RegistryKey.Close()

      ' Both conditions are needed: a standard edition that still has the optional type stored is
      ' forced back to local. The stored form and ID selections are blanked at the same time,
      ' which makes SetCriteriadata exit early afterwards.
      If sErrorType = My.Resources.REG_APPTYPE_STD And _
     sDBType = My.Resources.REG_DBTYPE_OPTIONAL Then

        sDBType = My.Resources.REG_DBTYPE_LOCAL
        ' This key is reopened with write access because the earlier opens are read-only and
        ' SetValue would fail on them.
        RegistryKey = Registry.CurrentUser.OpenSubKey(My.Resources.RKEYNAME, True)
        RegistryKey.SetValue(sDBlocation, My.Resources.REG_DBTYPE_LOCAL)
        RegistryKey.SetValue(sSelectFormKey, "")
        RegistryKey.SetValue(sSelectIDKey, "")
        RegistryKey.Close()
      End If

      'DB種類確認 -- ユーザーレジストリ
      If sDBType = My.Resources.REG_DBTYPE_LOCAL Then
        ' For example, if CommonApplicationData is C:\ProgramData, this gives
        ' C:\ProgramData\lorroVan\welsaVan Pro\settings.sdf.
        m_ConnectionDB = m_AppDataFolder + DB_CONNECTION
      Else
        RegistryKey = Registry.CurrentUser.OpenSubKey(My.Resources.RKEYNAME)
        ' Every database type other than local, not only the optional type, takes its full
        ' database path from the per-host optional-path value.
        m_ConnectionDB = RegistryKey.GetValue(sOptionalPathKey)
        RegistryKey.Close()
      End If
    Catch ex As Exception
      MessageBox.Show("Utility 204  " & ex.Message)
      Throw ex
    Finally
    End Try
  End Sub
#End Region

  ''' <summary>
  ''' 無料トライアルTRUE or FALSE
  ''' </summary>
  ''' <returns>TRUE+期限有効 or FALSE+ロック</returns>
  ''' <remarks>
  ''' </remarks>
  Public Function isTrialLimit() As Boolean
    ' The flag and the result start as not licensed. Each check below returns False as soon as it
    ' fails, so only a full pass reaches the hour comparison.
    LICENSE_TYPE = False
    Dim nResult As Boolean = False
    Dim sErrorDir As String
    Try
      Dim RegistryKey As RegistryKey = Registry.LocalMachine.OpenSubKey(My.Resources.RKEYNAME)
      Dim sSymbol As String
      Dim LicenseData As Object = CStr(RegistryKey.GetValue(My.Settings.Zone))    'ゾーン
      sSymbol = RegistryKey.GetValue(My.Settings.Symbol)                          '特殊日付
      sErrorDir = RegistryKey.GetValue(My.Settings.Derectory)                     '隠しフォルダ
      RegistryKey.Close()

      ' When the zone value equals the license resource, the method returns True at once and skips
      ' every trial check.
      If LicenseData = My.Resources.REG_KEY_LICENSE_DATA Then
        LICENSE_TYPE = True
        nResult = True
        Return nResult
        '無料トライアルを無効
      ElseIf My.Resources.REG_KEY_DAMMY1_DATA = sSymbol Then
        ' The Windows setting acts as a three-state marker. While it still holds the literal
        ' "nodummy2", it is replaced with the resource value and saved. If it equals that resource
        ' value, the check passes. An empty or any other value fails the check.
        If My.Settings.Windows = "nodummy2" Then
          My.Settings.Windows = My.Resources.REG_KEY_DAMMY2_DATA
          My.Settings.Save()
        ElseIf My.Settings.Windows = "" Then
          nResult = False
          Return nResult
        ElseIf My.Settings.Windows = My.Resources.REG_KEY_DAMMY2_DATA Then
        Else : nResult = False
          Return nResult
        End If
      Else : nResult = False
        Return nResult
      End If

      ' The directory value and the Options setting are checked in the same way as the symbol pair
      ' above, with "nodummy4" as the initial literal.
      If My.Resources.REG_KEY_DAMMY3_DATA = sErrorDir Then
        If My.Settings.Options = "nodummy4" Then
          My.Settings.Options = My.Resources.REG_KEY_DAMMY4_DATA
          My.Settings.Save()
        ElseIf My.Settings.Options = "" Then
          nResult = False
          Return nResult
        ElseIf My.Settings.Options = My.Resources.REG_KEY_DAMMY4_DATA Then : Else : nResult = False
          Return nResult
        End If
      Else : nResult = False
        Return nResult
      End If

      '試用版判定
      If My.Settings.Products = 15 Then
        ' While Products still holds its initial 15, Upgrade tries to bring values over from an
        ' earlier settings version before the value is treated as brand new.
        My.Settings.Upgrade()
        My.Settings.Save()
      End If
      ' For example, if the program starts 100 hours after the base date and LICENSE_LIMITDAY is
      ' 30, Products becomes 100 + 720 = 820. A value of 0 means the trial is locked and returns
      ' False.
      If My.Settings.Products = 15 Then '初期値
        My.Settings.Products = CInt(DateDiff("h", My.Resources.LICENSE_BASEDATE, DateAdd("d", My.Settings.LICENSE_LIMITDAY, Now)))
        My.Settings.Save()
      ElseIf My.Settings.Products = 0 Then
        nResult = False
        Return nResult
      End If

      ' 試用期間過ぎれば
      Dim nNow As Object = DateDiff("h", My.Resources.LICENSE_BASEDATE, Now)
      ' Adding Products hours to the base date and measuring back from that base date gives
      ' Products again. The test is therefore: hours since the base date < Products. With 820,
      ' hour 819 returns True and hour 820 returns False.
      Dim nLicenseDate As Object = DateDiff("h", My.Resources.LICENSE_BASEDATE, DateAdd("h", My.Settings.Products, My.Resources.LICENSE_BASEDATE))
      If nNow < nLicenseDate Then
        nResult = True
        Return nResult
      End If

      nResult = False
      Return nResult
    Catch ex As Exception
      MessageBox.Show("Utility 381  " & ex.Message)
      Throw ex
    Finally

    End Try
    Return nResult
  End Function

  ''' <summary>
  ''' ライセンスError
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub LicenseError()
    ' The user sees the text built here, but choosing Yes opens the address stored in
    ' My.Resources.COMPANY_URL, not the text.
    Dim strMsg As String = "申し訳ございません。試用期限が過ぎました。" & ControlChars.CrLf & ControlChars.CrLf _
                         & "続けて御使用いただく場合は、下記URLにアクセスしライセンス(製品版)をご購入ください。" & ControlChars.CrLf & ControlChars.CrLf _
                         & "http://www.vendor.example" & ControlChars.CrLf & ControlChars.CrLf _
                         & "[はい]で購入ホームページを表示します。"
    ' The two style flags are added together to get one value: Yes/No buttons with the question
    ' icon.
    Dim nSelect As Object = MsgBoxStyle.YesNo + MsgBoxStyle.Question
    Dim Result As Object = MsgBox(strMsg, CInt(nSelect), MSG_TITLE)
    If Result = MsgBoxResult.Yes Then
      System.Diagnostics.Process.Start(My.Resources.COMPANY_URL)
    End If
  End Sub

#Region "用紙サイズ実装関連 private"

#Region "変数宣言"
#End Region

  ''' <summary>
  ''' 用紙サイズ初期設定
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub InitializePaperSize()
    ' For an unknown host name, _PaperSize becomes Nothing, so callers must check for Nothing
    ' before using it.
    Select Case m_ThisApp
      Case APPNAME_EXCEL
        setExcelPaperSize()
      Case APPNAME_WORD
        setWordPaperSize()
      Case Else
        m_PaperSize = Nothing
    End Select
  End Sub

  ''' <summary>
  ''' 用紙サイズコレクション生成
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks>
  ''' Excel
  ''' </remarks>
  Private Function setExcelPaperSize() As Boolean
    ' The collection is reused if it already exists. Set overwrites only labels that both hosts
    ' share, so entries whose label differs (such as the A5 text) stay behind when Initialize
    ' switches from one host to the other.
    If m_PaperSize Is Nothing Then
      m_PaperSize = New System.Collections.Specialized.NameValueCollection()
    End If

    ' The empty label maps to "-1", which gives a blank choice that no real paper code can equal.
    m_PaperSize.Set("", -1)
    ' Every label ends with a space (tabloid ends with two), and a lookup must include those
    ' spaces exactly or it finds nothing.
    m_PaperSize.Set("レター (8 1/2 x 11 インチ) ", 1)
    m_PaperSize.Set("10 x 14 インチ ", 16)
    m_PaperSize.Set("レジャ (17 x 11 インチ) ", 4)
    m_PaperSize.Set("リーガル (8 1/2 x 14 インチ) ", 5)
    m_PaperSize.Set("エグゼクティブ (7 1/2 x 10 1/2 インチ) ", 7)
    m_PaperSize.Set("A5 (14.8 cm x 21 cm) ", 11)
    m_PaperSize.Set("B5 (18.2 cm x 25.7 cm) ", 13)
    ' Codes belong to a host: A4 is 9 here but 7 in the Word table, so a stored code makes sense
    ' only for the host that wrote it.
    m_PaperSize.Set("A4 (21 cm x 29.7 cm) ", 9)
    m_PaperSize.Set("A4 (小型) (21 cm x 29.7 cm) ", 10)
    m_PaperSize.Set("B4 (25 cm x 35.4 cm) ", 12)
    m_PaperSize.Set("A3 (29.7 cm x 42 cm) ", 8)
    m_PaperSize.Set("11 x 17 インチ ", 17)
    m_PaperSize.Set("封筒 9 号 (3 7/8 x 8 7/8 インチ) ", 19)
    m_PaperSize.Set("封筒 10 号 (4 1/8 x 9 1/2 インチ) ", 20)
    m_PaperSize.Set("封筒 11 号 (4 1/2 x 10 3/8 インチ) ", 21)
    m_PaperSize.Set("封筒 12 号 (4 1/2 x 11 インチ) ", 22)
    m_PaperSize.Set("封筒 14 号 (5 x 11 1/2 インチ) ", 23)
    m_PaperSize.Set("封筒 B4 (25 cm x 35.3 cm) ", 33)
    m_PaperSize.Set("封筒 B5 (17.6 cm x 25 cm) ", 34)
    m_PaperSize.Set("封筒 B6 (17.6 cm x 12.5 cm) ", 35)
    m_PaperSize.Set("封筒 C3 (32.4 cm x 45.8 cm) ", 29)
    m_PaperSize.Set("封筒 C4 (22.9 cm x 32.4 cm) ", 30)
    m_PaperSize.Set("封筒 C5 (16.2 cm x 22.9 cm) ", 28)
    m_PaperSize.Set("封筒 C6 (11.4 cm x 16.2 cm) ", 31)
    m_PaperSize.Set("封筒 C65 (11.4 cm x 22.9 cm) ", 32)
    m_PaperSize.Set("封筒 (11 cm x 23 cm) ", 36)
    m_PaperSize.Set("封筒 (3-5/8 x 6-1/2 インチ) ", 38)
    m_PaperSize.Set("封筒 DL (11 cm x 22 cm) ", 27)
    m_PaperSize.Set("封筒モナーク (3-7/8 x 7-1/2 インチ) ", 37)
    m_PaperSize.Set("C シート ", 24)
    m_PaperSize.Set("D シート ", 25)
    m_PaperSize.Set("E シート ", 26)
    m_PaperSize.Set("German Legal Fanfold (8-1/2 x 13 インチ) ", 41)
    m_PaperSize.Set("U.S. Standard Fanfold (14-7/8 x 11 インチ) ", 39)
    m_PaperSize.Set("ノート (8 1/2 x 11 インチ) ", 18)
    m_PaperSize.Set("ステートメント (5 1/2 x 8 1/2 インチ) ", 6)
    m_PaperSize.Set("ユーザー設定 ", 256)
    m_PaperSize.Set("German Standard Fanfold (8-1/2 x 12 インチ) ", 40)
    m_PaperSize.Set("フォリオ (8 1/2 x 13 インチ) ", 14)
    m_PaperSize.Set("レター (小型) (8 1/2 x 11 インチ) ", 2)
    m_PaperSize.Set("カート (21.5 cm x 27.5 cm) ", 15)
    m_PaperSize.Set("タブロイド (11 x 17 インチ)  ", 3)
    Return True
  End Function

  ''' <summary>
  ''' 用紙サイズコレクション生成
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks>
  ''' Word
  ''' </remarks>
  Private Function setWordPaperSize()

    If m_PaperSize Is Nothing Then
      m_PaperSize = New System.Collections.Specialized.NameValueCollection()
    End If

    ' This is the same blank entry as in the Excel table, so both hosts offer an empty choice
    ' coded "-1".
    m_PaperSize.Set("", -1)
    m_PaperSize.Set("レター (8 1/2 x 11 インチ) ", 2)
    m_PaperSize.Set("レター (小型) (8 1/2 x 11 インチ) ", 3)
    m_PaperSize.Set("レジャ (17 x 11 インチ) ", 19)
    m_PaperSize.Set("リーガル (8 1/2 x 14 インチ) ", 4)
    m_PaperSize.Set("エグゼクティブ (7 1/2 x 10 1/2 インチ) ", 5)

    ' The Word labels give metric sizes in mm while the Excel labels use cm, so the two sets of
    ' keys differ even for the same paper.
    m_PaperSize.Set("A3 (297 mm x 420 mm) ", 6)
    m_PaperSize.Set("A4 (210 mm x 297 mm) ", 7)
    m_PaperSize.Set("A4 (小型) (210 mm x 297 mm) ", 8)
    m_PaperSize.Set("A5 (148 mm x 210 mm) ", 9)
    m_PaperSize.Set("B4 (250 mm x 354 mm) ", 10)
    m_PaperSize.Set("B5 (182 mm x 257 mm) ", 11)

    m_PaperSize.Set("10 x 14 インチ ", 0)
    m_PaperSize.Set("11 x 17 インチ ", 1)
    m_PaperSize.Set("C シート ", 12)
    m_PaperSize.Set("D シート ", 13)
    m_PaperSize.Set("E シート ", 14)

    m_PaperSize.Set("封筒 9 号 (3 7/8 x 8 7/8 インチ) ", 24)
    m_PaperSize.Set("封筒 10 号 (4 1/8 x 9 1/2 インチ) ", 25)
    m_PaperSize.Set("封筒 11 号 (4 1/2 x 10 3/8 インチ) ", 26)
    m_PaperSize.Set("封筒 12 号 (4 1/2 x 11 インチ) ", 27)
    m_PaperSize.Set("封筒 14 号 (5 x 11 1/2 インチ) ", 28)
    m_PaperSize.Set("封筒 B4 (250 mm x 353 mm) ", 29)
    m_PaperSize.Set("封筒 B5 (176 mm x 250 mm) ", 30)
    m_PaperSize.Set("封筒 B6 (176 mm x 125 mm) ", 31)
    m_PaperSize.Set("封筒 C3 (324 mm x 458 mm) ", 32)
    m_PaperSize.Set("封筒 C4 (229 mm x 324 mm) ", 33)
    m_PaperSize.Set("封筒 C5 (162 mm x 229 mm) ", 34)
    m_PaperSize.Set("封筒 C6 (114 mm x 162 mm) ", 35)
    m_PaperSize.Set("封筒 C65 (114 mm x 229 mm) ", 36)
    m_PaperSize.Set("封筒 DL (110 mm x 220 mm) ", 37)
    m_PaperSize.Set("封筒 (110 mm x 230 mm) ", 38)
    m_PaperSize.Set("封筒 (3-5/8 x 6-1/2 インチ) ", 40)
    m_PaperSize.Set("封筒モナーク (3-7/8 x 7-1/2 インチ) ", 39)

    m_PaperSize.Set("ノート (8 1/2 x 11 インチ) ", 20)
    m_PaperSize.Set("フォリオ (8 1/2 x 13 インチ) ", 18)
    m_PaperSize.Set("ステートメント (5 1/2 x 8 1/2 インチ) ", 22)
    m_PaperSize.Set("タブロイド (11 x 17 インチ)  ", 23)
    m_PaperSize.Set("カート (215 mm x 275 mm) ", 21)

    m_PaperSize.Set("German Legal Fanfold (8-1/2 x 13 インチ) ", 15)
    m_PaperSize.Set("German Standard Fanfold (8-1/2 x 12 インチ) ", 16)
    m_PaperSize.Set("U.S. Standard Fanfold (14-7/8 x 11 インチ) ", 17)
    m_PaperSize.Set("ユーザー設定 ", 41)
    Return True
  End Function
#End Region

#Region "changeview..."
  ''' <summary>
  ''' 座標位置変更
  ''' </summary>
  ''' <param name="iStoryType"></param>
  ''' <param name="oDocu"></param>
  ''' <remarks></remarks>
  Public Sub ChangeView(ByVal iStoryType As Integer, ByVal oDocu As Word.Document)
    Try
      ' Cases 6, 7 and 10 all seek the current page's header, and 8, 9 and 11 all seek its footer,
      ' so Word picks which of the page's headers or footers is shown. Case 5 goes back to the
      ' main text, and any unlisted number changes nothing.
      Select Case iStoryType

          '本文
        Case 1
          ' Every case except 4 sets the split and switches to print layout before setting
          ' SeekView, because header and footer seeking is done from print layout.
          oDocu.ActiveWindow.SplitVertical = 100
          oDocu.ActiveWindow.View.Type = Word.WdViewType.wdPrintView
          oDocu.ActiveWindow.View.SeekView = Word.WdSeekView.wdSeekMainDocument
          '脚注
        Case 2
          oDocu.ActiveWindow.SplitVertical = 100
          oDocu.ActiveWindow.View.Type = Word.WdViewType.wdPrintView
          oDocu.ActiveWindow.View.SeekView = Word.WdSeekView.wdSeekFootnotes
          '文末脚注
        Case 3
          oDocu.ActiveWindow.SplitVertical = 100
          oDocu.ActiveWindow.View.Type = Word.WdViewType.wdPrintView
          oDocu.ActiveWindow.View.SeekView = Word.WdSeekView.wdSeekEndnotes
        Case 6
          oDocu.ActiveWindow.SplitVertical = 100
          oDocu.ActiveWindow.View.Type = Word.WdViewType.wdPrintView
          oDocu.ActiveWindow.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader
        Case 7
          oDocu.ActiveWindow.SplitVertical = 100
          oDocu.ActiveWindow.View.Type = Word.WdViewType.wdPrintView
          oDocu.ActiveWindow.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader
        Case 10
          oDocu.ActiveWindow.SplitVertical = 100
          oDocu.ActiveWindow.View.Type = Word.WdViewType.wdPrintView
          oDocu.ActiveWindow.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader
        Case 8
          oDocu.ActiveWindow.SplitVertical = 100
          oDocu.ActiveWindow.View.Type = Word.WdViewType.wdPrintView
          oDocu.ActiveWindow.View.SeekView = Word.WdSeekView.wdSeekCurrentPageFooter
        Case 9
          oDocu.ActiveWindow.SplitVertical = 100
          oDocu.ActiveWindow.View.Type = Word.WdViewType.wdPrintView
          oDocu.ActiveWindow.View.SeekView = Word.WdSeekView.wdSeekCurrentPageFooter
        Case 11
          oDocu.ActiveWindow.SplitVertical = 100
          oDocu.ActiveWindow.View.Type = Word.WdViewType.wdPrintView
          oDocu.ActiveWindow.View.SeekView = Word.WdSeekView.wdSeekCurrentPageFooter
        Case 4
          ' The comments pane is opened, in normal view, only when it is not already shown, so
          ' calling again leaves an open pane and the current view unchanged.
          If oDocu.ActiveWindow.View.SplitSpecial <> Word.WdSpecialPane.wdPaneComments Then
            oDocu.ActiveWindow.View.Type = Word.WdViewType.wdNormalView
            oDocu.ActiveWindow.View.SplitSpecial = Word.WdSpecialPane.wdPaneComments
          End If
        Case 5
          oDocu.ActiveWindow.SplitVertical = 100
          oDocu.ActiveWindow.View.Type = Word.WdViewType.wdPrintView
          oDocu.ActiveWindow.View.SeekView = Word.WdSeekView.wdSeekMainDocument

      End Select
    Catch ex As Exception
      Throw ex
    End Try
  End Sub

#End Region

#Region "TableName..."

  ''' <summary>
  ''' SetupTableName
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Friend Function GetSetupTableName() As String
    ' An unknown host returns an empty string, and the SQL built from it then names no table.
    Dim strSetTableName As String = Nothing
    Select Case m_ThisApp
      Case APPNAME_EXCEL
        strSetTableName = TABLE_NAME_SETUP_EXCEL
      Case APPNAME_WORD
        strSetTableName = TABLE_NAME_SETUP_WORD
      Case Else
        strSetTableName = ""
    End Select
    Return strSetTableName
  End Function

  ''' <summary>
  ''' FontTableName
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Friend Function GetFontTableName() As String
    Dim strFontTableName As String = Nothing
    Select Case m_ThisApp
      Case APPNAME_EXCEL
        strFontTableName = TABLE_NAME_FONT_EXCEL
      Case APPNAME_WORD
        strFontTableName = TABLE_NAME_FONT_WORD
      Case Else
        strFontTableName = ""
    End Select
    Return strFontTableName
  End Function

  ''' <summary>
  ''' PageTableName
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Friend Function GetPageTableName() As String
    Dim strPageTableName As String = Nothing
    Select Case m_ThisApp
      Case APPNAME_EXCEL
        strPageTableName = TABLE_NAME_PAGE_EXCEL
      Case APPNAME_WORD
        strPageTableName = TABLE_NAME_PAGE_WORD
      Case Else
        strPageTableName = ""
    End Select
    Return strPageTableName
  End Function
#End Region

#Region "setdata..."
  ''' <summary>
  ''' データ取得
  ''' </summary>
  ''' <param name="CriteriaID">選択Key</param>
  ''' <param name="PagedataSet">DataSet</param>
  ''' <remarks></remarks>
  Public Sub SetPagedata(ByVal CriteriaID As Integer, ByRef PagedataSet As DataSet)
    ' This first connection object is only a placeholder; it is replaced by the one from
    ' DataAccess before being opened.
    Dim ConnectionSQLCE As New SqlCeConnection
    Dim sqlCE As New DataAccess(m_ConnectionDB)
    Dim sqlBuilder As New Text.StringBuilder
    Try
      ' The DataSet is passed ByRef, so a caller may pass Nothing and receive a new DataSet.
      If PagedataSet Is Nothing Then PagedataSet = New DataSet
      ConnectionSQLCE = sqlCE.GetConnection
      ConnectionSQLCE.Open()
      sqlBuilder.Append("select *" & ControlChars.CrLf)
      sqlBuilder.Append("from " + GetPageTableName() + ControlChars.CrLf)
      sqlBuilder.Append("where " + ControlChars.CrLf)
      ' CriteriaID is an Integer, so the text inserted here can only be digits and an optional
      ' sign.
      sqlBuilder.Append("CriteriaID = " + CStr(CriteriaID) & ControlChars.CrLf)

      Using da As New SqlCeDataAdapter(sqlBuilder.ToString, ConnectionSQLCE)
        da.Fill(PagedataSet)
      End Using
      ' If no row matches, the caller's variable is set to Nothing, so callers must check for
      ' Nothing rather than for an empty table. Tables(0) is the first table, which may be an
      ' earlier one if the caller passed a DataSet that already had tables.
      If PagedataSet.Tables(0).Rows.Count <= 0 Then
        PagedataSet = Nothing
      End If
      ConnectionSQLCE.Close()
    Catch ex As Exception
      MessageBox.Show("Utility 692 " & ex.Message)
      Throw ex
    Finally
      sqlBuilder = Nothing
      ' Close is repeated in Finally so the connection is also closed when the query throws;
      ' calling Close on an already closed connection has no effect.
      ConnectionSQLCE.Close()
      ConnectionSQLCE = Nothing
      sqlCE = Nothing
    End Try
  End Sub

  ''' <summary>
  ''' データ取得
  ''' </summary>
  ''' <param name="CriteriaID">選択Key</param>
  ''' <param name="FontdataSet">DataSet</param>
  ''' <remarks></remarks>
  Public Sub SetFontdata(ByVal CriteriaID As Integer, ByRef FontdataSet As DataSet)
    Dim ConnectionSQLCE As New SqlCeConnection
    Dim sqlCE As New DataAccess(m_ConnectionDB)
    Dim sqlBuilder As New Text.StringBuilder
    Try
      If FontdataSet Is Nothing Then FontdataSet = New DataSet
      ConnectionSQLCE = sqlCE.GetConnection
      ConnectionSQLCE.Open()
      ' Only these four columns are selected, unlike the select * used for page data.
      sqlBuilder.Append("select FontID, FontName, FontSize, FontColor" & ControlChars.CrLf)
      sqlBuilder.Append("from " + GetFontTableName() + ControlChars.CrLf)
      sqlBuilder.Append("where " + ControlChars.CrLf)
      sqlBuilder.Append("CriteriaID = " + CStr(CriteriaID) & ControlChars.CrLf)

      Using da As New SqlCeDataAdapter(sqlBuilder.ToString, ConnectionSQLCE)
        da.Fill(FontdataSet)
      End Using
      ' As in SetPagedata, an empty result replaces the caller's DataSet with Nothing.
      If FontdataSet.Tables(0).Rows.Count <= 0 Then
        FontdataSet = Nothing
      End If

      ConnectionSQLCE.Close()
    Catch ex As Exception
      MessageBox.Show("Utility 754 " & ex.Message)
      Throw ex
    Finally
      sqlBuilder = Nothing
      ConnectionSQLCE.Close()
      ConnectionSQLCE = Nothing
      sqlCE = Nothing
    End Try
  End Sub

  ''' <summary>
  ''' レジストリ取得
  ''' </summary>
  ''' <param name="id">選択Key</param>
  ''' <param name="Name">名称</param>
  ''' <param name="Condition">状態</param>
  ''' <param name="FontPage">0 = フォント // PageSetupDefine = 1</param>
  ''' <remarks></remarks>
  Public Sub SetCriteriadata(ByRef id As Integer, ByRef Name As String, ByRef Condition As Integer, ByVal FontPage As Integer)
    Dim sqlCE As New DataAccess(m_ConnectionDB)
    Dim datareader As SqlCeDataReader
    Dim sqlBuilder As New Text.StringBuilder
    Dim sqlCommand As New SqlCeCommand
    Dim nID As String = String.Empty
    Try
      ' id and Name are reset first, so an early exit or a missing row leaves id at -1 and Name at
      ' Nothing. Condition keeps whatever value the caller passed in.
      id = -1
      Name = Nothing

      '選択レジストリキー
      Dim sKeyname As String
      If m_ThisApp = APPNAME_EXCEL Then
        sKeyname = My.Settings.XLselectid
      Else
        sKeyname = My.Settings.WDselectid
      End If
      Dim RegistryKey As RegistryKey = Registry.CurrentUser.OpenSubKey(My.Resources.RKEYNAME)
      ' The selected ID comes from the current host's value in the user registry; Initialize
      ' blanks this value when it forces the database back to local.
      nID = RegistryKey.GetValue(sKeyname)
      RegistryKey.Close()
      ' An empty ID means nothing is selected, so the method exits before any database work.
      If nID = "" Then
        Exit Sub
      End If

      sqlCommand = sqlCE.GetCommand
      ' 0 reads the FontSizeDefine column into Condition, and any other value reads
      ' PageSetupDefine.
      If FontPage = 0 Then '0 = FontSizeDefine                   以外　= PageSetupDefine
        sqlBuilder.Append("select CriteriaID, CriteriaName, FontSizeDefine" & ControlChars.CrLf)
      Else
        sqlBuilder.Append("select CriteriaID, CriteriaName, PageSetupDefine" & ControlChars.CrLf)
      End If

      sqlBuilder.Append("from " + GetSetupTableName() & ControlChars.CrLf)
      ' The round trip through CInt ensures only a number goes into the SQL. For example, "3"
      ' gives "where CriteriaID = 3", while non-numeric registry text throws and goes to the
      ' Catch.
      sqlBuilder.Append("where CriteriaID = " & CStr(CInt(nID)) & ControlChars.CrLf)
      sqlCommand.CommandText = sqlBuilder.ToString
      datareader = sqlCommand.ExecuteReader

      ' Only the first row is used, because the loop exits after one read.
      While datareader.Read
        id = CInt(datareader.Item("CriteriaID"))
        Name = CStr(datareader.Item("CriteriaName"))
        If FontPage = 0 Then
          Condition = CInt(datareader.Item("FontSizeDefine"))
        Else
          Condition = CInt(datareader.Item("PageSetupDefine"))
        End If
        Exit While
      End While
      sqlCE.CloseConnection(sqlCommand)
    Catch ex As Exception
      MessageBox.Show("Utility  980 " & CStr(FontPage))
      Throw ex
    Finally
      datareader = Nothing
      sqlBuilder = Nothing
      ' The connection is closed again only when the command has one.
      If sqlCommand.Connection IsNot Nothing Then sqlCE.CloseConnection(sqlCommand)
      sqlCommand = Nothing
      sqlCE = Nothing
    End Try
  End Sub
#End Region

#Region "showdialog..."
  ''' <summary>
  ''' ファイルダイアログ表示
  ''' </summary>
  ''' <param name="strFileName">ファイル名</param>
  ''' <param name="strFilePath">フォルダパス</param>
  ''' <param name="strFileFilter">ファイルタイプ指定</param>
  ''' <param name="strTitle">ダイアログタイトル</param>
  ''' <returns>ファイルパス[C:\xxx\xxx.xlx]</returns>
  ''' <remarks></remarks>
  Public Function ShowFileDialog(ByVal strFileName As String, ByVal strFilePath As String, ByVal strFileFilter As String, ByVal strTitle As String, Optional ByVal nDialogType As Integer = DIALOG_OPEN) As String
    ' This is typed as Object so one late-bound With block can set properties on either dialog
    ' type.
    Dim fileDialog As Object
    Dim strFileSelect As String = String.Empty
    Try
      'ファイルダイアログー
      If DIALOG_SAVEAS = nDialogType Then
        fileDialog = New SaveFileDialog
      Else
        fileDialog = New OpenFileDialog
      End If
      With fileDialog
        .FileName = strFileName                   '検出ファイル名表示
        .InitialDirectory = strFilePath           'デフォルトフォル
        .Filter = strFileFilter                   '選択ファイルフィルタ表示
        .FilterIndex = 1                          'フィルタインデックス
        .Title = strTitle                         'フォルダダイアログタイトル
        .RestoreDirectory = True                  'ダイアログを閉じる前に、現在のディレクトリを復元
        .CheckPathExists = True                   '存在しないパスが指定されたときに警告を表
        ' OverwritePrompt is set only for saving and CheckFileExists only for opening, because
        ' each property belongs to only one of the two dialog classes.
        If DIALOG_SAVEAS = nDialogType Then
          .OverwritePrompt = True                 ''すでに存在するファイル名  警告
        End If
        If DIALOG_OPEN = nDialogType Then
          .CheckFileExists = True                 '存在しないファイルの名前が指定されたとき
        End If
      End With

      ' Any result other than OK, such as Cancel, leaves the returned path as an empty string.
      If DialogResult.OK = fileDialog.ShowDialog() Then
        strFileSelect = fileDialog.FileName
      End If
    Catch ex As Exception
      Throw ex
    Finally
      fileDialog = Nothing
      ' The return value is set through the function name inside Finally, so it holds the chosen
      ' path or an empty string.
      ShowFileDialog = strFileSelect
    End Try
  End Function
#End Region

End Class
