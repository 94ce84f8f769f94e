''' <summary>
''' Holds an RTF string set through TxtProperty and shows it in RichTextBox1 when its Load event
''' fires.
''' </summary>
Public Class FEInfo
    Private txt As String
    Public Property TxtProperty As String
        Get
            Return txt
        End Get
        Set(value As String)
            txt = value
        End Set
    End Property

    Private Sub FEInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        RichTextBox1.Rtf = txt
    End Sub
End Class
