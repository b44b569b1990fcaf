''' <summary>
''' Demonstrates the library. It checks a question and converts 255 to base 16, then runs a clock
''' window. The clock's UpdateAvailable event invalidates the window, the window's Paint handler
''' redraws the clock, and a click prints the answer chosen in a yes/no message box.
''' </summary>
Module Example
    Sub Main()
        Dim question As New BraroFen.MeaningOfLife.DeepThoughtQuestion(" What is the answer to life, the universe and everything? ")
        Console.WriteLine("""" & question.ToString() & """ is a valid question: " & question.ValidQuestion)
        Console.WriteLine("255 from base 10 to base 16: " & New BraroFen.RadixConvertor().Convert("255", 10, 16))

        Dim window As New Form With {.Text = "BraroFen clock (click me)", .ClientSize = New Size(240, 240), .BackColor = Color.White}
        Dim clock As New BraroFen.Clox0r(window.ClientRectangle) With {.Shadow = New Size(3, 3)}
        AddHandler clock.UpdateAvailable, Sub() window.Invalidate()
        AddHandler window.Paint, Sub(sender As Object, e As PaintEventArgs) clock.Draw(e.Graphics)
        AddHandler window.Click, Sub() Console.WriteLine(BraroFen.MessageBox.Show("Do you like this clock?", "Clock", BraroFen.RudeButton.RB_YesNo).ToString())
        clock.FollowSystemTime = True
        ' Blocks, pumping window messages, until the window is closed.
        Application.Run(window)
    End Sub
End Module
