'The tests start this assembly as the program's host, with a document name as the command line and
'a probe's name in PRINTKES_PROBE: it runs the program's own entry point and, a timer tick at a
'time, the probe against its window. A probe yields to wait a tick, or a condition to wait for,
'and writes what it sees to standard output, which the test reads.
Module Program

    Public ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "PrintKes.Tests")).FullName

    Sub Main(ByVal args() As String)
        Dim probe = GetType(Program).Assembly.GetTypes().Select(Function(t) t.GetMethod(Environment.GetEnvironmentVariable("PRINTKES_PROBE"), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)).First(Function(m) m IsNot Nothing)
        Dim steps As IEnumerator = Nothing
        Dim busy = False, done = False
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim form = Application.OpenForms.OfType(Of DalnelioPrint).FirstOrDefault()
                                   If busy OrElse form Is Nothing Then Return
                                   busy = True
                                   Try
                                       If steps Is Nothing Then steps = CType(probe.Invoke(Nothing, {form}), IEnumerable).GetEnumerator()
                                       Dim wait = TryCast(steps.Current, [Delegate])
                                       If done Then
                                           form.Close()
                                       ElseIf wait Is Nothing OrElse wait.DynamicInvoke() Then
                                           done = Not steps.MoveNext()
                                       End If
                                   Catch ex As Exception
                                       Console.WriteLine(ex)
                                       Environment.Exit(1)
                                   End Try
                                   busy = False
                               End Sub
        timer.Start()
        GetType(DalnelioPrint).Assembly.EntryPoint.Invoke(Nothing, {args})
    End Sub

    'Starts the program's host on a command line, runs the probe and gives what it wrote.
    Public Function Run(ByVal probe As String, ByVal ParamArray args() As String) As String
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PrintKes.Tests.exe") & """ " & String.Join(" ", args)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .WorkingDirectory = Folder}
        start.EnvironmentVariables("PRINTKES_PROBE") = probe
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        start.EnvironmentVariables("FONTCONFIG_FILE") = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fonts.conf")
        Using child = Process.Start(start)
            Dim output = child.StandardOutput.ReadToEndAsync(), errors = child.StandardError.ReadToEndAsync()
            If Not child.WaitForExit(60000) Then child.Kill() : child.WaitForExit()
            Return output.Result.Trim() & If(child.ExitCode = 0, "", " [exit " & child.ExitCode & "] " & errors.Result)
        End Using
    End Function

    'A stand-in document in Folder from entry names and contents (text or bytes); gives its name.
    Public Function Document(ByVal name As String, ByVal ParamArray entries() As Object) As String
        Using archive As New Compression.ZipArchive(File.Create(Path.Combine(Folder, name)), Compression.ZipArchiveMode.Create)
            For i = 0 To entries.Length - 1 Step 2
                Dim data As Byte() = If(TypeOf entries(i + 1) Is String, Text.Encoding.UTF8.GetBytes(entries(i + 1)), entries(i + 1))
                Using entry = archive.CreateEntry(entries(i)).Open()
                    entry.Write(data, 0, data.Length)
                End Using
            Next
        End Using
        Return name
    End Function

    Public Function Picture(ByVal fill As Color, Optional ByVal width As Integer = 850, Optional ByVal height As Integer = 1100, Optional ByVal format As Imaging.ImageFormat = Nothing) As Byte()
        Using image As New Bitmap(width, height), g = Graphics.FromImage(image), data As New MemoryStream()
            g.Clear(fill)
            image.Save(data, If(format, Imaging.ImageFormat.Png))
            Return data.ToArray()
        End Using
    End Function

    'A highlight line: TopLeft, HeightWidth, HeightWidth2, TagType, Color, Start, Length, Tag, Description.
    Public Function Highlight(ByVal left As Integer, ByVal top As Integer, ByVal heightWidth As Integer, ByVal width As Integer, ByVal height As Integer, ByVal tag As String, ByVal description As String) As String
        Return String.Join(vbTab, (top \ 2) * 65536 + left, heightWidth, (height \ 2) * 65536 + width, 0, 0, 0, 0, tag, description) & vbLf
    End Function

    Public Function Loaded(ByVal f As DalnelioPrint) As Func(Of Boolean)
        Return Function() f.LblCurrPage.Text.StartsWith("/")
    End Function

    'The open dialog (message box, password, open or print dialog) with this title.
    Public Function Dialog(ByVal title As String) As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(d) d.Text = title AndAlso d.Visible)
    End Function

    Public Function Shown(ByVal title As String) As Func(Of Boolean)
        Return Function() Dialog(title) IsNot Nothing
    End Function

    Public Function MessageBox() As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(d) d.GetType().Name = "MessageBoxForm" AndAlso d.Visible)
    End Function

    'Title and text of the open message box, which is then answered with OK.
    Public Function Answer() As String
        Dim box = MessageBox()
        Dim text = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
        box.AcceptButton.PerformClick()
        Return box.Text & ": " & text
    End Function

    'The page as the program prints it, through its own print handlers.
    Public Function Render(ByVal f As DalnelioPrint, ByVal page As Integer) As Bitmap
        Dim controller As New Drawing.Printing.PreviewPrintController
        f.PrintDoc.PrintController = controller
        f.PrintDoc.PrinterSettings.FromPage = page
        f.PrintDoc.PrinterSettings.ToPage = page
        f.PrintDoc.Print()
        Return New Bitmap(controller.GetPreviewPageInfo()(0).Image)
    End Function

    'How many pixels in the area hold a colour near this one.
    Public Function Count(ByVal image As Bitmap, ByVal area As Rectangle, ByVal colour As Color) As Integer
        Count = 0
        For x = area.Left To area.Right - 1
            For y = area.Top To area.Bottom - 1
                Dim c = image.GetPixel(x, y)
                If Math.Abs(CInt(c.R) - colour.R) + Math.Abs(CInt(c.G) - colour.G) + Math.Abs(CInt(c.B) - colour.B) < 12 Then Count += 1
            Next
        Next
    End Function

    'The colour in the middle of the page that the preview shows.
    Public Function Previewed(ByVal f As DalnelioPrint) As Color
        Dim preview = f.Controls("PrintPreviewControl1")
        Using image As New Bitmap(preview.Width, preview.Height)
            preview.DrawToBitmap(image, New Rectangle(Point.Empty, image.Size))
            Return image.GetPixel(image.Width \ 2, image.Height \ 4)
        End Using
    End Function
End Module
