Imports System.Data.SqlServerCe
Imports Microsoft.Win32
Imports welsaVan

''' <summary>The settings database as Utility reads it: the template selected in HKCU and its rows.</summary>
Public Class DataTests

    Private Shared Sub AddTemplate(ByVal t As String, ByVal name As String, ByVal fontDef As Integer, ByVal pageDef As Integer)
        Exec("insert into " & t & "SetName(CriteriaName,Select_Form,FontSizeDefine,PageSetupDefine) values(@p0,0,@p1,@p2)", name, fontDef, pageDef)
    End Sub

    Private Shared Sub AddFont(ByVal t As String, ByVal id As Integer, ByVal font As String, ByVal size As Double, ByVal color As Object)
        Exec("insert into " & t & "Font(CriteriaID,FontName,FontSize,FontColor) values(@p0,@p1,@p2,@p3)", id, font, size, color)
    End Sub

    Private Shared Sub AddPage(ByVal t As String, ByVal id As Integer, ByVal paper As Integer, ByVal orientation As Integer, ByVal margin As Double)
        Exec("insert into " & t & "Page(CriteriaID,PaperSize,Orientation,TopMargin,BottomMargin,LeftMargin,RightMargin,HeaderMargin,FooterMargin) values(@p0,@p1,@p2,@p3,@p3,@p3,@p3,@p4,@p4)", id, paper, orientation, margin, margin / 2)
    End Sub

    ''' <summary>Stores the template choice the way SelectForm does (HKCU value XLselectid / WDselectid).</summary>
    Private Shared Sub SelectTemplate(ByVal app As String, ByVal id As String)
        ' RKEYNAME must already exist under HKCU, because OpenSubKey returns Nothing for a missing
        ' key. It is opened writable so that SetValue can store the id.
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RKEYNAME, True)
            key.SetValue(If(app = Utility.APPNAME_EXCEL, "XLselectid", "WDselectid"), id)
        End Using
    End Sub

    ''' <summary>
    ''' Turns the first table into one string per row, with the named columns joined by "|". A NULL
    ''' column comes out as an empty field, as in "Arial|11|".
    ''' </summary>
    Private Shared Function Rows(ByVal ds As DataSet, ByVal ParamArray cols As String()) As String()
        Return ds.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", cols.Select(Function(c) r(c).ToString()))).ToArray()
    End Function

    ''' <summary>
    ''' Runs once per application with its table prefix. Two templates are stored, with rows under
    ''' both CriteriaIDs, so the test passes only if Utility follows the HKCU selection "2" and
    ''' filters the font and page rows by that id.
    ''' </summary>
    <Theory>
    <InlineData(Utility.APPNAME_EXCEL, "xl")>
    <InlineData(Utility.APPNAME_WORD, "wd")>
    Public Sub ReadsTheSelectedTemplatesRows(ByVal app As String, ByVal t As String)
        FreshStart(app)
        AddTemplate(t, "社内標準", 0, 0)
        AddTemplate(t, "提出用", 1, 2)
        AddFont(t, 1, "ＭＳ 明朝", 10.5, -65536)
        AddFont(t, 1, "Meiryo", 12, Nothing)
        AddFont(t, 2, "Arial", 9, -16777216)
        AddFont(t, 2, "Arial", 11, Nothing)
        AddFont(t, 2, "Century", 10.5, -16776961)
        AddPage(t, 1, 9, 1, 2.5)
        AddPage(t, 2, 8, 2, 1.9)
        AddPage(t, 2, -1, -1, 3)
        SelectTemplate(app, "2")
        Dim u As Utility = Utility.GetInstance()

        Dim id As Integer, name As String = Nothing, cond As Integer
        ' The last argument picks which rule of the template comes back in cond. Here 0 gives
        ' FontSizeDefine (1 for 提出用) and 1 gives PageSetupDefine (2).
        u.SetCriteriadata(id, name, cond, 0)
        Assert.Equal({"2", "提出用", "1"}, {CStr(id), name, CStr(cond)})
        u.SetCriteriadata(id, name, cond, 1)
        Assert.Equal(2, cond)

        ' SetFontdata sets a ByRef DataSet, so starting from Nothing works. Rows come back in
        ' insertion order, and the CriteriaID 1 rows are left out.
        Dim fonts As DataSet = Nothing
        u.SetFontdata(id, fonts)
        Assert.Equal({"Arial|9|-16777216", "Arial|11|", "Century|10.5|-16776961"}, Rows(fonts, "FontName", "FontSize", "FontColor"))
        Dim pages As New DataSet
        u.SetPagedata(id, pages)
        ' The -1 row has margin 3, so its footer margin is 3 / 2 = 1.5.
        Assert.Equal({"8|2|1.9|1.9|0.95", "-1|-1|3|3|1.5"}, Rows(pages, "PaperSize", "Orientation", "TopMargin", "RightMargin", "FooterMargin"))
    End Sub

    <Fact>
    Public Sub EmptyResultsGiveNothing()
        ' Template 1 has no font or page rows, so the DataSets passed in are replaced by Nothing
        ' rather than left empty.
        FreshStart(Utility.APPNAME_EXCEL)
        AddTemplate("xl", "空", 1, 1)
        Dim u As Utility = Utility.GetInstance()
        Dim fonts As New DataSet, pages As New DataSet
        u.SetFontdata(1, fonts)
        u.SetPagedata(1, pages)
        Assert.Null(fonts)
        Assert.Null(pages)

        ' A selection that names no stored template leaves the "not found" values.
        SelectTemplate(Utility.APPNAME_EXCEL, "7")
        ' The starting values show what the call touches: id becomes -1 and name becomes Nothing,
        ' while cond keeps 5.
        Dim id As Integer, name As String = "x", cond As Integer = 5
        u.SetCriteriadata(id, name, cond, 0)
        Assert.Equal({"-1", Nothing, "5"}, {CStr(id), name, CStr(cond)})
    End Sub

    <Fact>
    Public Sub MissingFileIsRefused()
        FreshStart(Utility.APPNAME_WORD)
        IO.File.Delete(LocalSettingsFile)
        Dim u As Utility = Utility.GetInstance()
        Dim ds As DataSet = Nothing
        Assert.Equal("DB file is not found", Assert.Throws(Of Exception)(Sub() u.SetFontdata(1, ds)).Message)
        Assert.Equal("DB file is not found", Assert.Throws(Of Exception)(Sub() u.SetPagedata(1, ds)).Message)
        Assert.Equal("DB file is not found", Assert.Throws(Of Exception)(Sub() u.SetCriteriadata(0, "", 0, 0)).Message)
        ' The SqlCe types here run on SQLite, which creates a missing database file when it opens
        ' one. The file still being absent shows that no call opened a connection.
        Assert.False(IO.File.Exists(LocalSettingsFile))
    End Sub

End Class
