Imports System.IO

''' <summary>
''' The glossary window: the terms (only those of the glossary filter while it is on), and the
''' selected term with its explanation and plate picture.
''' </summary>
Public Class FEForma3
    Public Property SelGlossaryElementProperty As GlossaryElement

    Private Sub FEForma3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lbTerms.DataSource = StartMain.Gl.GetList()
        ' The filter serves this opening only; the menu opens the whole glossary again.
        StartMain.Gl.SetFilterOff()
        If SelGlossaryElementProperty IsNot Nothing Then
            lbTerms.SelectedItem = SelGlossaryElementProperty
            showElement(SelGlossaryElementProperty)
        End If
    End Sub

    Private Sub lbTerms_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbTerms.SelectedIndexChanged
        If lbTerms.SelectedItem IsNot Nothing Then showElement(CType(lbTerms.SelectedItem, GlossaryElement))
    End Sub

    Private Sub showElement(ge As GlossaryElement)
        lbTerm.Text = ge.Term
        txtDescription.Text = ge.Description
        lbPlate.Text = ""
        PictureBox1.Image = Nothing
        If IsNumeric(ge.BildKey1Property) Then
            Dim nr As Short = CShort(ge.BildKey1Property)
            Dim f As String = StartMain.Bb.GetBildFileName(nr)
            lbPlate.Text = StartMain.Bb.GetBildText(nr)
            If File.Exists(f) Then PictureBox1.Load(f)
        End If
    End Sub

    Private Sub btClose_Click(sender As Object, e As EventArgs) Handles btClose.Click
        Close()
    End Sub
End Class
