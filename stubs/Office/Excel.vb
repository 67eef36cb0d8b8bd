' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel): plain in-memory objects,
' only the members the project calls. Excel itself is a host program and is not rebuilt.
' A workbook loads from and saves to a small XML file of this stand-in's own (see stubs/OfficeHost/book.xml):
'   workbook(font,size,color = Normal style) > properties(any attributes), sheet(name,visible,protected[,type="chart"])
'   sheet > pageSetup(PageSetup's property names), cell(r,c[,f]) > r(font,size,color RRGGBB,b,i) text runs,
'   shape(type = MsoShapeType) > runs or shapes, chart > title, axis(type,font..) > title, legend, shape.
Imports System.IO
Imports System.Xml.Linq
Imports Microsoft.Office.Core

Namespace Global.Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' Models a workbook in memory as sheets, cells keyed by row and column, shapes and charts,
    ''' loaded from XML and written back by paired Read and Write methods that each level calls on
    ''' its children. Text in cells, shapes, titles and legends is held as one CharFormat per
    ''' character, and a Font edits those formats in place, so a change made through Range, TextBox
    ''' or Legend reaches the next Save. Saved compares the serialized book, minus its active-sheet
    ''' attribute, with the text kept at the last load or save.
    ''' </summary>
    Public Enum XlSheetType
        xlChart = -4109
        xlWorksheet = -4167
    End Enum

    Public Enum XlSheetVisibility
        xlSheetVisible = -1
        xlSheetHidden = 0
        xlSheetVeryHidden = 2
    End Enum

    Public Enum XlCellType
        xlCellTypeLastCell = 11
    End Enum

    Public Enum XlDirection
        xlUp = -4162
    End Enum

    Public Enum XlReferenceStyle
        xlA1 = 1
    End Enum

    Public Enum XlPageOrientation
        xlPortrait = 1
        xlLandscape = 2
    End Enum

    Public Enum XlBuiltInDialog
        xlDialogProperties = 474
    End Enum

    Public Class _Application
        Public ReadOnly Property Workbooks As New Workbooks

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.Active
            End Get
        End Property

        Public ReadOnly Property Dialogs(ByVal Index As XlBuiltInDialog) As Dialog
            Get
                Return New Dialog(Me, Index)
            End Get
        End Property
    End Class

    Public Class Application
        Inherits _Application
    End Class

    ''' <summary>A built-in dialog: Show opens a plain window that says what was asked for and shows the book's values.</summary>
    Public Class Dialog
        Private ReadOnly m_app As _Application, m_index As XlBuiltInDialog

        Friend Sub New(ByVal app As _Application, ByVal index As XlBuiltInDialog)
            m_app = app : m_index = index
        End Sub

        ''' <summary>
        ''' In Excel this opens Excel's own properties dialog. Here a read-only WinForms window
        ''' lists the name, the path, the sheet count and the attributes of the properties element,
        ''' and nothing typed into it changes the book.
        ''' </summary>
        Public Function Show() As Boolean
            Dim book As Workbook = m_app.ActiveWorkbook
            Dim lines As New List(Of String) From {"ファイル名: " & book.Name, "場所: " & book.FullName, "シート数: " & book.Sheets.Count}
            For Each a As XAttribute In book.Properties.Attributes
                lines.Add(a.Name.LocalName & ": " & a.Value)
            Next
            Using f As New System.Windows.Forms.Form With {.Name = "PropertiesDialog", .Text = "プロパティ (" & m_index.ToString() & ")", .Width = 420, .Height = 300}
                Dim ok As New System.Windows.Forms.Button With {.Text = "OK", .Dock = System.Windows.Forms.DockStyle.Bottom, .DialogResult = System.Windows.Forms.DialogResult.OK}
                f.Controls.Add(New System.Windows.Forms.TextBox With {.Multiline = True, .ReadOnly = True, .Dock = System.Windows.Forms.DockStyle.Fill, .Text = String.Join(vbCrLf, lines)})
                f.Controls.Add(ok)
                f.AcceptButton = ok
                Return f.ShowDialog() = System.Windows.Forms.DialogResult.OK
            End Using
        End Function
    End Class

    Public Class Workbooks
        Friend Active As Workbook

        ''' <summary>Opens a book; the last one opened is the active one.</summary>
        Public Function Open(ByVal Filename As String) As Workbook
            Active = New Workbook(Path.GetFullPath(Filename))
            Return Active
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Sheets As New Sheets
        Public Property ActiveSheet As Object
        Public Property FullName As String
        Friend Normal As CharFormat
        Friend Properties As XElement
        Private m_saved As String

        Friend Sub New(ByVal file As String)
            FullName = file
            Dim root As XElement = XElement.Load(file)
            Normal = CharFormat.Read(root, New CharFormat With {.Name = "ＭＳ Ｐゴシック", .Size = 11})
            Properties = If(root.Element("properties"), New XElement("properties"))
            For Each el As XElement In root.Elements("sheet")
                Dim sh As SheetBase = If(CStr(el.Attribute("type")) = "chart", CType(New Chart(), SheetBase), New Worksheet())
                sh.Parent = Me
                Sheets.List.Add(sh)
                sh.Read(el)
            Next
            ActiveSheet = Sheets(CInt(If(CStr(root.Attribute("active")), "1")))
            Saved = True
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Path.GetFileName(FullName)
            End Get
        End Property

        Public ReadOnly Property [ReadOnly] As Boolean
            Get
                ' Reads the file's read-only attribute each time it is asked. Excel's
                ' Workbook.ReadOnly instead tells whether the book was opened read-only.
                Return New FileInfo(FullName).IsReadOnly
            End Get
        End Property

        ''' <summary>True while the book (apart from which sheet is active) equals what was last loaded or written.</summary>
        Public Property Saved As Boolean
            Get
                Return m_saved = Content()
            End Get
            Set(ByVal value As Boolean)
                m_saved = If(value, Content(), Nothing)
            End Set
        End Property

        Public ReadOnly Property Styles(ByVal Index As Object) As Style
            Get
                ' Index is ignored, so every call gives the Normal style. Its Font edits the
                ' book's Normal format in place, and blank cells made later clone that format.
                Return New Style With {.Font = New Font(New List(Of CharFormat) From {Normal})}
            End Get
        End Property

        Public Sub Save()
            ToXml().Save(FullName)
            Saved = True
        End Sub

        Public Sub SaveAs(ByVal Filename As Object)
            FullName = Path.GetFullPath(CStr(Filename))
            Save()
        End Sub

        Private Function Content() As String
            Dim root As XElement = ToXml()
            root.Attribute("active").Remove()
            Return root.ToString()
        End Function

        Friend Function ToXml() As XElement
            Dim root As New XElement("workbook", Normal.Attributes(), New XAttribute("active", CType(ActiveSheet, SheetBase).Index), Properties)
            For Each sh As SheetBase In Sheets.List
                root.Add(sh.Write())
            Next
            Return root
        End Function
    End Class

    Public Class Style
        Public Property Font As Font
    End Class

    Public Class Sheets
        Friend ReadOnly List As New List(Of SheetBase)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>By 1-based position.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                ' Takes only a 1-based number. Excel also accepts a sheet name, which fails here
                ' in CInt.
                Return List(CInt(Index) - 1)
            End Get
        End Property
    End Class

    ''' <summary>What worksheets and chart sheets have in common.</summary>
    Public MustInherit Class SheetBase
        Friend Parent As Workbook
        Public Property Name As String
        Public Property Visible As XlSheetVisibility = XlSheetVisibility.xlSheetVisible
        Public Property ProtectContents As Boolean
        Public ReadOnly Property PageSetup As New PageSetup
        Public ReadOnly Property Shapes As New Shapes
        Public MustOverride ReadOnly Property Type As XlSheetType

        Public ReadOnly Property Index As Integer
            Get
                Return Parent.Sheets.List.IndexOf(Me) + 1
            End Get
        End Property

        ''' <summary>
        ''' Replace is ignored, and selecting only sets ActiveSheet. This happens even for a hidden
        ''' sheet, where Excel raises an error.
        ''' </summary>
        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
            Parent.ActiveSheet = Me
        End Sub

        Public Sub Activate()
            Parent.ActiveSheet = Me
        End Sub

        Friend Overridable Sub Read(ByVal el As XElement)
            Name = CStr(el.Attribute("name"))
            Visible = CType(CInt(If(CStr(el.Attribute("visible")), "-1")), XlSheetVisibility)
            ProtectContents = CStr(el.Attribute("protected")) = "1"
            PageSetup.Read(el.Element("pageSetup"))
            Shapes.Read(el, Parent.Normal)
        End Sub

        Friend Overridable Function Write() As XElement
            Dim el As New XElement("sheet", New XAttribute("name", Name), New XAttribute("visible", CInt(Visible)),
                                   New XAttribute("protected", If(ProtectContents, "1", "0")), PageSetup.Write())
            Shapes.Write(el)
            Return el
        End Function
    End Class

    Public Class Worksheet
        Inherits SheetBase
        Friend ReadOnly CellMap As New Dictionary(Of Long, TextStore)
        Friend ReadOnly Formulas As New Dictionary(Of Long, String)
        Friend ReadOnly ChartList As New List(Of ChartObject)
        Friend Const MAX_ROWS As Integer = 1048576, MAX_COLS As Integer = 16384, KEY_BASE As Long = 100000

        Public Overrides ReadOnly Property Type As XlSheetType
            Get
                Return XlSheetType.xlWorksheet
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MAX_ROWS, MAX_COLS)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, MAX_ROWS, MAX_COLS, "r")
            End Get
        End Property

        ''' <summary>One cell by A1 address ("$B$3" or "B3").</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                ' Only a single-cell address in capitals is handled, and Cell2 is ignored. For
                ' "A1:B2" or "b3" the match fails and CInt("") throws, where Excel would return
                ' the range.
                Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(CStr(Cell1).Replace("$", ""), "^([A-Z]+)(\d+)$")
                Dim col As Integer = 0
                For Each ch As Char In m.Groups(1).Value
                    col = col * 26 + AscW(ch) - 64
                Next
                Dim row As Integer = CInt(m.Groups(2).Value)
                Return New Range(Me, row, col, row, col)
            End Get
        End Property

        ''' <summary>Excel's ChartObjects(): the collection, or one chart object by 1-based index.</summary>
        Public Function ChartObjects(Optional ByVal Index As Object = Nothing) As Object
            If Index Is Nothing Then Return New ChartObjects(ChartList)
            Return ChartList(CInt(Index) - 1)
        End Function

        Friend Shared Function Key(ByVal row As Integer, ByVal col As Integer) As Long
            Return CLng(row) * KEY_BASE + col
        End Function

        Friend Overrides Sub Read(ByVal el As XElement)
            MyBase.Read(el)
            For Each c As XElement In el.Elements("cell")
                Dim k As Long = Key(CInt(c.Attribute("r")), CInt(c.Attribute("c")))
                CellMap(k) = TextStore.Read(c, Parent.Normal)
                If c.Attribute("f") IsNot Nothing Then Formulas(k) = CStr(c.Attribute("f"))
            Next
            For Each c As XElement In el.Elements("chart")
                Dim ch As New Chart With {.Parent = Parent}
                ch.ReadChart(c)
                ch.Shapes.Read(c, Parent.Normal)
                ChartList.Add(New ChartObject With {.Name = CStr(c.Attribute("name")), .Chart = ch})
            Next
        End Sub

        Friend Overrides Function Write() As XElement
            Dim el As XElement = MyBase.Write()
            For Each kv As KeyValuePair(Of Long, TextStore) In CellMap
                Dim c As New XElement("cell", New XAttribute("r", kv.Key \ KEY_BASE), New XAttribute("c", kv.Key Mod KEY_BASE))
                If Formulas.ContainsKey(kv.Key) Then c.Add(New XAttribute("f", Formulas(kv.Key)))
                kv.Value.Write(c)
                el.Add(c)
            Next
            For Each co As ChartObject In ChartList
                Dim ce As XElement = co.Chart.WriteChart(New XElement("chart", New XAttribute("name", If(co.Name, ""))))
                co.Chart.Shapes.Write(ce)
                el.Add(ce)
            Next
            Return el
        End Function
    End Class

    ''' <summary>A rectangle of cells; mode "r"/"c" makes Count count rows/columns.</summary>
    Public Class Range
        Private ReadOnly m_sheet As Worksheet, m_r1, m_c1, m_r2, m_c2 As Integer, m_mode As String

        Friend Sub New(ByVal sheet As Worksheet, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, Optional ByVal mode As String = "")
            m_sheet = sheet : m_r1 = r1 : m_c1 = c1 : m_r2 = r2 : m_c2 = c2 : m_mode = mode
        End Sub

        Default Public ReadOnly Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Range
            Get
                ' With one index this always steps down rows in the range's first column, so
                ' Cells(5) gives A5. Excel counts a single index across each row first, so
                ' Cells(5) there is E1.
                Dim r As Integer = m_r1 + CInt(RowIndex) - 1, c As Integer = m_c1 + CInt(If(ColumnIndex, 1)) - 1
                Return New Range(m_sheet, r, c, r, c)
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return m_r1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return m_c1
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                If m_mode = "r" Then Return m_r2 - m_r1 + 1
                If m_mode = "c" Then Return m_c2 - m_c1 + 1
                Return (m_r2 - m_r1 + 1) * (m_c2 - m_c1 + 1)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(m_sheet, m_r1, m_c1, m_r2, m_c2, "c")
            End Get
        End Property

        ''' <summary>No merged cells exist in this stand-in's books.</summary>
        Public ReadOnly Property MergeCells As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>With no merged cells, a cell's merge area is the range itself.</summary>
        Public ReadOnly Property MergeArea As Range
            Get
                Return Me
            End Get
        End Property

        ''' <summary>The cell's text; a cell the sheet lacks reads as blank and joins the sheet only when its font is set.</summary>
        Private ReadOnly Property Store As TextStore
            Get
                Dim k As Long = Worksheet.Key(m_r1, m_c1), ts As TextStore = Nothing
                If m_sheet.CellMap.TryGetValue(k, ts) Then Return ts
                ts = New TextStore With {.Base = m_sheet.Parent.Normal.Clone()}
                ts.Written = Sub() If Not m_sheet.CellMap.ContainsKey(k) Then m_sheet.CellMap(k) = ts
                Return ts
            End Get
        End Property

        ''' <summary>The last used cell: the highest used row and the highest used column.</summary>
        Public Function SpecialCells(ByVal Type As XlCellType) As Range
            ' Type is ignored and every non-blank cell of the sheet is scanned, not just those
            ' inside this range. Text at (3,2) and (7,1) gives row 7, column 2. Excel's last cell
            ' also counts cells that only carry formatting.
            Dim r As Integer = 1, c As Integer = 1
            For Each kv As KeyValuePair(Of Long, TextStore) In m_sheet.CellMap
                If kv.Value.Text <> "" Then
                    r = Math.Max(r, CInt(kv.Key \ Worksheet.KEY_BASE)) : c = Math.Max(c, CInt(kv.Key Mod Worksheet.KEY_BASE))
                End If
            Next
            Return New Range(m_sheet, r, c, r, c)
        End Function

        ''' <summary>End(xlUp): the nearest used cell above in the column, else row 1.</summary>
        Public Function [End](ByVal Direction As XlDirection) As Range
            ' Direction is ignored, and this stops at the first non-blank cell above. When both
            ' the start cell and the cell above it are filled, Excel moves to the top of that
            ' filled run, while this returns the cell just above.
            For r As Integer = m_r1 - 1 To 2 Step -1
                Dim ts As TextStore = Nothing
                If m_sheet.CellMap.TryGetValue(Worksheet.Key(r, m_c1), ts) AndAlso ts.Text <> "" Then Return New Range(m_sheet, r, m_c1, r, m_c1)
            Next
            Return New Range(m_sheet, 1, m_c1, 1, m_c1)
        End Function

        Public ReadOnly Property Address(Optional ByVal RowAbsolute As Object = True, Optional ByVal ColumnAbsolute As Object = True, Optional ByVal ReferenceStyle As Object = XlReferenceStyle.xlA1) As String
            Get
                ' All three arguments are ignored and only the top-left cell is given, always
                ' absolute. For column 28 the loop gives "B" and then "A", so the result is "$AB$"
                ' plus the row. Excel gives "$A$1:$B$2" for a larger range and honours the flags.
                Dim col As String = "", n As Integer = m_c1
                Do While n > 0
                    col = ChrW(65 + (n - 1) Mod 26) & col : n = (n - 1) \ 26
                Loop
                Return "$" & col & "$" & m_r1
            End Get
        End Property

        Public Sub [Select]()
            ' Only the sheet becomes active; no cell selection is kept.
            m_sheet.Select()
        End Sub

        Public ReadOnly Property HasFormula As Boolean
            Get
                Return m_sheet.Formulas.ContainsKey(Worksheet.Key(m_r1, m_c1))
            End Get
        End Property

        Public ReadOnly Property Formula As String
            Get
                Dim f As String = Nothing
                If m_sheet.Formulas.TryGetValue(Worksheet.Key(m_r1, m_c1), f) Then Return f
                Return Text
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Return Store.Text
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return Store.Characters().Font
            End Get
        End Property

        Public ReadOnly Property Characters(Optional ByVal Start As Object = 1, Optional ByVal Length As Object = -1) As Characters
            Get
                Return Store.Characters(CInt(Start), CInt(Length))
            End Get
        End Property
    End Class

    ''' <summary>Format of one character.</summary>
    Friend Class CharFormat
        Public Name As String, Size As Double, Color As Integer, Bold As Boolean, Italic As Boolean

        Friend Function Clone() As CharFormat
            Return CType(MemberwiseClone(), CharFormat)
        End Function

        Friend Function Same(ByVal o As CharFormat) As Boolean
            Return Name = o.Name AndAlso Size = o.Size AndAlso Color = o.Color AndAlso Bold = o.Bold AndAlso Italic = o.Italic
        End Function

        ''' <summary>Reads font/size/color(RRGGBB)/b/i attributes over a base format.</summary>
        Friend Shared Function Read(ByVal el As XElement, ByVal base As CharFormat) As CharFormat
            Dim f As CharFormat = base.Clone()
            If el.Attribute("font") IsNot Nothing Then f.Name = CStr(el.Attribute("font"))
            If el.Attribute("size") IsNot Nothing Then f.Size = Double.Parse(CStr(el.Attribute("size")), System.Globalization.CultureInfo.InvariantCulture)
            If el.Attribute("color") IsNot Nothing Then f.Color = Font.FromRgbHex(CStr(el.Attribute("color")))
            If el.Attribute("b") IsNot Nothing Then f.Bold = CStr(el.Attribute("b")) = "1"
            If el.Attribute("i") IsNot Nothing Then f.Italic = CStr(el.Attribute("i")) = "1"
            Return f
        End Function

        Friend Function Attributes() As XAttribute()
            Return {New XAttribute("font", Name), New XAttribute("size", Size.ToString(System.Globalization.CultureInfo.InvariantCulture)),
                    New XAttribute("color", Font.ToRgbHex(Color)), New XAttribute("b", If(Bold, "1", "0")), New XAttribute("i", If(Italic, "1", "0"))}
        End Function
    End Class

    ''' <summary>Text with one format per character (cells, text boxes, titles); Base is the format of empty text.</summary>
    Friend Class TextStore
        Friend Text As String = ""
        Friend Fmts As New List(Of CharFormat)
        Friend Base As CharFormat
        ''' <summary>Called when a format of this text is set.</summary>
        Friend Written As Action

        Friend Function Characters(Optional ByVal start As Integer = 1, Optional ByVal length As Integer = -1) As Characters
            If length < 0 Then length = Text.Length - start + 1
            start = Math.Max(1, Math.Min(start, Text.Length + 1)) : length = Math.Max(0, Math.Min(length, Text.Length - start + 1))
            Dim list As List(Of CharFormat) = If(length > 0, Fmts.GetRange(start - 1, length), New List(Of CharFormat) From {If(Text = "", Base, Fmts(Math.Min(start, Text.Length) - 1))})
            Return New Characters With {.Text = Text.Substring(start - 1, length), .Font = New Font(list) With {.Written = Written}}
        End Function

        ''' <summary>Runs from r children, or the element's own text, over the element's format.</summary>
        Friend Shared Function Read(ByVal el As XElement, ByVal normal As CharFormat) As TextStore
            Dim ts As New TextStore With {.Base = CharFormat.Read(el, normal)}
            Dim runs As List(Of XElement) = el.Elements("r").ToList()
            If runs.Count = 0 Then runs.Add(New XElement("r", String.Concat(el.Nodes().OfType(Of XText)().Select(Function(t) t.Value)).Trim()))
            For Each r As XElement In runs
                Dim f As CharFormat = CharFormat.Read(r, ts.Base)
                ts.Text &= r.Value
                For i As Integer = 1 To r.Value.Length
                    ts.Fmts.Add(f.Clone())
                Next
            Next
            Return ts
        End Function

        Friend Sub Write(ByVal el As XElement)
            el.Add(Base.Attributes())
            Dim i As Integer = 0
            Do While i < Text.Length
                Dim j As Integer = i + 1
                Do While j < Text.Length AndAlso Fmts(j).Same(Fmts(i))
                    j += 1
                Loop
                el.Add(New XElement("r", Fmts(i).Attributes(), Text.Substring(i, j - i)))
                i = j
            Loop
        End Sub
    End Class

    Public Class Characters
        Public Property Text As String
        Public Property Font As Font
    End Class

    ''' <summary>The font of one or more characters: reading gives the first one's, setting sets all.</summary>
    Public Class Font
        Private ReadOnly m_fmts As List(Of CharFormat)
        ''' <summary>Excel's default 56-colour palette (RRGGBB) behind ColorIndex 1-56.</summary>
        Private Shared ReadOnly Palette As String() = ("000000 FFFFFF FF0000 00FF00 0000FF FFFF00 FF00FF 00FFFF 800000 008000 000080 808000 800080 008080 C0C0C0 808080 " &
            "9999FF 993366 FFFFCC CCFFFF 660066 FF8080 0066CC CCCCFF 000080 FF00FF FFFF00 00FFFF 800080 800000 008080 0000FF 00CCFF CCFFFF CCFFCC FFFF99 " &
            "99CCFF FF99CC CC99FF FFCC99 3366FF 33CCCC 99CC00 FFCC00 FF9900 FF6600 666699 969696 003366 339966 003300 333300 993300 993366 333399 333333").Split(" "c)

        Friend Written As Action

        Friend Sub New(ByVal fmts As List(Of CharFormat))
            m_fmts = fmts
        End Sub

        Private Sub SetAll(ByVal change As Action(Of CharFormat))
            m_fmts.ForEach(change)
            If Written IsNot Nothing Then Written()
        End Sub

        ''' <summary>"RRGGBB" to Excel's colour number (red in the low byte).</summary>
        Friend Shared Function FromRgbHex(ByVal hex As String) As Integer
            Dim v As Integer = Convert.ToInt32(hex, 16)
            Return ((v >> 16) And 255) Or (v And &HFF00) Or ((v And 255) << 16)
        End Function

        Friend Shared Function ToRgbHex(ByVal color As Integer) As String
            Return FromRgbHex(color.ToString("X6")).ToString("X6")
        End Function

        Public Property Name As String
            Get
                ' When the characters differ, this reads the first character's value, whereas
                ' Excel returns Null for mixed formatting.
                Return m_fmts(0).Name
            End Get
            Set(ByVal value As String)
                SetAll(Sub(f) f.Name = value)
            End Set
        End Property

        Public Property Size As Double
            Get
                Return m_fmts(0).Size
            End Get
            Set(ByVal value As Double)
                SetAll(Sub(f) f.Size = value)
            End Set
        End Property

        Public Property Color As Integer
            Get
                Return m_fmts(0).Color
            End Get
            Set(ByVal value As Integer)
                SetAll(Sub(f) f.Color = value)
            End Set
        End Property

        ''' <summary>Palette position of the colour (0 when the colour is not in the palette).</summary>
        Public Property ColorIndex As Integer
            Get
                Return Array.IndexOf(Palette, ToRgbHex(Color)) + 1
            End Get
            Set(ByVal value As Integer)
                ' Only 1 to 56 work here. Excel's xlColorIndexAutomatic and xlColorIndexNone are
                ' negative and throw here when indexing the palette.
                Color = FromRgbHex(Palette(value - 1))
            End Set
        End Property

        Public Property Bold As Boolean
            Get
                Return m_fmts(0).Bold
            End Get
            Set(ByVal value As Boolean)
                SetAll(Sub(f) f.Bold = value)
            End Set
        End Property

        Public Property Italic As Boolean
            Get
                Return m_fmts(0).Italic
            End Get
            Set(ByVal value As Boolean)
                SetAll(Sub(f) f.Italic = value)
            End Set
        End Property
    End Class

    Public Class PageSetup
        Public Property PaperSize As Integer = 9
        Public Property Orientation As XlPageOrientation = XlPageOrientation.xlPortrait
        Public Property TopMargin As Double = 54
        Public Property BottomMargin As Double = 54
        Public Property LeftMargin As Double = 50.4
        Public Property RightMargin As Double = 50.4
        Public Property HeaderMargin As Double = 21.6
        Public Property FooterMargin As Double = 21.6
        Public Property LeftHeader As String = ""
        Public Property CenterHeader As String = ""
        Public Property RightHeader As String = ""
        Public Property LeftFooter As String = ""
        Public Property CenterFooter As String = ""
        Public Property RightFooter As String = ""

        ''' <summary>Attributes named like the properties.</summary>
        Friend Sub Read(ByVal el As XElement)
            If el Is Nothing Then Return
            For Each p As System.Reflection.PropertyInfo In GetType(PageSetup).GetProperties()
                Dim a As XAttribute = el.Attribute(p.Name)
                If a Is Nothing Then Continue For
                p.SetValue(Me, If(p.PropertyType.IsEnum, [Enum].ToObject(p.PropertyType, CInt(a.Value)),
                                  Convert.ChangeType(a.Value, p.PropertyType, System.Globalization.CultureInfo.InvariantCulture)))
            Next
        End Sub

        Friend Function Write() As XElement
            Return New XElement("pageSetup", GetType(PageSetup).GetProperties().Select(
                Function(p) New XAttribute(p.Name, If(TypeOf p.GetValue(Me) Is Double, CDbl(p.GetValue(Me)).ToString(System.Globalization.CultureInfo.InvariantCulture),
                                                      If(TypeOf p.GetValue(Me) Is [Enum], CInt(p.GetValue(Me)).ToString(), CStr(p.GetValue(Me)))))))
        End Function
    End Class

    ''' <summary>A text box, and anything else that has text with per-character fonts (chart and axis titles, text frames).</summary>
    Public Class TextBox
        Friend Store As TextStore

        Public ReadOnly Property Text As String
            Get
                Return Store.Text
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return Store.Characters().Font
            End Get
        End Property

        Public ReadOnly Property Characters(Optional ByVal Start As Object = 1, Optional ByVal Length As Object = -1) As Characters
            Get
                Return Store.Characters(CInt(Start), CInt(Length))
            End Get
        End Property
    End Class

    Public Class Shape
        Friend Name As String
        Public Property Type As MsoShapeType
        Public ReadOnly Property GroupItems As New Shapes
        Friend Box As New TextBox

        Public ReadOnly Property DrawingObject As TextBox
            Get
                Return Box
            End Get
        End Property

        Public ReadOnly Property TextFrame As TextBox
            Get
                Return Box
            End Get
        End Property
    End Class

    Public Class Shapes
        Friend ReadOnly List As New List(Of Shape)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Shape
            Get
                ' Takes only a 1-based number. Excel also looks a shape up by name, which fails
                ' here in CInt.
                Return List(CInt(Index) - 1)
            End Get
        End Property

        Friend Sub Read(ByVal parent As XElement, ByVal normal As CharFormat)
            For Each el As XElement In parent.Elements("shape")
                Dim s As New Shape With {.Name = CStr(el.Attribute("name")), .Type = CType(CInt(el.Attribute("type")), MsoShapeType)}
                s.Box.Store = TextStore.Read(el, normal)
                s.GroupItems.Read(el, normal)
                List.Add(s)
            Next
        End Sub

        Friend Sub Write(ByVal parent As XElement)
            For Each s As Shape In List
                Dim el As New XElement("shape", New XAttribute("name", If(s.Name, "")), New XAttribute("type", CInt(s.Type)))
                s.Box.Store.Write(el)
                s.GroupItems.Write(el)
                parent.Add(el)
            Next
        End Sub
    End Class

    Public Class ChartObject
        Friend Name As String
        Public Property Chart As Chart

        Public Sub Activate()
            ' Only the worksheet holding the chart becomes active. Excel's ChartObject.Activate
            ' also makes the chart the active chart, which this model does not track.
            Chart.Parent.ActiveSheet = Chart.Parent.Sheets.List.Find(Function(s) TypeOf s Is Worksheet AndAlso CType(s, Worksheet).ChartList.Contains(Me))
        End Sub
    End Class

    Public Class ChartObjects
        Private ReadOnly m_list As List(Of ChartObject)

        Friend Sub New(ByVal list As List(Of ChartObject))
            m_list = list
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As ChartObject
            Get
                ' Number only; Excel also takes the chart object's name.
                Return m_list(CInt(Index) - 1)
            End Get
        End Property
    End Class

    ''' <summary>A font-only chart element (legend).</summary>
    Public Class Legend
        Friend Store As TextStore

        Public ReadOnly Property Font As Font
            Get
                Return Store.Characters().Font
            End Get
        End Property
    End Class

    ''' <summary>Tick labels of an axis: font only.</summary>
    Public Class TickLabels
        Inherits Legend
    End Class

    Public Class Axis
        ''' <summary>XlAxisType: 1 category, 2 value, 3 series.</summary>
        Public Property Type As Integer
        Public Property AxisTitle As TextBox
        Public ReadOnly Property TickLabels As New TickLabels

        Public ReadOnly Property HasTitle As Boolean
            Get
                Return AxisTitle IsNot Nothing
            End Get
        End Property
    End Class

    ''' <summary>A chart: embedded in a chart object, or a chart sheet of its own.</summary>
    Public Class Chart
        Inherits SheetBase
        Public Property ChartTitle As TextBox
        Public Property Legend As Legend
        Friend ReadOnly AxisList As New List(Of Axis)

        Public Overrides ReadOnly Property Type As XlSheetType
            Get
                Return XlSheetType.xlChart
            End Get
        End Property

        Public ReadOnly Property HasTitle As Boolean
            Get
                ' Read-only here, while in Excel setting HasTitle adds or removes the title; the
                ' same holds for HasLegend.
                Return ChartTitle IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property HasLegend As Boolean
            Get
                Return Legend IsNot Nothing
            End Get
        End Property

        ''' <summary>Excel's Axes() without arguments: all axes of the chart.</summary>
        Public Function Axes() As Object
            ' Gives the axes as a 0-based List in file order. Excel's Axes() is a 1-based
            ' collection, so an index written for Excel picks the next axis here.
            Return AxisList
        End Function

        ''' <summary>A chart sheet has no embedded chart objects.</summary>
        Public Function ChartObjects() As Object
            ' Always empty, although Excel lets a chart sheet hold embedded charts.
            Return New ChartObjects(New List(Of ChartObject))
        End Function

        Friend Overrides Sub Read(ByVal el As XElement)
            MyBase.Read(el)
            ReadChart(el)
        End Sub

        Friend Sub ReadChart(ByVal el As XElement)
            If el.Element("title") IsNot Nothing Then ChartTitle = New TextBox With {.Store = TextStore.Read(el.Element("title"), Parent.Normal)}
            If el.Element("legend") IsNot Nothing Then Legend = New Legend With {.Store = TextStore.Read(el.Element("legend"), Parent.Normal)}
            For Each a As XElement In el.Elements("axis")
                Dim ax As New Axis With {.Type = CInt(a.Attribute("type"))}
                ax.TickLabels.Store = TextStore.Read(a, Parent.Normal)
                If a.Element("title") IsNot Nothing Then ax.AxisTitle = New TextBox With {.Store = TextStore.Read(a.Element("title"), Parent.Normal)}
                AxisList.Add(ax)
            Next
        End Sub

        Friend Overrides Function Write() As XElement
            Dim el As XElement = MyBase.Write()
            el.Add(New XAttribute("type", "chart"))
            Return WriteChart(el)
        End Function

        Friend Function WriteChart(ByVal el As XElement) As XElement
            If HasTitle Then el.Add(WriteText("title", ChartTitle.Store))
            For Each ax As Axis In AxisList
                Dim a As XElement = WriteText("axis", ax.TickLabels.Store)
                a.Add(New XAttribute("type", ax.Type))
                If ax.HasTitle Then a.Add(WriteText("title", ax.AxisTitle.Store))
                el.Add(a)
            Next
            If HasLegend Then el.Add(WriteText("legend", Legend.Store))
            Return el
        End Function

        Private Shared Function WriteText(ByVal name As String, ByVal ts As TextStore) As XElement
            Dim el As New XElement(name)
            ts.Write(el)
            Return el
        End Function
    End Class

End Namespace
