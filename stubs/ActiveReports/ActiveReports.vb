' STAND-IN for the DataDynamics.ActiveReports report library, which no package registry serves.
' Written from the calls of MT2163 (RptMT2163_Out, mFrmRptPrint); it is not the real library.
' It reads a compact XML layout (sections and controls, sizes in inches), runs the report
' (DataInitialize, FetchData until EOF, Format raised before each section is drawn with its bound
' values set, but not for a group header repeated on a new page), lays the sections out on pages
' (group break on the group header's DataField, group footer sums, page numbers) and draws the
' pages with one routine for the viewer, the printer (PrintDocument) and PDF (PDFsharp, a page
' image per page).
Namespace DataDynamics.ActiveReports

    Public Enum SummaryRunning
        None = 0
        Group = 1
        All = 2
    End Enum

#Region "レポート"
    Public Class ActiveReport
        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)
        Public ReadOnly Fields As New FieldCollection
        Public ReadOnly Sections As New Dictionary(Of String, Section)
        ''' <summary>The pages that Run lays out.</summary>
        Public Document As New Document

        Private msngPageW As Single = 8.27F
        Private msngPageH As Single = 11.69F
        Private msngMargin As Single = 0.3F
        Private mobjPage As Page
        Private msngY As Single
        Private mintGroupFirst As Integer
        Private mdicSum As New Dictionary(Of TextBox, Decimal)

        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean
        End Class

        ''' <summary>Reads the layout from the resource strResource of objType's assembly.</summary>
        Public Sub LoadLayout(ByVal objType As Type, ByVal strResource As String)
            Dim objXml As New System.Xml.XmlDocument
            Using objStream As IO.Stream = objType.Assembly.GetManifestResourceStream(strResource)
                objXml.Load(objStream)
            End Using
            Dim objRoot As System.Xml.XmlElement = objXml.DocumentElement
            msngMargin = fncSng(objRoot, "Margin", 0.3F)
            If objRoot.GetAttribute("Landscape") = "1" Then
                msngPageW = 11.69F : msngPageH = 8.27F
            End If
            Sections.Clear()
            For Each objSec As System.Xml.XmlElement In objRoot.SelectNodes("Section")
                Dim objSection As Section
                Select Case objSec.GetAttribute("Type")
                    Case "PageHeader" : objSection = New PageHeader
                    Case "GroupHeader" : objSection = New GroupHeader
                    Case "GroupFooter" : objSection = New GroupFooter
                    Case "PageFooter" : objSection = New PageFooter
                    Case Else : objSection = New Detail
                End Select
                With objSection
                    .Name = objSec.GetAttribute("Name")
                    .Height = fncSng(objSec, "H", 0)
                    .DataField = objSec.GetAttribute("DataField")
                    .NewPage = objSec.GetAttribute("NewPage") = "1"
                    .Repeat = objSec.GetAttribute("Repeat") = "1"
                End With
                For Each objCtl As System.Xml.XmlElement In objSec.ChildNodes.OfType(Of System.Xml.XmlElement)()
                    Dim objC As ARControl
                    Select Case objCtl.Name
                        Case "TextBox" : objC = New TextBox
                        Case "Label" : objC = New Label
                        Case Else : objC = New Line
                    End Select
                    With objC
                        .Name = objCtl.GetAttribute("Name")
                        .Text = objCtl.GetAttribute("Text")
                        .DataField = objCtl.GetAttribute("DataField")
                        .Visible = objCtl.GetAttribute("Visible") <> "0"
                        .Left = fncSng(objCtl, "X", 0)
                        .Top = fncSng(objCtl, "Y", 0)
                        .Width = fncSng(objCtl, "W", 0)
                        .Height = fncSng(objCtl, "H", 0)
                        .FontSize = fncSng(objCtl, "Size", 8)
                        .Bold = objCtl.GetAttribute("Bold") = "1"
                        .Align = objCtl.GetAttribute("Align")
                    End With
                    If TypeOf objC Is TextBox Then
                        With CType(objC, TextBox)
                            .SummaryType = objCtl.GetAttribute("Summary")
                            .OutputFormat = objCtl.GetAttribute("Format")
                            If objCtl.HasAttribute("Running") Then .SummaryRunning = [Enum].Parse(GetType(SummaryRunning), objCtl.GetAttribute("Running"))
                        End With
                    End If
                    objSection.Controls.Add(objC)
                Next
                Sections(objSection.Name) = objSection
            Next
        End Sub

        Private Function fncSng(ByVal objEl As System.Xml.XmlElement, ByVal strAttr As String, ByVal sngDef As Single) As Single
            If Not objEl.HasAttribute(strAttr) Then Return sngDef
            Return Single.Parse(objEl.GetAttribute(strAttr), Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Function fncSection(ByVal objType As Type) As Section
            Return Sections.Values.FirstOrDefault(Function(s) s.GetType() Is objType)
        End Function

        ''' <summary>
        ''' Runs the report into Document: DataInitialize once, then FetchData until EOF. A change of
        ''' the group header's DataField ends the group (footer with its sums) and starts the next
        ''' one, on a new page when the header has NewPage.
        ''' </summary>
        Public Sub Run()
            Dim objGH As Section = fncSection(GetType(GroupHeader))
            Dim objDT As Section = fncSection(GetType(Detail))
            Dim objGF As Section = fncSection(GetType(GroupFooter))
            Dim strKey As String = Nothing
            Dim objArgs As New FetchEventArgs

            Document = New Document
            Document.PageWidth = msngPageW
            Document.PageHeight = msngPageH
            mobjPage = Nothing

            RaiseEvent DataInitialize(Me, EventArgs.Empty)

            Do
                objArgs.EOF = True
                RaiseEvent FetchData(Me, objArgs)
                If objArgs.EOF Then Exit Do

                If objGH IsNot Nothing Then
                    Dim strNow As String = fncFieldText(objGH.DataField)
                    If strKey Is Nothing OrElse strNow <> strKey Then
                        If strKey IsNot Nothing Then subGroupEnd(objGF)
                        If mobjPage Is Nothing OrElse objGH.NewPage Then subNewPage()
                        strKey = strNow
                        mintGroupFirst = Document.Pages.Count - 1
                        mobjPage.GroupPageNo = 1
                        mdicSum.Clear()
                        subPlace(objGH, True)
                    End If
                ElseIf mobjPage Is Nothing Then
                    subNewPage()
                End If

                subPlace(objDT, True)
                If objGF IsNot Nothing Then
                    For Each objBox As TextBox In objGF.Controls.OfType(Of TextBox)()
                        If objBox.SummaryType = "Sum" Then
                            Dim decSum As Decimal = 0
                            mdicSum.TryGetValue(objBox, decSum)
                            mdicSum(objBox) = decSum + CDec(Val(Replace(fncFieldText(objBox.DataField), ",", "")))
                        End If
                    Next
                End If
            Loop
            If strKey IsNot Nothing Then subGroupEnd(objGF)
            If mobjPage Is Nothing Then subNewPage()

            ' Page numbers: Group = number within the group, All = number within the report,
            ' None = page count of the group.
            For Each objPage As Page In Document.Pages
                For Each objItem As PageItem In objPage.Items
                    If objItem.PageNumber Then
                        Select Case objItem.Running
                            Case SummaryRunning.All : objItem.Text = CStr(objPage.PageNo)
                            Case SummaryRunning.Group : objItem.Text = CStr(objPage.GroupPageNo)
                            Case Else : objItem.Text = CStr(objPage.GroupPageCount)
                        End Select
                    End If
                Next
            Next
        End Sub

        Private Function fncFieldText(ByVal strField As String) As String
            If strField = "" OrElse Not Fields.Contains(strField) Then Return Nothing
            Return CStr(If(Fields(strField).Value, ""))
        End Function

        Private Sub subGroupEnd(ByVal objGF As Section)
            If objGF IsNot Nothing Then subPlace(objGF, True)
            For inti As Integer = mintGroupFirst To Document.Pages.Count - 1
                Document.Pages(inti).GroupPageCount = Document.Pages.Count - mintGroupFirst
            Next
        End Sub

        Private Sub subNewPage()
            mobjPage = New Page
            Document.Pages.Add(mobjPage)
            mobjPage.PageNo = Document.Pages.Count
            mobjPage.GroupPageNo = Document.Pages.Count - mintGroupFirst
            msngY = msngMargin
            Dim objPH As Section = fncSection(GetType(PageHeader))
            If objPH IsNot Nothing Then subPlace(objPH, True)
        End Sub

        ''' <summary>
        ''' Binds the section's controls, raises Format (when blnFormat) and draws the section at the
        ''' current position; a section that does not fit starts a new page (which repeats a group
        ''' header marked Repeat).
        ''' </summary>
        Private Sub subPlace(ByVal objSec As Section, ByVal blnFormat As Boolean)
            If blnFormat Then
                For Each objC As ARControl In objSec.Controls
                    Dim strText As String = fncFieldText(objC.DataField)
                    If TypeOf objC Is TextBox AndAlso CType(objC, TextBox).SummaryType = "Sum" Then
                        Dim decSum As Decimal = 0
                        mdicSum.TryGetValue(objC, decSum)
                        strText = Format(decSum, CType(objC, TextBox).OutputFormat)
                    End If
                    If strText IsNot Nothing Then objC.Text = strText
                Next
                objSec.OnFormat()
            End If

            Dim objPF As Section = fncSection(GetType(PageFooter))
            Dim sngBottom As Single = msngPageH - msngMargin - If(objPF Is Nothing, 0, objPF.Height)
            If Not TypeOf objSec Is PageHeader AndAlso msngY + objSec.Height > sngBottom Then
                subNewPage()
                Dim objGH As Section = fncSection(GetType(GroupHeader))
                If objGH IsNot Nothing AndAlso objGH.Repeat AndAlso Not TypeOf objSec Is GroupHeader Then subPlace(objGH, False)
            End If

            If objSec.BackColor.ToArgb <> Color.White.ToArgb Then
                mobjPage.Items.Add(New PageItem With {.Kind = 1, .Color = objSec.BackColor, .Rect = New RectangleF(msngMargin, msngY, msngPageW - 2 * msngMargin, objSec.Height)})
            End If
            For Each objC As ARControl In objSec.Controls
                If objC.Visible Then
                    Dim objItem As New PageItem With {.Rect = New RectangleF(msngMargin + objC.Left, msngY + objC.Top, objC.Width, objC.Height), .Text = objC.Text, .Size = objC.FontSize, .Bold = objC.Bold, .Align = objC.Align}
                    If TypeOf objC Is Line Then objItem.Kind = 2
                    If TypeOf objC Is TextBox AndAlso CType(objC, TextBox).SummaryType = "PageCount" Then
                        objItem.PageNumber = True
                        objItem.Running = CType(objC, TextBox).SummaryRunning
                    End If
                    mobjPage.Items.Add(objItem)
                End If
            Next
            If objSec.mstrBookmark IsNot Nothing Then
                If Not Document.Bookmarks.ContainsKey(objSec.mstrBookmark) Then Document.Bookmarks(objSec.mstrBookmark) = Document.Pages.Count - 1
                objSec.mstrBookmark = Nothing
            End If
            msngY += objSec.Height
        End Sub
    End Class

    Public Class Field
        Public Value As Object
    End Class

    Public Class FieldCollection
        Private mdic As New Dictionary(Of String, Field)
        Public Sub Add(ByVal strName As String)
            mdic(strName) = New Field
        End Sub
        Public Function Contains(ByVal strName As String) As Boolean
            Return mdic.ContainsKey(strName)
        End Function
        Default Public ReadOnly Property Item(ByVal strName As String) As Field
            Get
                Return mdic(strName)
            End Get
        End Property
    End Class
#End Region

#Region "セクション・コントロール"
    Public Class Section
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)
        Public ReadOnly Controls As New List(Of ARControl)
        Public BackColor As Color = Color.White
        Public Name As String = ""
        Public Height As Single
        ''' <summary>Group headers: the field whose change starts a new group.</summary>
        Public DataField As String = ""
        Public NewPage As Boolean
        Public Repeat As Boolean
        Friend mstrBookmark As String

        Public Sub AddBookmark(ByVal strText As String)
            mstrBookmark = strText
        End Sub

        Friend Sub OnFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class
    Public Class PageHeader
        Inherits Section
    End Class
    Public Class GroupHeader
        Inherits Section
    End Class
    Public Class Detail
        Inherits Section
    End Class
    Public Class GroupFooter
        Inherits Section
    End Class
    Public Class PageFooter
        Inherits Section
    End Class

    Public Class ARControl
        Public Name As String = ""
        Public Text As String = ""
        Public Visible As Boolean = True
        Public Left As Single
        Public Top As Single
        Public Width As Single
        Public Height As Single
        Public DataField As String = ""
        Public FontSize As Single = 8
        Public Bold As Boolean
        ''' <summary>"" left, "C" centre, "R" right.</summary>
        Public Align As String = ""
    End Class
    Public Class TextBox
        Inherits ARControl
        Public SummaryRunning As SummaryRunning
        ''' <summary>"" bound value, "Sum" group sum of DataField, "PageCount" page number.</summary>
        Public SummaryType As String = ""
        Public OutputFormat As String = ""
    End Class
    Public Class Label
        Inherits ARControl
    End Class
    Public Class Line
        Inherits ARControl
    End Class
#End Region

#Region "ページ・出力"
    ''' <summary>One thing drawn on a page: Kind 0 text, 1 filled box, 2 line (Rect from its corner).</summary>
    Public Class PageItem
        Public Kind As Integer
        Public Rect As RectangleF
        Public Text As String = ""
        Public Size As Single
        Public Bold As Boolean
        Public Align As String = ""
        Public Color As Color
        Public PageNumber As Boolean
        Public Running As SummaryRunning
    End Class

    Public Class Page
        Public ReadOnly Items As New List(Of PageItem)
        Public PageNo As Integer
        Public GroupPageNo As Integer
        Public GroupPageCount As Integer
    End Class

    Public Class Document
        Public ReadOnly Pages As New List(Of Page)
        Public ReadOnly Bookmarks As New Dictionary(Of String, Integer)
        Public PageWidth As Single = 8.27F
        Public PageHeight As Single = 11.69F

        ''' <summary>The one drawing routine: draws objPage on g from g's origin, at g's resolution.</summary>
        Public Shared Sub DrawPage(ByVal g As Graphics, ByVal objPage As Page)
            g.PageUnit = GraphicsUnit.Pixel
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            Dim sngX As Single = g.DpiX
            Dim sngY As Single = g.DpiY
            For Each objItem As PageItem In objPage.Items
                With objItem
                    Dim objRect As New RectangleF(.Rect.X * sngX, .Rect.Y * sngY, .Rect.Width * sngX, .Rect.Height * sngY)
                    Select Case .Kind
                        Case 1
                            Using objBrush As New SolidBrush(.Color)
                                g.FillRectangle(objBrush, objRect)
                            End Using
                        Case 2
                            Using objPen As New Pen(Color.Black, sngY / 100)
                                g.DrawLine(objPen, objRect.Left, objRect.Top, objRect.Right, objRect.Bottom)
                            End Using
                        Case Else
                            ' All text is drawn in one fixed font family at the control's size and
                            ' weight; ActiveReports controls carry their own Font, which a layout
                            ' can set per control.
                            Using objFont As New Font("IPAGothic", .Size * sngY / 72, If(.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel), objFormat As New StringFormat(StringFormatFlags.NoWrap)
                                objFormat.LineAlignment = StringAlignment.Center
                                objFormat.Alignment = If(.Align = "R", StringAlignment.Far, If(.Align = "C", StringAlignment.Center, StringAlignment.Near))
                                g.DrawString(.Text, objFont, Brushes.Black, objRect, objFormat)
                            End Using
                    End Select
                End With
            Next
        End Sub

        ''' <summary>Prints every page to strPrinter ("" = the default printer).</summary>
        Public Sub Print(ByVal strPrinter As String)
            Dim intPage As Integer = 0
            Using objDoc As New System.Drawing.Printing.PrintDocument
                objDoc.DocumentName = "MT2163"
                If strPrinter <> "" Then
                    If Not System.Drawing.Printing.PrinterSettings.InstalledPrinters.Cast(Of String)().Contains(strPrinter) Then Throw New ArgumentException("プリンター「" & strPrinter & "」がありません。")
                    objDoc.PrinterSettings.PrinterName = strPrinter
                End If
                ' The paper is always A4 whatever the report's page size; ActiveReports prints on
                ' the paper set in the report's PageSettings.
                objDoc.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("A4", 827, 1169)
                AddHandler objDoc.PrintPage, Sub(sender, e)
                                                 subPrintPage(e.Graphics, Pages(intPage), e.PageSettings.HardMarginX, e.PageSettings.HardMarginY)
                                                 intPage += 1
                                                 e.HasMorePages = intPage < Pages.Count
                                             End Sub
                If Pages.Count > 0 Then objDoc.Print()
            End Using
        End Sub

        ''' <summary>
        ''' Puts one page on a portrait printer page as an image, a landscape page turned a quarter
        ''' to the left (Mono's printer graphics misplace text and keep landscape on page 1 only),
        ''' from the paper's corner: the hard margins are in hundredths of an inch.
        ''' </summary>
        Private Sub subPrintPage(ByVal g As Graphics, ByVal objPage As Page, ByVal sngHardX As Single, ByVal sngHardY As Single)
            Using objBmp As Bitmap = PageImage(objPage, 200, True)
                g.PageUnit = GraphicsUnit.Pixel
                g.DrawImage(objBmp, -sngHardX * g.DpiX / 100, -sngHardY * g.DpiY / 100, Math.Min(PageWidth, PageHeight) * g.DpiX, Math.Max(PageWidth, PageHeight) * g.DpiY)
            End Using
        End Sub

        ''' <summary>
        ''' A page as an image at intDpi, drawn by DrawPage (for the printer and PDF); blnPortrait
        ''' turns a landscape page a quarter to the left onto a portrait image.
        ''' </summary>
        Private Function PageImage(ByVal objPage As Page, ByVal intDpi As Integer, Optional ByVal blnPortrait As Boolean = False) As Bitmap
            Dim blnTurn As Boolean = blnPortrait AndAlso PageWidth > PageHeight
            Dim objBmp As New Bitmap(CInt(If(blnTurn, PageHeight, PageWidth) * intDpi), CInt(If(blnTurn, PageWidth, PageHeight) * intDpi), Imaging.PixelFormat.Format24bppRgb)
            objBmp.SetResolution(intDpi, intDpi)
            Using g As Graphics = Graphics.FromImage(objBmp)
                g.Clear(Color.White)
                If blnTurn Then
                    g.TranslateTransform(0, objBmp.Height)
                    g.RotateTransform(-90)
                End If
                DrawPage(g, objPage)
            End Using
            Return objBmp
        End Function

        ''' <summary>Writes the pages to strFile as a PDF, one 150 dpi image per page.</summary>
        Public Sub ExportPdf(ByVal strFile As String)
            ' Each page goes into the PDF as a picture, so its text cannot be selected or
            ' searched; ActiveReports' PDF export writes the text itself.
            Using objPdf As New PdfSharp.Pdf.PdfDocument
                For Each objPage As Page In Pages
                    Using objBmp As Bitmap = PageImage(objPage, 150), objStream As New IO.MemoryStream
                        objBmp.Save(objStream, Imaging.ImageFormat.Png)
                        objStream.Position = 0
                        Dim objPdfPage As PdfSharp.Pdf.PdfPage = objPdf.AddPage()
                        objPdfPage.Width = PdfSharp.Drawing.XUnit.FromInch(PageWidth)
                        objPdfPage.Height = PdfSharp.Drawing.XUnit.FromInch(PageHeight)
                        Using objGfx As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(objPdfPage), objImg As PdfSharp.Drawing.XImage = PdfSharp.Drawing.XImage.FromStream(objStream)
                            objGfx.DrawImage(objImg, 0, 0, objPdfPage.Width.Point, objPdfPage.Height.Point)
                        End Using
                    End Using
                Next
                objPdf.Save(strFile)
            End Using
        End Sub
    End Class

    ''' <summary>Viewer window content: the pages one at a time, page keys and the bookmarks.</summary>
    Public Class Viewer
        Inherits UserControl
        Private mobjDoc As Document
        Private PageIndex As Integer
        Private WithEvents btnPrev As New Button With {.Text = "◀", .Width = 40}
        Private WithEvents btnNext As New Button With {.Text = "▶", .Width = 40}
        Private lblPage As New System.Windows.Forms.Label With {.AutoSize = True, .Padding = New Padding(6)}
        Private WithEvents lstMark As New ListBox With {.Dock = DockStyle.Left, .Width = 200}
        Private pnlScroll As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Gray}
        Private WithEvents pnlPage As New Panel With {.BackColor = Color.White, .Location = New Point(10, 10)}

        Public Sub New()
            Dim pnlBar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 32}
            pnlBar.Controls.AddRange(New Control() {btnPrev, btnNext, lblPage})
            pnlScroll.Controls.Add(pnlPage)
            Controls.AddRange(New Control() {pnlScroll, lstMark, pnlBar})
        End Sub

        Public WriteOnly Property Document As Document
            Set(ByVal value As Document)
                mobjDoc = value
                lstMark.Items.Clear()
                lstMark.Items.AddRange(mobjDoc.Bookmarks.Keys.ToArray())
                pnlPage.Size = New Size(CInt(mobjDoc.PageWidth * 96), CInt(mobjDoc.PageHeight * 96))
                subShow(0)
            End Set
        End Property

        Private Sub subShow(ByVal intPage As Integer)
            PageIndex = Math.Max(0, Math.Min(intPage, mobjDoc.Pages.Count - 1))
            lblPage.Text = (PageIndex + 1) & " / " & mobjDoc.Pages.Count
            pnlPage.Invalidate()
        End Sub

        Private Sub btnPrev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrev.Click
            subShow(PageIndex - 1)
        End Sub

        Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
            subShow(PageIndex + 1)
        End Sub

        Private Sub lstMark_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstMark.SelectedIndexChanged
            If lstMark.SelectedItem IsNot Nothing Then subShow(mobjDoc.Bookmarks(CStr(lstMark.SelectedItem)))
        End Sub

        Private Sub pnlPage_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pnlPage.Paint
            If mobjDoc IsNot Nothing AndAlso mobjDoc.Pages.Count > 0 Then DataDynamics.ActiveReports.Document.DrawPage(e.Graphics, mobjDoc.Pages(PageIndex))
        End Sub
    End Class
#End Region

End Namespace
