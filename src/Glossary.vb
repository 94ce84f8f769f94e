Imports LfUtilities

''' <summary>
''' The glossary of Fachbegriffe.mdb (table Fachbegriffe: Begriff, Beschreibung, Bild), read once.
''' A filter set with SetFilter narrows GetList to the terms that begin with its text while it is
''' on; FEForma3 turns it off once it has listed them.
''' </summary>
Public Class Glossary
    Private elements As New List(Of GlossaryElement)
    Private filterText As String = ""
    Private filterOn As Boolean = False

    Public Sub New()
        Dim dbut As New DBUtil(StartMain.ConnFachbegriffe)
        Dim cn As String() = {"Begriff", "Beschreibung", "Bild"}
        For Each rec As List(Of String) In dbut.GetStringRecordList("SELECT Begriff, Beschreibung, Bild FROM Fachbegriffe ORDER BY Begriff", cn)
            Dim ge As New GlossaryElement(rec(0), rec(1))
            ge.BildKey1Property = rec(2)
            elements.Add(ge)
        Next
    End Sub

    ''' <summary>
    ''' The element of that term, compared without case, or Nothing.
    ''' </summary>
    Public Function Search(ByVal t As String) As GlossaryElement
        Return elements.Find(Function(ge) String.Equals(ge.Term, t.Trim, StringComparison.CurrentCultureIgnoreCase))
    End Function

    Public Sub SetFilter(ByVal t As String)
        filterText = t.Trim
    End Sub

    Public Sub SetFilterOn()
        filterOn = True
    End Sub

    Public Sub SetFilterOff()
        filterOn = False
    End Sub

    Public Function GetList() As List(Of GlossaryElement)
        If Not filterOn Then Return elements
        Return elements.FindAll(Function(ge) ge.Term.StartsWith(filterText, StringComparison.CurrentCultureIgnoreCase))
    End Function
End Class
