Imports System.IO
Imports System.Reflection
Imports System.Data.SqlServerCe
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports d_FormExcel
Imports welsaVan

''' <summary>
''' The Excel add-in's jobs as ribbon_onAction starts them (behind the licence check), after the
''' add-in's start, on a copy of the sample book and a template "社内標準" with allowed fonts
''' (ＭＳ Ｐゴシック 11 black, ＭＳ 明朝 10 any colour) and one page setup.
''' </summary>
Public Class ExcelTests
    ''' <summary>
    ''' These are the result codes that FontCheckDBCollation and CheckDBCollation return, as the
    ''' theories below compare them.
    ''' </summary>
    Private Const ERR_NORMAL As Integer = 100, ERR_FONT As Integer = 200, ERR_FONT_SIZE As Integer = 210, ERR_FONT_COLOR As Integer = 220, ERR_PAGE As Integer = 300

    ''' <summary>
    ''' Holds the Excel application from the last Start. Each Start replaces it, and the properties
    ''' test reads its Dialogs.
    ''' </summary>
    Private Shared m_App As Excel.Application

    ''' <summary>Settings, template and page row (margins cm: top/bottom, left/right, header/footer), the book, the add-in's start.</summary>
    Private Shared Function Start(Optional ByVal fontDef As Integer = 0, Optional ByVal pageDef As Integer = 0, Optional ByVal paper As Integer = 9, Optional ByVal orientation As Integer = 1,
                                  Optional ByVal tb As Object = 1.5, Optional ByVal lr As Object = 1.5, Optional ByVal hf As Object = 0.5) As Excel.Workbook
        ' The template, both allowed fonts and the page row all use CriteriaID 1, which the HKCU
        ' selection "1" then names.
        FreshStart(Utility.APPNAME_EXCEL)
        Exec("insert into xlSetName(CriteriaName,Select_Form,FontSizeDefine,PageSetupDefine) values('社内標準',0,@p0,@p1)", fontDef, pageDef)
        Exec("insert into xlFont(CriteriaID,FontName,FontSize,FontColor) values(1,@p0,@p1,@p2)", "ＭＳ Ｐゴシック", 11, Color.Black.ToArgb())
        Exec("insert into xlFont(CriteriaID,FontName,FontSize,FontColor) values(1,@p0,@p1,@p2)", "ＭＳ 明朝", 10, Nothing)
        ' tb, lr and hf are Object so that InlineData can pass Nothing, which stores NULL margins.
        ' Each value is bound twice; for example, tb fills both TopMargin and BottomMargin.
        Exec("insert into xlPage(CriteriaID,PaperSize,Orientation,TopMargin,BottomMargin,LeftMargin,RightMargin,HeaderMargin,FooterMargin) values(1,@p0,@p1,@p2,@p2,@p3,@p3,@p4,@p4)", paper, orientation, tb, lr, hf)
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RKEYNAME, True)
            key.SetValue("XLselectid", "1")
        End Using
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ExcelTests")
        ' The folder is cleared so that an edited book.xml or a copy saved by an earlier run is
        ' gone and each test opens the untouched sample.
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Directory.CreateDirectory(dir)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "book.xml"), Path.Combine(dir, "book.xml"))
        m_App = New Excel.Application()
        m_App.Workbooks.Open(Path.Combine(dir, "book.xml"))
        Dim addIn As New ThisAddIn(m_App)
        addIn.ThisAddIn_Startup()
        ' Ribbon_Load is called directly with Nothing for the IRibbonUI, in place of the onLoad
        ' call that the host's ribbon window makes.
        CType(addIn.CreateRibbonExtensibilityObject(), Ribbon).Ribbon_Load(Nothing)
        Return m_App.ActiveWorkbook
    End Function

    Private Shared Function Reopen(ByVal book As Excel.Workbook) As Excel.Workbook
        ' Opens the saved file in a separate Application, so the assertions read what was written
        ' to disk rather than the live workbook.
        Return New Excel.Application().Workbooks.Open(book.FullName)
    End Function

    ''' <summary>Sets a private member the job sets from the settings before its check.</summary>
    Private Shared Sub SetPrivate(ByVal o As Object, ByVal name As String, ByVal value As Object)
        Const flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim p As PropertyInfo = o.GetType().GetProperty(name, flags)
        ' Tries a property of that name first and then a field, so the caller need not know which
        ' one the class declares.
        If p IsNot Nothing Then p.SetValue(o, value) Else o.GetType().GetField(name, flags).SetValue(o, value)
    End Sub

    Private Shared Function Grid(ByVal f As Form, ByVal name As String) As DataGridView
        ' Find also searches nested controls, and the first match is used.
        Return CType(f.Controls.Find(name, True)(0), DataGridView)
    End Function

    ''' <summary>Calls a control's protected On... method, as the user's click would.</summary>
    Private Shared Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        ' GetMethod matches the exact runtime type of e, so the argument must have the type the
        ' On... method declares, such as DataGridViewCellEventArgs for OnCellDoubleClick.
        c.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    <Fact>
    Public Sub FontChkBtn_ShowsViolationsAndAsksAtProtectedHiddenAndLastSheet()
        ' Sheet 2 is protected and selected, so the check starts there. The answers go in turn to
        ' the protected sheet, the hidden sheet (Yes shows it), the chart legend's Arial, the
        ' last-sheet question (Yes goes on from sheet 1), and the font at $A$1, where No ends the
        ' run.
        Dim book As Excel.Workbook = Start()
        book.Sheets(2).ProtectContents = True
        book.Sheets(2).Select()
        Using d As New DialogAnswerer("Yes", "Yes", "Yes", "Yes", "No")
            Call New FontCheck(1).FontCheckControl()
            Assert.Equal(5, d.Seen.Count)
            Assert.Contains("[集計]　シートが保護されています。", d.Seen(0))
            Assert.Contains("[控え]シートは現在非表示", d.Seen(1))
            Assert.Matches("タイプ：グラフ - 凡例(.|\n)*フォント\s*\t：Arial", d.Seen(2))
            Assert.Contains("最終シートまで検索しました。", d.Seen(3))
            Assert.Matches("違反\s*\t：フォント(.|\n)*\$A\$1(.|\n)*5文字目(.|\n)*：R\r\n", d.Seen(4))
        End Using
        ' The Yes given at the hidden-sheet question left sheet 3 visible.
        Assert.Equal(Excel.XlSheetVisibility.xlSheetVisible, book.Sheets(3).Visible)
    End Sub

    <Fact>
    Public Sub FontChkBtn_AsksToWrapAlsoWhenTheLastSheetIsSkipped()
        Dim book As Excel.Workbook = Start()
        ' With the last sheet also hidden and every hidden sheet declined, the last-sheet question
        ' still comes, as the third dialog.
        book.Sheets(4).Visible = Excel.XlSheetVisibility.xlSheetHidden
        book.Sheets(2).Select()
        Using d As New DialogAnswerer("No", "No", "No")
            Call New FontCheck(1).FontCheckControl()
            Assert.Equal(3, d.Seen.Count)
            Assert.Contains("最終シートまで検索しました。", d.Seen(2))
        End Using
    End Sub

    <Fact>
    Public Sub AllFontChkBtn_DoesNotRunWithoutACopy()
        ' Mode 2 first shows the changed-book question, and No ends the job with no further
        ' dialog.
        Start()
        Using d As New DialogAnswerer("No")
            Call New FontCheck(2).FontCheckControl()
            Assert.Equal(1, d.Seen.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AllFontChkBtn_SavesACopyAndMarksViolationsByKind()
        Dim book As Excel.Workbook = Start()
        ' Sheet 3 is made visible so that no hidden-sheet question comes. The answers go to the
        ' changed-book question, a second question, the save-as form (through its accept button),
        ' one more question, and the summary.
        book.Sheets(3).Visible = Excel.XlSheetVisibility.xlSheetVisible
        Using d As New DialogAnswerer("Yes", "Yes", New Action(Of Form)(Sub(f) f.AcceptButton.PerformClick()), "Yes", "OK")
            Call New FontCheck(2).FontCheckControl()
            Assert.Contains("対象のブックは変更されています。", d.Seen(0))
            Assert.Equal("名前を付けて保存", d.Seen(2))
            Assert.Matches("24 箇所の違反(.|\n)*場所\t： 右ヘッダ(.|\n)*Arial， ＭＳ ゴシック", d.Seen(4))
        End Using
        ' The book now open is the saved copy, named from ﾌｫﾝﾄﾁｪｯｸ_, the template name and the
        ' original file name.
        Assert.Equal("ﾌｫﾝﾄﾁｪｯｸ_社内標準 ～ book.xml", book.Name)
        book.Save()
        Dim saved As Object = Reopen(book).Sheets(1)
        ' In A1 the first four characters keep ColorIndex 1 and the last two are marked 7. A2, B3,
        ' the shape text and the legend get 8, 6, 7 and 6.
        Assert.Equal({1, 1, 1, 1, 7, 7}, Enumerable.Range(1, 6).Select(Function(i) CInt(saved.Cells(1, 1).Characters(i, 1).Font.ColorIndex)))
        Assert.Equal(8, saved.Cells(2, 1).Font.ColorIndex)
        Assert.Equal(6, saved.Cells(3, 2).Font.ColorIndex)
        Assert.Equal(7, saved.Shapes(1).DrawingObject.Characters(4, 1).Font.ColorIndex)
        Assert.Equal(6, saved.ChartObjects(1).Chart.Legend.Font.ColorIndex)
        ' The original book.xml, reopened from the same folder, still has ColorIndex 3 at the
        ' fifth character of A1, so the marks went only to the copy.
        Assert.Equal(3, New Excel.Application().Workbooks.Open(Path.Combine(Path.GetDirectoryName(book.FullName), "book.xml")).Sheets(1).Cells(1, 1).Characters(5, 1).Font.ColorIndex)
    End Sub

    <Fact>
    Public Sub PageChkBtn_ShowsEachSheetOutsideTheAllowedPageSetups()
        ' The default page row is paper 9, orientation 1 under rule 0 (a minimum), with margins
        ' 1.5/1.5/0.5 cm, which sheet 1 meets. Sheet 2 fails on paper and orientation. Yes goes on
        ' after it, and then the hidden sheet and the last-sheet question are declined.
        Start()
        Using d As New DialogAnswerer("Yes", "No", "No")
            Call New PageCheck().PageCheckControl()
            Assert.Equal(3, d.Seen.Count)
            Assert.Matches("許可されたページ設定ではありません。(.|\n)*A3 (.|\n)*：横(.|\n)*上マージン　\t：2.54 cm(.|\n)*ﾍｯﾀﾞﾏｰｼﾞﾝ　 \t：1.27 cm", d.Seen(0))
            Assert.Contains("[控え]シートは現在非表示", d.Seen(1))
            Assert.Contains("最終シートまで検索しました。", d.Seen(2))
        End Using
    End Sub

    <Fact>
    Public Sub PageChk2Btn_ListsPageSetupsInCmAndSelectsTheDoubleClickedSheet()
        ' No declines the hidden sheet, so sheet 3 is left out of the list. The list form's rows
        ' are read before row index 1 (sheet 2) is double-clicked and the form is cancelled.
        Dim book As Excel.Workbook = Start()
        Dim rows As New List(Of String)
        Using d As New DialogAnswerer("No", New Action(Of Form)(Sub(f)
                                                                Dim g As DataGridView = Grid(f, "DataGridView6")
                                                                rows.AddRange(g.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))))
                                                                Raise(g, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, 1))
                                                                CType(f.Controls.Find("Cancel_Button", True)(0), Button).PerformClick()
                                                            End Sub))
            Call New PagechkExcel().PagechkExcelControl()
            Assert.Contains("[控え]シートは現在非表示", d.Seen(0))
        End Using
        ' Each row holds the sheet index, paper, orientation and then the six margins in cm.
        Assert.Equal({"1|A4 (21 cm x 29.7 cm) |縦|1.91cm|1.91cm|1.78cm|1.78cm|0.76cm|0.76cm",
                      "2|A3 (29.7 cm x 42 cm) |横|2.54cm|2.54cm|2.54cm|2.54cm|1.27cm|1.27cm",
                      "4|A4 (21 cm x 29.7 cm) |縦|1.91cm|1.91cm|1.78cm|1.78cm|0.76cm|0.76cm"}, rows)
        ' The double-click selected sheet 2 even though the form was then cancelled.
        Assert.Equal(2, book.ActiveSheet.Index)
    End Sub

    ''' <summary>FontChk2Btn's run: lists the book's fonts into fonts, picks one, recolours it silver (ColorIndex 15).</summary>
    Private Shared Sub ListAndRecolour(ByVal fontName As String, ByVal fonts As List(Of String))
        ' Reads the font names from column 1, selects the row of fontName and opens the colour
        ' choice. fonts must start empty, because the row index is taken from the name's position
        ' in fonts.
        Dim choose As New Action(Of Form)(Sub(f)
                                              Dim g As DataGridView = Grid(f, "DataGridView1")
                                              fonts.AddRange(g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)))
                                              g.Rows(fonts.IndexOf(fontName)).Selected = True
                                              Raise(f.Controls.Find("cmbColor", True)(0), "OnClick", EventArgs.Empty)
                                          End Sub)
        Dim silver As New Action(Of Form)(Sub(f) CType(f.Controls.Find("ColorPanel", True)(0).Controls(14), Button).PerformClick())
        ' The answers are given in dialog order, and the ninth dialog is the end message.
        Using d As New DialogAnswerer("Yes", "No", choose, silver, "実行", "No", "Yes", "No", "OK")
            Call New FontchkExcel().FontchkExcelControl()
            Assert.Equal("フォントチェック 終了", d.Seen(8))
        End Using
    End Sub

    <Fact>
    Public Sub FontChk2Btn_ListsTheBooksFontsAndRecoloursTheChosenOne()
        Dim book As Excel.Workbook = Start()
        Dim fonts As New List(Of String)
        ListAndRecolour("Arial", fonts)
        ' The names are sorted ordinally because the test checks only which fonts appear, not the
        ' grid's order.
        Assert.Equal({"Arial", "ＭＳ ゴシック", "ＭＳ 明朝", "ＭＳ Ｐゴシック"}, fonts.OrderBy(Function(s) s, StringComparer.Ordinal))
        ' Ribbon keeps the chosen colour in ColorNotbl at the index of the font's name in
        ' Fontnametbl.
        Assert.Equal(15, Ribbon.ColorNotbl(Array.IndexOf(Ribbon.Fontnametbl, "Arial")))
        book.Save()
        Dim saved As Excel.Workbook = Reopen(book)
        ' Only the fifth character of A1 turns 15 while the others keep 1. A whole cell, the chart
        ' sheet's legend and the header change as well.
        Assert.Equal({1, 1, 1, 1, 15}, Enumerable.Range(1, 5).Select(Function(i) CInt(saved.Sheets(1).Cells(1, 1).Characters(i, 1).Font.ColorIndex)))
        Assert.Equal(15, saved.Sheets(1).Cells(3, 1).Font.ColorIndex)
        Assert.Equal(15, saved.Sheets(4).Legend.Font.ColorIndex)
        ' In a header the colour is written as &KC0C0C0 right after the font code, before the &8
        ' size and &D date codes.
        Assert.Equal("&""Arial""&KC0C0C0&8&D", saved.Sheets(1).PageSetup.RightHeader)
    End Sub

    <Fact>
    Public Sub FontChk2Btn_ListsAndRecoloursAFontUsedOnlyInAFooter()
        Dim book As Excel.Workbook = Start()
        ' Verdana appears only in this footer, and +mn-ea is a theme font code, which the list
        ' must not show.
        book.Sheets(2).PageSetup.CenterFooter = "&""Verdana""&10社外秘"
        book.Sheets(2).PageSetup.LeftFooter = "&""+mn-ea""社内"
        book.Save()
        Dim fonts As New List(Of String)
        ListAndRecolour("Verdana", fonts)
        Assert.Contains("Verdana", fonts)
        Assert.DoesNotContain("+mn-ea", fonts)
        book.Save()
        ' As in the header, &KC0C0C0 goes right after the font code and before the &10 size code.
        Assert.Equal("&""Verdana""&KC0C0C0&10社外秘", Reopen(book).Sheets(2).PageSetup.CenterFooter)
    End Sub

    <Fact>
    Public Sub PropertyBtn_ShowsTheBooksProperties()
        Start()
        Dim text As String = Nothing
        Using d As New DialogAnswerer(New Action(Of Form)(Sub(f)
                                                        ' Reads the first text box of the properties form
                                                        ' and then accepts it, so Show returns True.
                                                        text = f.Controls.OfType(Of TextBox)().First().Text
                                                        f.AcceptButton.PerformClick()
                                                    End Sub))
            Assert.True(m_App.Dialogs(Excel.XlBuiltInDialog.xlDialogProperties).Show())
        End Using
        Assert.Contains("book.xml", text)
        Assert.Contains("author: 営業部", text)
    End Sub

    ''' <summary>Size rule (FontSizeDefine 0 minimum, 1 exact, 2 maximum) with name and colour; charIndex 0 = whole cell.</summary>
    <Theory>
    <InlineData(0, 1, 1, 1, ERR_NORMAL)>
    <InlineData(0, 3, 2, 0, ERR_FONT_SIZE)>
    <InlineData(2, 3, 2, 0, ERR_NORMAL)>
    <InlineData(0, 1, 1, 3, ERR_NORMAL)>
    <InlineData(1, 1, 1, 3, ERR_FONT_SIZE)>
    <InlineData(2, 1, 1, 3, ERR_FONT_SIZE)>
    <InlineData(0, 1, 1, 5, ERR_FONT)>
    <InlineData(0, 2, 1, 1, ERR_FONT_COLOR)>
    Public Sub FontCheckDBCollation_AppliesTheSizeRule(ByVal fontDef As Integer, ByVal row As Integer, ByVal col As Integer, ByVal charIndex As Integer, ByVal expected As Integer)
        ' The DataSet and rule that the job would load are set directly, so only the comparison
        ' runs. A1's third character passes under the minimum rule but fails under the exact and
        ' maximum rules, so it is larger than allowed. B3 fails the minimum but passes the
        ' maximum, so it is smaller. A1's fifth character has a font that is not allowed, and A2's
        ' first has an allowed font in a wrong colour.
        Dim book As Excel.Workbook = Start(fontDef)
        Dim fc As New FontCheck(1), ds As New DataSet
        Utility.GetInstance.SetFontdata(1, ds)
        SetPrivate(fc, "m_FontdataSet", ds)
        SetPrivate(fc, "m_FontCondition", fontDef)
        Dim cell As Object = book.Sheets(1).Cells(row, col)
        Assert.Equal(expected, fc.FontCheckDBCollation(If(charIndex = 0, cell, cell.Characters(charIndex, 1))))
    End Sub

    ''' <summary>Sheet 1 is A4 portrait, margins 1.91/1.78/0.76 cm; sheet 2 A3 landscape. Nothing = no limit.</summary>
    <Theory>
    <InlineData(0, 1, 9, 1, 1.9, 1.7, 0.7, ERR_NORMAL)>
    <InlineData(0, 1, 9, 1, 1.9, 1.8, 0.7, ERR_PAGE)>
    <InlineData(1, 1, 9, 1, 1.91, 1.78, 0.76, ERR_NORMAL)>
    <InlineData(1, 1, 9, 1, 1.91, 1.78, 0.75, ERR_PAGE)>
    <InlineData(2, 1, 9, 1, 2.0, 1.8, 0.8, ERR_NORMAL)>
    <InlineData(2, 1, 9, 1, 1.9, 1.8, 0.8, ERR_PAGE)>
    <InlineData(1, 1, 9, 1, Nothing, Nothing, Nothing, ERR_NORMAL)>
    <InlineData(0, 2, 9, 1, Nothing, Nothing, Nothing, ERR_PAGE)>
    <InlineData(0, 2, -1, -1, Nothing, Nothing, Nothing, ERR_NORMAL)>
    Public Sub PageCheckDBCollation_AppliesTheMarginRule(ByVal pageDef As Integer, ByVal sheet As Integer, ByVal paper As Integer, ByVal orientation As Integer, ByVal tb As Object, ByVal lr As Object, ByVal hf As Object, ByVal expected As Integer)
        ' Sheet 1's margins 1.91/1.78/0.76 pass the rule 0 minimums 1.9/1.7/0.7, but 1.78 fails
        ' against 1.8. Rule 1 needs equal values, so 0.75 fails against 0.76. Rule 2 is a maximum,
        ' so 2.0/1.8/0.8 pass but 1.9 fails against 1.91. Paper and orientation -1 accept sheet 2.
        Dim book As Excel.Workbook = Start(0, pageDef, paper, orientation, tb, lr, hf)
        Dim pc As New PageCheck(), ds As New DataSet
        Utility.GetInstance.SetPagedata(1, ds)
        SetPrivate(pc, "m_PagedataSet", ds)
        SetPrivate(pc, "m_PageCondition", pageDef)
        Assert.Equal(expected, pc.CheckDBCollation(book.Sheets(sheet).PageSetup))
    End Sub

    ''' <summary>Header codes (&"font,style", &size, &K colour, fields) split into runs; each hit as kind,text,font,size.</summary>
    <Theory>
    <InlineData("社外秘", "")>
    <InlineData("&""ＭＳ 明朝,太字""&12社外秘&P / &N", "")>
    <InlineData("abc&""Arial""xyz", "フォント,xyz,Arial,11")>
    <InlineData("&8小さい", "サイズ,小さい,ＭＳ Ｐゴシック,8")>
    <InlineData("&KFF0000赤", "色,赤,ＭＳ Ｐゴシック,11")>
    <InlineData("&""Arial""&D", "フォント,&[日付],Arial,11")>
    <InlineData("&KFF0000&K000000社外秘", "")>
    Public Sub FontCheckHF_ParsesHeaderCodesIntoRuns(ByVal header As String, ByVal expected As String)
        ' The header is set on sheet 2, which is selected so that the check starts there.
        Dim book As Excel.Workbook = Start()
        book.Sheets(2).PageSetup.LeftHeader = header
        book.Sheets(2).Select()
        Dim hits As String() = expected.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries)
        ' One Yes is given per expected hit, followed by two No answers for the dialogs that come
        ' after.
        Using d As New DialogAnswerer(Enumerable.Repeat(Of Object)("Yes", hits.Length).Concat({"No", "No"}).ToArray())
            Call New FontCheck(1).FontCheckControl()
            ' Only left-header violation messages match, and the four groups give kind, text, font
            ' and size. "abc" keeps the allowed default ＭＳ Ｐゴシック 11, so only "xyz" in Arial hits.
            ' &8 gives size 8, below 11. A later &K code replaces the first, so no hit remains.
            ' The &D field shows as &[日付].
            Dim re As New Text.RegularExpressions.Regex("場所\t：左ヘッダ\r\n違反\t：(.*)\r\n文字\t：(.*)\r\nフォント\t：(.*)\r\nサイズ\t：(.*)\r\n")
            Assert.Equal(hits, d.Seen.Select(Function(s) re.Match(s)).Where(Function(m) m.Success).Select(Function(m) String.Join(",", m.Groups.Cast(Of Text.RegularExpressions.Group).Skip(1).Select(Function(g) g.Value))))
        End Using
    End Sub

End Class
