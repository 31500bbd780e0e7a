' A Windows Forms viewer opens a KES document, shows it one page at a time in a print preview and
' prints page ranges through a PrintDocument. A .sek file is first decrypted to a temporary file
' by a native library. A timer tick runs the loading once after the form appears: it checks the
' document tag's lock and copy-protection properties and fills the note-style and
' print-restriction fields that PrintPage reads for every page. PrintPage draws each page's
' scanned picture through a colour matrix chosen by the NoPrinting and SENSO_PrintLight flags,
' then draws visible highlights as notes scaled from picture pixels to the page. The page counter
' iPageNum is set by BeginPrint from the PrinterSettings range, advanced by PrintPage and cleared
' by EndPrint.
Option Compare Text
Imports System.IO
Imports System.Text
Imports oleIStream = Microsoft.VisualStudio.OLE.Interop.IStream
Partial Friend Class DalnelioPrint

    ''' <summary>
    ''' Set during loading when the probed page picture is wider than tall, and applied to every
    ''' page through QueryPageSettings.
    ''' </summary>
    Dim glb_Landscape As Boolean = False
    Dim glb_Teller As Integer = 0
    Dim glb_FileName As String
    ''' <summary>
    ''' True when the opened file is a temporary decrypted copy of a .sek file; closing the form
    ''' then deletes glb_FileName, which by then names that copy.
    ''' </summary>
    Dim sEncryptedSek As Boolean
    ''' <summary>
    ''' UpdatePage replaces this control with a new one whenever the page number changes, so this
    ''' field holds the only reference to the current preview control.
    ''' </summary>
    Dim PrintPreviewControl1 As New System.Windows.Forms.PrintPreviewControl
    ''' <summary>
    ''' Set by any change to the page number box and cleared once UpdatePage has rebuilt the
    ''' preview; UpdatePage does nothing while it is False.
    ''' </summary>
    Dim glb_Changed As Boolean = False
    Dim glb_PassWord As String
    ''' <summary>
    ''' Late-bound result of PageManager.OpenFile; Nothing means the open failed, which triggers the
    ''' copy-and-retry path in Tim_Tick.
    ''' </summary>
    Dim TempDALNELIO As Object
    ''' <summary>
    ''' Same document object as TempDALNELIO, assigned only after all tag checks pass; BeginPrint
    ''' reads pages from it and closing the form closes it.
    ''' </summary>
    Dim OrgDALNELIOFile As FILESYSTEMLib.KESIFILE
    ''' <summary>
    ''' Page collection that the print handlers index with the 1-based iPageNum; it is refreshed
    ''' from OrgDALNELIOFile at the start of every print or preview.
    ''' </summary>
    Dim Pages As Object
    ''' <summary>
    ''' These note-style defaults are overwritten in Tim_Tick, where italic is reset to False, and
    ''' then by any matching property in the document tag.
    ''' </summary>
    Dim glb_StickyNoteFont As String = "Times New Roman"
    Dim glb_StickyNoteFontSize As Integer = 12
    Dim glb_StickyNoteFontBold As Boolean = True
    Dim glb_StickyNoteFontItalic As Boolean = True
    Dim glb_StickyNoteBackColor As Brush = Brushes.Yellow
    Dim glb_StickyNoteForeColor As Brush = Brushes.Black
    Dim glb_TextNoteFont As String = "Times New Roman"
    Dim glb_TextNoteFontSize As Integer = 12
    Dim glb_TextNoteFontBold As Boolean = True
    Dim glb_TextNoteFontItalic As Boolean = True
    Dim glb_TextNoteForeColor As Brush = Brushes.Blue
    ''' <summary>
    ''' Reset at load to False unless the tag's NoPrinting property is "True", so this True initial
    ''' value only holds before a document is opened.
    ''' </summary>
    Dim glb_NoPrinting As Boolean = True
    Dim glb_SensoPrintFlag As Boolean = False

    ''' <summary>
    ''' Maps a 16-entry palette index given as text to a new brush: "0" is black, "9" pure blue
    ''' (0,0,255), "12" pure red and "15" white. Any other text, including "" or "16", falls back to
    ''' black. Each call creates a new SolidBrush.
    ''' </summary>
    Private Function GetColor(ByVal s As String) As Brush

        Select Case (s)
            Case "0"
                Return (New SolidBrush(Color.FromArgb(0, 0, 0)))
            Case "1"
                Return (New SolidBrush(Color.FromArgb(0, 0, 128)))
            Case "2"
                Return (New SolidBrush(Color.FromArgb(0, 128, 0)))
            Case "3"
                Return (New SolidBrush(Color.FromArgb(0, 128, 128)))
            Case "4"
                Return (New SolidBrush(Color.FromArgb(128, 0, 0)))
            Case "5"
                Return (New SolidBrush(Color.FromArgb(128, 0, 128)))
            Case "6"
                Return (New SolidBrush(Color.FromArgb(128, 128, 0)))
            Case "7"
                Return (New SolidBrush(Color.FromArgb(192, 192, 192)))
            Case "8"
                Return (New SolidBrush(Color.FromArgb(128, 128, 128)))
            Case "9"
                Return (New SolidBrush(Color.FromArgb(0, 0, 255)))
            Case "10"
                Return (New SolidBrush(Color.FromArgb(0, 255, 0)))
            Case "11"
                Return (New SolidBrush(Color.FromArgb(0, 255, 255)))
            Case "12"
                Return (New SolidBrush(Color.FromArgb(255, 0, 0)))
            Case "13"
                Return (New SolidBrush(Color.FromArgb(255, 0, 255)))
            Case "14"
                Return (New SolidBrush(Color.FromArgb(255, 255, 0)))
            Case "15"
                Return (New SolidBrush(Color.FromArgb(255, 255, 255)))
            Case Else
                Return (New SolidBrush(Color.FromArgb(0, 0, 0)))
        End Select


    End Function
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' Only whole documents or page ranges can be chosen; BeginPrint takes the range from
        ' PrinterSettings.
        PrintDlg.AllowPrintToFile = False
        PrintDlg.AllowSelection = False
        PrintDlg.AllowSomePages = True

        If PrintDlg.ShowDialog() = DialogResult.OK Then
            PrintDoc.PrinterSettings = PrintDlg.PrinterSettings
            'Mono's preview leaves its own print controller on the document
            PrintDoc.PrintController = New System.Drawing.Printing.StandardPrintController
            ' Print raises BeginPrint, PrintPage for each page and EndPrint before it returns; the
            ' Finally block disposes the document even if printing throws.
            Try
                PrintDoc.Print()
            Finally
                PrintDoc.Dispose()
            End Try
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PrintPreviewDlg.Document = PrintDoc
        PrintPreviewDlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' 1-based index of the page PrintPage draws next; BeginPrint sets it, PrintPage advances it
    ''' and EndPrint resets it to 0.
    ''' </summary>
    Dim iPageNum As Integer = 0
    Private Sub PrintDoc_BeginPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDoc.BeginPrint

        ' A FromPage of 0, as EndPrint leaves it, means no range is set, so the whole document is
        ' printed, from 1 through Pages.Count.
        If PrintDoc.PrinterSettings.FromPage = 0 Then
            PrintDoc.PrinterSettings.FromPage = 1
            PrintDoc.PrinterSettings.ToPage = Pages.Count
        End If

        iPageNum = PrintDoc.PrinterSettings.FromPage


        Dim Page
        Dim iPage As Integer

        ' Re-reads the page collection from the open document so that PrintPage indexes the
        ' current pages.
        Pages = OrgDALNELIOFile.RootSection.Pages

        For iPage = 1 To iPageNum
            Page = Pages.Item(iPageNum)
        Next


    End Sub

    Private Sub PrintDoc_EndPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDoc.EndPrint
        ' Clearing the range here makes the next print or preview that sets no range fall back to
        ' all pages in BeginPrint.
        PrintDoc.PrinterSettings.FromPage = 0
        PrintDoc.PrinterSettings.ToPage = 0
        iPageNum = 0
    End Sub

    ''' <summary>
    ''' Draws page iPageNum in this order: its picture through the matrix chosen by the print flags,
    ''' the protection banner when required, then each visible highlight as a note. At the end it
    ''' asks for another page while iPageNum is below ToPage.
    ''' </summary>
    Private Sub PrintDoc_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDoc.PrintPage

        ' Defaults to no further pages; only the range check at the end turns this back on, so
        ' every early Exit Sub ends the job.
        e.HasMorePages = False
        If (e.Cancel) Then Exit Sub
        If Not PrintDoc.PrintController.IsPreview Then
            'Mono's printer places pictures and text in points: count in points, 1/100 inch each
            e.Graphics.PageUnit = GraphicsUnit.Point
            ' Scaling by 0.72 turns the hundredths-of-an-inch coordinates of PageBounds into
            ' points: 100 × 0.72 = 72 points, one inch, so the page still maps onto the whole
            ' sheet.
            e.Graphics.Transform = New Drawing2D.Matrix(0.72, 0, 0, 0.72, 0, 0)
        End If
        Dim Page
        Page = Pages.Item(iPageNum)

        ' A missing page ends the job without drawing anything.
        If (Page Is Nothing) Then Exit Sub

        Dim ocrIStream As oleIStream
        Dim ocrIStreamStr As IStreamStream
        Dim ocr() As Byte
        Dim btes As Integer
        Dim li As Microsoft.VisualStudio.OLE.Interop.LARGE_INTEGER

        ' The OCR stream is rewound to its start and up to 50000 bytes are copied into ocr through
        ' the IStreamStream wrapper; ReDim ocr(50000) gives 50001 elements. The COM stream is then
        ' released explicitly with ReleaseComObject.
        ocrIStream = Page.OCRStream.IStream
        li.QuadPart = 0
        ocrIStream.Seek(li, Microsoft.VisualStudio.OLE.Interop.STREAM_SEEK.STREAM_SEEK_SET, Nothing)

        ocrIStreamStr = New IStreamStream
        ocrIStreamStr.iStream = ocrIStream
        ReDim ocr(50000)
        btes = ocrIStreamStr.Read(ocr, 0, 50000)

        ocrIStreamStr.Close()

        If System.Runtime.InteropServices.Marshal.IsComObject(ocrIStream) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(ocrIStream)
        ocrIStream = Nothing
        ocrIStreamStr.iStream = Nothing
        ocrIStreamStr = Nothing


        Dim PicImage As Image
        Dim bItsABlackAndWhite As Boolean = False
        Dim bColor As Boolean
        ' Colour pages take their picture from the colour info stream; all other pages take it
        ' from a temporary picture file copied out of the page.
        bColor = Page.ContainsColorJPEG

        If (Page.ContainsTextPicture) Then

            Dim sTemp As String = ""
            If (bColor) Then
                Dim colorIStream As oleIStream
                Dim colorIStreamStr As IStreamStream
                Dim colorHeader() As Byte
                Dim btes2 As Integer
                Dim li2 As Microsoft.VisualStudio.OLE.Interop.LARGE_INTEGER

                colorIStream = Page.ColorInfoStream.IStream
                li2.QuadPart = 0
                colorIStream.Seek(li2, Microsoft.VisualStudio.OLE.Interop.STREAM_SEEK.STREAM_SEEK_SET, Nothing)

                colorIStreamStr = New IStreamStream
                colorIStreamStr.iStream = colorIStream
                ' Reading 12 bytes first skips a header, so Image.FromStream starts decoding at
                ' the byte after it; colorHeader has 14 elements, of which only the first 12 are
                ' filled.
                ReDim colorHeader(13)
                btes2 = colorIStreamStr.Read(colorHeader, 0, 12)

                ' The decoded image is copied into a new Bitmap because an image loaded from a
                ' stream needs that stream open for its whole lifetime, and the stream is closed
                ' just below.
                Using StreamImage As Image = System.Drawing.Image.FromStream(colorIStreamStr)
                    PicImage = New Bitmap(StreamImage)
                End Using

                colorIStreamStr.Close()

                If System.Runtime.InteropServices.Marshal.IsComObject(colorIStream) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(colorIStream)
                colorIStream = Nothing
                colorIStreamStr.iStream = Nothing
                colorIStreamStr = Nothing

            Else
                If (Page.ContainsTextPicture) Then
                    Dim TempScanFileName As String

                    ' Under Resume Next, a failure in the statements below moves on to the next
                    ' statement instead of throwing; an empty file name from the page ends the job
                    ' without drawing.
                    On Error Resume Next

                    TempScanFileName = Page.CopyTextPictureFromPage
                    If (TempScanFileName.Length <> 0) Then
                        PicImage = System.Drawing.Image.FromFile(TempScanFileName)
                        Dim c1 As New Color
                        Dim c2 As New Color
                        c1 = Color.White
                        c2 = Color.Black
                        ' A two-entry palette marks a 1-bit picture. It counts as black-and-white
                        ' only if TIFFBlackIsZero also returns True, and such pictures then take
                        ' the same matrices as colour pages.
                        If (PicImage.Palette.Entries.Length = 2) Then
                            c1 = PicImage.Palette.Entries(0)
                            c2 = PicImage.Palette.Entries(1)

                            If (OrgDALNELIOFile.TIFFBlackIsZero(TempScanFileName, 1) = True) Then
                                bItsABlackAndWhite = True
                            End If
                        End If
                    Else
                        Exit Sub
                    End If
                    On Error GoTo 0
                Else
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            ' A ColorMatrix maps RGBA: the fourth diagonal entry scales alpha and the fifth row
            ' adds a constant to each channel. This branch handles pictures that are neither
            ' colour nor black-is-zero.
            If Not (bColor) And (bItsABlackAndWhite = False) Then
                If glb_NoPrinting Then
                    If glb_SensoPrintFlag Then

                        ' Invisible text printing, with buggy framework
                        Dim ia As Imaging.ImageAttributes = New Imaging.ImageAttributes
                        ' Colours stay as they are and alpha is scaled by 0.2, so the picture
                        ' prints at 20% opacity.
                        Dim cmxPic As Imaging.ColorMatrix = New System.Drawing.Imaging.ColorMatrix(New Single()() { _
                        New Single() {1, 0, 0, 0, 0}, _
                        New Single() {0, 1, 0, 0, 0}, _
                        New Single() {0, 0, 1, 0, 0}, _
                        New Single() {0, 0, 0, 0.2, 0}, _
                        New Single() {0, 0, 0, 0, 1}})

                        ia.SetColorMatrix(cmxPic, Imaging.ColorMatrixFlag.Default)

                        e.Graphics.DrawImage(PicImage, e.PageBounds, 0, 0, _
                                                       PicImage.Width, PicImage.Height, _
                                                       GraphicsUnit.Pixel, ia)
                    Else

                        ' invisible text printing
                        Dim ia As Imaging.ImageAttributes = New Imaging.ImageAttributes
                        ' Every output channel, alpha included, becomes 0, so the picture is drawn
                        ' fully transparent and none of it shows.
                        Dim cmxPic As Imaging.ColorMatrix = New System.Drawing.Imaging.ColorMatrix(New Single()() { _
                        New Single() {0, 0, 0, 0, 0}, _
                        New Single() {0, 0, 0, 0, 0}, _
                        New Single() {0, 0, 0, 0, 0}, _
                        New Single() {0, 0, 0, 0, 0}, _
                        New Single() {0, 0, 0, 0, 1}})

                        ia.SetColorMatrix(cmxPic, Imaging.ColorMatrixFlag.Default)

                        e.Graphics.DrawImage(PicImage, e.PageBounds, 0, 0, _
                                                       PicImage.Width, PicImage.Height, _
                                                       GraphicsUnit.Pixel, ia)
                    End If
                Else
                    ' regular black/white equivalent to color pict printing
                    Dim ia As Imaging.ImageAttributes = New Imaging.ImageAttributes
                    ' Identity matrix: the picture is drawn unchanged, stretched over the whole
                    ' page.
                    Dim cmxPic As Imaging.ColorMatrix = New System.Drawing.Imaging.ColorMatrix(New Single()() { _
                    New Single() {1, 0, 0, 0, 0}, _
                    New Single() {0, 1, 0, 0, 0}, _
                    New Single() {0, 0, 1, 0, 0}, _
                    New Single() {0, 0, 0, 1, 0}, _
                    New Single() {0, 0, 0, 0, 1}})

                    ia.SetColorMatrix(cmxPic, Imaging.ColorMatrixFlag.Default)

                    e.Graphics.DrawImage(PicImage, e.PageBounds, 0, 0, _
                                                   PicImage.Width, PicImage.Height, _
                                                   GraphicsUnit.Pixel, ia)
                End If
            Else

                If glb_NoPrinting Then
                    If glb_SensoPrintFlag Then
                        ' Only Win32NT at version 6.1 or above passes: 6.0 fails, while 6.1 and
                        ' 10.0 pass.
                        If (Environment.OSVersion.Platform = PlatformID.Win32NT And _
                         ((Environment.OSVersion.Version.Major > 6) Or
                          (Environment.OSVersion.Version.Major = 6 And Environment.OSVersion.Version.Minor > 0))) Then
                            ' Invisible text printing on win7+
                            Dim ia As Imaging.ImageAttributes = New Imaging.ImageAttributes
                            ' The fifth row adds 1 to red, green and blue, so every pixel clamps
                            ' to white, drawn at 20% opacity.
                            Dim cmxPic As Imaging.ColorMatrix = New System.Drawing.Imaging.ColorMatrix(New Single()() { _
                            New Single() {1, 0, 0, 0, 0}, _
                            New Single() {0, 1, 0, 0, 0}, _
                            New Single() {0, 0, 1, 0, 0}, _
                            New Single() {0, 0, 0, 0.2, 0}, _
                            New Single() {1, 1, 1, 0, 1}})

                            ia.SetColorMatrix(cmxPic, Imaging.ColorMatrixFlag.Default)

                            e.Graphics.DrawImage(PicImage, e.PageBounds, 0, 0, _
                                                           PicImage.Width, PicImage.Height, _
                                                           GraphicsUnit.Pixel, ia)
                        Else
                            ' Must be disabled for XP and Vista because of a buggy framework
                            Dim ia As Imaging.ImageAttributes = New Imaging.ImageAttributes
                            ' -1 on the diagonal plus 1 in the fifth row gives 1 − c for each
                            ' channel, which inverts the picture: a black pixel (0) becomes white
                            ' (1). It is drawn at 20% opacity.
                            Dim cmxPic As Imaging.ColorMatrix = New System.Drawing.Imaging.ColorMatrix(New Single()() { _
                            New Single() {-1, 0, 0, 0, 0}, _
                            New Single() {0, -1, 0, 0, 0}, _
                            New Single() {0, 0, -1, 0, 0}, _
                            New Single() {0, 0, 0, 0.2, 0}, _
                            New Single() {1, 1, 1, 0, 1}})

                            ia.SetColorMatrix(cmxPic, Imaging.ColorMatrixFlag.Default)

                            e.Graphics.DrawImage(PicImage, e.PageBounds, 0, 0, _
                                                           PicImage.Width, PicImage.Height, _
                                                           GraphicsUnit.Pixel, ia)
                        End If
                    Else
                        ' invided printing, does not supports yet
                        Dim ia As Imaging.ImageAttributes = New Imaging.ImageAttributes
                        ' Alpha becomes 0 whatever the input, so the picture is invisible on the
                        ' page.
                        Dim cmxPic As Imaging.ColorMatrix = New System.Drawing.Imaging.ColorMatrix(New Single()() { _
                        New Single() {0, 0, 0, 0, 0}, _
                        New Single() {0, 0, 0, 0, 0}, _
                        New Single() {0, 0, 0, 0, 0}, _
                        New Single() {0, 0, 0, 0, 0}, _
                        New Single() {1, 1, 1, 0, 1}})

                        ia.SetColorMatrix(cmxPic, Imaging.ColorMatrixFlag.Default)

                        e.Graphics.DrawImage(PicImage, e.PageBounds, 0, 0, _
                                                       PicImage.Width, PicImage.Height, _
                                                       GraphicsUnit.Pixel, ia)
                    End If
                Else
                    If (Environment.OSVersion.Platform = PlatformID.Win32NT And _
                     ((Environment.OSVersion.Version.Major > 6) Or
                      (Environment.OSVersion.Version.Major = 6 And Environment.OSVersion.Version.Minor > 0))) Then
                        ' regular black/white equivalent to color pict printing
                        Dim ia As Imaging.ImageAttributes = New Imaging.ImageAttributes
                        ' Identity matrix: the picture is drawn unchanged.
                        Dim cmxPic As Imaging.ColorMatrix = New System.Drawing.Imaging.ColorMatrix(New Single()() { _
                        New Single() {1, 0, 0, 0, 0}, _
                        New Single() {0, 1, 0, 0, 0}, _
                        New Single() {0, 0, 1, 0, 0}, _
                        New Single() {0, 0, 0, 1, 0}, _
                        New Single() {0, 0, 0, 0, 1}})

                        ia.SetColorMatrix(cmxPic, Imaging.ColorMatrixFlag.Default)

                        e.Graphics.DrawImage(PicImage, e.PageBounds, 0, 0, _
                                                       PicImage.Width, PicImage.Height, _
                                                       GraphicsUnit.Pixel, ia)
                    Else
                        ' Must be disabled for XP and Vista because of a buggy framework
                        Dim ia As Imaging.ImageAttributes = New Imaging.ImageAttributes
                        ' Inverts each channel (1 − c) at full alpha, so dark pixels print light
                        ' and light pixels print dark.
                        Dim cmxPic As Imaging.ColorMatrix = New System.Drawing.Imaging.ColorMatrix(New Single()() { _
                        New Single() {-1, 0, 0, 0, 0}, _
                        New Single() {0, -1, 0, 0, 0}, _
                        New Single() {0, 0, -1, 0, 0}, _
                        New Single() {0, 0, 0, 1, 0}, _
                        New Single() {1, 1, 1, 0, 1}})

                        ia.SetColorMatrix(cmxPic, Imaging.ColorMatrixFlag.Default)

                        e.Graphics.DrawImage(PicImage, e.PageBounds, 0, 0, _
                                                       PicImage.Width, PicImage.Height, _
                                                       GraphicsUnit.Pixel, ia)
                    End If
                End If
            End If


            Dim Highlights As Object
            Highlights = Page.Highlights
            Dim hl As Object

            ' Under NoPrinting without SENSO_PrintLight, the banner text is drawn in light grey at
            ' the top left and 35 units above the bottom of PageBounds.
            If glb_NoPrinting And Not glb_SensoPrintFlag Then
                Dim fontDyn As Font
                Dim fh As Integer
                Dim astr As String

                fh = 0
                fontDyn = New Font("Times New Roman", 12, FontStyle.Regular, GraphicsUnit.Point)
                astr = "Print protected document. Print protected document. Print protected document. Print protected document. Print protected document. Print protected document."
                e.Graphics.DrawString(astr, fontDyn, Brushes.LightGray, 10, 10)
                fh += 35
                e.Graphics.DrawString(astr, fontDyn, Brushes.LightGray, 10, e.PageBounds.Height - fh)
            End If

            ' Highlights are indexed from 1; any whose tag property Invis equals "True", in any
            ' letter case, is skipped.
            For j As Integer = 1 To Highlights.Count
                hl = Highlights.Item(j)

                Dim tag As String
                tag = hl.Tag
                Dim INVIS As String
                'Get the string for the property "invis"
                INVIS = GetPropValueFromTag(tag, "Invis")
                If String.Compare(INVIS, "True", True) <> 0 Then

                    Dim LoWord, HiWord As ULong

                    Dim left, top, width, height As UInteger
                    'We make it into sticky or textnotes only
                    LoWord = GetLoWord(hl.TopLeft)
                    left = (LoWord * e.PageBounds.Width) / PicImage.Width
                    HiWord = GetHiWord(hl.TopLeft)
                    top = (HiWord * e.PageBounds.Height) / PicImage.Height

                    Dim HeightWidth, HeightWidth2 As Long
                    HeightWidth = hl.HeightWidth
                    HeightWidth2 = hl.HeightWidth2
                    ' A zero HeightWidth gives the highlight no note. A value of -1 makes a sticky
                    ' note and any other non-zero value a text note; both are sized from
                    ' HeightWidth2, with width in the low word and height in the high word.
                    If HeightWidth <> 0 Then
                        Dim LoWord2, HiWord2 As ULong
                        LoWord2 = GetLoWord(HeightWidth2)
                        width = (LoWord2 * e.PageBounds.Width) / PicImage.Width
                        HiWord2 = GetHiWord(HeightWidth2)
                        height = (HiWord2 * e.PageBounds.Height) / PicImage.Height

                        ' here, we are setting the rectangle
                        Dim rect As Rectangle
                        rect = New Rectangle(left, top, width, height)

                        If HeightWidth = -1 Then
                            'first design sticky note
                            Dim fontDyn As Font
                            Dim fontStyle2 As Integer
                            fontStyle2 = 0

                            ' FontStyle.Bold is 1 and Italic is 2, so adding both gives 3, the
                            ' same as combining them with Or.
                            If (glb_StickyNoteFontBold) Then
                                fontStyle2 += FontStyle.Bold
                            End If
                            If (glb_StickyNoteFontItalic) Then
                                fontStyle2 += FontStyle.Italic
                            End If
                            fontDyn = New Font(glb_StickyNoteFont, _
                                                   glb_StickyNoteFontSize, _
                                                   fontStyle2, _
                                                   GraphicsUnit.Point)

                            e.Graphics.DrawRectangle(Pens.Gray, rect)
                            e.Graphics.FillRectangle(glb_StickyNoteBackColor, rect)

                            ' The text box starts 2 units further left, is two font sizes wider
                            ' and is 100 units taller than the drawn note; with NoClip, the text
                            ' can run past the coloured area.
                            Dim rect2 As Rectangle
                            rect2 = New Rectangle(left - 2, _
                                                  top, _
                                                  width + glb_StickyNoteFontSize * 2, _
                                                  height + 100)

                            Dim st As StringFormat
                            st = New StringFormat
                            st.Trimming = StringTrimming.Character
                            st.Alignment = StringAlignment.Near
                            st.FormatFlags = StringFormatFlags.FitBlackBox Or _
                                             StringFormatFlags.NoClip

                            Dim sDescd As String
                            sDescd = hl.Description
                            ' Turns bare carriage returns into CR LF line breaks for DrawString.
                            sDescd = sDescd.Replace(vbCr, vbCrLf)
                            e.Graphics.DrawString(sDescd, fontDyn, glb_StickyNoteForeColor, rect2, st)
                        Else
                            'text note
                            Dim fontDyn As Font
                            Dim fontStyle2 As Integer

                            fontStyle2 = 0

                            If (glb_TextNoteFontBold) Then
                                fontStyle2 += FontStyle.Bold
                            End If
                            If (glb_TextNoteFontItalic) Then
                                fontStyle2 += FontStyle.Italic
                            End If
                            fontDyn = New Font(glb_TextNoteFont, _
                                                   glb_TextNoteFontSize, _
                                                   fontStyle2, _
                                                   GraphicsUnit.Point)
                            Dim st As StringFormat
                            st = New StringFormat
                            st.Trimming = StringTrimming.Character
                            st.Alignment = StringAlignment.Near
                            st.FormatFlags = StringFormatFlags.FitBlackBox Or _
                                             StringFormatFlags.NoClip

                            Dim sDescd As String
                            sDescd = hl.Description
                            sDescd = sDescd.Replace(vbCr, vbCrLf)
                            ' Text notes draw only their text, with no background or border,
                            ' inside the scaled rectangle.
                            e.Graphics.DrawString(sDescd, fontDyn, glb_TextNoteForeColor, rect, st)
                        End If
                        Dim bc As Long
                        Dim TagType As Long
                        Dim start As Long
                        Dim length As Long


                        TagType = hl.TagType
                        bc = hl.Color

                        start = hl.Start
                        length = hl.length


                        Dim azstr As String
                        azstr = hl.Tag
                    End If
                End If

            Next j
            ' Disposed only after the loop, because the highlight scaling reads PicImage.Width and
            ' Height.
            PicImage.Dispose()
        Else
            ' A page without a text picture gets only the banner text at its top and bottom.
            Dim font As Font
            Dim astr As String
            Dim fh As Integer

            fh = 0
            font = New Font("Times New Roman", 12, FontStyle.Regular, GraphicsUnit.Point)
            astr = "No image on page. No image on page. No image on page. No image on page. No image on page. No image on page. No image on page. No image on page. "
            e.Graphics.DrawString(astr, font, Brushes.LightGray, 10, 10)
            fh += 35
            e.Graphics.DrawString(astr, font, Brushes.LightGray, 10, e.PageBounds.Height - fh)

        End If


        ' For example, a range of 3 to 5 draws pages 3, 4 and 5; page 5 leaves HasMorePages False.
        If iPageNum < PrintDoc.PrinterSettings.ToPage Then
            e.HasMorePages = True
            iPageNum += 1
        End If

    End Sub

    ''' <summary>
    ''' Keeps bits 0–14 of the value, so 0x00030005 gives 5.
    ''' </summary>
    Public Function GetLoWord(ByVal l As Long) As UInteger
        GetLoWord = l And 32767
    End Function

    ''' <summary>
    ''' Takes bits 16–30, shifts them down and doubles the result, so 0x00030005 gives 3 × 2 = 6.
    ''' Neither helper uses bit 15 or bit 31.
    ''' </summary>
    Public Function GetHiWord(ByVal l As Long) As UInteger
        GetHiWord = (((l And 2147418112) \ 65536) * 2)
    End Function

    ''' <summary>
    ''' Reads one value from a semicolon-separated Name=Value tag, ignoring case. The prepended ";"
    ''' lets the first pair match ";Name=" like the others and keeps "XInvis=" from matching
    ''' "Invis". For example, "A=1;Invis=True" becomes ";A=1;Invis=True": the match is at 5, the
    ''' value starts at 5 + 5 + 2 = 12, and with no later ";" it ends at 16, giving "True". A
    ''' missing name or an empty PropName returns "".
    ''' </summary>
    Public Function GetPropValueFromTag(ByVal tag As String, _
                                    ByVal PropName As String) As String
        On Error GoTo ErrHandler
        Dim posStart As Integer, posEnd As Integer

        GetPropValueFromTag = ""

        If PropName = "" Then
            Exit Function
        Else
            tag = ";" & tag
            'Get the position of the substring to be extracted
            posStart = InStr(tag, ";" & PropName & "=", CompareMethod.Text)
            If (posStart < 1) Then Exit Function
            posStart = posStart + Len(PropName) + 2
            posEnd = InStr(posStart, tag, ";", CompareMethod.Text)
            If (posEnd < 1) Then posEnd = Len(tag) + 1
            'Extract the substring
            GetPropValueFromTag = Mid(tag, posStart, posEnd - posStart)
        End If


        Exit Function

