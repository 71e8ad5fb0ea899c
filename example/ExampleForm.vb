' The example host: a form with one shdpicker, a button that sets its Datevalue from a text box and
' a button that reads Datevalue back into a label.
Public Class ExampleForm
    Inherits Form

    Private ReadOnly picker As New datetimepicker.shdpicker With {.Location = New Point(12, 12)}
    Private ReadOnly input As New TextBox With {.Location = New Point(12, 50), .Text = "1400/3/5"}
    Private WithEvents setButton As New Button With {.Location = New Point(120, 48), .Text = "Set"}
    Private WithEvents readButton As New Button With {.Location = New Point(12, 80), .Text = "Read"}
    Private ReadOnly dateLabel As New Label With {.Location = New Point(120, 85), .AutoSize = True}

    Public Sub New()
        Text = "shdpicker example"
        Controls.AddRange({picker, input, setButton, readButton, dateLabel})
    End Sub

    Private Sub setButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles setButton.Click
        Try
            picker.Datevalue = input.Text
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub readButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles readButton.Click
        dateLabel.Text = picker.Datevalue
    End Sub
End Class
