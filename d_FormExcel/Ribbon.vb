' Supplies Excel's custom ribbon and routes its button clicks. Office obtains the ribbon markup
' through GetCustomUI, which reads it from an embedded resource. Ribbon_Load then keeps the ribbon
' interface and clears the shared font and color tables. ribbon_onAction dispatches on the clicked
' control's Id, checking the trial license before every action except the version dialog. It
' records the running action in m_Execute, which is put back to idle after each click, whether
' that click succeeds or throws. LoadImage gives every control the same icon.
Imports System
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.Office
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop
Imports welsaVan

''' <summary>
''' ComVisible is required because Office reaches GetCustomUI and the ribbon callbacks through COM.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> Public Class Ribbon
    Implements Microsoft.Office.Core.IRibbonExtensibility

    '*****************************************************************************
    '*
    '* 機能      : 変数定義
    '*
    '*****************************************************************************
    '*メンバー変数***************************************************************************
    Private m_oUtility As Utility = Utility.GetInstance()
    ''' <summary>
    ''' Set in Ribbon_Load from the interface Office passes in.
    ''' </summary>
    Private m_ribbon As Microsoft.Office.Core.IRibbonUI

    ''' <summary>
    ''' Matched without regard to case against the assembly's manifest resource names in
    ''' GetResourceText.
    ''' </summary>
    Const XML_RIBBON As String = "d_FormExcel.Ribbon.xml"   '   Ribbon 定義ファイル名

    ''' <summary>
    ''' Shared fields belong to the class rather than an instance, so every Ribbon object sees one
    ''' set of values; Ribbon_Load sets this counter to 0.
    ''' </summary>
    Public Shared DGridCount As Integer                     '   データグリッドのカウンタ
    ''' <summary>
    ''' Each of these tables is declared with upper bound 100, so it holds 101 entries, indexes 0
    ''' through 100.
    ''' </summary>
    Public Shared CheckBox(100) As Boolean                   '   データグリッドへのチェック情報
    Public Shared Fontnametbl(100) As String                '   フォント名
    Public Shared Colortbl(100) As System.Drawing.Color     '   フォント色
    Public Shared ColorNotbl(100) As Integer                '   色情報

    '
    '*定数***********************************************************************************
    Const EXE_NUM_IDLE As Integer = 0                   '   未動作
    Const EXE_NUM_VERSION As Integer = 1                '   バージョン情報
    Const EXE_NUM_SELECT_SETTING As Integer = 2         '   フォントチェック設定
    Const EXE_NUM_FONT_CHECK As Integer = 3
    Const EXE_NUM_FONT_CHECK_ALL As Integer = 4
    Const EXE_NUM_PAGE_CHECK As Integer = 5
    Const EXE_NUM_FONT_CHECK2 As Integer = 6
    Const EXE_NUM_SETUP As Integer = 7
    Const EXE_NUM_PROPERTY As Integer = 8
    Const EXE_NUM_PAGE_CHECK2 As Integer = 9
    '
    Private m_Execute As Integer = EXE_NUM_IDLE         '   実行種別
    Private Property _Execute() As Integer
        Get
            Return m_Execute
        End Get
        Set(ByVal value As Integer)
            m_Execute = value
        End Set
    End Property


    '*****************************************************************************
    '*
    '* クラス      : Ribbon
    '*
    '* 機能        : RibbonXMLのロードメソッド
    '*
    '* 引数      : なし
    '*
    '* 戻り値    : String XML情報
    '*
    '*****************************************************************************
    Public Function GetCustomUI(ByVal ribbonID As String) As String Implements Microsoft.Office.Core.IRibbonExtensibility.GetCustomUI
        ' Returns Nothing when no embedded resource has this name; ribbonID is not consulted, so
        ' every ribbon type gets the same markup.
        Return GetResourceText(XML_RIBBON)
    End Function

    '*****************************************************************************
    '*
    '* クラス      : Ribbon
    '*
    '* 機能        : RibbonXMLの読み込み完了時処理
    '*
    '* 引数      : なし
    '*
    '* 戻り値    : なし
    '*
    '*****************************************************************************
    Public Sub Ribbon_Load(ByVal ribbonUI As Microsoft.Office.Core.IRibbonUI)
        Me.m_ribbon = ribbonUI

        ' The loop stops at 99, so index 100 of each table and all of CheckBox keep their values.
        Dim i As Integer                                                    '   ループカウンタ

        '   データグリッドのカウンタを初期化
        DGridCount = 0
        '
        For i = 0 To 99
            ' フラグクリア
            Colortbl(i) = Color.Empty
            ' Entries 0 to 99 of the color, color number and font name tables are emptied each
            ' time the ribbon loads, discarding values left in these shared tables.
            ColorNotbl(i) = 0
            Fontnametbl(i) = String.Empty
        Next
    End Sub

    '*****************************************************************************
    '*
    '* クラス      : Ribbon
    '*
    '* 機能        : 各ボタンクリック時メソッド
    '*
    '* 引数      : Office.IRibbonControl
    '*
    '* 戻り値    : なし
    '*
    '*****************************************************************************
    Public Sub ribbon_onAction(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Try
            Select Case (_Execute)
                Case EXE_NUM_IDLE
                    ' control.Id is the id given to the button in the ribbon markup; each Case
                    ' below handles one button, and an id with no Case leaves the state idle.
                    Select Case (control.Id)
                        Case "VersionBtn"                                                  '   バージョン情報ボタン

                            ' The version dialog is the only action here that runs without the
                            ' license check.
                            _Execute = EXE_NUM_VERSION
                            ' バージョン情報表示のメッセージボックスを表示
                            Dim vf As VersionForm = New VersionForm()
                            vf.ShowDialog()
                            vf.Dispose()

                        Case "SelectForm"                                                  ' フォントチェック設定ボタン

                            ' ライセンスステータスのチェック
                            If (m_oUtility.isTrialLimit() = False) Then
                                ' トライアル使用不可のエラーメッセージを表示
                                m_oUtility.LicenseError()
                                ' Exit Select leaves only the inner Select; the state is still
                                ' idle, so nothing else runs and the reset code below changes
                                ' nothing.
                                Exit Select
                            End If
                            ' The state is set before the modal dialog opens and stays non-idle
                            ' until the dialog closes and control returns here.
                            _Execute = EXE_NUM_SELECT_SETTING
                            Dim sf As SelectForm = New SelectForm()
                            sf.ShowDialog()
                            sf.Dispose()

                        Case "FontChkBtn"                                                   ' フォントチェックボタン

                            ' ライセンスステータスのチェック
                            If (m_oUtility.isTrialLimit() = False) Then
                                ' トライアル使用不可のエラーメッセージを表示
                                m_oUtility.LicenseError()
                                Exit Select
                            End If
                            _Execute = EXE_NUM_FONT_CHECK
                            ' The constructor argument, 1 here and 2 for AllFontChkBtn, is the
                            ' only difference between the two font check buttons' calls.
                            Dim fontCheck As New FontCheck(1)
                            fontCheck.FontCheckControl()
                            fontCheck.Dispose()

                        Case "AllFontChkBtn"                                                ' 全体フォントチェックボタン

                            ' ライセンスステータスのチェック
                            If (m_oUtility.isTrialLimit() = False) Then
                                ' トライアル使用不可のエラーメッセージを表示
                                m_oUtility.LicenseError()
                                Exit Select
                            End If
                            _Execute = EXE_NUM_FONT_CHECK_ALL
                            Dim Allfont As New FontCheck(2)                                  ' フォントチェックを実行
                            Allfont.FontCheckControl()
                            Allfont.Dispose()

                        Case "PageChkBtn"                                                   ' ページ設定ボタン

                            ' ライセンスステータスのチェック
                            If (m_oUtility.isTrialLimit() = False) Then
                                ' トライアル使用不可のエラーメッセージを表示
                                m_oUtility.LicenseError()
                                Exit Select
                            End If
                            _Execute = EXE_NUM_PAGE_CHECK
                            Dim Pagechk As New PageCheck()                                  ' ページ設定を実行
                            Pagechk.PageCheckControl()
                            Pagechk.Dispose()

                        Case "SettingBtn"                                                   ' 設定ボタン

                            ' ライセンスステータスのチェック
                            If (m_oUtility.isTrialLimit() = False) Then
                                ' トライアル使用不可のエラーメッセージを表示
                                m_oUtility.LicenseError()
                                Exit Select
                            End If
                            _Execute = EXE_NUM_SETUP
                            Dim setupform As New SetUpForm()
                            setupform.ShowDialog()
                            setupform.Dispose()

                        Case "PageChk2Btn"                                                  ' ページ設定(アドイン版)
                            ' ライセンスステータスのチェック
                            If (m_oUtility.isTrialLimit() = False) Then
                                ' トライアル使用不可のエラーメッセージを表示
                                m_oUtility.LicenseError()
                                Exit Select
                            End If
                            _Execute = EXE_NUM_PAGE_CHECK2
                            ' A new PagechkExcel is made on every click: it builds its form when
                            ' constructed and disposes it at the end of PagechkExcelControl, so
                            ' one instance can show its list only once.
                            Dim Pagechk2 As New PagechkExcel()                                  ' ページ設定を実行（アドイン版）
                            Pagechk2.PagechkExcelControl()

                        Case "FontChk2Btn"                                                   ' フォントチェックボタン(アドイン版)
                            ' ライセンスステータスのチェック
                            If (m_oUtility.isTrialLimit() = False) Then
                                ' トライアル使用不可のエラーメッセージを表示
                                m_oUtility.LicenseError()
                                Exit Select
                            End If
                            _Execute = EXE_NUM_FONT_CHECK2
                            Dim fontCheck As New FontchkExcel()
                            fontCheck.FontchkExcelControl()

                        Case "PropertyBtn"
                            '   ライセンスステータスのチェック
                            If (m_oUtility.isTrialLimit() = False) Then
                                '   トライアル使用不可のエラーメッセージを表示
                                m_oUtility.LicenseError()
                                Exit Select
                            End If
                            _Execute = EXE_NUM_PROPERTY

                            ' Opens Excel's own built-in Properties dialog; no form of this add-in
                            ' is involved.
                            Globals.ThisAddIn.Application.Dialogs(Excel.XlBuiltInDialog.xlDialogProperties).Show()
                        Case Else
                            ' 各種Ribbon操作中でも可能なものについてはfalse
                            _Execute = EXE_NUM_IDLE
                    End Select

            End Select

            ' メニューロックの解除
            If (_Execute <> EXE_NUM_IDLE) Then
                ' Returns to idle after a normal finish; the Finally block repeats this, so an
                ' exception thrown by any action also leaves the state idle and the next click can
                ' run.
                _Execute = EXE_NUM_IDLE
            End If

        Catch ex As Exception
            ' The exception goes on to the caller after the Finally block has reset the state.
            Throw ex
        Finally
            ' メニューロックの解除
            If (_Execute <> EXE_NUM_IDLE) Then
                _Execute = EXE_NUM_IDLE
            End If
        End Try
    End Sub

    '*****************************************************************************
    '*
    '* クラス      : Ribbon
    '*
    '* 機能        : リボンのイメージを作成する
    '*
    '* 引数      : String - リソース名
    '*
    '* 戻り値    : System.Drawing.Bitmap - ビットマップイメージ
    '*
    '*****************************************************************************
    Public Function LoadImage(ByVal imageName As String) As System.Drawing.Bitmap
        ' imageName is not used, so every control gets the same icon. Each call returns a new
        ' Bitmap copy; the bitmap it is copied from is released.
        Using icon As System.Drawing.Bitmap = My.Resources.welsaVan.ToBitmap
            ' The returned Bitmap is handed to Office; this method keeps no reference to it.
            Return New System.Drawing.Bitmap(icon)
        End Using
    End Function

    '*****************************************************************************
    '*
    '* クラス      : Ribbon
    '*
    '* 機能        : リソースからテキストを読み込む
    '*
    '* 引数      : String - リソース名
    '*
    '* 戻り値    : 読み込んだテキスト
    '*
    '*****************************************************************************
    Private Shared Function GetResourceText(ByVal resourceName As String) As String
        ' Resource names are listed from the assembly running this code, and each is compared in
        ' turn with the requested name.
        Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim resourceNames() As String = asm.GetManifestResourceNames()
        Dim i As Integer
        For i = 0 To resourceNames.Length - 1
            ' The comparison is ordinal and ignores case, so a name differing only in letter case
            ' still matches.
            If String.Compare(resourceName, resourceNames(i), StringComparison.OrdinalIgnoreCase) = 0 Then
                ' Using closes the reader, and with it the resource stream, when the method
                ' returns.
                Using resourceReader As IO.StreamReader = New IO.StreamReader(asm.GetManifestResourceStream(resourceNames(i)))
                    If resourceReader IsNot Nothing Then
                        Return resourceReader.ReadToEnd()
                    End If
                End Using
            End If
        Next
        ' Reached when no name matched; GetCustomUI passes this Nothing on unchanged.
        Return Nothing
    End Function


End Class
