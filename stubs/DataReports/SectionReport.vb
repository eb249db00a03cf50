' Stand-in for the outside report engine's report object (namespace DataReports): a report layout
' kept as XML, filled from a DataTable into pages, written to PDF (through the PdfPig package) and
' "printed" by writing the PDF into a print folder, as there is no printer here. See README.md.
Imports System.IO
Imports System.Xml.Linq
Imports UglyToad.PdfPig.Core
Imports UglyToad.PdfPig.Writer
Imports UglyToad.PdfPig.Fonts.Standard14Fonts

Namespace DataReports

    ''' <summary>One thing drawn on a page, in points from the page's top-left corner: text, an image (PNG bytes) or a line.</summary>
    Public Class ReportItem
        Public X As Single, Y As Single, Width As Single, Height As Single
        Public Text As String = ""
        Public Size As Single = 10
        Public Bold As Boolean = False
        Public Image As Byte() = Nothing
        Public IsLine As Boolean = False
    End Class

    Public Class ReportPage
        Public Items As New List(Of ReportItem)
    End Class

    ''' <summary>A Field element of the layout's Detail section.</summary>
    Public Class ReportField
        Public DataField As String = ""
        Public Caption As String = ""
        Public Width As Single = 100
        Public Format As String = ""
    End Class

    ''' <summary>
    ''' A report layout. The XML: a Report root (Title, Mode "List" or "Record", Orientation), a Header
    ''' of Label (Text with [Parameter] placeholders, Size, Bold) and Picture (Image key, Width, Height)
    ''' elements, a Detail of Field elements (DataField first, then Caption, Width, Format) and a Code
    ''' element whose Script attribute holds the report script. The script is kept, not run.
    ''' A List report prints one line per row (all columns when it has no fields); a Record report
    ''' prints one page per row with a caption and value per field (byte-array values as images).
    ''' </summary>
    Public Class SectionReport
        Public Layout As XDocument = XDocument.Parse("<Report Title="""" Mode=""List"" Orientation=""Portrait""><Header /><Detail /><Code Language=""VB"" Script="""" /></Report>")
        Public DataSource As DataTable = Nothing
        ''' <summary>Values for the [Name] placeholders of the header labels.</summary>
        Public Parameters As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>Image files for the Picture elements, by key.</summary>
        Public Images As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public FontName As String = "Arial"
        ''' <summary>Colour of the bold text (header labels, captions); other text is black.</summary>
        Public FontColor As Color = Color.Black
        Public Pages As New List(Of ReportPage)

        Private Const MARGIN As Single = 40

        Public Sub LoadLayout(ByVal path As String)
            Layout = XDocument.Load(path)
        End Sub

        Public Sub SaveLayout(ByVal path As String)
            Layout.Save(path)
        End Sub

        Private Function Section(ByVal name As String) As XElement
            Dim el As XElement = Layout.Root.Element(name)
            If el Is Nothing Then
                el = New XElement(name)
                Layout.Root.Add(el)
            End If
            Return el
        End Function

        Private Function Attr(ByVal el As XElement, ByVal name As String, Optional ByVal def As String = "") As String
            Dim a As XAttribute = el.Attribute(name)
            Return If(a Is Nothing, def, a.Value)
        End Function

        Public Property Script As String
            Get
                Return Attr(Section("Code"), "Script")
            End Get
            Set(ByVal value As String)
                Section("Code").SetAttributeValue("Script", value)
            End Set
        End Property

        Public Property Title As String
            Get
                Return Attr(Layout.Root, "Title")
            End Get
            Set(ByVal value As String)
                Layout.Root.SetAttributeValue("Title", value)
            End Set
        End Property

        Public Property Mode As String
            Get
                Return Attr(Layout.Root, "Mode", "List")
            End Get
            Set(ByVal value As String)
                Layout.Root.SetAttributeValue("Mode", value)
            End Set
        End Property

        Public ReadOnly Property IsLandscape As Boolean
            Get
                Return Attr(Layout.Root, "Orientation").ToLower = "landscape"
            End Get
        End Property

        Public Function Fields() As List(Of ReportField)
            Dim list As New List(Of ReportField)
            For Each el As XElement In Section("Detail").Elements("Field")
                Dim w As Single = 100
                Single.TryParse(Attr(el, "Width", "100"), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, w)
                list.Add(New ReportField With {.DataField = Attr(el, "DataField"), .Caption = Attr(el, "Caption"), .Width = w, .Format = Attr(el, "Format")})
            Next
            Return list
        End Function

        ''' <summary>Replaces the Detail fields. DataField is written first and never last, as readers split the XML on spaces.</summary>
        Public Sub SetFields(ByVal list As List(Of ReportField))
            Dim detail As XElement = Section("Detail")
            detail.Elements("Field").Remove()
            For Each f As ReportField In list
                detail.Add(New XElement("Field", New XAttribute("DataField", f.DataField), New XAttribute("Caption", f.Caption),
                                        New XAttribute("Width", f.Width.ToString(Globalization.CultureInfo.InvariantCulture)), New XAttribute("Format", f.Format)))
            Next
        End Sub

#Region "Filling the pages"

        Private _page As ReportPage
        Private _y As Single
        Private _pageW As Single
        Private _pageH As Single

        Private Sub AddText(ByVal text As String, ByVal x As Single, ByVal width As Single, ByVal size As Single, ByVal bold As Boolean)
            ' Text is cut to the width it may take (average glyph width about 0.55 of the size).
            Dim maxChars As Integer = CInt(Math.Max(1, Math.Floor(width / (size * 0.55))))
            If text.Length > maxChars Then text = text.Substring(0, Math.Max(0, maxChars - 1)) & "~"
            _page.Items.Add(New ReportItem With {.X = x, .Y = _y, .Width = width, .Height = size, .Text = text, .Size = size, .Bold = bold})
        End Sub

        Private Sub AddLine()
            _page.Items.Add(New ReportItem With {.X = MARGIN, .Y = _y, .Width = _pageW - 2 * MARGIN, .IsLine = True})
            _y += 4
        End Sub

        Private Function ToPng(ByVal bytes As Byte(), ByRef w As Integer, ByRef h As Integer) As Byte()
            Using ms As New MemoryStream(bytes), img As Image = Image.FromStream(ms), outMs As New MemoryStream
                w = img.Width
                h = img.Height
                img.Save(outMs, Imaging.ImageFormat.Png)
                Return outMs.ToArray
            End Using
        End Function

        ''' <summary>Places an image at x, scaled to fit the box and keeping its shape; returns the height used.</summary>
        Private Function AddImage(ByVal bytes As Byte(), ByVal x As Single, ByVal maxW As Single, ByVal maxH As Single) As Single
            Dim w As Integer = 0, h As Integer = 0
            Dim png As Byte() = ToPng(bytes, w, h)
            Dim scale As Single = Math.Min(maxW / w, maxH / h)
            _page.Items.Add(New ReportItem With {.X = x, .Y = _y, .Width = w * scale, .Height = h * scale, .Image = png})
            Return h * scale
        End Function

        Private Function FillParameters(ByVal text As String) As String
            For Each kv As KeyValuePair(Of String, String) In Parameters
                text = text.Replace("[" & kv.Key & "]", kv.Value)
            Next
            Return text
        End Function

        Private Sub NewPage()
            _page = New ReportPage
            Pages.Add(_page)
            _y = MARGIN
            Dim top As Single = _y
            For Each el As XElement In Section("Header").Elements
                Try
                    If el.Name.LocalName = "Label" Then
                        Dim text As String = FillParameters(Attr(el, "Text")).Trim
                        Dim size As Single = CSng(Val(Attr(el, "Size", "10")))
                        If text.Length > 0 Then
                            AddText(text, MARGIN, _pageW - 2 * MARGIN - 130, size, Attr(el, "Bold") = "Yes")
                            _y += size * 1.4F
                        End If
                    ElseIf el.Name.LocalName = "Picture" Then
                        ' Pictures sit at the top right corner beside the labels.
                        Dim imgFile As String = ""
                        If Images.TryGetValue(Attr(el, "Image"), imgFile) AndAlso File.Exists(imgFile) Then
                            Dim keepY As Single = _y
                            _y = top
                            Dim w As Single = CSng(Val(Attr(el, "Width", "120")))
                            AddImage(File.ReadAllBytes(imgFile), _pageW - MARGIN - w, w, CSng(Val(Attr(el, "Height", "60"))))
                            _y = keepY
                        End If
                    End If
                Catch ex As Exception
                    ' A broken header element or image is left out of the page.
                End Try
            Next
            _y += 6
            AddLine()
        End Sub

        Private Function FormatValue(ByVal value As Object, ByVal fmt As String) As String
            If value Is Nothing OrElse value Is DBNull.Value Then Return ""
            If TypeOf value Is Date Then Return If(fmt.Length > 0, CDate(value).ToString(fmt), CDate(value).ToShortDateString)
            If fmt.Length > 0 AndAlso IsNumeric(value) Then Return CDbl(value).ToString(fmt)
            Return value.ToString
        End Function

        ''' <summary>Fills the pages from DataSource and the layout.</summary>
        Public Sub Run()
            Pages.Clear()
            _pageW = If(IsLandscape, 792, 612)
            _pageH = If(IsLandscape, 612, 792)
            Dim bottom As Single = _pageH - MARGIN - 20
            Dim flds As List(Of ReportField) = Fields()
            Dim tbl As DataTable = If(DataSource, New DataTable)
            If flds.Count = 0 Then
                For Each col As DataColumn In tbl.Columns
                    If col.DataType IsNot GetType(Byte()) Then flds.Add(New ReportField With {.DataField = col.ColumnName})
                Next
            End If
            For Each f As ReportField In flds
                If f.Caption.Length = 0 Then f.Caption = f.DataField.Replace("_", " ")
            Next
            Parameters("RecordCount") = tbl.Rows.Count.ToString
            Dim size As Single = CSng(Val(Attr(Section("Detail"), "Size", "9")))
            Dim lineH As Single = size * 1.5F

            If Mode.ToLower = "record" Then
                For Each rw As DataRow In tbl.Rows
                    NewPage()
                    For Each f As ReportField In flds
                        Dim value As Object = If(tbl.Columns.Contains(f.DataField), rw(f.DataField), Nothing)
                        If TypeOf value Is Byte() Then
                            _y += AddImage(value, MARGIN, _pageW - 2 * MARGIN, bottom - _y) + 6
                            Continue For
                        End If
                        If _y + lineH > bottom Then NewPage()
                        AddText(f.Caption, MARGIN, 145, size, True)
                        For Each ln As String In FormatValue(value, f.Format).Replace(vbCr, "").Split(vbLf)
                            ' Long values wrap on the value column's width.
                            Dim maxChars As Integer = CInt(Math.Floor((_pageW - 2 * MARGIN - 150) / (size * 0.55)))
                            Do
                                If _y + lineH > bottom Then NewPage()
                                AddText(Strings.Left(ln, maxChars), MARGIN + 150, _pageW - 2 * MARGIN - 150, size, False)
                                ln = Mid(ln, maxChars + 1)
                                _y += lineH
                            Loop While ln.Length > 0
                        Next
                    Next
                Next
                If Pages.Count = 0 Then NewPage()
            Else
                ' Column widths shrink together when they do not fit across the page.
                Dim total As Single = 0
                For Each f As ReportField In flds
                    total += f.Width
                Next
                Dim scale As Single = If(total > _pageW - 2 * MARGIN, (_pageW - 2 * MARGIN) / total, 1)
                Dim headerRow = Sub()
                                    Dim x As Single = MARGIN
                                    For Each f As ReportField In flds
                                        AddText(f.Caption, x, f.Width * scale - 4, size, True)
                                        x += f.Width * scale
                                    Next
                                    _y += lineH
                                    AddLine()
                                End Sub
                NewPage()
                headerRow()
                For Each rw As DataRow In tbl.Rows
                    If _y + lineH > bottom Then
                        NewPage()
                        headerRow()
                    End If
                    Dim x As Single = MARGIN
                    For Each f As ReportField In flds
                        Dim value As Object = If(tbl.Columns.Contains(f.DataField), rw(f.DataField), Nothing)
                        If Not TypeOf value Is Byte() Then AddText(FormatValue(value, f.Format).Replace(vbCr, "").Replace(vbLf, " "), x, f.Width * scale - 4, size, False)
                        x += f.Width * scale
                    Next
                    _y += lineH
                Next
                AddLine()
                AddText(tbl.Rows.Count & " records", MARGIN, 200, size, False)
            End If

            ' Footer: page numbers.
            For i As Integer = 0 To Pages.Count - 1
                _page = Pages(i)
                _y = _pageH - MARGIN - 10
                AddText("Page " & (i + 1) & " of " & Pages.Count, _pageW - MARGIN - 80, 80, 8, False)
            Next
        End Sub

        Public ReadOnly Property PageWidth As Single
            Get
                Return _pageW
            End Get
        End Property

        Public ReadOnly Property PageHeight As Single
            Get
                Return _pageH
            End Get
        End Property

#End Region

#Region "Output"

        ''' <summary>Standard PDF fonts only carry Latin-1 text; other characters print as "?".</summary>
        Private Shared Function PdfText(ByVal text As String) As String
            Dim chars As Char() = text.ToCharArray
            For i As Integer = 0 To chars.Length - 1
                If AscW(chars(i)) < 32 OrElse AscW(chars(i)) > 255 OrElse (AscW(chars(i)) > 126 AndAlso AscW(chars(i)) < 160) Then chars(i) = "?"c
            Next
            Return New String(chars)
        End Function

        ''' <summary>Writes the filled pages (Run is called when there are none) to a PDF file.</summary>
        Public Sub ExportPdf(ByVal path As String)
            If Pages.Count = 0 Then Run()
            Dim fontBase As String = FontName.ToLower
            Dim regular As Standard14Font = If(fontBase.StartsWith("times"), Standard14Font.TimesRoman, If(fontBase.StartsWith("courier"), Standard14Font.Courier, Standard14Font.Helvetica))
            Dim bold As Standard14Font = If(regular = Standard14Font.TimesRoman, Standard14Font.TimesBold, If(regular = Standard14Font.Courier, Standard14Font.CourierBold, Standard14Font.HelveticaBold))
            Using builder As New PdfDocumentBuilder
                Dim fReg = builder.AddStandard14Font(regular)
                Dim fBold = builder.AddStandard14Font(bold)
                For Each pg As ReportPage In Pages
                    Dim pb As PdfPageBuilder = builder.AddPage(_pageW, _pageH)
                    For Each it As ReportItem In pg.Items
                        If it.IsLine Then
                            pb.DrawLine(New PdfPoint(it.X, _pageH - it.Y), New PdfPoint(it.X + it.Width, _pageH - it.Y), 0.5)
                        ElseIf it.Image IsNot Nothing Then
                            pb.AddPng(it.Image, New PdfRectangle(it.X, _pageH - it.Y - it.Height, it.X + it.Width, _pageH - it.Y))
                        ElseIf it.Text.Length > 0 Then
                            Dim c As Color = If(it.Bold, FontColor, Color.Black)
                            pb.SetTextAndFillColor(c.R, c.G, c.B)
                            pb.AddText(PdfText(it.Text), it.Size, New PdfPoint(it.X, _pageH - it.Y - it.Size * 0.85), If(it.Bold, fBold, fReg))
                        End If
                    Next
                Next
                File.WriteAllBytes(path, builder.Build())
            End Using
        End Sub

        ''' <summary>The print folder: env DATAREPORTS_PRINT_FOLDER, else app setting DataReportsPrintFolder, else DataReports-Print in the temp folder.</summary>
        Public Shared Function PrintFolder() As String
            Dim folder As String = Environment.GetEnvironmentVariable("DATAREPORTS_PRINT_FOLDER")
            If String.IsNullOrEmpty(folder) Then folder = Configuration.ConfigurationManager.AppSettings("DataReportsPrintFolder")
            If String.IsNullOrEmpty(folder) Then folder = Path.Combine(Path.GetTempPath(), "DataReports-Print")
            Directory.CreateDirectory(folder)
            Return folder
        End Function

        ''' <summary>"Prints" the report: writes its PDF into the print folder and returns the file's path.</summary>
        Public Function Print() As String
            Dim name As String = If(Title.Length > 0, Title, "Report")
            For Each c As Char In Path.GetInvalidFileNameChars
                name = name.Replace(c, "_"c)
            Next
            Dim target As String = Path.Combine(PrintFolder(), name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff") & ".pdf")
            ExportPdf(target)
            Return target
        End Function

#End Region

    End Class

End Namespace
