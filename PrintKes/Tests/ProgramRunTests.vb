'Each test starts the program with its command line and probes its window.
Public Class ProgramRunTests

    ''' <summary>
    ''' Three pages with blue, lime and red pictures, so the centre colour of the preview tells the
    ''' page: Previewed names them ff0000ff, ff00ff00 and ffff0000.
    ''' </summary>
    Private Shared ReadOnly Pages As String = Document("pages.kes", "Tag", "", "1/Picture", Picture(Color.Blue), "2/Picture", Picture(Color.Lime), "3/Picture", Picture(Color.Red))

    ''' <summary>
    ''' VB initializes shared fields in textual order, so Pages is already written to Folder when
    ''' this copy is made.
    ''' </summary>
    Private Shared ReadOnly ReadOnlyPages As String = ReadOnlyCopy(Pages)

    ''' <summary>
    ''' Page 1 has a sticky note (heightWidth -1), a text note (1) and a note tagged Invis=True.
    ''' Page 2 adds ColorInfo, which is twelve zero bytes followed by a red JPEG. Page 3 has the
    ''' note whose place on paper the print test checks. Page 4 has no picture.
    ''' </summary>
    Private Shared ReadOnly Notes As String = Document("notes.kes", "Tag", "",
        "1/Picture", Picture(Color.Black),
        "1/Highlights", Highlight(100, 100, -1, 300, 200, "", "Sticky") & Highlight(100, 500, 1, 400, 100, "", "Text note") & Highlight(500, 100, -1, 200, 200, "Invis=True", "Hidden"),
        "2/Picture", Picture(Color.White), "2/ColorInfo", New Byte(11) {}.Concat(Picture(Color.Red, format:=Imaging.ImageFormat.Jpeg)).ToArray(),
        "2/Highlights", Highlight(100, 100, -1, 400, 200, "", "Second page note"),
        "3/Picture", Picture(Color.White), "3/Highlights", Highlight(100, 100, 1, 400, 100, "", "Third page note"), "4/OCR", "text")

    ''' <summary>
    ''' The read-only attribute is cleared first because File.Copy will not overwrite a read-only
    ''' file. The bare name is returned because Run starts the program in Folder.
    ''' </summary>
    Private Shared Function ReadOnlyCopy(ByVal name As String) As String
        Dim copy = Path.Combine(Folder, "readonly.kes")
        If File.Exists(copy) Then File.SetAttributes(copy, FileAttributes.Normal)
        File.Copy(Path.Combine(Folder, name), copy, True)
        File.SetAttributes(copy, FileAttributes.ReadOnly)
        Return "readonly.kes"
    End Function

    ''' <summary>
    ''' Scales the 850 by 1100 picture space to the rendered bitmap, truncating. On a 1700 by 2200
    ''' page, (100, 100, 300, 200) becomes (200, 200, 600, 400).
    ''' </summary>
    Private Shared Function Area(ByVal page As Bitmap, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer) As Rectangle
        Return New Rectangle(left * page.Width \ 850, top * page.Height \ 1100, width * page.Width \ 850, height * page.Height \ 1100)
    End Function

    <Fact>
    Public Sub OpensTheDocumentNamedOnTheCommandLine()
        ' The expected line is the title, then LblCurrPage ("/ 3"), then the page box ("1"), then
        ' page 1's blue. No exit code is appended, so the program ended with 0 after the probe
        ' closed the form.
        Assert.Equal("Print-KES (v5.0) - [pages.kes] / 3 1 ff0000ff", Run(NameOf(OpenProbe), Pages))
    End Sub

    Friend Shared Iterator Function OpenProbe(ByVal f As DalnelioPrint) As IEnumerable
        Yield Loaded(f)
        Console.Write(String.Join(" ", f.Text, f.LblCurrPage.Text, f.TextBoxPageNum.Text, Previewed(f).Name))
    End Function

    <Fact>
    Public Sub WithoutArgumentAsksForTheDocumentAndCancelEnds()
        ' Only the filter is expected and nothing is appended, so cancelling must make the program
        ' exit by itself with code 0.
        Assert.Equal("All supported filetypes|*.kes;*.sek|KES files (*.kes)|*.kes|Secure KES files (*.sek)|*.SEK", Run(NameOf(OpenDialogProbe)))
    End Sub

    Friend Shared Iterator Function OpenDialogProbe(ByVal f As DalnelioPrint) As IEnumerable
        Yield Shown("Open")
        Console.Write(f.OpenFileDlg.Filter)
        Dialog("Open").CancelButton.PerformClick()
        ' This condition never holds, so the probe never finishes. The program must end on its
        ' own, or Run kills it after 60 s and appends an exit code.
        Yield Function() False
    End Function

    <Fact>
    Public Sub SecureDocumentIsRefused()
        ' Plain text stands in for the secure file, so decrypting it fails.
        File.WriteAllText(Path.Combine(Folder, "secure.sek"), "encrypted")
        'The program's temporary files go to a folder of this test's own: no temporary file for the decrypted document stays there
        Dim temp = Directory.CreateDirectory(Path.Combine(Folder, Guid.NewGuid().ToString()))
        ' The child process inherits this variable because Run builds its ProcessStartInfo from
        ' the current environment, and on Mono the temporary path follows TMPDIR.
        Environment.SetEnvironmentVariable("TMPDIR", temp.FullName)
        Try
            Assert.Equal("Print KES: Unable to open the sek file.", Run(NameOf(RefusalProbe), "secure.sek"))
        Finally
            ' Cleared in Finally so that later tests in this process start the program with the
            ' usual temporary folder.
            Environment.SetEnvironmentVariable("TMPDIR", Nothing)
        End Try
        Assert.Empty(temp.GetFiles("*.tmp"))
        temp.Delete(True)
    End Sub

    ''' <summary>
    ''' Waits for any message box, writes "title: text", answers OK and then waits forever. The
    ''' test's output is therefore only the box, and a clean exit depends on the program.
    ''' </summary>
    Friend Shared Iterator Function RefusalProbe(ByVal f As DalnelioPrint) As IEnumerable
        Yield Function() MessageBox() IsNot Nothing
        Console.Write(Answer())
        Yield Function() False
    End Function

    <Fact>
    Public Sub ReadOnlyDocumentOpensThroughTemporaryCopy()
        ' "True" means the temporary file.kes under the host's startup folder exists while the
        ' document is open.
        Assert.Equal("Print-KES (v5.0) - [readonly.kes] / 3 True", Run(NameOf(CopyProbe), ReadOnlyPages))
    End Sub

    Friend Shared Iterator Function CopyProbe(ByVal f As DalnelioPrint) As IEnumerable
        Yield Loaded(f)
        Console.Write(String.Join(" ", f.Text, f.LblCurrPage.Text, File.Exists(Path.Combine(Application.StartupPath, "temp", "file.kes"))))
    End Function

    <Fact>
    Public Sub DocumentThatWillNotOpenIsRefused()
        ' A text file is not a zip archive, so opening it fails.
        File.WriteAllText(Path.Combine(Folder, "text.kes"), "not a document")
        Assert.Equal("Print KES: Unable to open the kes file.", Run(NameOf(RefusalProbe), "text.kes"))
    End Sub

    <Fact>
    Public Sub PasswordIsAskedAgainUntilItIsRight()
        ' The "Password" entry makes the program ask for a password before it shows the pages.
        Document("secret.kes", "Password", "secret", "Tag", "", "1/OCR", "text")
        Assert.Equal("Incorrect password. Please try again. / 1", Run(NameOf(PasswordProbe), "secret.kes"))
    End Sub

    Friend Shared Iterator Function PasswordProbe(ByVal f As DalnelioPrint) As IEnumerable
        ' The wait requires an empty TxtPass so that the second round does not take the dialog
        ' still holding "wrong". The label is written only in the second round, which shows the
        ' retry message.
        For Each password In {"wrong", "secret"}
            Yield Function() Dialog("Password") IsNot Nothing AndAlso Dialog("Password").Controls("TxtPass").Text = ""
            Dim asked = CType(Dialog("Password"), Password)
            If password = "secret" Then Console.Write(asked.LblPass.Text & " ")
            asked.TxtPass.Text = password
            asked.AcceptButton.PerformClick()
        Next
        Yield Loaded(f)
        Console.Write(f.LblCurrPage.Text)
    End Function

    <Fact>
    Public Sub CancelledPasswordStopsTheOpen()
        Document("cancelled.kes", "Password", "secret", "Tag", "", "1/OCR", "text")
        Assert.Equal("Print KES: Unable to open the kes file.", Run(NameOf(CancelProbe), "cancelled.kes"))
    End Sub

    ''' <summary>
    ''' Cancels every password dialog until a message box appears, so the test holds however often
    ''' the program asks.
    ''' </summary>
    Friend Shared Iterator Function CancelProbe(ByVal f As DalnelioPrint) As IEnumerable
        Do
            Yield Function() Dialog("Password") IsNot Nothing OrElse MessageBox() IsNot Nothing
            If MessageBox() IsNot Nothing Then Exit Do
            Dialog("Password").CancelButton.PerformClick()
        Loop
        Console.Write(Answer())
        Yield Function() False
    End Function

    <Theory>
    <InlineData("LockOut=2", "Unable to open locked KES Document")>
    <InlineData("CopyProtectionLight=abc;LockOut=1", "Unable to open Protected KES Document")>
    <InlineData("CopyProtectionLight=abc;LockOut=1;CountTag=1", "Unable to open Protected KES Document")>
    Public Sub ProtectionsRefuseTheDocument(ByVal tag As String, ByVal message As String)
        ' Only the text after ": " is checked against the message.
        Document("locked.kes", "Tag", tag, "1/OCR", "text")
        Assert.EndsWith(": " & message, Run(NameOf(RefusalProbe), "locked.kes"))
    End Sub

    <Fact>
    Public Sub TagSettingsTakeEffect()
        ' Colour codes 12, 15 and 2 are red, white and (0, 128, 0) in ColourCodes. The 1100 by 850
        ' picture is the landscape case.
        Document("settings.kes", "Tag", "StickyNoteBackColor=12;StickyNoteForeColor=15;FontNoteForeColor=2;StickyNoteFontSize=40",
                 "1/Picture", Picture(Color.Black, 1100, 850), "1/Highlights", Highlight(100, 100, -1, 300, 200, "", "W") & Highlight(100, 500, 1, 400, 100, "", "Text"),
                 "2/OCR", "text")
        Assert.Equal("landscape red True big True green True", Run(NameOf(SettingsProbe), "settings.kes"))
    End Sub

    Friend Shared Iterator Function SettingsProbe(ByVal f As DalnelioPrint) As IEnumerable
        Yield Loaded(f)
        Dim landscape = False
        ' Records the landscape flag of the page that Render prints next.
        AddHandler f.PrintDoc.PrintPage, Sub(sender, e) landscape = e.PageSettings.Landscape
        Dim page = Render(f, 1)
        ' The note's box is scaled from a 1100 by 850 picture. Area assumes 850 by 1100, so it
        ' does not fit here.
        Dim note = New Rectangle(100 * page.Width \ 1100, 100 * page.Height \ 850, 300 * page.Width \ 1100, 200 * page.Height \ 850)
        ' "Red" needs over half the note's box. "Big" needs white glyph pixels in a 15-pixel band
        ' 35 pixels below the note's top, which a small font would not reach. "Green" looks for
        ' the text note's colour.
        Console.Write(String.Join(" ", If(landscape, "landscape", "portrait"),
            "red", Count(page, note, Color.Red) > note.Width * note.Height \ 2,
            "big", Count(page, New Rectangle(note.Left, note.Top + 35, note.Width, 15), Color.White) > 20,
            "green", Count(page, New Rectangle(100 * page.Width \ 1100, 500 * page.Height \ 850, 300, 60), Color.FromArgb(0, 128, 0)) > 20))
    End Function

    <Fact>
    Public Sub PagesRenderPicturesNotesAndColour()
        Assert.Equal("picture True sticky True True text True hidden False colour True empty True", Run(NameOf(RenderProbe), Notes))
    End Sub

    Friend Shared Iterator Function RenderProbe(ByVal f As DalnelioPrint) As IEnumerable
        Yield Loaded(f)
        ' The 100-pixel square at (600, 600) lies outside every note, so all of it must stay
        ' black.
        Dim page = Render(f, 1)
        Dim sticky = Area(page, 100, 100, 300, 200), picture = Area(page, 600, 600, 100, 100)
        Console.Write(String.Join(" ", "picture", Count(page, picture, Color.Black) = picture.Width * picture.Height,
            "sticky", Count(page, sticky, Color.Yellow) > sticky.Width * sticky.Height \ 2, Count(page, sticky, Color.Black) > 20,
            "text", Count(page, Area(page, 100, 500, 400, 100), Color.Blue) > 20,
            "hidden", Count(page, Area(page, 500, 100, 200, 200), Color.Yellow) > 0))
        'The colour picture through the matrix that the program keeps for systems other than Windows 7 and later
        page = Render(f, 2)
        ' Over 10000 cyan pixels in the picture area come from the ColorInfo entry, not from the
        ' white picture.
        Console.Write(" colour " & (Count(page, Area(page, 100, 500, 600, 500), Color.Cyan) > 10000))
        ' Page 4 has no picture; light grey in the top 40 rows marks the page drawn without one.
        page = Render(f, 4)
        Console.Write(" empty " & (Count(page, New Rectangle(0, 0, page.Width, 40), Color.LightGray) > 100))
    End Function

    <Theory>
    <InlineData("NoPrinting=True", "picture False lines True")>
    <InlineData("NoPrinting=True;SENSO_PrintLight=True", "picture True lines False")>
    Public Sub ProtectedPrintingHidesThePicture(ByVal tag As String, ByVal expected As String)
        ' Page 1's picture is black, so a faint print of it shows up as (204, 204, 204).
        Document("protected.kes", "Tag", tag, "1/Picture", Picture(Color.Black))
        Assert.Equal(expected, Run(NameOf(ProtectedProbe), "protected.kes"))
    End Sub

    Friend Shared Iterator Function ProtectedProbe(ByVal f As DalnelioPrint) As IEnumerable
        Yield Loaded(f)
        Dim page = Render(f, 1)
        'SENSO_PrintLight draws the picture faint; without it the picture is left out for the protected-print lines
        Console.Write(String.Join(" ", "picture", Count(page, Area(page, 100, 500, 600, 500), Color.FromArgb(204, 204, 204)) > 10000,
            "lines", Count(page, New Rectangle(0, 0, page.Width, 40), Color.LightGray) > 100))
    End Function

    <Fact>
    Public Sub PagingShowsTheChosenPage()
        ' Order: ">>" from 1 to 2, PageDown to 3, PageUp to 2, "<<" to 1, typed 3 with Enter, then
        ' typed 2 committed by leaving the box.
        Assert.Equal("2 ff00ff00,3 ffff0000,2 ff00ff00,1 ff0000ff,3 ffff0000,2 ff00ff00", Run(NameOf(PagingProbe), Pages))
    End Sub

    Friend Shared Iterator Function PagingProbe(ByVal f As DalnelioPrint) As IEnumerable
        Yield Loaded(f)
        Dim seen As New List(Of String)
        ' OnKeyUp is protected, so reflection raises key-up events without a keyboard.
        Dim keyUp = GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For Each turn In {">>", "PageDown", "PageUp", "<<", "3", "2"}
            Select Case turn
                Case ">>" : f.Button4.PerformClick()
                Case "<<" : f.Button2.PerformClick()
                Case "3"
                    f.TextBoxPageNum.Text = turn
                    keyUp.Invoke(f.TextBoxPageNum, {New KeyEventArgs(Keys.Enter)})
                Case "2"
                    ' Focus enters the box, the text changes, and moving focus to Button3 is what
                    ' commits the page.
                    f.TextBoxPageNum.Focus()
                    f.TextBoxPageNum.Text = turn
                    f.Button3.Focus()
                Case Else : keyUp.Invoke(f, {New KeyEventArgs(CType([Enum].Parse(GetType(Keys), turn), Keys))})
            End Select
            ' Waits one tick so the preview shows the new page before it is sampled.
            Yield Nothing
            seen.Add(f.TextBoxPageNum.Text & " " & Previewed(f).Name)
        Next
        Console.Write(String.Join(",", seen))
    End Function

    <Fact>
    Public Sub PrintsTheChosenPagesToThePrinter()
        ' The printed PDF is looked for here. Files present before the run are excluded by name.
        Dim printed = Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF"))
        Dim before = printed.GetFiles("*.pdf").Select(Function(p) p.Name).ToList()
        Assert.Equal("printed", Run(NameOf(PrintProbe), Notes))
        Dim pdf As FileInfo = Nothing
        ' Polls 120 times at 500 ms, about 60 s. A file only counts once it has not been written
        ' for a second, so it is complete.
        For wait = 1 To 120
            pdf = printed.GetFiles("*.pdf").FirstOrDefault(Function(p) Not before.Contains(p.Name) AndAlso p.LastWriteTime < Date.Now.AddSeconds(-1))
            If pdf IsNot Nothing Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.NotNull(pdf)
        ' Pages 2 and 3 were chosen, so the PDF has two pages with the second page's note before
        ' the third's.
        Assert.Matches("Pages:\s+2\n", Tool("pdfinfo", pdf.FullName))
        Assert.Matches("(?s)Second page note.*Third page note", Tool("pdftotext", pdf.FullName & " -"))
        'The third page's note lies where its highlight puts it on the paper: 100 of the picture's 850 by 1100 from the corner
        Dim note = Text.RegularExpressions.Regex.Match(Tool("pdftotext", "-bbox """ & pdf.FullName & """ -"), "(?s)<page width=""([\d.]+)"" height=""([\d.]+)"">(?:(?!</page>).)*?<word xMin=""([\d.]+)"" yMin=""([\d.]+)""[^>]*>Third<")
        ' Page width is in points. On a 612-point page the note must start within 3 points of 100
        ' × 612 / 850 ≈ 72.
        Assert.InRange(Double.Parse(note.Groups(3).Value) - 100 * Double.Parse(note.Groups(1).Value) / 850, -3, 3)
        Assert.InRange(Double.Parse(note.Groups(4).Value) - 100 * Double.Parse(note.Groups(2).Value) / 1100, -3, 3)
    End Sub

    ''' <summary>
    ''' Returns everything the tool writes to standard output, waiting as long as the tool runs.
    ''' </summary>
    Private Shared Function Tool(ByVal name As String, ByVal arguments As String) As String
        Using child = Process.Start(New ProcessStartInfo(name, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return child.StandardOutput.ReadToEnd()
        End Using
    End Function

    Friend Shared Iterator Function PrintProbe(ByVal f As DalnelioPrint) As IEnumerable
        Yield Loaded(f)
        ' BeginInvoke lets this tick end before the click opens the modal print dialog. Clicking
        ' directly would block the tick with busy still set, and the probe could not continue.
        f.BeginInvoke(New MethodInvoker(AddressOf f.Button3.PerformClick))
        Yield Shown("Print")
        ' Inside the "Print range" group, the first text box is the from-page and the last is the
        ' to-page.
        Dim range = Dialog("Print").Controls.Cast(Of Control).First(Function(c) c.Text = "Print range").Controls
        range.OfType(Of RadioButton).First(Function(c) c.Text = "Pa&ges").Checked = True
        range.OfType(Of TextBox).First().Text = "2"
        range.OfType(Of TextBox).Last().Text = "3"
        Dialog("Print").AcceptButton.PerformClick()
        Yield Function() Dialog("Print") Is Nothing
        ' One more tick after the dialog closes, before reporting.
        Yield Nothing
        Console.Write("printed")
    End Function

    <Fact>
    Public Sub ControlsKeepTheirPlacesOnResize()
        ' Button4 starts 50 right of the middle, Button2 ends 50 left of it, and both sit on the
        ' bottom edge. LblCurrPage starts at the middle, with the page box ending where the label
        ' starts, 1 below the edge.
        Assert.Equal("50 0 -50 0 0 0 0 1", Run(NameOf(ResizeProbe), Pages))
    End Sub

    Friend Shared Iterator Function ResizeProbe(ByVal f As DalnelioPrint) As IEnumerable
        Yield Loaded(f)
        f.ClientSize = New Size(900, 700)
        ' Waits one tick so the layout follows the new size.
        Yield Nothing
        Dim middle = f.ClientSize.Width \ 2, bottom = f.ClientSize.Height
        Console.Write(String.Join(" ", f.Button4.Left - middle, f.Button4.Bottom - bottom, f.Button2.Right - middle, f.Button2.Bottom - bottom,
            f.LblCurrPage.Left - middle, f.LblCurrPage.Bottom - bottom, f.TextBoxPageNum.Right - f.LblCurrPage.Left, f.TextBoxPageNum.Bottom - bottom))
    End Function

    <Fact>
    Public Sub LeavingClosesTheDocumentAndDeletesTheCopy()
        ' The copy exists while the document is open and is gone once the window has closed.
        Assert.Equal("True False", Run(NameOf(LeaveProbe), ReadOnlyPages))
    End Sub

    Friend Shared Iterator Function LeaveProbe(ByVal f As DalnelioPrint) As IEnumerable
        Yield Loaded(f)
        Dim copy = Path.Combine(Application.StartupPath, "temp", "file.kes")
        Console.Write(File.Exists(copy))
        f.Close()
        Console.Write(" " & File.Exists(copy))
    End Function
End Class
