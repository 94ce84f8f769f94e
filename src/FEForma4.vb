''' <summary>
''' The settings window: StartMain.Sett in a property grid.
''' </summary>
Public Class FEForma4
    Private Sub FEForma4_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PropertyGrid1.SelectedObject = StartMain.Sett
    End Sub

    Private Sub btClose_Click(sender As Object, e As EventArgs) Handles btClose.Click
        Close()
    End Sub
End Class
