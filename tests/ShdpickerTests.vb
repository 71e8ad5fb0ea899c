Imports System.Reflection
Imports datetimepicker

Public Class ShdpickerTests
    Implements IDisposable

    Private ReadOnly host As New Form
    Private ReadOnly picker As New shdpicker

    Public Sub New()
        host.Controls.Add(picker)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
    End Sub

    ' Raises a control's event through its protected On... method, as Windows Forms does.
    Private Shared Sub Raise(target As Control, name As String, args As EventArgs)
        ' GetMethod with Instance and NonPublic finds the protected On... methods inherited from
        ' Control, so the handlers attached to the event run as they would for real input; the
        ' args go in a one-element array because Invoke takes the parameter list.
        target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {args})
    End Sub

    Private Sub Press(key As Keys)
        ' Only KeyDown and KeyUp are raised, with no KeyPress, so the picker's key handling must
        ' act on one of these two events.
        Raise(picker.TextBox1, "OnKeyDown", New KeyEventArgs(key))
        Raise(picker.TextBox1, "OnKeyUp", New KeyEventArgs(key))
    End Sub

    Private Sub ClickAt(index As Integer)
        ' GetPositionFromCharIndex gives the top-left corner of the character; adding one pixel
        ' puts the click inside that character rather than on its edge.
        Dim p = picker.TextBox1.GetPositionFromCharIndex(index)
        Raise(picker.TextBox1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, p.X + 1, p.Y + 1, 0))
    End Sub

    ''' <summary>
    ''' Datevalue is set before host.Show so the value is already in place when the form and picker
    ''' load, which DateSetBeforeLoadIsPaddedAndKept depends on.
    ''' </summary>
    Private Sub Show(value As String)
        picker.Datevalue = value
        host.Show()
    End Sub

    ' One click on an arrow as Mono's bar reports it: OldValue -1, the old value still in Value and
    ' the new one kept within the bar's range, then EndScroll once Value holds the handler's NewValue.
    Private Sub ClickArrow(type As ScrollEventType)
        Dim bar = picker.VScrollBar1
        ' For example, Value 50, Maximum 100 and LargeChange 10 give min(51, 91) = 51 for an
        ' increment, and a decrement gives max(49, Minimum).
        Dim newValue = If(type = ScrollEventType.SmallIncrement, Math.Min(bar.Value + 1, bar.Maximum - bar.LargeChange + 1), Math.Max(bar.Value - 1, bar.Minimum))
        Dim args As New ScrollEventArgs(type, -1, newValue)
        Raise(bar, "OnScroll", args)
        ' Value is taken from args.NewValue after the handler runs, so any value the handler wrote
        ' into NewValue is the one the bar keeps.
        bar.Value = args.NewValue
        Raise(bar, "OnScroll", New ScrollEventArgs(ScrollEventType.EndScroll, -1, bar.Value))
    End Sub

    <Fact>
    Public Sub LoadShowsToday()
        host.Show()
        Assert.Equal(Shamsi.ToShamsi(Now), picker.Datevalue)
    End Sub

    <Fact>
    Public Sub FocusClickAndArrowsChooseThePart()
        Show("1400/03/05")
        ' In "1400/03/05" the year starts at 0, the month at 5 and the day at 8. Setting the bar
        ' to 20 checks that choosing another part puts the bar back to 50.
        Raise(picker.TextBox1, "OnGotFocus", EventArgs.Empty)
        Assert.Equal("1400", picker.TextBox1.SelectedText)
        picker.VScrollBar1.Value = 20
        Press(Keys.Right)
        Assert.Equal(5, picker.TextBox1.SelectionStart)
        Assert.Equal(50, picker.VScrollBar1.Value)
        Press(Keys.Right)
        Assert.Equal(8, picker.TextBox1.SelectionStart)
        Press(Keys.Left)
        Assert.Equal(5, picker.TextBox1.SelectionStart)
        Press(Keys.Left)
        Assert.Equal("1400", picker.TextBox1.SelectedText)
    End Sub

    <Theory>
    <InlineData(4, 0, 4)>
    <InlineData(7, 5, 2)>
    <InlineData(8, 8, 2)>
    Public Sub ClickChoosesThePartUnderThePointer(index As Integer, start As Integer, length As Integer)
        ' The slash after a part chooses that part: index 4 gives the year (0, 4) and index 7
        ' gives the month (5, 2).
        Show("1400/03/05")
        picker.VScrollBar1.Value = 20
        ClickAt(index)
        Assert.Equal(start, picker.TextBox1.SelectionStart)
        Assert.Equal(length, picker.TextBox1.SelectionLength)
        Assert.Equal(50, picker.VScrollBar1.Value)
    End Sub

    ' Datevalue reads back each changed date.
    <Theory>
    <InlineData("1400/03/05", 0, Keys.Up, "1401/03/05")>
    <InlineData("1400/03/05", 0, Keys.Down, "1399/03/05")>
    <InlineData("1400/09/05", 5, Keys.Up, "1400/10/05")>
    <InlineData("1400/12/05", 5, Keys.Up, "1400/01/05")>
    <InlineData("1400/01/05", 5, Keys.Down, "1400/12/05")>
    <InlineData("1400/03/31", 8, Keys.Up, "1400/03/01")>
    <InlineData("1400/03/01", 8, Keys.Down, "1400/03/31")>
    Public Sub UpAndDownChangeTheChosenPart(value As String, index As Integer, key As Keys, expected As String)
        ' The second press must move the date away from the expected value, so each press counts
        ' once. Month 12 up gives 01, and day 31 up gives 01.
        Show(value)
        ClickAt(index)
        Press(key)
        Assert.Equal(expected, picker.Datevalue)
        Press(key)
        Assert.NotEqual(expected, picker.Datevalue)
    End Sub

    <Theory>
    <InlineData(0, ScrollEventType.SmallIncrement, "1399/12/31")>
    <InlineData(5, ScrollEventType.SmallDecrement, "1400/01/31")>
    <InlineData(5, ScrollEventType.SmallIncrement, "1400/11/31")>
    <InlineData(8, ScrollEventType.SmallDecrement, "1400/12/01")>
    Public Sub OneArrowClickChangesThePartByOne(index As Integer, type As ScrollEventType, expected As String)
        ' SmallIncrement lowers the chosen part and SmallDecrement raises it, so the year goes
        ' 1400 to 1399 and month 12 wraps to 01.
        Show("1400/12/31")
        ClickAt(index)
        ClickArrow(type)
        Assert.Equal(expected, picker.Datevalue)
    End Sub

    <Fact>
    Public Sub ManyArrowClicksInARowEachChangeThePart()
        ' All sixty clicks must each count, raising the year from 1400 to 1460.
        Show("1400/12/31")
        ClickAt(0)
        For n = 1 To 60
            ClickArrow(ScrollEventType.SmallDecrement)
        Next
        Assert.Equal("1460/12/31", picker.Datevalue)
    End Sub

    <Fact>
    Public Sub ScrollBeforeAnyPartIsChosenChangesTheYear()
        ' The button with TabIndex 0 takes the focus when the form is shown, so no part is chosen
        ' when the arrow is clicked.
        picker.TabIndex = 1
        host.Controls.Add(New Button With {.TabIndex = 0})
        Show("1400/12/31")
        Assert.False(picker.TextBox1.Focused)
        ClickArrow(ScrollEventType.SmallDecrement)
        Assert.Equal("1401/12/31", picker.Datevalue)
        Assert.True(picker.TextBox1.Focused)
    End Sub

    <Fact>
    Public Sub DateSetBeforeLoadIsPaddedAndKept()
        ' The unpadded month and day are shown as two digits once the form loads.
        Show("1400/3/5")
        Assert.Equal("1400/03/05", picker.TextBox1.Text)
    End Sub

    <Theory>
    <InlineData("99/1/1", "تاریخ مجاز نیست")>
    <InlineData("0999/01/01", "سال را به صورت کامل (چهار رقمی) وارد کنید")>
    <InlineData("1400/13/01", "مقدار ماه اشتباه است")>
    <InlineData("1400/0/01", "مقدار ماه اشتباه است")>
    <InlineData("1400/01/32", "مقدار روز اشتباه است")>
    Public Sub RefusedDateThrowsAndKeepsTheShownDate(value As String, message As String)
        Show("1400/03/05")
        ' Assert.Throws needs exactly the base Exception type. The message only has to start with
        ' the given text.
        Dim e = Assert.Throws(Of Exception)(Sub() picker.Datevalue = value)
        Assert.StartsWith(message, e.Message)
        Assert.Equal("1400/03/05", picker.TextBox1.Text)
    End Sub

    <Fact>
    Public Sub ShamsiConvertsGregorianDates()
        Assert.Equal("1400/01/01", Shamsi.ToShamsi(#3/21/2021#))
        Assert.Equal("1400/10/01", Shamsi.ToShamsi(#12/22/2021#))
        ' current_year_month joins the year with the month unpadded: month 1 gives "14001" and
        ' month 10 gives "140010".
        Assert.Equal("14001", Shamsi.current_year_month(#3/21/2021#))
        Assert.Equal("140010", Shamsi.current_year_month(#12/22/2021#))
    End Sub
End Class
