' Stand-in for the outside Excel report component (namespace AdvanceSoftware.VBReport8) that
' FRM_DL15_001 fills and FRM_COM01_Preview shows and prints. Written from this program's
' callers, not from the maker's documentation. Templates are read and written with ClosedXML;
' ViewerControl is a plain drawing of each page's cell texts and images that stands in for the
' maker's renderer.
Namespace AdvanceSoftware.VBReport8

    Public Class ReportErrorEventArgs
        Inherits EventArgs
        Public ReadOnly Property Message As String

        Public Sub New(ByVal PI_Message As String)
            Message = PI_Message
        End Sub
    End Class

    ''' <summary>
    ''' Fills a copy of an Excel template. Each page copies the template rows given to
    ''' Page.Repeat below the previous page; cells are found by the "**name" markers in them.
    ''' </summary>
    Public Class CellReport
        Inherits Component

        Public Event [Error] As EventHandler(Of ReportErrorEventArgs)

        ''' <summary>The template (.xlsx).</summary>
        Public Property FileName As String = ""
        Public ReadOnly Property Report As ReportProcess
        Public ReadOnly Property Page As PageProcess

        Friend m_Template As ClosedXML.Excel.XLWorkbook
        Friend m_Output As ClosedXML.Excel.XLWorkbook
        Friend m_Documents As New Dictionary(Of String, ReportDocument)
        Friend m_SheetNm As String = ""
        Friend m_Page As ReportPage

        Public Sub New()
            Report = New ReportProcess(Me)
            Page = New PageProcess(Me)
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        Friend Sub RaiseReportError(ByVal PI_Message As String)
            RaiseEvent [Error](Me, New ReportErrorEventArgs(PI_Message))
        End Sub

        ''' <summary>The cell of marker "**name" on the current page, moved dx columns right and dy rows down.</summary>
        Public Function Cell(ByVal PI_Name As String, Optional ByVal PI_Dx As Integer = 0, Optional ByVal PI_Dy As Integer = 0) As ReportCell
            Dim ptMarker As Point
            If m_Page Is Nothing Then
                RaiseReportError("ページが開始されていません (" & PI_Name & ")")
                Return New ReportCell(Nothing, 0, 0)
            End If
            If Not m_Page.Markers.TryGetValue(PI_Name, ptMarker) Then
                RaiseReportError("セル名が見つかりません (" & PI_Name & ")")
                Return New ReportCell(Nothing, 0, 0)
            End If
            Return New ReportCell(m_Page, ptMarker.Y + PI_Dy, ptMarker.X + PI_Dx)
        End Function

        ''' <summary>The pages made from the given template sheet, or Nothing when there are none.</summary>
        Public Function GetDocument(ByVal PI_SheetNm As String) As ReportDocument
            If m_Documents.ContainsKey(PI_SheetNm) Then
                Return m_Documents(PI_SheetNm)
            End If
            RaiseReportError("出力されたシートがありません (" & PI_SheetNm & ")")
            Return Nothing
        End Function
    End Class

    ''' <summary>Report.Start / File / End.</summary>
    Public Class ReportProcess
        Private ReadOnly m_Owner As CellReport

        Friend Sub New(ByVal PI_Owner As CellReport)
            m_Owner = PI_Owner
        End Sub

        Public Sub Start(Optional ByVal PI_Name As String = "")
            m_Owner.m_Documents.Clear()
            m_Owner.m_Page = Nothing
            m_Owner.m_Template = Nothing
            m_Owner.m_Output = New ClosedXML.Excel.XLWorkbook
        End Sub

        ''' <summary>Opens the template. A missing or unreadable one raises Error and stops the caller.</summary>
        Public Sub File()
            Try
                m_Owner.m_Template = New ClosedXML.Excel.XLWorkbook(m_Owner.FileName.Replace("\"c, Path.DirectorySeparatorChar))
            Catch ex As Exception
                m_Owner.RaiseReportError("デザインファイルを開けません (" & m_Owner.FileName & ")" & vbCrLf & ex.Message)
                Throw
            End Try
        End Sub

        Public Sub [End]()
            m_Owner.m_Page = Nothing
        End Sub
    End Class

    ''' <summary>Page.Start / Repeat / End.</summary>
    Public Class PageProcess
        Private ReadOnly m_Owner As CellReport

        Friend Sub New(ByVal PI_Owner As CellReport)
            m_Owner = PI_Owner
        End Sub

        Public Sub Start(ByVal PI_SheetNm As String, ByVal PI_PageNm As String)
            Dim wsTemplate As ClosedXML.Excel.IXLWorksheet = Nothing
            If m_Owner.m_Template Is Nothing OrElse Not m_Owner.m_Template.TryGetWorksheet(PI_SheetNm, wsTemplate) Then
                m_Owner.RaiseReportError("デザインファイルにシートがありません (" & PI_SheetNm & ")")
                Throw New InvalidOperationException("デザインファイルにシートがありません (" & PI_SheetNm & ")")
            End If
            m_Owner.m_SheetNm = PI_SheetNm
            If Not m_Owner.m_Documents.ContainsKey(PI_SheetNm) Then
                m_Owner.m_Documents(PI_SheetNm) = New ReportDocument(m_Owner.m_Output, wsTemplate)
            End If
        End Sub

        ''' <summary>Copies template rows PI_FirstRow to PI_LastRow below the previous page as a new page.</summary>
        Public Sub Repeat(ByVal PI_FirstRow As Integer, ByVal PI_LastRow As Integer)
            Dim objDoc As ReportDocument = m_Owner.m_Documents(m_Owner.m_SheetNm)
            m_Owner.m_Page = objDoc.AddPage(m_Owner.m_Template.Worksheet(m_Owner.m_SheetNm), PI_FirstRow, PI_LastRow)
        End Sub

        Public Sub [End]()
            m_Owner.m_Page = Nothing
        End Sub
    End Class

    ''' <summary>One cell of the current page, as Cell() finds it.</summary>
    Public Class ReportCell
        Private ReadOnly m_Page As ReportPage
        Private ReadOnly m_Row As Integer
        Private ReadOnly m_Col As Integer
        Public ReadOnly Property Drawing As ReportDrawing

        Friend Sub New(ByVal PI_Page As ReportPage, ByVal PI_Row As Integer, ByVal PI_Col As Integer)
            m_Page = PI_Page
            m_Row = PI_Row
            m_Col = PI_Col
            Drawing = New ReportDrawing(PI_Page, PI_Row, PI_Col)
        End Sub

        Public WriteOnly Property Value As Object
            Set(ByVal value As Object)
                If m_Page Is Nothing Then Return
                Dim objCell As ClosedXML.Excel.IXLCell = m_Page.SheetCell(m_Row, m_Col)
                If value Is Nothing OrElse IsDBNull(value) Then
                    objCell.SetValue("")
                ElseIf TypeOf value Is String Then
                    objCell.SetValue(CStr(value))
                ElseIf IsNumeric(value) Then
                    objCell.SetValue(CDbl(value))
                Else
                    objCell.SetValue(value.ToString)
                End If
            End Set
        End Property
    End Class

    Public Class ReportDrawing
        Private ReadOnly m_Page As ReportPage
        Private ReadOnly m_Row As Integer
        Private ReadOnly m_Col As Integer

        Friend Sub New(ByVal PI_Page As ReportPage, ByVal PI_Row As Integer, ByVal PI_Col As Integer)
            m_Page = PI_Page
            m_Row = PI_Row
            m_Col = PI_Col
        End Sub

        ''' <summary>Places a picture of the given size (centimetres) at the top left of the cell.</summary>
        Public Sub AddImage(ByVal PI_Image As Image, ByVal PI_WidthCm As Double, ByVal PI_HeightCm As Double)
            If m_Page Is Nothing Then Return
            m_Page.AddImage(New ReportImage(m_Row, m_Col, PI_Image, PI_WidthCm, PI_HeightCm))
        End Sub
    End Class

    Public Class ReportImage
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property Image As Image
        Public ReadOnly Property WidthCm As Double
        Public ReadOnly Property HeightCm As Double

        Friend Sub New(ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal PI_Image As Image, ByVal PI_WidthCm As Double, ByVal PI_HeightCm As Double)
            Row = PI_Row
            Column = PI_Col
            Image = PI_Image
            WidthCm = PI_WidthCm
            HeightCm = PI_HeightCm
        End Sub
    End Class

    ''' <summary>
    ''' The pages made from one template sheet, kept one below the other in one sheet of the
    ''' same name. Rows and columns of a page are counted from 1 at its top left.
    ''' </summary>
    Public Class ReportDocument
        Public ReadOnly Property Name As String
        Public ReadOnly Property Pages As New List(Of ReportPage)
        Public ReadOnly Property ColumnCount As Integer
        Friend ReadOnly m_Sheet As ClosedXML.Excel.IXLWorksheet

        Friend Sub New(ByVal PI_Book As ClosedXML.Excel.XLWorkbook, ByVal PI_Template As ClosedXML.Excel.IXLWorksheet)
            Name = PI_Template.Name
            m_Sheet = PI_Book.AddWorksheet(Name)
            ColumnCount = PI_Template.LastColumnUsed().ColumnNumber
            For c As Integer = 1 To ColumnCount
                m_Sheet.Column(c).Width = PI_Template.Column(c).Width
            Next
            m_Sheet.PageSetup.PaperSize = PI_Template.PageSetup.PaperSize
            m_Sheet.PageSetup.PageOrientation = PI_Template.PageSetup.PageOrientation
        End Sub

        Friend Function AddPage(ByVal PI_Template As ClosedXML.Excel.IXLWorksheet, ByVal PI_FirstRow As Integer, ByVal PI_LastRow As Integer) As ReportPage
            Dim intStart As Integer = 1
            If Pages.Count > 0 Then
                intStart = Pages(Pages.Count - 1).StartRow + Pages(Pages.Count - 1).RowCount
                m_Sheet.PageSetup.AddHorizontalPageBreak(intStart - 1)
            End If
            Dim objPage As New ReportPage(Me, intStart, PI_LastRow - PI_FirstRow + 1)
            PI_Template.Range(PI_FirstRow, 1, PI_LastRow, ColumnCount).CopyTo(m_Sheet.Cell(intStart, 1))
            For r As Integer = 0 To objPage.RowCount - 1
                m_Sheet.Row(intStart + r).Height = PI_Template.Row(PI_FirstRow + r).Height
                For c As Integer = 1 To ColumnCount
                    Dim strText As String = PI_Template.Cell(PI_FirstRow + r, c).GetString()
                    If strText.StartsWith("**") Then
                        ' Markers are remembered and blanked, so unfilled ones come out empty.
                        objPage.Markers(strText) = New Point(c, r + 1)
                        objPage.SheetCell(r + 1, c).SetValue("")
                    End If
                Next
            Next
            Pages.Add(objPage)
            Return objPage
        End Function

        ''' <summary>Writes all pages, one below the other with page breaks, to one .xlsx.</summary>
        Public Sub SaveAs(ByVal PI_Path As String)
            m_Sheet.Workbook.SaveAs(PI_Path.Replace("\"c, Path.DirectorySeparatorChar))
        End Sub
    End Class

    Public Class ReportPage
        Public ReadOnly Property Document As ReportDocument
        ''' <summary>Sheet row of the page's first row.</summary>
        Public ReadOnly Property StartRow As Integer
        Public ReadOnly Property RowCount As Integer
        Public ReadOnly Property Images As New List(Of ReportImage)
        ''' <summary>Marker text ("**name") to its page-relative place (X = column, Y = row).</summary>
        Public ReadOnly Property Markers As New Dictionary(Of String, Point)

        Friend Sub New(ByVal PI_Doc As ReportDocument, ByVal PI_StartRow As Integer, ByVal PI_RowCount As Integer)
            Document = PI_Doc
            StartRow = PI_StartRow
            RowCount = PI_RowCount
        End Sub

        Friend Function SheetCell(ByVal PI_Row As Integer, ByVal PI_Col As Integer) As ClosedXML.Excel.IXLCell
            Return Document.m_Sheet.Cell(StartRow + PI_Row - 1, PI_Col)
        End Function

        Friend Sub AddImage(ByVal PI_Image As ReportImage)
            Images.Add(PI_Image)
            Dim objStream As New MemoryStream
            PI_Image.Image.Save(objStream, System.Drawing.Imaging.ImageFormat.Png)
            objStream.Position = 0
            Document.m_Sheet.AddPicture(objStream).MoveTo(SheetCell(PI_Image.Row, PI_Image.Column)) _
                .WithSize(CInt(PI_Image.WidthCm / 2.54 * 96), CInt(PI_Image.HeightCm / 2.54 * 96))
        End Sub

        ''' <summary>The text shown in the cell at the page-relative row and column.</summary>
        Public Function CellText(ByVal PI_Row As Integer, ByVal PI_Col As Integer) As String
            Return SheetCell(PI_Row, PI_Col).GetFormattedString()
        End Function

        ''' <summary>The text shown dx columns right and dy rows down from the template's marker "**name".</summary>
        Public Function CellText(ByVal PI_Name As String, ByVal PI_Dx As Integer, ByVal PI_Dy As Integer) As String
            Return CellText(Markers(PI_Name).Y + PI_Dy, Markers(PI_Name).X + PI_Dx)
        End Function

    End Class

    ''' <summary>Shows a document's pages one below the other and prints them.</summary>
    Public Class ViewerControl
        Inherits Panel

        Private m_Document As ReportDocument
        Private m_OverFit As Boolean = False
        Private Const C_PAGE_GAP As Integer = 12

        Public Sub New()
            Me.AutoScroll = True
            Me.DoubleBuffered = True
            Me.ResizeRedraw = True
            Me.BackColor = Color.Gray
        End Sub

        ''' <summary>True fits the page width to the control; False shows the page at its own size.</summary>
        Public Property OverFit As Boolean
            Get
                Return m_OverFit
            End Get
            Set(ByVal value As Boolean)
                m_OverFit = value
                UpdateView()
            End Set
        End Property

        Public Property Document As ReportDocument
            Get
                Return m_Document
            End Get
            Set(ByVal value As ReportDocument)
                m_Document = value
                UpdateView()
            End Set
        End Property

        Private Function ViewScale() As Single
            If m_OverFit AndAlso m_Document IsNot Nothing AndAlso m_Document.Pages.Count > 0 Then
                Return CSng((Me.ClientSize.Width - 2 * C_PAGE_GAP) / PageSizePt(m_Document.Pages(0)).Width)
            End If
            Return 96.0F / 72.0F
        End Function

        Private Sub UpdateView()
            If m_Document Is Nothing Then
                Me.AutoScrollMinSize = Size.Empty
            Else
                Dim sngHeight As Single = C_PAGE_GAP
                Dim sngWidth As Single = 0
                For Each objPage As ReportPage In m_Document.Pages
                    sngHeight += PageSizePt(objPage).Height * ViewScale() + C_PAGE_GAP
                    sngWidth = Math.Max(sngWidth, PageSizePt(objPage).Width * ViewScale())
                Next
                Me.AutoScrollMinSize = New Size(CInt(sngWidth) + 2 * C_PAGE_GAP, CInt(sngHeight))
            End If
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If m_Document Is Nothing Then Return
            Dim sngScale As Single = ViewScale()
            Dim sngTop As Single = C_PAGE_GAP + Me.AutoScrollPosition.Y
            For Each objPage As ReportPage In m_Document.Pages
                Dim szPage As SizeF = PageSizePt(objPage)
                Dim sngLeft As Single = C_PAGE_GAP + Me.AutoScrollPosition.X
                e.Graphics.FillRectangle(Brushes.White, sngLeft, sngTop, szPage.Width * sngScale, szPage.Height * sngScale)
                DrawPage(e.Graphics, objPage, sngLeft, sngTop, sngScale)
                sngTop += szPage.Height * sngScale + C_PAGE_GAP
            Next
        End Sub

        ''' <summary>Prints every page, fitted to the paper, to the named printer ("" = the default printer).</summary>
        Public Sub Print(ByVal PI_PrinterNm As String)
            If m_Document Is Nothing Then Return
            Using objPrint As New System.Drawing.Printing.PrintDocument
                Dim intPage As Integer = 0
                objPrint.PrintController = New System.Drawing.Printing.StandardPrintController
                If PI_PrinterNm <> "" Then
                    objPrint.PrinterSettings.PrinterName = PI_PrinterNm
                End If
                objPrint.DocumentName = m_Document.Name
                objPrint.DefaultPageSettings.Margins = New System.Drawing.Printing.Margins(40, 40, 40, 40)
                AddHandler objPrint.PrintPage,
                    Sub(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
                        ' Margin bounds are in hundredths of an inch; the page is drawn in points.
                        Dim objPage As ReportPage = m_Document.Pages(intPage)
                        Dim szPage As SizeF = PageSizePt(objPage)
                        e.Graphics.PageUnit = GraphicsUnit.Point
                        Dim sngScale As Single = CSng(Math.Min(1.0, Math.Min(e.MarginBounds.Width * 0.72 / szPage.Width, e.MarginBounds.Height * 0.72 / szPage.Height)))
                        DrawPage(e.Graphics, objPage, e.MarginBounds.Left * 0.72F, e.MarginBounds.Top * 0.72F, sngScale)
                        intPage += 1
                        e.HasMorePages = intPage < m_Document.Pages.Count
                    End Sub
                If m_Document.Pages.Count > 0 Then
                    objPrint.Print()
                End If
            End Using
        End Sub

        Private Shared Function ColumnWidthPt(ByVal PI_Doc As ReportDocument, ByVal PI_Col As Integer) As Single
            ' An Excel column width counts characters of about 7 pixels, plus 5 pixels of padding.
            Return CSng((PI_Doc.m_Sheet.Column(PI_Col).Width * 7 + 5) * 0.75)
        End Function

        Private Shared Function PageSizePt(ByVal PI_Page As ReportPage) As SizeF
            Dim sngWidth As Single = 0
            Dim sngHeight As Single = 0
            For c As Integer = 1 To PI_Page.Document.ColumnCount
                sngWidth += ColumnWidthPt(PI_Page.Document, c)
            Next
            For r As Integer = 1 To PI_Page.RowCount
                sngHeight += CSng(PI_Page.SheetCell(r, 1).WorksheetRow.Height)
            Next
            Return New SizeF(sngWidth, sngHeight)
        End Function

        ''' <summary>
        ''' Draws a page's borders, cell texts and images at their grid places. The page is measured
        ''' in points; PI_Scale turns points into the Graphics' page unit (pixels or points).
        ''' </summary>
        Private Shared Sub DrawPage(ByVal g As Graphics, ByVal PI_Page As ReportPage, ByVal PI_Left As Single, ByVal PI_Top As Single, ByVal PI_Scale As Single)
            Dim objDoc As ReportDocument = PI_Page.Document
            Dim sngX(objDoc.ColumnCount + 1) As Single
            Dim sngY(PI_Page.RowCount + 1) As Single
            sngX(1) = PI_Left
            For c As Integer = 1 To objDoc.ColumnCount
                sngX(c + 1) = sngX(c) + ColumnWidthPt(objDoc, c) * PI_Scale
            Next
            sngY(1) = PI_Top
            For r As Integer = 1 To PI_Page.RowCount
                sngY(r + 1) = sngY(r) + CSng(PI_Page.SheetCell(r, 1).WorksheetRow.Height) * PI_Scale
            Next

            Dim unit As GraphicsUnit = If(g.PageUnit = GraphicsUnit.Point, GraphicsUnit.Point, GraphicsUnit.Pixel)
            Using objPen As New Pen(Color.Black, 0.5F * PI_Scale)
                For r As Integer = 1 To PI_Page.RowCount
                    For c As Integer = 1 To objDoc.ColumnCount
                        Dim objCell As ClosedXML.Excel.IXLCell = PI_Page.SheetCell(r, c)
                        Dim objBorder As ClosedXML.Excel.IXLBorder = objCell.Style.Border
                        If objBorder.TopBorder <> ClosedXML.Excel.XLBorderStyleValues.None Then g.DrawLine(objPen, sngX(c), sngY(r), sngX(c + 1), sngY(r))
                        If objBorder.BottomBorder <> ClosedXML.Excel.XLBorderStyleValues.None Then g.DrawLine(objPen, sngX(c), sngY(r + 1), sngX(c + 1), sngY(r + 1))
                        If objBorder.LeftBorder <> ClosedXML.Excel.XLBorderStyleValues.None Then g.DrawLine(objPen, sngX(c), sngY(r), sngX(c), sngY(r + 1))
                        If objBorder.RightBorder <> ClosedXML.Excel.XLBorderStyleValues.None Then g.DrawLine(objPen, sngX(c + 1), sngY(r), sngX(c + 1), sngY(r + 1))

                        Dim strText As String = PI_Page.CellText(r, c)
                        If strText = "" Then Continue For
                        Dim objStyle As FontStyle = If(objCell.Style.Font.Bold, FontStyle.Bold, FontStyle.Regular)
                        Using objFont As New Font(objCell.Style.Font.FontName, CSng(objCell.Style.Font.FontSize) * PI_Scale, objStyle, unit)
                            ' Left-aligned texts run on to the right as in Excel; others stay in their cell.
                            Dim objFormat As New StringFormat With {.LineAlignment = StringAlignment.Center}
                            Dim rect As New RectangleF(sngX(c), sngY(r), sngX(c + 1) - sngX(c), sngY(r + 1) - sngY(r))
                            Select Case objCell.Style.Alignment.Horizontal
                                Case ClosedXML.Excel.XLAlignmentHorizontalValues.Right
                                    objFormat.Alignment = StringAlignment.Far
                                Case ClosedXML.Excel.XLAlignmentHorizontalValues.Center
                                    objFormat.Alignment = StringAlignment.Center
                                Case Else
                                    rect.Width = sngX(objDoc.ColumnCount + 1) - sngX(c)
                                    objFormat.FormatFlags = StringFormatFlags.NoWrap
                            End Select
                            g.DrawString(strText, objFont, Brushes.Black, rect, objFormat)
                        End Using
                    Next
                Next
            End Using

            For Each objImage As ReportImage In PI_Page.Images
                ' Image sizes are centimetres: 72 / 2.54 points a centimetre.
                g.DrawImage(objImage.Image, sngX(objImage.Column), sngY(objImage.Row),
                            CSng(objImage.WidthCm * 72 / 2.54) * PI_Scale, CSng(objImage.HeightCm * 72 / 2.54) * PI_Scale)
            Next
        End Sub
    End Class

End Namespace
