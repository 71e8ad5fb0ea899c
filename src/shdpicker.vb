''' <summary>
''' Lets the user edit a Persian date one part at a time in TextBox1, which holds a ten-character
''' yyyy/mm/dd string. The focus, mouse and Left/Right key handlers set prt and select the matching
''' span at offset 0, 5 or 8. Up/Down keys and the scroll bar read the selected text, step it, write
''' it back padded and select the same span again. Datevalue reads the box directly, and when set it
''' normalizes and checks a slash-separated string before setdate rewrites the box.
''' </summary>
Public Class shdpicker
    ''' <summary>
    ''' Selected part: 1 is the year (chars 0–3), 2 the month (5–6) and 3 the day (8–9); it stays at
    ''' the default 0 until focus or a click, which sends the scroll handler to its fallback branch.
    ''' </summary>
    Dim prt As Integer
    Private Sub shdpicker_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The getter reads TextBox1, so a box that is empty at load gets today's date from
        ' ToShamsi.
        If Datevalue = "" Then
            Datevalue = ToShamsi(Now)
        End If
        TextBox1.Text = Datevalue
    End Sub

    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        TextBox1.Select(0, 4)
        prt = 1
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' Every key is marked handled here, not only Up and Down.
        e.Handled = True
        If e.KeyCode = Keys.Up Then
            If prt = 1 Then
                ' The year has no bounds or wrap and is written unpadded, so 1402 becomes 1403.
                Dim y As Integer = Val(TextBox1.SelectedText)
                y = y + 1
                TextBox1.SelectedText = y
                ' Assigning SelectedText replaces the selection and leaves nothing selected, so
                ' the span is selected again for the next key or scroll.
                TextBox1.Select(0, 4)
            ElseIf prt = 2 Then
                Dim y As Integer = Val(TextBox1.SelectedText)
                y = y + 1
                ' Months wrap from 12 to 1 and are padded to two digits, so the slashes stay at 4
                ' and 7.
                If y > 12 Then
                    y = 1
                End If
                If y < 10 Then
                    TextBox1.SelectedText = "0" & y
                Else
                    TextBox1.SelectedText = y
                End If
                TextBox1.Select(5, 2)
            ElseIf prt = 3 Then
                Dim y As Integer = Val(TextBox1.SelectedText)
                y = y + 1
                ' Days wrap at 31 in every month, so 31 steps to 01.
                If y > 31 Then
                    y = 1
                End If
                If y < 10 Then
                    TextBox1.SelectedText = "0" & y
                Else
                    TextBox1.SelectedText = y
                End If
                TextBox1.Select(8, 2)
            End If
        End If
        If e.KeyCode = Keys.Down Then
            If prt = 1 Then
                Dim y As Integer = Val(TextBox1.SelectedText)
                y = y - 1
                TextBox1.SelectedText = y
                TextBox1.Select(0, 4)
            ElseIf prt = 2 Then
                Dim y As Integer = Val(TextBox1.SelectedText)
                y = y - 1
                If y < 1 Then
                    y = 12
                End If
                If y < 10 Then
                    TextBox1.SelectedText = "0" & y
                Else
                    TextBox1.SelectedText = y
                End If
                TextBox1.Select(5, 2)
            ElseIf prt = 3 Then
                Dim y As Integer = Val(TextBox1.SelectedText)
                y = y - 1
                If y < 1 Then
                    y = 31
                End If
                If y < 10 Then
                    TextBox1.SelectedText = "0" & y
                Else
                    TextBox1.SelectedText = y
                End If
                TextBox1.Select(8, 2)
            End If
        End If
    End Sub

    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        ' KeyUp runs after the arrow has moved the caret, so the new position picks the next part.
        ' Left from month (5–7) goes to the year and from the day (8 on) to the month. Right from
        ' the year (0–4) goes to the month and from the month to the day.
        Dim i As Integer = TextBox1.SelectionStart
        If e.KeyCode = Keys.Left Then
            If i = 7 Or i = 5 Or i = 6 Then
                TextBox1.Select(0, 4)
                prt = 1
            ElseIf i >= 8 Then
                TextBox1.Select(5, 2)
                prt = 2
            End If
        End If
        If e.KeyCode = Keys.Right Then
            If i = 0 Or i = 1 Or i = 2 Or i = 3 Or i = 4 Then
                TextBox1.Select(5, 2)
                prt = 2
            ElseIf i = 7 Or i = 5 Or i = 6 Then
                TextBox1.Select(8, 2)
                prt = 3
            End If
        End If
        ' Puts the bar back in the middle so the next scroll is measured against 50.
        VScrollBar1.Value = 50
    End Sub

    Private Sub TextBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseUp
        ' The slashes at indices 4 and 7 count toward the year and the month.
        Dim i = TextBox1.GetCharIndexFromPosition(e.Location)
        VScrollBar1.Value = 50
        If i = 0 Or i = 1 Or i = 2 Or i = 3 Or i = 4 Then
            TextBox1.Select(0, 4)
            prt = 1
        ElseIf i = 7 Or i = 5 Or i = 6 Then
            TextBox1.Select(5, 2)
            prt = 2
        ElseIf i >= 8 Then
            TextBox1.Select(8, 2)
            prt = 3
        Else
            TextBox1.Select(0, 4)
            prt = 1
        End If

    End Sub


    Private Sub VScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        If prt = 1 Then
            Dim i As Integer = Val(TextBox1.SelectedText)
            ' During Scroll, Value still holds the value from before it (Mono leaves e.OldValue at
            ' -1). A rising scroll bar value means a downward scroll, so it lowers the part, and an
            ' upward scroll raises it; EndScroll, where Value equals NewValue, changes nothing.
            If VScrollBar1.Value < e.NewValue Then
                i = i - 1
            ElseIf VScrollBar1.Value > e.NewValue Then
                i = i + 1
            End If
            TextBox1.SelectedText = i
            TextBox1.Select(0, 4)
        ElseIf prt = 2 Then
            Dim i As Integer = Val(TextBox1.SelectedText)
            If VScrollBar1.Value < e.NewValue Then
                i = i - 1
                If i < 1 Then
                    i = 12
                End If
            ElseIf VScrollBar1.Value > e.NewValue Then
                i = i + 1
                If i > 12 Then
                    i = 1
                End If
            End If
            If i < 10 Then
                TextBox1.SelectedText = "0" & i
            Else
                TextBox1.SelectedText = i
            End If
            TextBox1.Select(5, 2)
        ElseIf prt = 3 Then
            Dim i As Integer = Val(TextBox1.SelectedText)
            If VScrollBar1.Value < e.NewValue Then
                i = i - 1
                If i < 1 Then
                    i = 31
                End If
            ElseIf VScrollBar1.Value > e.NewValue Then
                i = i + 1
                If i > 31 Then
                    i = 1
                End If
            End If
            If i < 10 Then
                TextBox1.SelectedText = "0" & i
            Else
                TextBox1.SelectedText = i
            End If
            TextBox1.Select(8, 2)
        Else
            ' With no part chosen yet, the year is picked first. Focus may raise GotFocus, which
            ' also selects the year, and the last Select keeps it selected either way.
            TextBox1.Select(0, 4)
            prt = 1
            Dim i As Integer = Val(TextBox1.SelectedText)
            If VScrollBar1.Value < e.NewValue Then
                i = i - 1
            ElseIf VScrollBar1.Value > e.NewValue Then
                i = i + 1
            End If
            TextBox1.SelectedText = i
            TextBox1.Focus()
            TextBox1.Select(0, 4)
        End If
        ' The bar takes NewValue once Scroll returns; keeping it in the middle lets every click
        ' move the part, however many come without a key or click on the text box between them.
        e.NewValue = 50
    End Sub
    Private Function cudate() As String
        ' Raw, unchecked box text; the Datevalue getter returns it.
        Return TextBox1.Text
    End Function
    ''' <summary>
    ''' Every check runs before the text is touched, so a failed one throws and leaves the box
    ''' unchanged; setdate("1402","3","5") writes 1402/03/05.
    ''' </summary>
    Private Function setdate(ByVal year As String, ByVal month As String, ByVal day As String)
        If Val(year) < 1000 Then
            Throw New Exception("سال را به صورت کامل (چهار رقمی) وارد کنید")
        End If
        If Val(month) < 1 Or Val(month) > 12 Then
            Throw New Exception("مقدار ماه اشتباه است")
        End If
        If Val(day) < 1 Or Val(day) > 31 Then
            Throw New Exception("مقدار روز اشتباه است")
        End If
        TextBox1.Text = Val(year) & "/"
        If Val(month) < 10 Then
            TextBox1.Text &= "0" & Val(month)
        Else
            TextBox1.Text &= Val(month)
        End If
        TextBox1.Text &= "/"
        If Val(day) < 10 Then
            TextBox1.Text &= "0" & Val(day)
        Else
            TextBox1.Text &= Val(day)
        End If
        Return True
    End Function

    Public Property Datevalue() As String
        Get
            Return cudate()
        End Get
        Set(ByVal value As String)
            Dim tav() As String = value.Split("/")
            ' Input with fewer than two slashes fails here with an index error, before the length
            ' check.
            Dim sal = tav(0), mah = tav(1), roz = tav(2)
            ' Val drops text and leading zeros before padding: "5" and "05" both become "05", and
            ' "15" stays "15".
            If Val(roz) < 10 Then
                roz = "0" & Val(roz)
            Else
                roz = Val(roz)
            End If
            If Val(mah) < 10 Then
                mah = "0" & Val(mah)
            Else
                mah = Val(mah)
            End If
            value = sal & "/" & mah & "/" & roz
            ' Month and day are now at least two characters, so a length of 10 needs a
            ' four-character year and no three-digit part: "1402/3/5" passes as 1402/03/05, while
            ' "02/3/5" and "1402/123/5" throw.
            If value.Length <> 10 Then
                Throw New Exception("تاریخ مجاز نیست" & vbNewLine & "وارد کنید yyyy/mm/dd تاریخ را به صورت")
            End If
            ' Ranges are checked after the shape: "0999/01/01" passes the length test but fails
            ' setdate's year check, and "1402/13/01" fails its month check.
            setdate(sal, mah, roz)
        End Set
    End Property
End Class
