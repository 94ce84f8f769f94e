''' <summary>
''' Shows a page or picture of the data folder; back and forward for pages with links.
''' </summary>
Public Class FEWeb
    Public Sub HideButtons()
        btBack.Visible = False
        btForward.Visible = False
    End Sub

    Public Sub ShowButtons()
        btBack.Visible = True
        btForward.Visible = True
    End Sub

    Private Sub btBack_Click(sender As Object, e As EventArgs) Handles btBack.Click
        WebBrowser1.GoBack()
    End Sub

    Private Sub btForward_Click(sender As Object, e As EventArgs) Handles btForward.Click
        WebBrowser1.GoForward()
    End Sub
End Class
