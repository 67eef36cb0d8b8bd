' Stand-in for Word's object model (Microsoft.Office.Interop.Word): plain in-memory objects,
' only the members the project calls. Word itself is a host program and is not rebuilt.
' A document is a list of characters per story (main text, headers, footers, header text boxes),
' each with its font, size, colour, highlight, field and revision. Documents.Open reads and
' Save/SaveAs write a small XML file of this stand-in's own (see stubs/OfficeHost/doc.xml):
'   <document title author> <section paper orientation top bottom left right header footer>
'   <header>/<footer> hold <p> and <textbox><p>..</p></textbox>; <p> holds <r> runs and
'   <field code> around runs; <r font ascii fareast size color highlight rev>text</r>.
Namespace Global.Microsoft.Office.Interop.Word

    ''' <summary>
    ''' Each opened document is held as lists of formatted characters, one list per story, and
    ''' Range, Paragraph, Font and Revision read and change those lists by offsets rather than
    ''' holding copies of the text. Open builds the sections, the main story and the header, footer
    ''' and text-box stories from the XML file. It also chains each header to the next header and
    ''' each footer to the next footer through Next, which NextStoryRange follows. Save writes the
    ''' same shape back and merges neighbouring characters with equal formatting into runs. Saved
    ''' turns false when text is set or highlight is changed, and true after Save. ActiveDocument is
    ''' the document Open added last, and the dialog and window helpers read it.
    ''' </summary>
    Public Enum WdViewType
        wdNormalView = 1
        wdPrintView = 3
    End Enum

    Public Enum WdSeekView
        wdSeekMainDocument = 0
        wdSeekCurrentPageHeader = 9
        wdSeekCurrentPageFooter = 10
        wdSeekFootnotes = 7
        wdSeekEndnotes = 8
    End Enum

    Public Enum WdSpecialPane
        wdPaneNone = 0
        wdPaneComments = 15
    End Enum

    Public Enum WdStoryType
        wdMainTextStory = 1
        wdTextFrameStory = 5
        wdPrimaryHeaderStory = 7
        wdPrimaryFooterStory = 9
    End Enum

    Public Enum WdColorIndex
        wdNoHighlight = 0
        wdBlack = 1
        wdTurquoise = 3
        wdBrightGreen = 4
        wdPink = 5
        wdRed = 6
        wdYellow = 7
    End Enum

    Public Enum WdHeaderFooterIndex
        wdHeaderFooterPrimary = 1
    End Enum

    Public Enum WdOrientation
        wdOrientPortrait = 0
        wdOrientLandscape = 1
    End Enum

    Public Enum WdWordDialog
        wdDialogToolsAcceptRejectChanges = 506
    End Enum

    Public Enum WdConstants
        wdUndefined = 9999999
    End Enum

    Public Class View
        Public Property Type As WdViewType = WdViewType.wdPrintView
        ''' <summary>
        ''' Setting SeekView or SplitSpecial only stores the value. Unlike in Word, no pane opens
        ''' and the selection does not move into a header or footer.
        ''' </summary>
        Public Property SeekView As WdSeekView = WdSeekView.wdSeekMainDocument
        Public Property SplitSpecial As WdSpecialPane = WdSpecialPane.wdPaneNone
    End Class

    Public Class Window
        Public Property SplitVertical As Integer = 100
        Public ReadOnly Property View As New View
        Friend m_Selection As Selection
        Public ReadOnly Property Selection As Selection
            Get
                Return m_Selection
            End Get
        End Property
    End Class

    Public Class Selection
        Private ReadOnly m_Range As Range
        Friend Sub New(ByVal r As Range)
            m_Range = New Range(r.Story, r.Start, r.End)
        End Sub
        Public ReadOnly Property Range As Range
            Get
                Return New Range(m_Range.Story, m_Range.Start, m_Range.End)
            End Get
        End Property
    End Class

    ''' <summary>A 1-based collection, as Word's collections are.</summary>
    Public Class Items(Of T)
        Implements IEnumerable(Of T)
        Friend ReadOnly List As New List(Of T)
        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                Return List(index - 1)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return List.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    ''' <summary>One character with its formatting.</summary>
    Friend Class Ch
        Public C As Char
        Public Font, Ascii, FarEast, Rev As String
        Public Size As Single
        Public Color, Highlight As Integer
        Public Field As Field
        Public Function Copy(ByVal c As Char) As Ch
            Dim n As Ch = CType(MemberwiseClone(), Ch)
            n.C = c
            Return n
        End Function
    End Class

    Friend Class Story
        Public Type As WdStoryType
        Public Doc As Document
        Public ReadOnly Chars As New List(Of Ch)
        Public [Next] As Story
        Public Function All() As Range
            Return New Range(Me, 0, Chars.Count)
        End Function
        ''' <summary>Start offsets of the paragraphs, then the story's end.</summary>
        Public Function ParaStarts() As List(Of Integer)
            Dim r As New List(Of Integer) From {0}
            For i As Integer = 0 To Chars.Count - 1
                If Chars(i).C = vbCr OrElse i = Chars.Count - 1 Then r.Add(i + 1)
            Next
            Return r
        End Function
    End Class

    Public Class Field
        Friend Code As String
    End Class

    Public Class Revision
        Friend Kind As String
        Public ReadOnly Property Range As Range
        Friend Sub New(ByVal kind As String, ByVal r As Range)
            Me.Kind = kind
            Range = r
        End Sub
    End Class

    Public Class Range
        Friend ReadOnly Story As Story
        Public Property Start As Integer
        Public Property [End] As Integer

        Friend Sub New(ByVal s As Story, ByVal st As Integer, ByVal en As Integer)
            Story = s
            Start = st
            [End] = en
        End Sub

        Friend Function Chars() As List(Of Ch)
            Return Story.Chars.GetRange(Start, [End] - Start)
        End Function

        Public ReadOnly Property StoryType As WdStoryType
            Get
                Return Story.Type
            End Get
        End Property

        Public ReadOnly Property NextStoryRange As Range
            Get
                Return If(Story.Next Is Nothing, Nothing, Story.Next.All())
            End Get
        End Property

        ''' <summary>Setting the text gives all new characters the formatting of the first one, as Word does.</summary>
        Public Property Text As String
            Get
                Return New String(Chars().Select(Function(c) c.C).ToArray())
            End Get
            Set(ByVal value As String)
                Dim tmpl As Ch = Story.Chars(Math.Min(Start, Story.Chars.Count - 1))
                Story.Chars.RemoveRange(Start, [End] - Start)
                Story.Chars.InsertRange(Start, value.Select(Function(c) tmpl.Copy(c)))
                [End] = Start + value.Length
                Story.Doc.Saved = False
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        ''' <summary>
        ''' This property is write-only here, whereas Word's HighlightColorIndex can also be read.
        ''' Font's properties are likewise read-only here but can be set in Word.
        ''' </summary>
        Public WriteOnly Property HighlightColorIndex As WdColorIndex
            Set(ByVal value As WdColorIndex)
                For Each c As Ch In Chars()
                    c.Highlight = value
                Next
                Story.Doc.Saved = False
            End Set
        End Property

        ''' <summary>The whole paragraphs that this range touches.</summary>
        Public ReadOnly Property Paragraphs As Items(Of Paragraph)
            Get
                Dim r As New Items(Of Paragraph), p As List(Of Integer) = Story.ParaStarts()
                For i As Integer = 0 To p.Count - 2
                    If p(i + 1) > Start AndAlso (p(i) < [End] OrElse p(i) = Start) Then r.List.Add(New Paragraph(New Range(Story, p(i), p(i + 1))))
                Next
                Return r
            End Get
        End Property

        Public ReadOnly Property Characters As Items(Of Range)
            Get
                Dim r As New Items(Of Range)
                For i As Integer = Start To [End] - 1
                    r.List.Add(New Range(Story, i, i + 1))
                Next
                Return r
            End Get
        End Property

        Public ReadOnly Property Fields As Items(Of Field)
            Get
                Dim r As New Items(Of Field)
                r.List.AddRange(Chars().Where(Function(c) c.Field IsNot Nothing).Select(Function(c) c.Field).Distinct())
                Return r
            End Get
        End Property

        ''' <summary>Each run of inserted or deleted characters is one revision.</summary>
        Public ReadOnly Property Revisions As Items(Of Revision)
            Get
                Dim r As New Items(Of Revision)
                For i As Integer = Start To [End] - 1
                    Dim k As String = Story.Chars(i).Rev
                    If k Is Nothing Then Continue For
                    If i > Start AndAlso Story.Chars(i - 1).Rev = k Then
                        r.List(r.Count - 1).Range.End = i + 1
                    Else
                        r.List.Add(New Revision(k, New Range(Story, i, i + 1)))
                    End If
                Next
                Return r
            End Get
        End Property

        Public Function InStory(ByVal r As Range) As Boolean
            Return r.Story Is Story
        End Function

        Public Sub [Select]()
            Story.Doc.ActiveWindow.m_Selection = New Selection(Me)
        End Sub

        ''' <summary>
        ''' This takes no arguments and returns this same range, whereas Word's Range.GoTo moves to
        ''' the page, line or other item that its arguments name.
        ''' </summary>
        Public Function [GoTo]() As Range
            Return Me
        End Function
    End Class

    ''' <summary>A range's font; a value that differs within the range reads as "" or 9999999, as in Word.</summary>
    Public Class Font
        Private ReadOnly m_Range As Range
        Friend Sub New(ByVal r As Range)
            m_Range = r
        End Sub
        Friend Function Common(Of T)(ByVal pick As Func(Of Ch, T), ByVal mixed As T) As T
            Dim cs As List(Of Ch) = m_Range.Chars()
            If cs.Count = 0 AndAlso m_Range.Story.Chars.Count > 0 Then cs.Add(m_Range.Story.Chars(Math.Min(m_Range.Start, m_Range.Story.Chars.Count - 1)))
            If cs.Count = 0 Then Return mixed
            Dim v As T = pick(cs(0))
            Return If(cs.All(Function(c) Equals(pick(c), v)), v, mixed)
        End Function
        Public ReadOnly Property Name As String
            Get
                Return Common(Function(c) c.Font, "")
            End Get
        End Property
        Public ReadOnly Property NameAscii As String
            Get
                Return Common(Function(c) c.Ascii, "")
            End Get
        End Property
        Public ReadOnly Property NameFarEast As String
            Get
                Return Common(Function(c) c.FarEast, "")
            End Get
        End Property
        Public ReadOnly Property Size As Single
            Get
                Return Common(Function(c) c.Size, 9999999.0F)
            End Get
        End Property
        ''' <summary>Red in the low byte (as VB's RGB gives it); -16777216 is the automatic colour.</summary>
        Public ReadOnly Property Color As Integer
            Get
                Return Common(Function(c) c.Color, 9999999)
            End Get
        End Property
    End Class

    Public Class Paragraph
        Public ReadOnly Property Range As Range
        Friend Sub New(ByVal r As Range)
            Range = r
        End Sub
    End Class

    Public Class PageSetup
        Public Property PaperSize As Integer
        Public Property Orientation As WdOrientation
        Public Property TopMargin As Single
        Public Property BottomMargin As Single
        Public Property LeftMargin As Single
        Public Property RightMargin As Single
        Public Property HeaderDistance As Single
        Public Property FooterDistance As Single
    End Class

    Public Class TextFrame
        Public ReadOnly Property TextRange As Range
        Friend Sub New(ByVal r As Range)
            TextRange = r
        End Sub
        Public ReadOnly Property HasText As Boolean
            Get
                Return TextRange.Story.Chars.Any(Function(c) c.C <> vbCr)
            End Get
        End Property
    End Class

    Public Class Shape
        Public ReadOnly Property TextFrame As TextFrame
        Friend Sub New(ByVal s As Story)
            TextFrame = New TextFrame(s.All())
        End Sub
    End Class

    Public Class HeaderFooter
        Friend Story As Story, Doc As Document
        ''' <summary>This header's or footer's own text boxes.</summary>
        Friend ReadOnly Boxes As New List(Of Shape)
        ''' <summary>As in Word: the text boxes of all the document's headers and footers.</summary>
        Public ReadOnly Property Shapes As Items(Of Shape)
            Get
                Dim all As New Items(Of Shape)
                For Each s As Section In Doc.Sections
                    all.List.AddRange(s.Header.Boxes) : all.List.AddRange(s.Footer.Boxes)
                Next
                Return all
            End Get
        End Property
    End Class

    Public Class Section
        Friend m_Doc As Document
        Friend FirstPara, LastPara As Integer
        Public ReadOnly Property Index As Integer
        Public ReadOnly Property PageSetup As New PageSetup
        Friend ReadOnly Header As New HeaderFooter, Footer As New HeaderFooter
        Friend Sub New(ByVal doc As Document, ByVal index As Integer)
            m_Doc = doc
            Me.Index = index
            Header.Doc = doc : Footer.Doc = doc
        End Sub
        Public ReadOnly Property Headers(ByVal index As WdHeaderFooterIndex) As HeaderFooter
            Get
                ' The index is ignored, so first-page and even-page requests also get the primary
                ' header. In Word, each of these is a separate HeaderFooter.
                Return Header
            End Get
        End Property
        ''' <summary>The section's paragraphs of the main text.</summary>
        Public ReadOnly Property Range As Range
            Get
                Dim p As List(Of Integer) = m_Doc.Main.ParaStarts()
                Return New Range(m_Doc.Main, p(FirstPara), p(LastPara + 1))
            End Get
        End Property
    End Class

    Public Class Document
        Public ReadOnly Property ActiveWindow As New Window
        Public ReadOnly Property Sections As New Items(Of Section)
        Public Property Saved As Boolean = True
        Public ReadOnly Property [ReadOnly] As Boolean
        Public ReadOnly Property FullName As String = ""
        Public ReadOnly Property Name As String = ""
        Friend Main As New Story With {.Type = WdStoryType.wdMainTextStory}
        Friend Title, Author As String

        Public Function Range(Optional ByVal Start As Integer = 0, Optional ByVal [End] As Integer = -1) As Range
            Return New Range(Main, Start, If([End] < 0, Main.Chars.Count, [End]))
        End Function

        Public ReadOnly Property Characters As Items(Of Range)
            Get
                Return Main.All().Characters
            End Get
        End Property

        ''' <summary>The first story of each type; later ones of the type follow through NextStoryRange.</summary>
        Public ReadOnly Property StoryRanges As Items(Of Range)
            Get
                ' Items here are indexed by position, while Word indexes StoryRanges by
                ' WdStoryType. So StoryRanges(wdPrimaryHeaderStory), as written for Word, is out
                ' of range in a list of at most three entries.
                Dim r As New Items(Of Range)
                r.List.Add(Main.All())
                For Each first As Story In {Sections.List.Select(Function(s) s.Header.Story).FirstOrDefault(Function(s) s IsNot Nothing),
                                            Sections.List.Select(Function(s) s.Footer.Story).FirstOrDefault(Function(s) s IsNot Nothing)}
                    If first IsNot Nothing Then r.List.Add(first.All())
                Next
                Return r
            End Get
        End Property

        Friend Shared Function Open(ByVal path As String) As Document
            Dim d As New Document With {._FullName = IO.Path.GetFullPath(path), ._Name = IO.Path.GetFileName(path),
                                        ._ReadOnly = (IO.File.GetAttributes(path) And IO.FileAttributes.ReadOnly) <> 0}
            Dim x As XElement = XDocument.Load(path, LoadOptions.PreserveWhitespace).Root
            d.Title = CStr(x.@title)
            d.Author = CStr(x.@author)
            Dim lastHeader, lastFooter As Story
            For Each xs As XElement In x.<section>
                Dim s As New Section(d, d.Sections.Count + 1)
                With s.PageSetup
                    .PaperSize = CInt(xs.@paper) : .Orientation = CType(CInt(xs.@orientation), WdOrientation)
                    .TopMargin = Val(xs.@top) : .BottomMargin = Val(xs.@bottom) : .LeftMargin = Val(xs.@left) : .RightMargin = Val(xs.@right)
                    .HeaderDistance = Val(xs.@header) : .FooterDistance = Val(xs.@footer)
                End With
                s.FirstPara = d.Main.Chars.Where(Function(c) c.C = vbCr).Count()
                ReadParas(xs.<p>, d.Main)
                s.LastPara = d.Main.Chars.Where(Function(c) c.C = vbCr).Count() - 1
                For Each hf As HeaderFooter In {s.Header, s.Footer}
                    Dim xh As XElement = xs.Element(If(hf Is s.Header, "header", "footer"))
                    If xh Is Nothing Then Continue For
                    hf.Story = New Story With {.Doc = d, .Type = If(hf Is s.Header, WdStoryType.wdPrimaryHeaderStory, WdStoryType.wdPrimaryFooterStory)}
                    ReadParas(xh.<p>, hf.Story)
                    For Each tb As XElement In xh.<textbox>
                        Dim ts As New Story With {.Doc = d, .Type = WdStoryType.wdTextFrameStory}
                        ReadParas(tb.<p>, ts)
                        hf.Boxes.Add(New Shape(ts))
                    Next
                    If hf Is s.Header Then
                        If lastHeader IsNot Nothing Then lastHeader.Next = hf.Story
                        lastHeader = hf.Story
                    Else
                        If lastFooter IsNot Nothing Then lastFooter.Next = hf.Story
                        lastFooter = hf.Story
                    End If
                Next
                d.Sections.List.Add(s)
            Next
            d.Main.Doc = d
            d.ActiveWindow.m_Selection = New Selection(d.Range(0, 0))
            Return d
        End Function

        Private Shared Sub ReadParas(ByVal ps As IEnumerable(Of XElement), ByVal st As Story)
            For Each p As XElement In ps
                Dim last As New Ch With {.Font = "ＭＳ 明朝", .Ascii = "ＭＳ 明朝", .FarEast = "ＭＳ 明朝", .Size = 10.5, .Color = -16777216}
                For Each e As XElement In p.Elements()
                    Dim fld As Field = If(e.Name = "field", New Field With {.Code = e.@code}, Nothing)
                    For Each r As XElement In If(fld Is Nothing, {e}, e.<r>)
                        Dim f As String = If(r.@font, "ＭＳ 明朝")
                        last = New Ch With {.Font = f, .Ascii = If(r.@ascii, f), .FarEast = If(r.@fareast, f), .Size = CSng(Val(If(r.@size, "10.5"))),
                                            .Color = CInt(If(r.@color, "-16777216")), .Highlight = CInt(If(r.@highlight, "0")), .Rev = r.@rev, .Field = fld}
                        For Each c As Char In r.Value
                            st.Chars.Add(last.Copy(c))
                        Next
                    Next
                Next
                Dim mark As Ch = last.Copy(vbCr)
                mark.Field = Nothing
                mark.Rev = Nothing
                st.Chars.Add(mark)
            Next
        End Sub

        Public Sub Save()
            Dim x As New XElement("document", New XAttribute("title", If(Title, "")), New XAttribute("author", If(Author, "")))
            For Each s As Section In Sections
                Dim xs As New XElement("section", New XAttribute("paper", s.PageSetup.PaperSize), New XAttribute("orientation", CInt(s.PageSetup.Orientation)),
                    New XAttribute("top", s.PageSetup.TopMargin), New XAttribute("bottom", s.PageSetup.BottomMargin),
                    New XAttribute("left", s.PageSetup.LeftMargin), New XAttribute("right", s.PageSetup.RightMargin),
                    New XAttribute("header", s.PageSetup.HeaderDistance), New XAttribute("footer", s.PageSetup.FooterDistance))
                For Each hf As HeaderFooter In {s.Header, s.Footer}
                    If hf.Story Is Nothing Then Continue For
                    Dim xh As New XElement(If(hf Is s.Header, "header", "footer"), WriteParas(hf.Story.All()))
                    For Each sh As Shape In hf.Boxes
                        xh.Add(New XElement("textbox", WriteParas(sh.TextFrame.TextRange)))
                    Next
                    xs.Add(xh)
                Next
                xs.Add(WriteParas(s.Range))
                x.Add(xs)
            Next
            x.Save(FullName)
            Saved = True
        End Sub

        Public Sub SaveAs(ByVal FileName As String)
            _FullName = IO.Path.GetFullPath(FileName)
            _Name = IO.Path.GetFileName(FileName)
            Save()
        End Sub

        ''' <summary>One p per paragraph; characters with equal formatting make one r, runs of one field one field.</summary>
        Private Shared Function WriteParas(ByVal r As Range) As List(Of XElement)
            Dim ps As New List(Of XElement)
            For Each para As Paragraph In r.Paragraphs
                Dim xp As New XElement("p"), run As XElement = Nothing, prev As Ch = Nothing
                For Each c As Ch In para.Range.Chars().Where(Function(k) k.C <> vbCr)
                    If prev Is Nothing OrElse c.Field IsNot prev.Field OrElse c.Font <> prev.Font OrElse c.Ascii <> prev.Ascii OrElse c.FarEast <> prev.FarEast _
                        OrElse c.Size <> prev.Size OrElse c.Color <> prev.Color OrElse c.Highlight <> prev.Highlight OrElse c.Rev <> prev.Rev Then
                        run = New XElement("r", New XAttribute("font", c.Font), New XAttribute("size", c.Size), New XAttribute("color", c.Color))
                        If c.Ascii <> c.Font Then run.SetAttributeValue("ascii", c.Ascii)
                        If c.FarEast <> c.Font Then run.SetAttributeValue("fareast", c.FarEast)
                        If c.Highlight <> 0 Then run.SetAttributeValue("highlight", c.Highlight)
                        run.SetAttributeValue("rev", c.Rev)
                        If c.Field Is Nothing Then
                            xp.Add(run)
                        ElseIf prev IsNot Nothing AndAlso prev.Field Is c.Field Then
                            CType(xp.LastNode, XElement).Add(run)
                        Else
                            xp.Add(New XElement("field", New XAttribute("code", If(c.Field.Code, "")), run))
                        End If
                    End If
                    run.Value &= c.C
                    prev = c
                Next
                ps.Add(xp)
            Next
            Return ps
        End Function
    End Class

    ''' <summary>A built-in dialog: Show opens a plain window with what it stands for.</summary>
    Public Class Dialog
        Private ReadOnly m_App As _Application
        Private ReadOnly m_Id As WdWordDialog
        Friend Sub New(ByVal app As _Application, ByVal id As WdWordDialog)
            m_App = app
            m_Id = id
        End Sub
        ''' <summary>
        ''' This only lists the revisions and accepts or rejects nothing, unlike Word's dialog.
        ''' </summary>
        Public Function Show() As Integer
            Dim d As Document = m_App.ActiveDocument
            Dim lines As New List(Of String)
            For Each st As Range In d.StoryRanges
                Do Until st Is Nothing
                    For Each rv As Revision In st.Revisions
                        lines.Add(If(rv.Kind = "delete", "削除: ", "挿入: ") & rv.Range.Text)
                    Next
                    st = st.NextStoryRange
                Loop
            Next
            Return _Application.ShowWindow("変更の承諾または元に戻す", lines)
        End Function
    End Class

    Public Class Documents
        Inherits Items(Of Document)
        Public Function Open(ByVal FileName As String) As Document
            ' Opening a file that is already open adds a second Document, whereas Word normally
            ' returns the one already open.
            List.Add(Document.Open(FileName))
            Return List(List.Count - 1)
        End Function
    End Class

    Public Class _Application
        Public ReadOnly Property Documents As New Documents
        Public ReadOnly Property CommandBars As New Global.Microsoft.Office.Core.CommandBars

        Public Sub New()
            ' 750: the document properties window.
            CommandBars.Commands(750) = Sub()
                                            Dim d As Document = ActiveDocument
                                            ShowWindow("文書のプロパティ", {"ファイル名: " & d.Name, "場所: " & IO.Path.GetDirectoryName(d.FullName),
                                                "タイトル: " & d.Title, "作成者: " & d.Author, "セクション数: " & d.Sections.Count,
                                                "文字数: " & d.Main.Chars.Where(Function(c) c.C <> vbCr).Count()})
                                        End Sub
        End Sub

        Public ReadOnly Property ActiveDocument As Document
            Get
                ' With no document open this gives Nothing, where Word raises an error.
                Return If(Documents.Count = 0, Nothing, Documents(Documents.Count))
            End Get
        End Property

        Public ReadOnly Property Dialogs(ByVal index As WdWordDialog) As Dialog
            Get
                Return New Dialog(Me, index)
            End Get
        End Property

        ''' <summary>A modal window listing the lines, with a 閉じる button.</summary>
        Friend Shared Function ShowWindow(ByVal title As String, ByVal lines As IEnumerable(Of String)) As Integer
            Using f As New Form With {.Text = title, .Width = 420, .Height = 300, .StartPosition = FormStartPosition.CenterScreen}
                Dim close As New Button With {.Text = "閉じる", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.Cancel}
                f.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Vertical,
                                                 .Text = String.Join(vbCrLf, If(lines.Any(), lines, {"(なし)"}))})
                f.Controls.Add(close)
                f.CancelButton = close
                f.ActiveControl = close
                f.ShowDialog()
            End Using
            ' This always returns -1, however the window was closed, whereas Word's Show returns 0
            ' when the dialog is cancelled.
            Return -1
        End Function
    End Class

    Public Class Application
        Inherits _Application
    End Class

End Namespace
