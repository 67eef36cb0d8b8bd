' Example host: stands in for Excel/Word loading an add-in (the Office host's part), after the part
' the product's installer would have done.
'   mono OfficeHost.exe excel <book.xml>  |  mono OfficeHost.exe word <doc.xml>
Imports System.IO
Imports System.Data.SqlServerCe
Imports Microsoft.Win32
Imports Microsoft.Office.Core

Public Class Program

    Public Shared Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Install()
        Dim ribbon As IRibbonExtensibility
        If args(0) = "excel" Then
            Dim app As New Microsoft.Office.Interop.Excel.Application()
            app.Workbooks.Open(Path.GetFullPath(args(1)))
            Dim addIn As New d_FormExcel.ThisAddIn(app)
            addIn.ThisAddIn_Startup()
            ribbon = addIn.CreateRibbonExtensibilityObject()
        Else
            Dim app As New Microsoft.Office.Interop.Word.Application()
            app.Documents.Open(Path.GetFullPath(args(1)))
            Dim addIn As New d_FormWord.ThisAddIn(app)
            addIn.ThisAddIn_Startup()
            ribbon = addIn.CreateRibbonExtensibilityObject()
        End If
        Application.Run(RibbonWindow(ribbon, If(args(0) = "excel", "Microsoft.Excel.Workbook", "Microsoft.Word.Document")))
    End Sub

    ''' <summary>
    ''' The installer's part, each only when missing: the empty HKLM key RKEYNAME (no values) and the
    ''' local settings file made from welsaVan's schema (settings.sql).
    ''' </summary>
    Public Shared Sub Install()
        ' welsaVan's My.Resources.RKEYNAME, read through its public resource manager.
        Dim keyName As String = New Resources.ResourceManager("welsaVan.Resources", GetType(welsaVan.Utility).Assembly).GetString("RKEYNAME")
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey(keyName)
        If key Is Nothing Then key = Registry.LocalMachine.CreateSubKey(keyName)
        key.Close()

        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "lorroVan", "welsaVan Pro")
        Dim file As String = Path.Combine(folder, welsaVan.Utility.DB_CONNECTION)
        If IO.File.Exists(file) Then Exit Sub
        Directory.CreateDirectory(folder)
        Using con As New SqlCeConnection With {.ConnectionString = "Data Source=" & file & ";"},
              cmd As New SqlCeCommand With {.Connection = con, .CommandText = IO.File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.sql"))}
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Reads the ribbon's XML, calls its onLoad, and gives a window with one button per ribbon
    ''' button; a click calls the button's onAction with a control whose Id is the button's id.
    ''' </summary>
    Public Shared Function RibbonWindow(ByVal ribbon As IRibbonExtensibility, ByVal ribbonID As String) As Form
        Dim ui As XElement = XElement.Parse(ribbon.GetCustomUI(ribbonID))
        CallByName(ribbon, ui.@onLoad, CallType.Method, New RibbonUI())
        Dim window As New Form With {.Text = ribbonID, .Width = 800}
        Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        window.Controls.Add(panel)
        For Each b As XElement In ui.Descendants().Where(Function(e) e.Name.LocalName = "button")
            Dim btn As New Button With {.Text = b.@label, .Name = b.@id, .AutoSize = True}
            If b.@image IsNot Nothing AndAlso ui.@loadImage IsNot Nothing Then
                btn.Image = CallByName(ribbon, ui.@loadImage, CallType.Method, b.@image)
                btn.TextImageRelation = TextImageRelation.ImageAboveText
            End If
            Dim control As New RibbonControl(b.@id)
            Dim onAction As String = b.@onAction
            AddHandler btn.Click, Sub() CallByName(ribbon, onAction, CallType.Method, control)
            panel.Controls.Add(btn)
        Next
        Return window
    End Function

    Private Class RibbonUI
        Implements IRibbonUI
    End Class

    Private Class RibbonControl
        Implements IRibbonControl
        Private ReadOnly m_Id As String

        Public Sub New(ByVal id As String)
            m_Id = id
        End Sub

        Public ReadOnly Property Id As String Implements IRibbonControl.Id
            Get
                Return m_Id
            End Get
        End Property
    End Class

End Class
