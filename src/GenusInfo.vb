' Builds the filled text for one genus record. The constructor reads one
' Stamm_Pflanzensystem_BratatorFitschen row by ID into a column-keyed collection and copies its
' name and description fields. It derives the family from the first word of the Latin name,
' gathers labeled extra fields and the Latin synonyms, loads the template file and then calls
' FillTxt. FillTxt replaces the template's $$...$ placeholders with those fields and stores the
' result for GenusTextProperty. The divinfo and synlist lists are created before the addDivInfo
' calls that append to them.
Imports System.Windows.Forms
Imports LfUtilities
Imports LfUtilities.Util
Imports log4net
Imports System.Reflection
Imports System.Collections.Generic
Imports System.Data.OleDb
''' <summary>
''' Builds the genus text for one Stamm_Pflanzensystem_BratatorFitschen row during construction.
''' GenusTextProperty holds the filled template.
''' </summary>
Public Class GenusInfo
  Implements IDisposable

  Private Shared log4 As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)
  Private dbut As DBUtil
  ''' <summary>
  ''' Cells of the single row read in the constructor, looked up by trimmed upper-case column name;
  ''' a name not present makes the Collection indexer throw, which ends the constructor.
  ''' </summary>
  Private genusInfo As Collection
  Private cn As List(Of String)
  Private id As Integer
  Private family As String
  Private lname As String
    Public Property LNameProperty As String
        Get
            Return lname
        End Get
        Set(value As String)
            lname = value
        End Set
    End Property

    Private lnameVollst As String

  Private dname As String

  Private namenInfo As String

  Private description1 As String

  Private description2 As String

  Private bluetenformel As String

  Private fruchtsame As String

  Private fileTpl As String

  Private genusText As String

  Public ReadOnly Property GenusTextProperty As String
    Get
      Return genusText
    End Get
  End Property

  Public Sub New(ByVal id As Integer)

    Me.dbut = New DBUtil(StartMain.ConnFlora)
    Dim sql As String

    cn = New List(Of String)
    Me.divinfo = New List(Of String)
    Me.synlist = New List(Of String)

    sql = "Select * from Stamm_Pflanzensystem_BratatorFitschen WHERE ID = " & id
    Me.id = id

    genusInfo = dbut.GetObjectCollection(sql, cn)
    lname = getValue("LATNAME")
    lnameVollst = lname & " " & getValue("AUTOR")

    Dim lgen As String = lname
    Dim genusMatches As String()
    ' The pattern captures the text before the first whitespace, so 'Ranunculus acris' gives the
    ' genus 'Ranunculus'; a one-word name doesn't match and lgen keeps the whole name.
    genusMatches = Util.Matches(lname, "^(\S+)\s+.*$", True, False, False)
    If genusMatches IsNot Nothing AndAlso genusMatches.Length >= 2 Then
      lgen = genusMatches(1)
    End If
    family = StartMain.Pi.GetFamily4Genus(lgen)
    dname = getValue("DEUTSCHNAME")
    description1 = getValue("THISBESCHREIBUNG")

    description2 = getValue("MERKMALEVEGETATIV")

    bluetenformel = getValue("BLÜTENFORMEL")
    fruchtsame = getValue("FruchtSame")
    namenInfo = getValue("Namenserklärung")

    ' get div info
    addDivInfo("BiologieBlütenökologie", "Blütenökologie")
    addDivInfo("AusbreitungText", "Ausbreitung")
    addDivInfo("Vorkommen")
    addDivInfo("Kulturpflanze")
    addDivInfo("Inhaltsstoffe")
    addDivInfo("Mythologie")
    addDivInfo("Sonstiges")

    ' Get synonyms
    Me.synlist = StartMain.PiDB.StammPflanzensystemLSynonymeProperty.GetValueList(Me.id, "Text")

    ' load file template
    Dim lff As New LFFile
    Me.fileTpl = lff.GetContent(StartMain.Sett.HomeDir, StartMain.Sett.GenusTpl)

    FillTxt()

  End Sub

  Private Function getValue(ByVal c As String) As String
    c = c.Trim().ToUpper()
    Return DBUtil.FormatDBValue(genusInfo(c))
  End Function

  ''' <summary>
  ''' Appends 'label: value' to divinfo only when the column is not empty; label defaults to c as
  ''' passed, so addDivInfo("Vorkommen") adds 'Vorkommen: ...'. The order of the calls sets the
  ''' order of the paragraphs in $$DIV$.
  ''' </summary>
  Private Sub addDivInfo(ByVal c As String, Optional ByVal label As String = "")
    Dim value As String = ""
    If IsEmpty(label) Then
      label = c
    End If

    c = c.Trim().ToUpper()
    value = DBUtil.FormatDBValue(genusInfo(c))
    If Not IsEmpty(value) Then
      value = label & ": " & value
      divinfo.Add(value)
    End If

  End Sub

  Private divinfo As List(Of String)

  Private synlist As List(Of String)

  Public Sub FillTxt()
    Dim s As String
    Dim sinner As String = ""

    s = Me.fileTpl

    s = Replace(s, "$$GENUS$", lnameVollst)
    s = Replace(s, "$$FAMILIE$", family)
    s = Replace(s, "$$DNAME$", dname)

    ' Joins both description fields with one space; an empty second field adds nothing.
    sinner = description1
    If Not IsEmpty(description2) Then
      sinner = sinner & " " & description2
    End If
    s = Replace(s, "$$BESCHREIBUNG$", sinner)

    s = Replace(s, "$$BLUETE$", bluetenformel)
    s = Replace(s, "$$FRUCHT$", fruchtsame)
    s = Replace(s, "$$NAME$", namenInfo)

    ' Synonyms
    sinner = ""
    ' Synonyms become one paragraph: {'A', 'B'} gives ' \par Synonyme: A; B', and an empty list
    ' yields '', so the placeholder disappears.
    For Each syn As String In Me.synlist

      If IsEmpty(sinner) Then
        sinner = " \par Synonyme: " & syn
      Else
        sinner = RTrim(sinner) & "; " & syn
      End If
    Next

    s = Replace(s, "$$SYN$", sinner)

    ' Diverse Infos
    sinner = ""
    ' Each extra field becomes its own paragraph preceded by two \par markers, with CrLf between
    ' entries.
    For Each div As String In Me.divinfo
      If IsEmpty(sinner) Then
        sinner = "\par \par " & div
      Else
        sinner = sinner & vbCrLf & "\par \par " & div
      End If
    Next
    s = Replace(s, "$$DIV$", sinner)

    ' Get rid of extra spaces at end of sentences
    s = Replace(s, ".", ". ")
    s = Replace(s, ".  ", ". ")
    s = Replace(s, ".  ", ". ")
    s = Replace(s, ".  ", ". ")
    s = Replace(s, ". ;", ".;")

    Me.genusText = s

  End Sub

#Region "IDisposable Support"
  Private disposedValue As Boolean ' To detect redundant calls

  ' IDisposable
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not Me.disposedValue Then
      If disposing Then
        Util.DisposeIfNotNull(dbut)
      End If

    End If
    Me.disposedValue = True
  End Sub

  ' This code added by Visual Basic to correctly implement the disposable pattern.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Dispose(True)
  End Sub
#End Region

End Class
