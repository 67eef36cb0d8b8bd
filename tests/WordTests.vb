Imports System.IO
Imports System.Reflection
Imports System.Data.SqlServerCe
Imports Microsoft.Win32
Imports d_FormWord
Imports Word = Microsoft.Office.Interop.Word

''' <summary>
''' The Word add-in's jobs, called as ribbon_onAction calls them after the add-in's start, on the
''' sample document (two sections, a header with a text box, a field, two revisions, three
''' highlights) and the template 社内標準: ＭＳ 明朝 from 10.5pt, ＭＳ ゴシック from 12pt in red,
''' Century from 10.5pt; pages exactly A4 portrait 35/30/30/30 mm, header 15, footer 17.5 mm.
''' </summary>
Public Class WordTests

    Private Shared app As Word.Application

    ''' <summary>The template, the sample document (changed by edit) opened, the add-in started and its ribbon loaded.</summary>
    Private Shared Function Start(Optional ByVal edit As Func(Of String, String) = Nothing) As Word.Document
        FreshStart(welsaVan.Utility.APPNAME_WORD)
        Exec("insert into wdSetName(CriteriaName,Select_Form,FontSizeDefine,PageSetupDefine) values(@p0,0,0,1)", "社内標準")
        Exec("insert into wdFont(CriteriaID,FontName,FontSize,FontColor) values(1,@p0,10.5,NULL),(1,@p1,12,@p2),(1,'Century',10.5,NULL)", "ＭＳ 明朝", "ＭＳ ゴシック", Color.Red.ToArgb())
        Exec("insert into wdPage(CriteriaID,PaperSize,Orientation,TopMargin,BottomMargin,LeftMargin,RightMargin,HeaderMargin,FooterMargin) values(1,7,0,35,30,30,30,15,17.5)")
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RKEYNAME, True)
            key.SetValue("WDselectid", "1")
        End Using
        Dim dir As String = Path.Combine(Path.GetTempPath(), "WordTests")
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Directory.CreateDirectory(dir)
        Dim xml As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "doc.xml"))
        File.WriteAllText(Path.Combine(dir, "doc.xml"), If(edit Is Nothing, xml, edit(xml)))
        app = New Word.Application()
        app.Documents.Open(Path.Combine(dir, "doc.xml"))
        Dim addIn As New ThisAddIn(app)
        addIn.ThisAddIn_Startup()
        CType(addIn.CreateRibbonExtensibilityObject(), Ribbon).Ribbon_Load(Nothing)
        Return app.ActiveDocument
    End Function

    ''' <summary>Saves the document and gives "text=highlight" for each highlighted run of the saved file.</summary>
    Private Shared Function Marks(ByVal doc As Word.Document) As String()
        doc.Save()
        Return XDocument.Load(doc.FullName).Descendants("r").Where(Function(r) r.@highlight IsNot Nothing).Select(Function(r) r.Value & "=" & r.@highlight).ToArray()
    End Function

    ''' <summary>The title 月次報告書 in one font, 報告書 below the template's at-least 12pt.</summary>
    Private Shared Function MixedSizes(ByVal xml As String) As String
        Return xml.Replace("<r font=""ＭＳ ゴシック"" size=""14"" color=""255"">月次報告書</r>", "<r font=""ＭＳ ゴシック"" size=""14"" color=""255"">月次</r><r font=""ＭＳ ゴシック"" size=""10"" color=""255"">報告書</r>")
    End Function

    <Fact>
    Public Sub FontChkBtn_GoesOnFromTheSelectionAndWrapsToTheTop()
        Dim doc As Word.Document = Start(AddressOf MixedSizes)
        Dim last As Integer = doc.Range().End - 1
        doc.Range(last, last).Select()
        Using a As New DialogAnswerer("Yes", "Yes", "Yes", "Yes", "No")
            Call New FontCheck(1).FontCheckControl()
            Assert.Equal(5, a.Seen.Count)
            Assert.Matches("場所 : ヘッダー・フッター内テキストボックス(.|\n)*：フォント(.|\n)*：v", a.Seen(0))
            Assert.Matches("：サイズ(.|\n)*：版", a.Seen(2))
            Assert.Contains("文章の先頭に戻りフォントチェックを続けますか？", a.Seen(3))
            Assert.Matches("場所 : 本文(.|\n)*：サイズ(.|\n)*：報", a.Seen(4))
        End Using
        Assert.Equal("報", doc.ActiveWindow.Selection.Range.Text)
    End Sub

    <Fact>
    Public Sub AllFontChkBtn_SavesCopiesAndHighlightsEachKind()
        Dim doc As Word.Document = Start(AddressOf MixedSizes)
        doc.Saved = False
        Using a As New DialogAnswerer("Yes", "Yes", "Save", "OK")
            Call New FontCheck(2).FontCheckControl()
            Assert.Contains("今すぐ保存して実行しますか？", a.Seen(0))
            Assert.Contains("18 箇所の違反", a.Seen(3))
            Assert.Contains("違反フォントは以下のとおりです。" & vbCrLf & ChrW(12288) & "Arial", a.Seen(3))
        End Using
        Assert.Equal("ﾌｫﾝﾄﾁｪｯｸ_社内標準 ～ doc.xml", doc.Name)
        ' pink font, yellow size, turquoise colour, bright green field; 社外秘 and 重要 were marked before
        Assert.Equal({"社外秘=6", "v1=5", "版=7", "報告書=7", "PC=5", "重要=7", "12/15=4", "第二章=3", "注記=7"}, Marks(doc))
    End Sub

    <Fact>
    Public Sub AllFontChkBtn_DoesNotRunWithoutACopy()
        Dim doc As Word.Document = Start()
        doc.Saved = False
        Using a As New DialogAnswerer("Yes", "No")
            Call New FontCheck(2).FontCheckControl()
            Assert.Equal(2, a.Seen.Count)
        End Using
        Assert.Equal({"社外秘=6", "版=4", "重要=7"}, Marks(doc))
    End Sub

    <Fact>
    Public Sub PageChkBtn_ShowsTheSectionOutsideTheAllowedSetups()
        Start()
        Using a As New DialogAnswerer("Yes", "No")
            Assert.Equal(300, New PageCheck().Execute())
            Assert.Equal(2, a.Seen.Count)
            Assert.Matches("\[セクション：2 \](.|\n)*B5 \(182 mm x 257 mm\)(.|\n)*：横(.|\n)*上マージン 　\t：25.4 mm(.|\n)*ﾌｯﾀﾏｰｼﾞﾝ 　\t：12.7 mm", a.Seen(0))
            Assert.Contains("文書の先頭に戻りページ設定チェックを続行しますか？", a.Seen(1))
        End Using
    End Sub

    <Fact>
    Public Sub PageChk2Btn_ListsEachSectionAndADoubleClickSelectsIt()
        Dim doc As Word.Document = Start()
        Dim rows As New List(Of String)
        Dim dblClick As New Action(Of Form)(
            Sub(f)
                Dim g As DataGridView = CType(f.Controls.Find("DataGridView6", True)(0), DataGridView)
                rows.AddRange(g.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))))
                GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(g, {New DataGridViewCellEventArgs(0, 1)})
            End Sub)
        Using a As New DialogAnswerer(dblClick, "閉じる")
            Call New PagechkWord().PagechkWordControl()
        End Using
        Assert.Equal({"1|A4 (210 mm x 297 mm) |縦|35mm|30mm|30mm|30mm|15mm|17.5mm", "2|B5 (182 mm x 257 mm) |横|25.4mm|25.4mm|25.4mm|25.4mm|12.7mm|12.7mm"}, rows)
        Assert.Equal(doc.Sections(2).Range.Start, doc.ActiveWindow.Selection.Range.Start)
        Assert.Equal(doc.Sections(2).Range.End, doc.ActiveWindow.Selection.Range.End)
    End Sub

    Private Shared Function Pick(ByVal font As String) As Action(Of Form)
        Return Sub(f)
                   For Each r As DataGridViewRow In CType(f.Controls.Find("DataGridView1", True)(0), DataGridView).Rows
                       r.Selected = (CStr(r.Cells(1).Value) = font)
                   Next
                   GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f.Controls.Find("cmbColor", True)(0), {EventArgs.Empty})
               End Sub
    End Function

    Private Shared Function Colour(ByVal index As Integer) As Action(Of Form)
        Return Sub(f) f.Controls.Find("ColorPanel", True)(0).Controls.Cast(Of Button).First(Function(b) CInt(b.Tag) = index).PerformClick()
    End Function

    <Fact>
    Public Sub FontChk2Btn_HighlightsTheTickedFontsAndKeepsTheList()
        Dim doc As Word.Document = Start()
        Using a As New DialogAnswerer("Yes", Pick("Arial"), Colour(6), Pick("ＭＳ ゴシック"), Colour(3), "実行", "Yes", "Save", "Yes", "OK")
            Call New FontchkWord().FontchkWordControl()
            Assert.Equal("フォントチェック 終了", a.Seen.Last())
        End Using
        Assert.Equal({"社外秘=6", "v1=6", "版=4", "月次報告書=3", "PC=6", "重要=7", "第二章=3"}, Marks(doc))
        Assert.Equal({"Arial", "ＭＳ ゴシック", "ＭＳ 明朝", "Times New Roman"}, Ribbon.Fontnametbl.Take(Ribbon.DGridCount))
        Assert.Equal({True, True, False, False}, Ribbon.CheckBox.Take(4))
        Assert.Equal({6, 3}, Ribbon.ColorNotbl.Take(2))
    End Sub

    <Fact>
    Public Sub FontChk2Btn_ListsThemeFontsUnderTheNameTheyAreHighlightedBy()
        Dim doc As Word.Document = Start(Function(x) x.Replace("font=""ＭＳ 明朝"" size=""10.5"">作成日", "font=""+mn-ea"" size=""10.5"">作成日").Replace("font=""Arial"" size=""9"">v1", "font=""+mj-ea"" size=""9"">v1"))
        Using a As New DialogAnswerer("Yes", Pick("ＭＳ Ｐゴシック"), Colour(6), "実行", "Yes", "Save", "Yes", "OK")
            Call New FontchkWord().FontchkWordControl()
            Assert.Equal("フォントチェック 終了", a.Seen.Last())
        End Using
        Assert.Equal({"社外秘=6", "v1=6", "版=4", "重要=7", "作成日：=6"}, Marks(doc))
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub HistoryChkBtn_CountsRevisionsAndOffersAcceptReject(ByVal withRevisions As Boolean)
        Start(Function(x) If(withRevisions, x, x.Replace(" rev=""insert""", "").Replace(" rev=""delete""", "")))
        Dim shown As String = Nothing
        Dim look As New Action(Of Form)(Sub(f)
                                            shown = f.Text & ":" & f.Controls.OfType(Of TextBox)().First().Text
                                            f.Close()
                                        End Sub)
        Using a As New DialogAnswerer(If(withRevisions, New Object() {"Yes", look}, New Object() {"OK"}))
            Call New RevisionCheck().RevisionCheckControl()
            Assert.Contains(If(withRevisions, "文書中に変更履歴の存在を検出しました。", "変更履歴はありませんでした。"), a.Seen(0))
        End Using
        If withRevisions Then Assert.Matches("変更の承諾または元に戻す:挿入: 前月より\r?\n削除: 大幅に", shown)
    End Sub

    <Fact>
    Public Sub PropertyBtn_OpensTheDocumentPropertiesWindow()
        Start()
        Dim shown As String = Nothing
        Using a As New DialogAnswerer(New Action(Of Form)(Sub(f)
                                                        shown = f.Text & ":" & f.Controls.OfType(Of TextBox)().First().Text
                                                        f.Close()
                                                    End Sub))
            app.CommandBars.FindControl(, 750).Execute()
        End Using
        Assert.Matches("文書のプロパティ:ファイル名: doc.xml(.|\n)*月次報告書(.|\n)*山田 太郎", shown)
    End Sub

    <Fact>
    Public Sub HighlightClear_RemovesHighlightsInAllStoriesAndHeaderTextBoxes()
        Dim doc As Word.Document = Start()
        Assert.Equal({"社外秘=6", "版=4", "重要=7"}, Marks(doc))
        Dim oFontchk As New FontCheck(2)
        oFontchk.m_oDoc = app.ActiveDocument
        oFontchk.ClearHighlight()
        Assert.Empty(Marks(doc))
    End Sub

    ''' <summary>The last paragraph is ＡＢＣ１２３ｱｲｳ; choice "" leaves nothing selected.</summary>
    <Theory>
    <InlineData("全角 → 半角", "ABC123ｱｲｳ")>
    <InlineData("半角 → 全角", "ＡＢＣ１２３アイウ")>
    <InlineData("", "ＡＢＣ１２３ｱｲｳ")>
    Public Sub ConvertTextBtn_ConvertsTheSelectedText(ByVal choice As String, ByVal expected As String)
        Dim doc As Word.Document = Start()
        Dim para As Word.Range = doc.Sections(2).Range.Paragraphs(3).Range
        If choice <> "" Then doc.Range(para.Start, para.End - 1).Select()
        Dim answers As Object() = If(choice = "", New Object() {"実行", "OK", "閉じる"},
            New Object() {New Action(Of Form)(Sub(f) f.Controls.OfType(Of RadioButton)().First(Function(r) r.Text = choice).Checked = True), "実行"})
        Using a As New DialogAnswerer(answers)
            Using tc As New TextConvert
                tc.ShowDialog()
            End Using
            If choice = "" Then Assert.Equal("変換する文字列を選択してから実行してください。", a.Seen(1))
        End Using
        doc.Save()
        Assert.Equal(expected, XDocument.Load(doc.FullName).Descendants("p").Last().Value)
    End Sub

    ''' <summary>FontCheckDBCollation against one registered row: 100 allowed, 200 font, 210 size, 220 colour.</summary>
    <Theory>
    <InlineData(0, "ＭＳ 明朝", 10.5, Nothing, "ＭＳ 明朝", 12, -16777216, 100)>
    <InlineData(0, "ＭＳ 明朝", 10.5, Nothing, "ＭＳ 明朝", 9, -16777216, 210)>
    <InlineData(1, "ＭＳ 明朝", 10.5, Nothing, "ＭＳ 明朝", 12, -16777216, 210)>
    <InlineData(1, "ＭＳ 明朝", 10.5, Nothing, "ＭＳ 明朝", 10.5, -16777216, 100)>
    <InlineData(2, "ＭＳ 明朝", 10.5, Nothing, "ＭＳ 明朝", 9, -16777216, 100)>
    <InlineData(2, "ＭＳ 明朝", 10.5, Nothing, "ＭＳ 明朝", 12, -16777216, 210)>
    <InlineData(0, "ＭＳ 明朝", 10.5, Nothing, "Arial", 12, -16777216, 200)>
    <InlineData(0, "", 10.5, Nothing, "Arial", 12, -16777216, 100)>
    <InlineData(0, "ＭＳ 明朝", 10.5, -65536, "ＭＳ 明朝", 12, 255, 100)>
    <InlineData(0, "ＭＳ 明朝", 10.5, -65536, "ＭＳ 明朝", 12, -16777216, 220)>
    Public Sub FontCheckDBCollation_AppliesTheSizeRuleAndTheColour(ByVal rule As Integer, ByVal dbName As String, ByVal dbSize As Double, ByVal dbColor As Object,
                                                                   ByVal name As String, ByVal size As Double, ByVal color As Integer, ByVal expected As Integer)
        Dim t As New DataTable
        t.Columns.Add("FontName")
        t.Columns.Add("FontSize", GetType(Double))
        t.Columns.Add("FontColor", GetType(Integer))
        t.Rows.Add(dbName, dbSize, If(dbColor, DBNull.Value))
        Dim ds As New DataSet
        ds.Tables.Add(t)
        Dim fc As New FontCheck(1), flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        GetType(FontCheck).GetField("m_FontdataSet", flags).SetValue(fc, ds)
        GetType(FontCheck).GetField("m_FontCondition", flags).SetValue(fc, rule)
        Dim file As String = Path.Combine(Path.GetTempPath(), "WordTestsFont.xml")
        Call <document><section><p><r font=<%= name %> size=<%= size %> color=<%= color %>>字</r></p></section></document>.Save(file)
        Dim font As Word.Font = New Word.Application().Documents.Open(file).Range(0, 1).Font
        Assert.Equal(expected, GetType(FontCheck).GetMethod("FontCheckDBCollation", flags).Invoke(fc, {name, font}))
    End Sub

    ''' <summary>PageCheck.CheckDBCollation against one allowed setup with all six margins the same mm: 100 allowed, 300 not.</summary>
    <Theory>
    <InlineData(1, 7, 0, 25.4, 7, 0, 72, 100)>
    <InlineData(1, 7, 0, 25.4, 7, 0, 73, 300)>
    <InlineData(0, 7, 0, 25.0, 7, 0, 72, 100)>
    <InlineData(0, 7, 0, 26.0, 7, 0, 72, 300)>
    <InlineData(2, 7, 0, 26.0, 7, 0, 72, 100)>
    <InlineData(2, 7, 0, 25.0, 7, 0, 72, 300)>
    <InlineData(1, 7, 0, Nothing, 11, 0, 72, 300)>
    <InlineData(1, 7, 0, Nothing, 7, 1, 72, 300)>
    <InlineData(1, -1, -1, Nothing, 11, 1, 72, 100)>
    Public Sub PageCheckDBCollation_AppliesTheMarginRuleInMillimetres(ByVal rule As Integer, ByVal paper As Integer, ByVal orientation As Integer, ByVal mm As Object,
                                                                      ByVal docPaper As Integer, ByVal docOrientation As Integer, ByVal pt As Single, ByVal expected As Integer)
        Dim t As New DataTable
        For Each c As String In {"PaperSize", "Orientation", "TopMargin", "BottomMargin", "LeftMargin", "RightMargin", "HeaderMargin", "FooterMargin"}
            t.Columns.Add(c, GetType(Double))
        Next
        Dim m As Object = If(mm, DBNull.Value)
        t.Rows.Add(paper, orientation, m, m, m, m, m, m)
        Dim ds As New DataSet
        ds.Tables.Add(t)
        Dim pc As New PageCheck, flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        GetType(PageCheck).GetField("m_PagedataSet", flags).SetValue(pc, ds)
        GetType(PageCheck).GetField("m_PageCondition", flags).SetValue(pc, rule)
        Assert.Equal(expected, pc.CheckDBCollation(New Word.PageSetup With {.PaperSize = docPaper, .Orientation = CType(docOrientation, Word.WdOrientation),
            .TopMargin = pt, .BottomMargin = pt, .LeftMargin = pt, .RightMargin = pt, .HeaderDistance = pt, .FooterDistance = pt}))
    End Sub

End Class
