Public Class MessageBoxTests
    Private _labels As String
    Private _image As Image

    ' A timer started before Show finds the modal dialog, notes its button labels and picture,
    ' and clicks one of its buttons, or with no button name closes it as the close box does.
    Private Function ShowAndClick(buttons As RudeButton, buttonName As String) As RMBReturnValue
        Dim clicker As New Timer With {.Interval = 100}
        AddHandler clicker.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms("RudeMsgBox")
                If dialog Is Nothing OrElse Not dialog.Visible Then Return
                clicker.Stop()
                _labels = dialog.Controls("Button1").Text & "/" & dialog.Controls("Button2").Text
                _image = dialog.Controls.OfType(Of PictureBox)().Single().Image
                If buttonName Is Nothing Then dialog.Close() Else CType(dialog.Controls(buttonName), Button).PerformClick()
            End Sub
        clicker.Start()
        Return BraroFen.MessageBox.Show("Save changes?", "Editor", buttons)
    End Function

    <Fact>
    Public Sub ReturnsTheClickedButton()
        Assert.Equal(RMBReturnValue.RMB_OK, ShowAndClick(RudeButton.RB_OKCancel, "Button1"))
        Assert.Equal("OK/Cancel", _labels)
        Assert.NotNull(_image)
        Assert.Equal(RMBReturnValue.RMB_Cancel, ShowAndClick(RudeButton.RB_OKCancel, "Button2"))
        Assert.Equal(RMBReturnValue.RMB_Yes, ShowAndClick(RudeButton.RB_YesNo, "Button1"))
        Assert.Equal("Yes/No", _labels)
        Assert.Equal(RMBReturnValue.RMB_No, ShowAndClick(RudeButton.RB_YesNo, "Button2"))
        Assert.Equal(RMBReturnValue.RMB_Yes, ShowAndClick(RudeButton.RB_YesYes, "Button1"))
        Assert.Equal("Yes/Yes", _labels)
        Assert.Equal(RMBReturnValue.RMB_Yes, ShowAndClick(RudeButton.RB_YesYes, "Button2"))
        ' Closed without a button, the dialog answers RMB_Cancel, not the previous call's answer.
        Assert.Equal(RMBReturnValue.RMB_Cancel, ShowAndClick(RudeButton.RB_YesNo, Nothing))
    End Sub
End Class
