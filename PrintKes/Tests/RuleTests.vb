'The rules of the program's window (tag values, positions, colours, page numbers), on a window made in the test.
Public Class RuleTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test gets a fresh window, which Dispose
    ''' releases.
    ''' </summary>
    Private ReadOnly Window As New DalnelioPrint

    Public Sub Dispose() Implements IDisposable.Dispose
        Window.Dispose()
    End Sub

    <Theory>
    <InlineData("NoPrinting", "True")>
    <InlineData("StickyNoteFont", "Arial")>
    <InlineData("LockOut", "1")>
    <InlineData("lockout", "1")>
    <InlineData("Font", "")>
    <InlineData("", "")>
    Public Sub PropertyValueComesFromTheTag(ByVal name As String, ByVal value As String)
        ' Names match without regard to case and only whole ("Font" misses StickyNoteFont), and a
        ' missing name gives "".
        Assert.Equal(value, Window.GetPropValueFromTag("NoPrinting=True;StickyNoteFont=Arial;LockOut=1", name))
    End Sub

    <Theory>
    <InlineData(&H12345, 9029, 2)>
    <InlineData(-1, 32767, 65534)>
    Public Sub WordsOfAPosition(ByVal position As Long, ByVal low As UInteger, ByVal high As UInteger)
        Assert.Equal(low, Window.GetLoWord(position))
        Assert.Equal(high, Window.GetHiWord(position))
    End Sub

    <Theory>
    <InlineData("0", 0, 0, 0)>
    <InlineData("1", 0, 0, 128)>
    <InlineData("2", 0, 128, 0)>
    <InlineData("3", 0, 128, 128)>
    <InlineData("4", 128, 0, 0)>
    <InlineData("5", 128, 0, 128)>
    <InlineData("6", 128, 128, 0)>
    <InlineData("7", 192, 192, 192)>
    <InlineData("8", 128, 128, 128)>
    <InlineData("9", 0, 0, 255)>
    <InlineData("10", 0, 255, 0)>
    <InlineData("11", 0, 255, 255)>
    <InlineData("12", 255, 0, 0)>
    <InlineData("13", 255, 0, 255)>
    <InlineData("14", 255, 255, 0)>
    <InlineData("15", 255, 255, 255)>
    <InlineData("16", 0, 0, 0)>
    Public Sub ColourCodes(ByVal code As String, ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer)
        ' GetColor is private, so it is reached by reflection. Code 16 lies past the table of 0 to
        ' 15 and gives black.
        Dim brush = CType(GetType(DalnelioPrint).GetMethod("GetColor", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Window, {code}), SolidBrush)
        Assert.Equal(Color.FromArgb(red, green, blue), brush.Color)
    End Sub

    <Theory>
    <InlineData("2", "2")>
    <InlineData("7", "3")>
    <InlineData("0", "1")>
    <InlineData("two", "1")>
    Public Sub PageNumberIsClamped(ByVal typed As String, ByVal shown As String)
        ' "/ 3" gives three pages. Typed 7 becomes 3, and 0 or text becomes 1. FromPage takes the
        ' same clamped number.
        Window.LblCurrPage.Text = "/ 3"
        Window.TextBoxPageNum.Text = typed
        Window.UpdatePage()
        Assert.Equal(shown, Window.TextBoxPageNum.Text)
        Assert.Equal(CInt(shown), Window.PrintDoc.PrinterSettings.FromPage)
    End Sub
End Class
