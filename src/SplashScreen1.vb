' Fills the splash labels from assembly metadata on load; the button closes the form.
Partial Public NotInheritable Class SplashScreen1

  Private Sub SplashScreen1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    If My.Application.Info.Title <> "" Then
      ApplicationTitle.Text = My.Application.Info.Title
    Else
      ' With an empty title, the assembly name stands in as the title.
      ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
    End If
    ' The label's existing text is the format string; its {0} and {1} receive the major and minor
    ' version numbers.
    Version.Text = System.String.Format(Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor)
    Copyright.Text = My.Application.Info.Copyright
  End Sub

  Private Sub btMsg_Click(sender As Object, e As EventArgs) Handles btMsg.Click
    Me.Close()
  End Sub
End Class
