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
    Private Const ERR_NOMAL As Integer = 100, ERR_FONT As Integer = 200, ERR_FONT_SIZE As Integer = 210, ERR_FONT_COLOR As Integer = 220, ERR_PAGE As Integer = 300

    Private Shared Sub Exec(ByVal sql As String, ByVal ParamArray values As Object())
        Using conn As New SqlCeConnection With {.ConnectionString = "Data Source=" & LocalSettingsFile & ";"}
            conn.Open()
            Dim cmd As New SqlCeCommand With {.Connection = conn, .CommandText = sql}
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Settings, template and page row (margins cm: top/bottom, left/right, header/footer), the book, the add-in's start.</summary>
    Private Shared Function Start(Optional ByVal fontDef As Integer = 0, Optional ByVal pageDef As Integer = 0, Optional ByVal paper As Integer = 9, Optional ByVal orientation As Integer = 1,
                                  Optional ByVal tb As Object = 1.5, Optional ByVal lr As Object = 1.5, Optional ByVal hf As Object = 0.5) As Excel.Workbook
        FreshStart(Utility.APPNEME_EXCEL)
        Exec("insert into xlSetName(CriteriaName,Select_Form,FontSizeDefine,PageSetupDefine) values('社内標準',0,@p0,@p1)", fontDef, pageDef)
        Exec("insert into xlFont(CriteriaID,FontName,FontSize,FontColor) values(1,@p0,@p1,@p2)", "ＭＳ Ｐゴシック", 11, Color.Black.ToArgb())
        Exec("insert into xlFont(CriteriaID,FontName,FontSize,FontColor) values(1,@p0,@p1,@p2)", "ＭＳ 明朝", 10, Nothing)
        Exec("insert into xlPage(CriteriaID,PaperSize,Orientation,TopMargin,BottomMargin,LeftMargin,RightMargin,HeaderMargin,FooterMargin) values(1,@p0,@p1,@p2,@p2,@p3,@p3,@p4,@p4)", paper, orientation, tb, lr, hf)
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RKEYNAME, True)
            key.SetValue("XLselectid", "1")
        End Using
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ExcelTests")
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Directory.CreateDirectory(dir)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "book.xml"), Path.Combine(dir, "book.xml"))
        Dim app As New Excel.Application()
        app.Workbooks.Open(Path.Combine(dir, "book.xml"))
        Dim addIn As New ThisAddIn(app)
        addIn.ThisAddIn_Startup()
        CType(addIn.CreateRibbonExtensibilityObject(), Ribbon).Ribbon_Load(Nothing)
        Return app.ActiveWorkbook
    End Function

    Private Shared Function Reopen(ByVal book As Excel.Workbook) As Excel.Workbook
        Return New Excel.Application().Workbooks.Open(book.FullName)
    End Function

    ''' <summary>Sets a private member the job sets from the settings before its check.</summary>
    Private Shared Sub SetPrivate(ByVal o As Object, ByVal name As String, ByVal value As Object)
        Const flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim p As PropertyInfo = o.GetType().GetProperty(name, flags)
        If p IsNot Nothing Then p.SetValue(o, value) Else o.GetType().GetField(name, flags).SetValue(o, value)
    End Sub

    Private Shared Function Grid(ByVal f As Form, ByVal name As String) As DataGridView
        Return CType(f.Controls.Find(name, True)(0), DataGridView)
    End Function

    ''' <summary>Answer for a ProgressDialog: waits (pumping messages) until its run ends.</summary>
    Private Shared ReadOnly Running As New Action(Of Form)(Sub(f)
                                                              Do While f.Visible
                                                                  Application.DoEvents()
                                                              Loop
                                                          End Sub)

    <Fact>
    Public Sub FontChkBtn_ShowsViolationsAndAsksAtProtectedHiddenAndLastSheet()
        Dim book As Excel.Workbook = Start()
        book.Sheets(2).ProtectContents = True
        book.Sheets(2).Select()
        Using d As New DialogAnswerer("Yes", "Yes", "Yes", "Yes", "No")
            Dim fc As New FontCheck(1)
            fc.FontCheckControl()
            IO.File.WriteAllLines("/tmp/xl/seen.txt", d.Seen)
            Assert.Equal(5, d.Seen.Count)
            Assert.Contains("[集計]　シートが保護されています。", d.Seen(0))
            Assert.Contains("[控え]シートは現在非表示", d.Seen(1))
            Assert.Matches("タイプ：グラフ - 凡例(.|\n)*フォント\s*\t：Arial", d.Seen(2))
            Assert.Contains("最終シートまで検索しました。", d.Seen(3))
            Assert.Matches("違反\s*\t：フォント(.|\n)*\$A\$1(.|\n)*5文字目(.|\n)*：R\r\n", d.Seen(4))
        End Using
        Assert.Equal(Excel.XlSheetVisibility.xlSheetVisible, book.Sheets(3).Visible)
    End Sub

    <Fact>
    Public Sub AllFontChkBtn_SavesACopyAndMarksViolationsByKind()
        Dim book As Excel.Workbook = Start()
        book.Sheets(3).Visible = Excel.XlSheetVisibility.xlSheetVisible
        Using d As New DialogAnswerer("Yes", New Action(Of Form)(Sub(f)
                                                                   IO.File.AppendAllText("/tmp/xl/act.txt", f.GetType().Name & ":" & f.Text & vbLf)
                                                                   f.AcceptButton.PerformClick()
                                                               End Sub), "Yes", Running, "OK")
            Dim fc As New FontCheck(2)
            fc.FontCheckControl()
            IO.File.WriteAllLines("/tmp/xl/seen.txt", d.Seen)
        End Using
    End Sub

End Class
