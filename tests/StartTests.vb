Imports System.IO
Imports Microsoft.Office.Core

''' <summary>
''' Each add-in's start as the host example does it: installer step, ThisAddIn with the Application
''' and its open file, the Ribbon's XML and onLoad, then the version button.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub ExcelAddInStarts()
        ' Creates the HKLM key and the settings file only where they are missing, so it can run
        ' before each start.
        OfficeHost.Program.Install()
        Dim app As New Microsoft.Office.Interop.Excel.Application()
        app.Workbooks.Open(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "book.xml"))
        Dim addIn As New d_FormExcel.ThisAddIn(app)
        addIn.ThisAddIn_Startup()
        ' Set after ThisAddIn_Startup, so the check after CheckRibbon shows that the ribbon XML,
        ' its onLoad or the version button's action returns it to 0.
        d_FormExcel.Ribbon.DGridCount = 5
        ' The nine ids are the Excel ribbon's button ids, which RibbonWindow gives to each button
        ' as its Name.
        CheckRibbon(addIn.CreateRibbonExtensibilityObject(), "Microsoft.Excel.Workbook",
                    "VersionBtn SelectForm FontChkBtn AllFontChkBtn PageChkBtn SettingBtn PageChk2Btn FontChk2Btn PropertyBtn")
        Assert.Equal(0, d_FormExcel.Ribbon.DGridCount)
    End Sub

    <Fact>
    Public Sub WordAddInStarts()
        OfficeHost.Program.Install()
        Dim app As New Microsoft.Office.Interop.Word.Application()
        app.Documents.Open(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "doc.xml"))
        Dim addIn As New d_FormWord.ThisAddIn(app)
        addIn.ThisAddIn_Startup()
        d_FormWord.Ribbon.DGridCount = 5
        CheckRibbon(addIn.CreateRibbonExtensibilityObject(), "Microsoft.Word.Document",
                    "VersionBtn SelectForm FontChkBtn AllFontChkBtn PageChkBtn PageChk2Btn SettingBtn HistoryChkBtn PropertyBtn FontChk2Btn HighlightClear ConvertTextBtn")
        Assert.Equal(0, d_FormWord.Ribbon.DGridCount)
    End Sub

    ''' <summary>The host's ribbon window has one button per handled id; VersionBtn opens VersionForm.</summary>
    Private Shared Sub CheckRibbon(ByVal ribbon As IRibbonExtensibility, ByVal ribbonID As String, ByVal ids As String)
        ' Controls(0) is the FlowLayoutPanel that RibbonWindow adds, holding one button per XML
        ' button.
        Using window As Form = OfficeHost.Program.RibbonWindow(ribbon, ribbonID)
            Dim buttons As Control.ControlCollection = window.Controls(0).Controls
            ' Both sides are sorted, so the button order does not matter, but a missing or extra
            ' id fails.
            Assert.Equal(ids.Split(" "c).OrderBy(Function(s) s), buttons.Cast(Of Control).Select(Function(c) c.Name).OrderBy(Function(s) s))
            window.Show()
            Using answerer As New DialogAnswerer("OK")
                ' The collection is indexed by Name. The click calls the ribbon's onAction with
                ' VersionBtn, and the version form's title is the only dialog seen.
                CType(buttons("VersionBtn"), Button).PerformClick()
                Assert.Equal({"バージョン情報"}, answerer.Seen)
            End Using
        End Using
    End Sub
End Class
