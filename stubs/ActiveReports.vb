' Stand-in for the DataDynamics ActiveReports engine: it loads a layout (.rpx, see LoadLayout),
' runs the report's own DataInitialize / FetchData / Format code, breaks groups and pages, sums
' group and page totals, and draws the pages as images for a viewer, a printer or a PDF file.

Namespace DataDynamics.ActiveReports

    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    Public Enum SummaryType
        None
        SubTotal
        GrandTotal
        PageCount
    End Enum

    ''' <summary>A control of a section; positions and sizes in inches.</summary>
    Public MustInherit Class ARControl
        Public Property Name As String = ""
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single = 1
        Public Property Height As Single = 0.2
        Public Property Visible As Boolean = True
        Public Property Text As String = ""
        Public Property DataField As String = ""
        Public Property Alignment As String = "Left"
        Public Property FontSize As Single = 8
    End Class

    Public Class Label : Inherits ARControl
    End Class

    Public Class TextBox : Inherits ARControl
        Public Property OutputFormat As String = ""
        Public Property SummaryType As SummaryType = SummaryType.None
        Public Property SummaryRunning As SummaryRunning = SummaryRunning.None
        Public Property SummaryGroup As String = ""
        Friend decSum As Decimal
    End Class

    Public Class Line : Inherits ARControl
    End Class

    Public Class Section
        Public Property Name As String = ""
        Public Property Height As Single = 0.2
        Public Property BackColor As Color = Color.Transparent
        Public Property DataField As String = ""
        Public ReadOnly Controls As New List(Of ARControl)
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)
        Friend Sub OnFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class
    Public Class PageHeader : Inherits Section
    End Class
    Public Class PageFooter : Inherits Section
    End Class
    Public Class Detail : Inherits Section
    End Class
    Public Class GroupHeader : Inherits Section
    End Class
    Public Class GroupFooter : Inherits Section
    End Class

    Public Class Field
        Public Property Name As String
        Public Property Value As Object
    End Class

    Public Class FieldCollection
        Private ReadOnly mdic As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)
        Public Sub Add(ByVal strName As String)
            mdic(strName) = New Field With {.Name = strName}
        End Sub
        Default Public ReadOnly Property Item(ByVal strName As String) As Field
            Get
                Return mdic(strName)
            End Get
        End Property
        Friend Function Snapshot() As Dictionary(Of String, Object)
            Return mdic.ToDictionary(Function(kv) kv.Key, Function(kv) kv.Value.Value, StringComparer.OrdinalIgnoreCase)
        End Function
    End Class

    Public Class SectionCollection
        Inherits List(Of Section)
        Default Public Overloads ReadOnly Property Item(ByVal strName As String) As Section
            Get
                Return Find(Function(s) s.Name = strName)
            End Get
        End Property
    End Class

    ''' <summary>One drawn element of a page, in inches.</summary>
    Public Class PageItem
        Public Kind As String
        Public Bounds As RectangleF
        Public Text As String
        Public Color As Color
        Public Alignment As String
        Public FontSize As Single
        Friend PageTotal As TextBox
    End Class

    Public Class Page
        Public ReadOnly Items As New List(Of PageItem)

        ''' <summary>The page drawn at the given resolution.</summary>
        Public Function ToBitmap(ByVal sngDpi As Single, ByVal sngWidth As Single, ByVal sngHeight As Single) As Bitmap
            Dim bmp As New Bitmap(CInt(sngWidth * sngDpi), CInt(sngHeight * sngDpi))
            bmp.SetResolution(sngDpi, sngDpi)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                For Each it In Items
                    Dim rc As New RectangleF(it.Bounds.X * sngDpi, it.Bounds.Y * sngDpi, it.Bounds.Width * sngDpi, it.Bounds.Height * sngDpi)
                    Select Case it.Kind
                        Case "Fill"
                            Using br As New SolidBrush(it.Color) : g.FillRectangle(br, rc) : End Using
                        Case "Line"
                            g.DrawLine(Pens.Black, rc.Left, rc.Top, rc.Right, rc.Bottom)
                        Case Else
                            ' Every text item is drawn in IPAGothic at the control's FontSize,
                            ' since the stub's controls carry no font. In ActiveReports each
                            ' control has its own Font.
                            Using fnt As New Font("IPAGothic", it.FontSize * sngDpi / 72, GraphicsUnit.Pixel), sf As New StringFormat With {.LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.NoWrap}
                                sf.Alignment = If(it.Alignment = "Right", StringAlignment.Far, If(it.Alignment = "Center", StringAlignment.Center, StringAlignment.Near))
                                g.DrawString(it.Text, fnt, Brushes.Black, rc, sf)
                            End Using
                    End Select
                Next
            End Using
            Return bmp
        End Function
    End Class

    ''' <summary>The rendered pages; they print to a printer stand-in or export to PDF.</summary>
    Public Class Document
        Public ReadOnly Pages As New List(Of Page)
        Public PageWidth As Single = 11.69F
        Public PageHeight As Single = 8.27F

        ''' <summary>
        ''' The printer stand-in: each page becomes a PNG in printers/&lt;printer name&gt;/ under the
        ''' program's folder.
        ''' </summary>
        Public Sub Print(ByVal strPrinter As String)
            ' Nothing reaches a printer here; an empty name writes to a "default" folder instead.
            ' ActiveReports sends the pages to the printer itself.
            Dim strDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "printers", If(strPrinter = "", "default", strPrinter))
            Directory.CreateDirectory(strDir)
            Dim strStamp As String = Format(Now, "yyyyMMdd_HHmmss")
            For i As Integer = 0 To Pages.Count - 1
                Using bmp = Pages(i).ToBitmap(150, PageWidth, PageHeight)
                    bmp.Save(Path.Combine(strDir, strStamp & "_p" & Format(i + 1, "000") & ".png"), Imaging.ImageFormat.Png)
                End Using
            Next
        End Sub

        ''' <summary>Writes the pages as a PDF, each page one JPEG image.</summary>
        Public Sub ExportPdf(ByVal strFile As String)
            ' Because every page is a 150 dpi raster image, the PDF holds no selectable or
            ' searchable text. The ActiveReports PDF export writes the text as text with its
            ' fonts.
            Using fs As New FileStream(strFile, FileMode.Create)
                Dim lstOffset As New List(Of Long)
                Dim sub書込 = Sub(s As String)
                                  Dim b() As Byte = System.Text.Encoding.ASCII.GetBytes(s)
                                  fs.Write(b, 0, b.Length)
                              End Sub
                Dim intPages As Integer = Pages.Count
                sub書込("%PDF-1.4" & vbLf)
                lstOffset.Add(fs.Position) : sub書込("1 0 obj<</Type/Catalog/Pages 2 0 R>>endobj" & vbLf)
                Dim strKids As String = String.Join(" ", Enumerable.Range(0, intPages).Select(Function(i) (3 + i * 3) & " 0 R"))
                lstOffset.Add(fs.Position) : sub書込("2 0 obj<</Type/Pages/Count " & intPages & "/Kids[" & strKids & "]>>endobj" & vbLf)
                Dim intW As Integer = CInt(PageWidth * 72), intH As Integer = CInt(PageHeight * 72)
                For i As Integer = 0 To intPages - 1
                    Dim n As Integer = 3 + i * 3
                    Dim bytJpg() As Byte
                    Dim intPxW, intPxH As Integer
                    Using bmp = Pages(i).ToBitmap(150, PageWidth, PageHeight), ms As New MemoryStream
                        bmp.Save(ms, Imaging.ImageFormat.Jpeg)
                        bytJpg = ms.ToArray() : intPxW = bmp.Width : intPxH = bmp.Height
                    End Using
                    Dim strDraw As String = "q " & intW & " 0 0 " & intH & " 0 0 cm /Im0 Do Q"
                    lstOffset.Add(fs.Position)
                    sub書込(n & " 0 obj<</Type/Page/Parent 2 0 R/MediaBox[0 0 " & intW & " " & intH & "]/Resources<</XObject<</Im0 " & (n + 1) & " 0 R>>>>/Contents " & (n + 2) & " 0 R>>endobj" & vbLf)
                    lstOffset.Add(fs.Position)
                    sub書込((n + 1) & " 0 obj<</Type/XObject/Subtype/Image/Width " & intPxW & "/Height " & intPxH & "/ColorSpace/DeviceRGB/BitsPerComponent 8/Filter/DCTDecode/Length " & bytJpg.Length & ">>stream" & vbLf)
                    fs.Write(bytJpg, 0, bytJpg.Length)
                    sub書込(vbLf & "endstream endobj" & vbLf)
                    lstOffset.Add(fs.Position)
                    sub書込((n + 2) & " 0 obj<</Length " & strDraw.Length & ">>stream" & vbLf & strDraw & vbLf & "endstream endobj" & vbLf)
                Next
                Dim lngXref As Long = fs.Position
                sub書込("xref" & vbLf & "0 " & (lstOffset.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each lngOff In lstOffset : sub書込(lngOff.ToString("0000000000") & " 00000 n " & vbLf) : Next
                sub書込("trailer<</Size " & (lstOffset.Count + 1) & "/Root 1 0 R>>" & vbLf & "startxref" & vbLf & lngXref & vbLf & "%%EOF")
            End Using
        End Sub
    End Class

    Public Class ActiveReport
        Public ReadOnly Sections As New SectionCollection
        Public ReadOnly Fields As New FieldCollection
        Public ReadOnly Document As New Document
        Public Property PageMargin As Single = 0.3F

        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public Class FetchEventArgs
            Inherits EventArgs
            Public Property EOF As Boolean = True
        End Class

        ''' <summary>
        ''' Reads the layout resource: &lt;Report PageWidth PageHeight&gt; holding &lt;Section
        ''' Type Name Height [DataField]&gt; elements, each holding Label, TextBox and Line elements
        ''' whose attributes name their properties.
        ''' </summary>
        Public Sub LoadLayout(ByVal typ As Type, ByVal strResource As String)
            Dim doc As New Xml.XmlDocument
            Using st As Stream = typ.Assembly.GetManifestResourceStream(strResource)
                doc.Load(st)
            End Using
            sub属性設定(Document, doc.DocumentElement)
            For Each xSec As Xml.XmlElement In doc.DocumentElement.SelectNodes("Section")
                Dim sec As Section = CType(Activator.CreateInstance(GetType(Section).Assembly.GetType(GetType(Section).Namespace & "." & xSec.GetAttribute("Type"))), Section)
                sub属性設定(sec, xSec)
                For Each xCtl As Xml.XmlElement In xSec.ChildNodes.OfType(Of Xml.XmlElement)()
                    Dim ctl As ARControl = CType(Activator.CreateInstance(GetType(Section).Assembly.GetType(GetType(Section).Namespace & "." & xCtl.Name)), ARControl)
                    sub属性設定(ctl, xCtl)
                    sec.Controls.Add(ctl)
                Next
                Sections.Add(sec)
            Next
        End Sub

        Private Shared Sub sub属性設定(ByVal obj As Object, ByVal xEl As Xml.XmlElement)
            For Each xAt As Xml.XmlAttribute In xEl.Attributes
                If xAt.Name = "Type" Then Continue For
                Dim fld As FieldInfo = obj.GetType.GetField(xAt.Name)
                Dim prp As PropertyInfo = obj.GetType.GetProperty(xAt.Name)
                Dim typ As Type = If(prp IsNot Nothing, prp.PropertyType, fld?.FieldType)
                If typ Is Nothing Then Continue For
                Dim val As Object
                If typ.IsEnum Then
                    val = [Enum].Parse(typ, xAt.Value)
                ElseIf typ Is GetType(Color) Then
                    val = Color.FromName(xAt.Value)
                Else
                    val = Convert.ChangeType(xAt.Value, typ, Globalization.CultureInfo.InvariantCulture)
                End If
                If prp IsNot Nothing Then prp.SetValue(obj, val) Else fld.SetValue(obj, val)
            Next
        End Sub

        Private mpage As Page
        Private msngY As Single
        Private mdicRow As Dictionary(Of String, Object)

        ''' <summary>Runs the report: fetches every row, breaks groups and pages, and draws them.</summary>
        Public Sub Run()
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            Dim lstHeaders = Sections.OfType(Of GroupHeader).ToList()
            Dim lstFooters = Sections.OfType(Of GroupFooter).ToList()
            Dim secDetail = Sections.OfType(Of Detail).FirstOrDefault()
            Dim dicLast As Dictionary(Of String, Object) = Nothing
            Do
                Dim e As New FetchEventArgs
                RaiseEvent FetchData(Me, e)
                If e.EOF Then Exit Do
                Dim dicRow = Fields.Snapshot()
                Dim intBreak As Integer = If(dicLast Is Nothing, 0, lstHeaders.Count)
                If dicLast IsNot Nothing Then
                    For g As Integer = 0 To lstHeaders.Count - 1
                        If Not Equals(dicRow(lstHeaders(g).DataField), dicLast(lstHeaders(g).DataField)) Then intBreak = g : Exit For
                    Next
                    mdicRow = dicLast
                    For g As Integer = lstHeaders.Count - 1 To intBreak Step -1 : sub出力(lstFooters(lstFooters.Count - 1 - g)) : Next
                End If
                mdicRow = dicRow
                For g As Integer = intBreak To lstHeaders.Count - 1
                    sub集計Reset(lstHeaders(g).Name)
                    sub出力(lstHeaders(g))
                Next
                sub集計(dicRow)
                If secDetail IsNot Nothing Then sub出力(secDetail)
                dicLast = dicRow
            Loop
            If dicLast IsNot Nothing Then
                mdicRow = dicLast
                For Each secF In lstFooters : sub出力(secF) : Next
            End If
            If mpage IsNot Nothing Then sub頁終了()
            For Each pg In Document.Pages
                For Each it In pg.Items.Where(Function(x) x.PageTotal IsNot Nothing)
                    it.Text = CStr(Document.Pages.Count)
                Next
            Next
        End Sub

        Private Iterator Function fnc集計TextBoxes() As IEnumerable(Of TextBox)
            For Each sec In Sections
                For Each tb In sec.Controls.OfType(Of TextBox)()
                    If tb.SummaryType = SummaryType.SubTotal OrElse tb.SummaryType = SummaryType.GrandTotal Then Yield tb
                Next
            Next
        End Function

        Private Sub sub集計Reset(ByVal strGroup As String)
            For Each tb In fnc集計TextBoxes()
                If tb.SummaryType = SummaryType.SubTotal AndAlso tb.SummaryGroup = strGroup AndAlso tb.SummaryRunning <> SummaryRunning.All Then tb.decSum = 0
            Next
        End Sub

        Private Sub sub集計(ByVal dicRow As Dictionary(Of String, Object))
            For Each tb In fnc集計TextBoxes()
                Dim obj As Object = Nothing
                Dim dec As Decimal
                If dicRow.TryGetValue(tb.DataField, obj) AndAlso obj IsNot Nothing AndAlso Decimal.TryParse(CStr(obj).Replace(",", ""), dec) Then tb.decSum += dec
            Next
        End Sub

        Private Function fncHeight(ByVal strType As Type) As Single
            Dim sec = Sections.FirstOrDefault(Function(s) s.GetType Is strType)
            Return If(sec Is Nothing, 0, sec.Height)
        End Function

        Private Sub sub頁開始()
            mpage = New Page
            Document.Pages.Add(mpage)
            msngY = PageMargin
            Dim sec = Sections.OfType(Of PageHeader).FirstOrDefault()
            If sec IsNot Nothing Then sub描画(sec)
        End Sub

        Private Sub sub頁終了()
            msngY = Document.PageHeight - PageMargin - fncHeight(GetType(PageFooter))
            Dim sec = Sections.OfType(Of PageFooter).FirstOrDefault()
            If sec IsNot Nothing Then sub描画(sec)
            mpage = Nothing
        End Sub

        ''' <summary>Formats a section and draws it, starting a new page when it does not fit.</summary>
        Private Sub sub出力(ByVal sec As Section)
            sec.OnFormat()
            If mpage Is Nothing Then sub頁開始()
            If msngY + sec.Height > Document.PageHeight - PageMargin - fncHeight(GetType(PageFooter)) Then
                sub頁終了()
                sub頁開始()
            End If
            sub描画(sec)
        End Sub

        Private Sub sub描画(ByVal sec As Section)
            If sec.BackColor <> Color.Transparent AndAlso sec.BackColor <> Color.White Then
                mpage.Items.Add(New PageItem With {.Kind = "Fill", .Color = sec.BackColor, .Bounds = New RectangleF(PageMargin, msngY, Document.PageWidth - 2 * PageMargin, sec.Height)})
            End If
            For Each ctl In sec.Controls.Where(Function(c) c.Visible)
                Dim it As New PageItem With {.Kind = ctl.GetType.Name, .Alignment = ctl.Alignment, .FontSize = ctl.FontSize,
                    .Bounds = New RectangleF(PageMargin + ctl.Left, msngY + ctl.Top, ctl.Width, ctl.Height), .Text = fnc文字(ctl)}
                Dim tb = TryCast(ctl, TextBox)
                If tb IsNot Nothing AndAlso tb.SummaryType = SummaryType.PageCount AndAlso tb.SummaryRunning = SummaryRunning.None Then it.PageTotal = tb
                mpage.Items.Add(it)
            Next
            msngY += sec.Height
        End Sub

        Private Function fnc文字(ByVal ctl As ARControl) As String
            Dim tb = TryCast(ctl, TextBox)
            If tb IsNot Nothing Then
                Select Case tb.SummaryType
                    Case SummaryType.PageCount : Return CStr(Document.Pages.Count)
                    Case SummaryType.SubTotal, SummaryType.GrandTotal : Return Format(tb.decSum, If(tb.OutputFormat = "", "#,##0", tb.OutputFormat))
                End Select
            End If
            Dim obj As Object = Nothing
            If ctl.DataField <> "" AndAlso mdicRow IsNot Nothing AndAlso mdicRow.TryGetValue(ctl.DataField, obj) Then
                If tb IsNot Nothing AndAlso tb.OutputFormat <> "" AndAlso IsNumeric(obj) Then Return Format(CDec(obj), tb.OutputFormat)
                Return If(obj Is Nothing, "", CStr(obj))
            End If
            Return ctl.Text
        End Function
    End Class

    Namespace Viewer
        ''' <summary>The preview: the document's pages one under another, scrollable.</summary>
        Public Class Viewer
            Inherits Panel
            Public Sub New()
                AutoScroll = True : BackColor = Color.DimGray
            End Sub
            Public WriteOnly Property Document As Document
                Set(value As Document)
                    Controls.Clear()
                    Dim intY As Integer = 10
                    For Each pg In value.Pages
                        ' The preview is one 96 dpi picture per page, stacked in a scrolling
                        ' panel. It has none of the ActiveReports viewer's toolbar, zoom, page
                        ' navigation or print button.
                        Dim bmp = pg.ToBitmap(96, value.PageWidth, value.PageHeight)
                        Controls.Add(New PictureBox With {.Image = bmp, .Size = bmp.Size, .Location = New Point(10, intY)})
                        intY += bmp.Height + 10
                    Next
                End Set
            End Property
        End Class
    End Namespace
End Namespace
