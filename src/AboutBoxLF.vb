''' <summary>
''' The about box: title, version, copyright and description from My.Application.Info.
''' </summary>
Public NotInheritable Class AboutBoxLF

    ''' <summary>
    ''' The labels are filled on Load from the assembly attributes that My.Application.Info reads,
    ''' so the project's assembly information sets them rather than the designer text.
    ''' </summary>
    Private Sub AboutBoxLF_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Über " & My.Application.Info.Title
        Me.LabelProductName.Text = My.Application.Info.ProductName
        Me.LabelVersion.Text = "Version " & My.Application.Info.Version.ToString
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.TextBoxDescription.Text = My.Application.Info.Description
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