' Any runtime error resumes at the next statement, so the function returns whatever value was set
' so far, which is at least "".
ErrHandler:
        Resume Next
    End Function
    Private Sub PrintDoc_QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) Handles PrintDoc.QueryPageSettings
        ' Raised before each page, so every page of a job gets the same orientation, the one
        ' decided at load.
        e.PageSettings.Landscape = glb_Landscape
    End Sub

    Private Sub DalnelioPrint_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' PageUp and PageDown change the box text, which sets glb_Changed through TextChanged
        ' before UpdatePage runs.
        If e.KeyCode = Keys.PageUp Then

            TextBoxPageNum.Text = System.Convert.ToInt32(TextBoxPageNum.Text) - 1
            UpdatePage()
        ElseIf e.KeyCode = Keys.PageDown Then
            TextBoxPageNum.Text = System.Convert.ToInt32(TextBoxPageNum.Text) + 1
            UpdatePage()
        End If
    End Sub

    Private Sub DalnelioPrint_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Button3.Left = 5
        Button3.Top = 5

        ' Button2 and Button4 sit 50 pixels to either side of the client area's centre along the
        ' bottom edge; the page box goes to the left of the label and takes the label's width.
        Button4.Left = Me.ClientRectangle.Width / 2 + 50
        Button4.Top = Me.ClientRectangle.Height - Button4.Height

        Button2.Left = Me.ClientRectangle.Width / 2 - 50 - Button2.Width
        Button2.Top = Me.ClientRectangle.Height - Button2.Height

        LblCurrPage.Top = Me.ClientRectangle.Height - LblCurrPage.Height
        LblCurrPage.Left = Me.ClientRectangle.Width / 2
        TextBoxPageNum.Top = Me.ClientRectangle.Height - TextBoxPageNum.Height + 1
        TextBoxPageNum.Left = LblCurrPage.Left - LblCurrPage.Width
        TextBoxPageNum.Width = LblCurrPage.Width
    End Sub

    Private Sub DalnelioPrint_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd

    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        TextBoxPageNum.Text = System.Convert.ToInt32(TextBoxPageNum.Text) - 1
        UpdatePage()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        TextBoxPageNum.Text = System.Convert.ToInt32(TextBoxPageNum.Text) + 1
        UpdatePage()
    End Sub

    Private Sub DalnelioPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Print-KES (v5.0)"
        ' The document is loaded on the first tick, 50 ms after Load, so its dialogs and file open
        ' happen once the form exists.
        Tim.Interval = 50
        Tim.Start()
    End Sub

    Private Sub TextBoxPageNum_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxPageNum.KeyUp
        If e.KeyCode = Keys.Enter Then
            UpdatePage()
        End If
    End Sub
    ''' <summary>
    ''' Does nothing unless the page number has changed. It clamps the number to 1..total, taking
    ''' the total from the label by trimming "/" and then " " ("/ 12" gives "12"); non-numeric text
    ''' becomes "1". It then replaces the preview control with a new one set to print just that
    ''' page. Writing the box here raises TextChanged again, which is why glb_Changed is cleared
    ''' last.
    ''' </summary>
    Sub UpdatePage()
        If glb_Changed Then
            If (IsNumeric(TextBoxPageNum.Text) = True) Then
                Dim MaxPage As String
                MaxPage = LblCurrPage.Text
                MaxPage = MaxPage.TrimStart("/")
                MaxPage = MaxPage.TrimStart(" ")
                If System.Convert.ToInt32(TextBoxPageNum.Text) > System.Convert.ToInt32(MaxPage) Then
                    TextBoxPageNum.Text = MaxPage
                ElseIf System.Convert.ToInt32(TextBoxPageNum.Text) < 1 Then
                    TextBoxPageNum.Text = "1"
                End If
            Else
                TextBoxPageNum.Text = "1"
            End If

            Me.Controls.Remove(PrintPreviewControl1)
            PrintPreviewControl1.Dispose()
            PrintPreviewControl1 = Nothing

            ' The old control has been removed and disposed; the new one gets the same name and
            ' Fill docking before it is added.
            PrintPreviewControl1 = New System.Windows.Forms.PrintPreviewControl

            PrintPreviewControl1.Name = "PrintPreviewControl1"
            PrintPreviewControl1.Dock = DockStyle.Fill

            PrintDoc.PrinterSettings.FromPage = System.Convert.ToInt32(TextBoxPageNum.Text)
            PrintDoc.PrinterSettings.ToPage = System.Convert.ToInt32(TextBoxPageNum.Text)
            PrintDoc.PrintController = New System.Drawing.Printing.StandardPrintController

            PrintPreviewControl1.Document = Nothing
            PrintPreviewControl1.Document = PrintDoc
            PrintPreviewControl1.AutoZoom = True
            PrintPreviewControl1.UseAntiAlias = False
            Me.Controls.Add(PrintPreviewControl1)
            glb_Changed = False
        End If
    End Sub
    ''' <summary>
    ''' Leaving the box applies any typed page number.
    ''' </summary>
    Private Sub TextBoxPageNum_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxPageNum.LostFocus
        UpdatePage()
    End Sub

    Private Sub TextBoxPageNum_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxPageNum.TextChanged
        glb_Changed = True
    End Sub
    ''' <summary>
    ''' Each request clears the stored password and starts out cancelled; only OK in the dialog
    ''' lifts the cancel and hands over the typed password.
    ''' </summary>
    Private Sub PageManager_RequestPassword(ByVal sender As System.Object, ByVal e As AxFILESYSTEMLib._DPageManagerEvents_RequestPasswordEvent) Handles PageManager.RequestPassword
        Dim Pass As New Password
        'Resets the previous password
        glb_PassWord = ""
        'Cancels the operation
        e.cancel = True

        ' From the second request onward, the dialog reports that the previous password was wrong.
        If e.requestCount > 1 Then
            Pass.LblPass.Text = "Incorrect password. Please try again."
        End If

        If Pass.ShowDialog() = DialogResult.OK Then
            e.cancel = False
            e.password = Pass.TxtPass.Text
        End If
    End Sub

    ''' <summary>
    ''' Creates each directory on the path, one prefix at a time up to each backslash. A path not
    ''' ending in ".kes" gets a trailing "\" so that its last part is also created. With
    ''' "C:\app\temp\file.kes" the prefixes are "C:", "C:\app" and "C:\app\temp", and file.kes
    ''' itself is not created.
    ''' </summary>
    Private Sub CreateFolderPath(ByVal FileName As String)
        Dim strTest As String
        Dim intLoc As Integer
        Dim DirInfo As DirectoryInfo

        If Not (FileName.EndsWith(".kes")) AndAlso (Not (FileName.EndsWith("\"))) Then FileName += "\"

        intLoc = FileName.IndexOf("\", 0)
        Do Until intLoc <= 0
            strTest = Strings.Left(FileName, intLoc)
            DirInfo = New DirectoryInfo(strTest)
            If Not (DirInfo.Exists) Then
                DirInfo.Create()
            End If
            intLoc = FileName.IndexOf("\", intLoc + 1)
        Loop
    End Sub

    ''' <summary>
    ''' Runs on Leave and on FormClosed. It closes the document before deleting files the document
    ''' may hold, removes the temporary file.kes copy and, for .sek files, also deletes the
    ''' decrypted temporary copy.
    ''' </summary>
    Private Sub DalnelioPrint_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave, MyBase.FormClosed

        If Not (OrgDALNELIOFile Is Nothing) Then OrgDALNELIOFile.Close()
        OrgDALNELIOFile = Nothing

        Dim TempFolder, TempToSaveName As String

        TempFolder = System.Windows.Forms.Application.StartupPath
        TempFolder = TempFolder.TrimEnd("\"c)
        TempToSaveName = TempFolder + "\temp\file.kes"
        System.IO.File.Delete(TempToSaveName)
        If sEncryptedSek Then System.IO.File.Delete(glb_FileName)

    End Sub

    Private Sub Tim_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tim.Tick

        ' Stopped first so the loading runs once, even though it shows dialogs.
        Tim.Stop()

        Dim args As String()
        args = Environment.GetCommandLineArgs()


        ' A single command-line argument after the program path is taken as the file to open;
        ' otherwise the user picks a file, or the program exits.
        If (args.Length = 2) Then
            glb_FileName = args(1)
        Else
            OpenFileDlg.Multiselect = False
            OpenFileDlg.Filter = "All supported filetypes|*.kes;*.sek|KES files (*.kes)|*.kes|Secure KES files (*.sek)|*.SEK"
            OpenFileDlg.FileName = ""

            If OpenFileDlg.ShowDialog() = DialogResult.OK Then
                glb_FileName = OpenFileDlg.FileName
            Else
                Application.Exit()
                Exit Sub
            End If

        End If

        Dim PathParts() As String
        PathParts = Split(glb_FileName, "\", -1, CompareMethod.Text)
        sEncryptedSek = False
        ' Files ending in "sek" are decrypted into a fresh temporary file, which GetTempFileName
        ' creates empty. The native call gets the UTF-8 bytes of both names plus the form handle,
        ' and a return of 1 is treated as success.
        If (glb_FileName.Substring(glb_FileName.Length - 3, 3).ToLower = "sek") Then


            Dim NewFileName As String
            NewFileName = System.IO.Path.GetTempFileName()

            Dim res As Byte

            res = OpenProtectedKES(Encoding.UTF8.GetBytes(glb_FileName), Encoding.UTF8.GetBytes(NewFileName), Me.Handle)

            If (res = 1) Then

                glb_FileName = NewFileName
                sEncryptedSek = True
            Else
                System.IO.File.Delete(NewFileName)
                MsgBox("Unable to open the sek file.", MsgBoxStyle.Critical, "Print KES")

                Application.Exit()
                Exit Sub

            End If
        End If

        TempDALNELIO = PageManager.OpenFile(glb_FileName, False, "")


        Dim TempFolder, TempToSaveName As String
        TempFolder = System.Windows.Forms.Application.StartupPath
        TempFolder = TempFolder.TrimEnd("\"c)
        TempToSaveName = TempFolder + "\temp\file.kes"
        CreateFolderPath(TempToSaveName)

        ' If the open fails for a plain KES file, the file is copied to temp\file.kes under the
        ' program folder, its read-only flag is cleared and the open is retried on the copy.
        If TempDALNELIO Is Nothing And Not (sEncryptedSek) Then

            File.Copy(glb_FileName, TempToSaveName, True)

            Dim fileInfo As IO.FileInfo
            fileInfo = My.Computer.FileSystem.GetFileInfo(TempToSaveName)
            fileInfo.IsReadOnly = False

            glb_FileName = TempToSaveName
            TempDALNELIO = PageManager.OpenFile(glb_FileName, False, "")
        End If

        ' If the document is still Nothing after the retry, loading has failed and the program
        ' exits.
        If TempDALNELIO Is Nothing Then
            MsgBox("Unable to open the kes file.", MsgBoxStyle.Critical, "Print KES")
            Application.Exit()
            Exit Sub
        End If

        glb_StickyNoteFont = "Times New Roman"
        glb_StickyNoteFontSize = 12
        glb_StickyNoteFontBold = True
        glb_StickyNoteFontItalic = False

        glb_TextNoteFont = "Times New Roman"
        glb_TextNoteFontSize = 12
        glb_TextNoteFontBold = True
        glb_TextNoteFontItalic = False

        Dim tag As String
        Dim sTemp As String
        tag = TempDALNELIO.Tag
        ' A LockOut value other than "", "0" or "1" refuses the document; decrypted .sek files
        ' skip this check.
        If Not (sEncryptedSek) Then
            sTemp = GetPropValueFromTag(tag, "LockOut")
            If (sTemp.Length <> 0 And _
                sTemp <> "0" And _
                sTemp <> "1") Then
                MsgBox("Unable to open locked KES Document")
                Application.Exit()
                Exit Sub
            End If
            sTemp = ""
        End If

        Dim iNum As Long = 0
        Dim sNum As String
        ' When CopyProtectionLight is present, LockOut and CountTag must both exist. CountTag must
        ' also equal the sum of each character code of CopyProtectionLight Xor'ed with the code of
        ' LockOut's first character. For example, "AB" with LockOut "1" gives (65 Xor 49) + (66
        ' Xor 49) = 112 + 115, so CountTag must be "227".
        sNum = GetPropValueFromTag(tag, "CopyProtectionLight")
        If (sNum.Length > 0) Then
            Dim sLockOut As String
            Dim sCountTag As String
            sLockOut = GetPropValueFromTag(tag, "LockOut")
            sCountTag = GetPropValueFromTag(tag, "CountTag")
            If (sLockOut.Length = 0 Or _
               sCountTag.Length = 0) Then
                MsgBox("Unable to open Protected KES Document")
                Application.Exit()
                Exit Sub
            End If
            Dim iLen As Integer
            iLen = sNum.Length
            Dim i As Integer
            For i = 0 To iLen - 1
                Dim iAsc As Integer
                Dim c123 As Integer
                iAsc = Asc(sNum.Chars(i))
                c123 = Asc(sLockOut.Chars(0))
                iNum = iNum + (iAsc Xor c123)

            Next
            If (iNum.ToString <> sCountTag) Then
                MsgBox("Unable to open Protected KES Document")
                Application.Exit()
                Exit Sub
            End If
        End If


        ' Each style property overrides its default only when present; sizes go through
        ' Convert.ToInt16, and bold or italic become True only for "True" in any letter case.
        sTemp = GetPropValueFromTag(tag, "StickyNoteFont")
        If (sTemp.Length > 0) Then
            glb_StickyNoteFont = sTemp
        End If
        sTemp = ""

        sTemp = GetPropValueFromTag(tag, "StickyNoteFontSize")
        If (sTemp.Length > 0) Then
            glb_StickyNoteFontSize = System.Convert.ToInt16(sTemp)
        End If
        sTemp = ""
        sTemp = GetPropValueFromTag(tag, "StickyNoteFontBold")
        If (sTemp.Length > 0) Then
            If (String.Compare(sTemp, "True", True) = 0) Then
                glb_StickyNoteFontBold = True
            Else
                glb_StickyNoteFontBold = False
            End If
        End If
        sTemp = ""
        sTemp = GetPropValueFromTag(tag, "StickyNoteFontItalic")
        If (sTemp.Length > 0) Then
            If (String.Compare(sTemp, "True", True) = 0) Then
                glb_StickyNoteFontItalic = True
            Else
                glb_StickyNoteFontItalic = False
            End If
        End If
        sTemp = ""

        sTemp = GetPropValueFromTag(tag, "StickyNoteForeColor")
        If (sTemp.Length > 0) Then
            glb_StickyNoteForeColor = GetColor(sTemp)
        End If

        sTemp = GetPropValueFromTag(tag, "StickyNoteBackColor")
        If (sTemp.Length > 0) Then
            glb_StickyNoteBackColor = GetColor(sTemp)
        End If

        ' The text note colour comes from the FontNoteForeColor key.
        sTemp = GetPropValueFromTag(tag, "FontNoteForeColor")
        If (sTemp.Length > 0) Then
            glb_TextNoteForeColor = GetColor(sTemp)
        End If

        sTemp = GetPropValueFromTag(tag, "TextNoteFont")
        If (sTemp.Length > 0) Then
            glb_TextNoteFont = sTemp
        End If
        sTemp = ""

        sTemp = GetPropValueFromTag(tag, "TextNoteFontSize")
        If (sTemp.Length > 0) Then
            glb_TextNoteFontSize = System.Convert.ToInt16(sTemp)
        End If
        sTemp = ""
        sTemp = GetPropValueFromTag(tag, "TextNoteFontBold")
        If (sTemp.Length > 0) Then
            If (String.Compare(sTemp, "True", True) = 0) Then
                glb_TextNoteFontBold = True
            Else
                glb_TextNoteFontBold = False
            End If
        End If
        sTemp = ""
        sTemp = GetPropValueFromTag(tag, "TextNoteFontItalic")
        If (sTemp.Length > 0) Then
            If (String.Compare(sTemp, "True", True) = 0) Then
                glb_TextNoteFontItalic = True
            Else
                glb_TextNoteFontItalic = False
            End If
        End If
        sTemp = ""

        ' A missing NoPrinting or SENSO_PrintLight property means False; together these two flags
        ' choose the matrices and the banner in PrintPage.
        sTemp = GetPropValueFromTag(tag, "NoPrinting")
        If (sTemp.Length > 0) Then
            If (String.Compare(sTemp, "True", True) = 0) Then
                glb_NoPrinting = True
            Else
                glb_NoPrinting = False
            End If
        Else
            glb_NoPrinting = False
        End If
        sTemp = ""
        sTemp = GetPropValueFromTag(tag, "SENSO_PrintLight")
        If (sTemp.Length > 0) Then
            If (String.Compare(sTemp, "True", True) = 0) Then
                glb_SensoPrintFlag = True
            Else
                glb_SensoPrintFlag = False
            End If
        Else
            glb_SensoPrintFlag = False
        End If
        sTemp = ""
        Dim Pages, Page


        Pages = TempDALNELIO.RootSection.Pages

        Dim TotalPagesCount As Integer

        TotalPagesCount = Pages.Count

        glb_Landscape = False

        ' Orientation is decided once, from the picture of item Count − 1, falling back to item 1
        ' when that item is Nothing: wider than tall means landscape for every page. Any error in
        ' this probe jumps to errHandler, and loading continues with glb_Landscape left as it was.
        Page = Pages.Item(Pages.Count - 1)
        If (Page Is Nothing) Then
            Page = Pages.Item(1)
        End If

        If Not (Page Is Nothing) Then
            If (Page.ContainsTextPicture) Then
                On Error GoTo errHandler
                Dim TempFileName As String
                Dim Pict As Image
                TempFileName = Page.CopyTextPictureFromPage
                Pict = System.Drawing.Image.FromFile(TempFileName)
                If ((Pict.Width > Pict.Height)) Then
                    glb_Landscape = True
                End If

            End If
        End If
errHandler:

        ' Only now, after all the checks, does the document become the one the print handlers use.
        OrgDALNELIOFile = TempDALNELIO


        PrintPreviewControl1.Name = "PrintPreviewControl1"

        ' Docking the user control to the form
        PrintPreviewControl1.Dock = DockStyle.Fill

        ' The first preview shows page 1 only; UpdatePage shows later pages.
        PrintDoc.PrinterSettings.FromPage = 1
        PrintDoc.PrinterSettings.ToPage = 1

        PrintDoc.PrintController = New System.Drawing.Printing.StandardPrintController

        PrintPreviewControl1.Document = PrintDoc
        PrintPreviewControl1.AutoZoom = True
        PrintPreviewControl1.Document.DocumentName = PathParts(PathParts.Length - 1)
        Me.Text = "Print-KES (v5.0) - [" + PathParts(PathParts.Length - 1) + "]"
        PrintPreviewControl1.UseAntiAlias = False

        Button2.TabIndex = 2
        Button3.TabIndex = 1
        TextBoxPageNum.TabIndex = 3
        Button4.TabIndex = 4

        Me.Controls.Add(PrintPreviewControl1)

        ' UpdatePage parses the total page count back out of this "/ N" text to clamp the page
        ' number.
        LblCurrPage.Text = "/ " + TotalPagesCount.ToString
        TextBoxPageNum.Text = "1"
        TextBoxPageNum.Top = Me.ClientRectangle.Height - TextBoxPageNum.Height + 1
        TextBoxPageNum.Left = LblCurrPage.Left - LblCurrPage.Width
        TextBoxPageNum.Width = LblCurrPage.Width
        ' Setting the box text above raised TextChanged; clearing the flag keeps the first
        ' UpdatePage call from rebuilding the preview without need.
        glb_Changed = False
    End Sub


    ''' <summary>
    ''' Declare without an Ansi or Unicode keyword marshals String arguments as ANSI;
    ''' OpenProtectedKES takes byte arrays of the file names instead.
    ''' </summary>
    Public Declare Function OpenProtectedKES Lib "Sekurity.dll" (ByVal SEKFilename As Byte(), ByVal KESFilename As Byte(), ByVal Window As Long) As Byte
    Public Declare Function SaveProtectedKES Lib "Sekurity.dll" (ByVal OrgSEKFilename As String, ByVal NewSEKFilename As String, ByVal KESFilename As String) As Boolean

End Class
