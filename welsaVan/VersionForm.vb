' Shows a version dialog. On load it reads the installed edition from a registry value under
' HKEY_LOCAL_MACHINE and shows it with the product name, version, company and link text taken from
' resources. Its buttons close the dialog, open the help file from the application data folder, or
' open the company web address. The Utility instance supplies the folder path and the license
' flag.
Imports Microsoft.Win32

Public Class VersionForm
    Private m_oUtility As Utility
    Const HELP_FILE As String = "welsaVan.chm"

    Public Sub New()
        ' InitializeComponents() 呼出の前に発生する初期化およびコードをここに追加します。
        m_oUtility = Utility.GetInstance()
        Try
            ' この呼び出しは Windows フォーム デザイナで必要です。
            InitializeComponent()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '-----------------------------------------------------------------------
    ' [機能]OKボタンクリック時の処理
    '-----------------------------------------------------------------------
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Try
            Me.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub HelpDocButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpDocButton.Click
        Try

            ' No separator is inserted, so _AppDataFolder must end with one for the help path to
            ' resolve.
            Process.Start(m_oUtility._AppDataFolder & HELP_FILE)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub VersionForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim reg As Microsoft.Win32.RegistryKey
            Dim regValue As String
            Dim strReg As Object = m_oUtility.isTrialLimit()
            ' This text stays when the registry value matches none of the three known edition
            ' codes, including when the value is absent.
            Dim strRegType As String = "違法です"
            'ソフトウェアの寿命の取得
            reg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(My.Resources.RKEYNAME)
            regValue = reg.GetValue(My.Settings.EError)
            reg.Close()

            ' A missing value comes back as Nothing, which VB string comparison treats as empty.
            If regValue = My.Resources.REG_APPTYPE_STD Then
                strRegType = My.Resources.APP_TYPE_STD
            ElseIf regValue = My.Resources.REG_APPTYPE_ADMIN Then
                strRegType = My.Resources.APP_TYPE_NT_ADMIN
            ElseIf regValue = My.Resources.REG_APPTYPE_CLIENT Then
                strRegType = My.Resources.APP_TYPE_NT_CLIENT
            End If

            '体験版か製品版かそれにより表示するバージョンを変える
            If m_oUtility.LICENSE_TYPE = False Then
                'ソフトウェアのバージョン
                lblVer.Text = My.Resources.APP_VERSION & " (10日" & My.Resources.APP_TYPE_TRIAL & ")"
            Else
                'ソフトウェアのバージョン
                lblVer.Text = My.Resources.APP_VERSION
            End If
            ' タイトル
            lblType.Text = strRegType

            'ソフトウェアの名前
            lblProduct.Text = My.Resources.PRODUCT_NAME

            '会社名
            lblCompany.Text = My.Resources.COMPANY_NAME

            '会社のURL
            lblUrl.Text = "URL:" & My.Resources.COMPANY_URL

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub lblUrl_LinkClicked(ByVal sender As Object, _
                            ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
                            Handles lblUrl.LinkClicked
        Try
            ' The link is marked as visited before launching, so its colour changes even if
            ' starting the browser fails.
            lblUrl.LinkVisited = True
            System.Diagnostics.Process.Start(My.Resources.COMPANY_URL)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
