' Drives welsaVan's template dialogs on a settings file that FreshStart rebuilds for each test,
' clicking their buttons with PerformClick and answering the message boxes they open through a
' DialogAnswerer, which takes its answers strictly in order. Test rows go in through Template and
' Insert, each on a connection of its own, and results are read back through Rows (a data adapter
' fill of the local file) and UserValue (the current user's registry key). Each test compares the
' list of dialog texts the answerer met, so the order of answers must follow the order of clicks
' exactly.
Imports System.IO
Imports System.Data.SqlServerCe
Imports Microsoft.Win32
Imports welsaVan

''' <summary>
''' welsaVan's template jobs run through the dialogs' own code on a settings file filled here,
''' answering their messages as a user would; then the rows and registry values they left.
''' </summary>
Public Class WelsaVanTests
    ''' <summary>
    ''' The tests start welsaVan as the Excel add-in.
    ''' </summary>
    Private Shared ReadOnly XL As String = Utility.APPNAME_EXCEL

    <Fact>
    Public Sub SelectFormStoresTheChosenTemplate()
        FreshStart(XL)
        ' A second template makes the combo box hold more than one choice.
        Template("様式A")
        Dim idB As Integer = Template("様式B")
        Using f As New SelectForm
            f.Show()
            Assert.Equal("様式を選択してください。", Ctl(Of Label)(f, "lblForm").Text)
            ' Only setting the selected item, with no button pressed, is enough to store the name
            ' and its id in the user key, as the checks after the form closes show.
            Ctl(Of ComboBox)(f, "cmbForm").SelectedItem = "様式B"
        End Using
        Assert.Equal({"様式B", CStr(idB)}, {UserValue("XLselectform"), UserValue("XLselectid")})
        Dim id, cond As Integer, name As String = Nothing
        ' id and name come back by reference from the stored choice.
        Utility.GetInstance.SetCriteriadata(id, name, cond, 0)
        Assert.Equal(idB, id)
        Assert.Equal("様式B", name)
    End Sub

    <Fact>
    Public Sub SetUpFormAddsRenamesCopiesAndDeletesTemplates()
        FreshStart(XL)
        Dim idA As Integer = Template("様式A")
        ' A font row and a page row hang on 様式A, so the copy made later can be checked to carry
        ' them.
        Insert(LocalSettingsFile, "insert into xlFont(CriteriaID,FontName,FontSize,FontColor) values(@p0,@p1,@p2,@p3)", idA, "MS 明朝", 10.5, -65536)
        Insert(LocalSettingsFile, "insert into xlPage(CriteriaID,PaperSize,Orientation,TopMargin) values(@p0,@p1,@p2,@p3)", idA, 9, 1, 2.5)
        ' Nine answers, one for each dialog in click order: empty name, too long, duplicate, Yes
        ' to register 様式B, the detail window that opens after registering, no row selected, Yes to
        ' rename, Yes to copy, Yes to delete.
        Using f As New SetUpForm, a As New DialogAnswerer("OK", "OK", "OK", "Yes", "様式選択に戻る", "OK", "Yes", "Yes", "Yes")
            f.Show()
            Dim name As TextBox = Ctl(Of TextBox)(f, "txtFormName"), grid As DataGridView = Ctl(Of DataGridView)(f, "DataGridView1")
            Click(f, "btnAddForm")
            ' 51 characters, one over the 50 the message allows.
            name.Text = New String("x"c, 51) : Click(f, "btnAddForm")
            name.Text = "様式A" : Click(f, "btnAddForm")
            name.Text = "様式B" : Click(f, "btnAddForm")
            Click(f, "btnChangeFormName")
            ' Rows follow insertion order, so row 1 is 様式B and becomes 様式C; the copy of row 0 is
            ' appended, so row 1 is still 様式C when it is deleted.
            grid.Rows(1).Selected = True : name.Text = "様式C" : Click(f, "btnChangeFormName")
            grid.Rows(0).Selected = True : Click(f, "btnCopyForm")
            grid.Rows(1).Selected = True : Click(f, "btnDeleteForm")
            Assert.Equal({"様式名称を入力して下さい。", "様式名称は50文字以内で入力して下さい。", "同じ名称で既に登録済みです。",
                          "新しいチェック様式を登録しますか？", "チェック様式設定_詳細設定", "更新する様式名称を選択してください。",
                          "様式名称を更新してもよろしいですか？", "選択されたチェック様式を『様式Aコピー』という名称でコピーします。" & vbCrLf & "よろしいですか？",
                          "様式Cを削除してもよろしいですか？"}, a.Seen)
        End Using
        ' Ordered by CriteriaID, the copy comes last, so its id is in row 1.
        Dim sets As DataTable = Rows("select CriteriaID, CriteriaName from xlSetName order by CriteriaID")
        Assert.Equal({"様式A", "様式Aコピー"}, sets.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(1))))
        Dim copyID As Integer = CInt(sets.Rows(1)(0))
        Assert.Equal("MS 明朝", Rows("select FontName from xlFont where CriteriaID = " & copyID).Rows(0)(0))
        Assert.Equal(2.5, CDbl(Rows("select TopMargin from xlPage where CriteriaID = " & copyID).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub SetUpFormSwitchesTheSettingsFileAndRefusesOtherFiles()
        FreshStart(XL)
        ' The server file is a copy of the fresh local file and so has its schema; the other file
        ' is plain text.
        Dim server As String = Path.Combine(Path.GetTempPath(), "wv_server.sdf"), other As String = Path.Combine(Path.GetTempPath(), "wv_other.sdf")
        File.Copy(LocalSettingsFile, server, True)
        File.WriteAllText(other, "not a settings file")
        Template("ローカル様式")
        ' サーバ様式 goes only into the server copy, so the grid's first row tells which file the form
        ' is reading.
        Template("サーバ様式", server)
        ' Answers: OK to the prompt shown when index 1 is picked, the server file in its file
        ' dialog, then the plain file in the dialog btnDbChange opens, and OK to its rejection.
        Using f As New SetUpForm, a As New DialogAnswerer("OK", PickFile(server), PickFile(other), "OK")
            f.Show()
            Dim grid As DataGridView = Ctl(Of DataGridView)(f, "DataGridView1")
            Ctl(Of ComboBox)(f, "ComboBox1").SelectedIndex = 1
            Assert.Equal("サーバ様式", grid.Rows(0).Cells(1).Value)
            Assert.Equal({"Optional", server}, {UserValue("XLdblocation"), UserValue("XLoptionalpath")})
            Click(f, "btnDbChange")
            ' After the rejection the stored path still names the server file.
            Assert.Equal(server, UserValue("XLoptionalpath"))
            Ctl(Of ComboBox)(f, "ComboBox1").SelectedIndex = 0
            Assert.Equal("ローカル様式", grid.Rows(0).Cells(1).Value)
            Assert.Equal({"参照する様式設定ファイルを選択して下さい。", "チェック様式ファイルを選択してください", "チェック様式ファイルを選択してください",
                          "『wv_other.sdf』は、チェック様式DBとして使用できません。" & vbCr & vbCr & "別のファイルを選択して下さい。"}, a.Seen)
        End Using
        Assert.Equal("Local", UserValue("XLdblocation"))
    End Sub

    <Fact>
    Public Sub SetUpFormDetailKeepsAllowedFonts()
        FreshStart(XL)
        Dim id As Integer = Template("様式A")
        ' The first installed family is used, so the name exists on any machine.
        Dim font As String = FontFamily.Families(0).Name
        ' Yes to two adds, OK to the refused duplicate, then Yes to update, delete and the size
        ' setting.
        Using f As New SetUpFormDetail(id), a As New DialogAnswerer("Yes", "Yes", "OK", "Yes", "Yes", "Yes")
            f.Show()
            Dim grid As DataGridView = Ctl(Of DataGridView)(f, "DataGridView1"), size As ComboBox = Ctl(Of ComboBox)(f, "cmbSize")
            Ctl(Of ComboBox)(f, "cmbFont").SelectedItem = font
            Ctl(Of TextBox)(f, "txtColor").BackColor = Color.Red
            size.SelectedItem = "10.5" : Click(f, "btnFontAdd")
            size.SelectedItem = "12" : Click(f, "btnFontAdd")
            size.SelectedItem = "10.5" : Click(f, "btnFontAdd")
            ' Row 1 (size 12) becomes 14 and row 0 (10.5) is deleted, leaving the single row
            ' checked below.
            grid.Rows(1).Selected = True : size.SelectedItem = "14" : Click(f, "btnFontUpdate")
            grid.Rows(0).Selected = True : Click(f, "btnFontDelete")
            ' Index 2 of the condition box is what ends up as FontSizeDefine 2.
            Ctl(Of ComboBox)(f, "cmbCond").SelectedIndex = 2 : Click(f, "FontSizeUpdate")
            Assert.Equal({"新しいフォントを登録しますか？", "新しいフォントを登録しますか？", "同じ設定があります。重複登録はできません。",
                          "フォントを更新してもよろしいですか？", font & "を削除してもよろしいですか？", "フォントサイズ設定値を更新してもよろしいですか？"}, a.Seen)
        End Using
        Dim fonts As DataTable = Rows("select FontName, FontSize, FontColor from xlFont")
        ' The colour is stored as its ARGB integer.
        Assert.Equal({font, "14", CStr(Color.Red.ToArgb())}, fonts.Rows.Cast(Of DataRow).Single().ItemArray.Select(Function(v) CStr(v)))
        Assert.Equal(2, CInt(Rows("select FontSizeDefine from xlSetName").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub SetUpFormDetailKeepsAllowedPageSetups()
        FreshStart(XL)
        Dim id As Integer = Template("様式A")
        Using f As New SetUpFormDetail(id), a As New DialogAnswerer("Yes", "Yes", "OK", "Yes", "Yes", "Yes")
            f.Show()
            Dim grid As DataGridView = Ctl(Of DataGridView)(f, "DataGridView2"), print As ComboBox = Ctl(Of ComboBox)(f, "cmbPrint")
            ' The item text, trailing space included, must match the combo's entry exactly.
            Ctl(Of ComboBox)(f, "cmbPaperSize").SelectedItem = "A4 (21 cm x 29.7 cm) "
            Ctl(Of TextBox)(f, "txtTop").Text = "2.5"
            Ctl(Of TextBox)(f, "txtFooter").Text = "0.8"
            print.SelectedItem = "縦" : Click(f, "btnPageAdd")
            print.SelectedItem = "横" : Click(f, "btnPageAdd")
            ' The third add repeats 横 with the same margins and is refused as a duplicate.
            Click(f, "btnPageAdd")
            ' Row 1 (横) gets top margin 3 and row 0 (縦) is deleted, so one row with orientation 2
            ' and top 3 remains.
            grid.Rows(1).Selected = True : Ctl(Of TextBox)(f, "txtTop").Text = "3" : Click(f, "btnPageUpdate")
            grid.Rows(0).Selected = True : Click(f, "btnPageDelete")
            Ctl(Of ComboBox)(f, "cmbCondYohaku").SelectedIndex = 1 : Click(f, "YohakuSizeUpdate")
            Assert.Equal({"新しい使用許可ページ情報を登録しますか？", "新しい使用許可ページ情報を登録しますか？", "同じ設定があります。重複登録はできません。",
                          "使用許可ページ情報を更新しますか？", "A4 (21 cm x 29.7 cm) を削除してもよろしいですか？", "余白のサイズ設定値を更新しますか？"}, a.Seen)
        End Using
        Dim page As DataRow = Rows("select PaperSize, Orientation, TopMargin, BottomMargin, FooterMargin from xlPage").Rows.Cast(Of DataRow).Single()
        ' DBNull maps to "", so the margin left blank compares as empty.
        Assert.Equal({"9", "2", "3", "", "0.8"}, page.ItemArray.Select(Function(v) If(IsDBNull(v), "", CStr(v))))
        Assert.Equal(1, CInt(Rows("select PageSetupDefine from xlSetName").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub VersionFormShowsTheProductAndTheTrialNote()
        FreshStart(XL)
        Using f As New VersionForm
            f.Show()
            Assert.Equal({"welsaVan Pro", "lorroVan", "URL:http://www.vendor.example", "1.0.0 (10日体験版)", "違法です"},
                         {"lblProduct", "lblCompany", "lblUrl", "lblVer", "lblType"}.Select(Function(n) Ctl(Of Label)(f, n).Text))
            Assert.NotNull(Ctl(Of PictureBox)(f, "PictureBox1").Image)
        End Using
        Assert.False(Utility.GetInstance.LICENSE_TYPE)
    End Sub

    ''' <summary>Margin input checks: the message each input gets when a page setup is added.</summary>
    <Theory>
    <InlineData("abc", "数値を入力してください。", "OK")>
    <InlineData("-1", "正数を入力してください。", "OK")>
    <InlineData("1.234", "小数点以下の桁数は2桁までです。", "OK")>
    <InlineData("100.5", "余白の値が大きすぎます。", "OK")>
    <InlineData("2.50", "新しい使用許可ページ情報を登録しますか？", "No")>
    Public Sub MarginInputIsChecked(ByVal margin As String, ByVal message As String, ByVal answer As String)
        FreshStart(XL)
        ' Each bad margin is refused before any confirmation; only the valid 2.50 reaches the
        ' question, and No declines it, so no case adds a row.
        Using f As New SetUpFormDetail(Template("様式A")), a As New DialogAnswerer(answer)
            f.Show()
            Ctl(Of TextBox)(f, "txtLeft").Text = margin
            Click(f, "btnPageAdd")
            Assert.Equal({message}, a.Seen)
        End Using
        Assert.Equal(0, Rows("select * from xlPage").Rows.Count)
    End Sub

    ''' <summary>PrintSetting's SQL literals: null while unset, "." as the decimal point in any culture.</summary>
    <Fact>
    Public Sub PrintSettingGivesSqlLiterals()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE writes decimals with a comma, so the "." expected here shows the literals ignore
        ' the thread culture; Finally puts the culture back for later tests.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim p As New PrintSetting With {._Top = 1.25, ._Left = 0, ._Footer = 2.5}
            Assert.Equal({"1.25", "null", "0", "null", "null", "2.5"}, {p._strTop, p._strBottom, p._strLeft, p._strRight, p._strHeader, p._strFooter})
            ' 2.50 parses to 2.5, so it gives the same literal as the value set directly.
            Assert.Equal(p._strFooter, New PrintSetting With {._Footer = Double.Parse("2.50", Globalization.CultureInfo.InvariantCulture)}._strFooter)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

#Region "helpers"
    ''' <summary>A report with no maximum moves the bar; on cancel the dialog stays until the worker has stopped.</summary>
    <Fact>
    Public Sub ProgressDialogTakesShortReportsAndWaitsForTheWorkerOnCancel()
        ' shown starts at -1 so a tick that never ran fails the check.
        Dim stopped As Boolean, shown As Integer = -1
        Dim work As New ComponentModel.DoWorkEventHandler(
            Sub(s, e)
                Dim bw As ComponentModel.BackgroundWorker = CType(s, ComponentModel.BackgroundWorker)
                ' The first report carries a maximum after the colon; the second has none and must
                ' still move the bar to 3.
                bw.ReportProgress(0, "B:4")
                bw.ReportProgress(3, "B")
                Do Until bw.CancellationPending
                    Threading.Thread.Sleep(20)
                Loop
                ' The worker keeps running after it sees the cancel, so stopped is true after
                ' ShowDialog only if the dialog waited for it.
                Threading.Thread.Sleep(300)
                stopped = True
                e.Cancel = True
            End Sub)
        Using d As New ProgressDialog("進捗", work), t As New Timer With {.Interval = 500}
            AddHandler t.Tick, Sub()
                                   ' Stopping first makes the tick run once: it reads the bar,
                                   ' then presses cancel.
                                   t.Stop()
                                   shown = Ctl(Of ProgressBar)(d, "PB_Book").Value
                                   d.btnCancel.PerformClick()
                               End Sub
            t.Start()
            Assert.Equal(DialogResult.Cancel, d.ShowDialog())
        End Using
        Assert.Equal(3, shown)
        Assert.True(stopped)
    End Sub

    Private Shared Function Template(ByVal name As String, Optional ByVal file As String = Nothing) As Integer
        ' The three flag columns start at 0; the new CriteriaID is returned.
        Return Insert(If(file, LocalSettingsFile), "insert into xlSetName(CriteriaName,Select_Form,FontSizeDefine,PageSetupDefine) values(@p0,0,0,0)", name)
    End Function

    ''' <summary>Runs an insert with its values as @p0, @p1 ... and gives the new ID.</summary>
    Private Shared Function Insert(ByVal file As String, ByVal sql As String, ByVal ParamArray values() As Object) As Integer
        Using cn As New SqlCeConnection With {.ConnectionString = "Data Source=" & file}
            cn.Open()
            Dim cmd As New SqlCeCommand With {.Connection = cn, .CommandText = sql}
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
            cmd.CommandText = "SELECT @@IDENTITY"
            Return CInt(cmd.ExecuteScalar())
        End Using
    End Function

    Private Shared Function Rows(ByVal sql As String) As DataTable
        Dim ds As New DataSet
        Using cn As New SqlCeConnection With {.ConnectionString = "Data Source=" & LocalSettingsFile}
            cn.Open()
            Using da As New SqlCeDataAdapter(sql, cn)
                da.Fill(ds)
            End Using
        End Using
        ' The fill puts the single result set in the first table.
        Return ds.Tables(0)
    End Function

    Private Shared Function UserValue(ByVal name As String) As String
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RKEYNAME)
            ' GetValue gives Nothing for a value not written, and CStr keeps it Nothing.
            Return CStr(key.GetValue(name))
        End Using
    End Function

    Private Shared Function Ctl(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        ' The search covers nested containers; index 0 takes the first match and throws when
        ' nothing matches.
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Sub Click(ByVal f As Form, ByVal button As String)
        ' PerformClick runs the handler at once, so a dialog it opens is answered by the
        ' answerer's timer while the click waits.
        Ctl(Of Button)(f, button).PerformClick()
    End Sub

    ''' <summary>Answers a file dialog: types the path into its file name box and presses Open.</summary>
    Private Shared Function PickFile(ByVal file As String) As Action(Of Form)
        Return Sub(d)
                   Dim all As List(Of Control) = AllControls(d)
                   ' The first combo with an editable text is taken as the file name box.
                   all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                   ' "&" is removed because a mnemonic marker may sit in the button's text.
                   all.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
               End Sub
    End Function

    Private Shared Function AllControls(ByVal parent As Control) As List(Of Control)
        Dim list As New List(Of Control)
        ' Depth first, each control before its children.
        For Each c As Control In parent.Controls
            list.Add(c)
            list.AddRange(AllControls(c))
        Next
        Return list
    End Function
#End Region
End Class
