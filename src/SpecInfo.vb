' Builds a species profile from one database row and a set of lookup tables, then turns it into
' either template text or a flat search string. The constructor loads the row by ID into specInfo,
' which getValue, addDivInfo and getBildInfo read. It derives the genus from the Latin name, joins
' values from link tables into composite fields, collects up to three images and reads the
' template file. It then calls FillTxt, whose result is exposed as SpecTextProperty, or SetText,
' exposed as SpecFullTextProperty.
Imports LfUtilities

Public Class SpecInfo
    Implements IDisposable
    Private Shared log4 As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' Helper bound to the StartMain.ConnFlora connection; it loads the row in New and is disposed
    ''' in Dispose(True).
    ''' </summary>
    Private dbut As New DBUtil(StartMain.ConnFlora)
    ''' <summary>
    ''' Column values of the single row for this ID, filled once in New; every single-column read
    ''' goes through it by upper-cased column name.
    ''' </summary>
    Private specInfo As Collection
    Private cn As New List(Of String)
    Private id As Integer
    Private family As String
    Private genus As String
    Private lname As String
    Private lnameVollst As String
    Private dname As String
    Private namenInfo As String
    Private description1 As String
    Private description2 As String
    Private description3 As String
    Private hoehe As String
    Private bluete As String
    Private fruchtsame As String
    Private chromosomenzahl As String
    Private oekologie As String
    Private verbreitung As String
    Private ausbreitung As String
    Private lebensformen As String
    Private schutz As String
    Private zeigerwerte As String
    Private bluetezeiten As String
    Private fileTpl As String
    Private specText As String
    Private specFullText As String
    Private bildliste As New List(Of Bild)
    Private userbildliste As New List(Of Bild)
    ''' <summary>
    ''' Entries of the form "label: value" built by addDivInfo, rendered into the $$DIV$ placeholder
    ''' by FillTxt.
    ''' </summary>
    Private divinfo As New List(Of String)
    ''' <summary>
    ''' Synonym texts for this ID, joined into $$SYN$ by FillTxt.
    ''' </summary>
    Private synlist As New List(Of String)
#Region "Public Properties"
    ReadOnly Property FamilyProperty() As String
        Get
            Return Me.family
        End Get
    End Property
    ReadOnly Property GenusProperty() As String
        Get
            Return Me.genus
        End Get
    End Property
    ReadOnly Property LnameProperty() As String
        Get
            Return Me.lname
        End Get
    End Property
    ReadOnly Property LnameVollstProperty() As String
        Get
            Return Me.lnameVollst
        End Get
    End Property
    ReadOnly Property DnameProperty() As String
        Get
            Return Me.dname
        End Get
    End Property
    ReadOnly Property IdProperty() As Integer
        Get
            Return Me.id
        End Get
    End Property
    ReadOnly Property BildListeProperty() As List(Of Bild)
        Get
            Return Me.bildliste
        End Get
    End Property
    ReadOnly Property SpecTextProperty() As String
        Get
            Return Me.specText
        End Get
    End Property
    ReadOnly Property SpecFullTextProperty() As String
        Get
            Return Me.specFullText
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Loads everything for species id; textonlyFlag True builds only the search text (SetText),
    ''' otherwise the filled template (FillTxt), so only one of SpecText and SpecFullText is set per
    ''' instance.
    ''' </summary>
    Sub New(id As Integer, Optional textonlyFlag As Boolean = False)
        Dim s As String = ""
        Dim a As String = ""
        Dim b As String = ""
        Dim bm As New Bild
        Dim lm As New List(Of String)
        Dim i As Integer = 0
        Dim ll As New List(Of List(Of String))
        Dim sql As String = "Select * from Stamm_Pflanzensystem_BratatorFitschen WHERE ID = " & id
        Me.id = id
        ' Every later getValue call depends on this collection; the queried row must contain each
        ' column name read below.
        specInfo = dbut.GetObjectCollection(sql, cn)
        lname = getValue("LATNAME")
        lnameVollst = lname & " " & getValue("AUTOR")
        ' The capture is the first whitespace-delimited word, e.g. "Bellis perennis" gives genus
        ' "Bellis"; a one-word name does not match and genus stays unset before the family lookup.
        Dim m() As String = Util.Matches(lname, "^(\S+)\s+.*$", True, False, False)
        If m IsNot Nothing AndAlso m.Length >= 2 Then
            genus = m(1)
        End If
        family = StartMain.Pi.GetFamily4Genus(genus)
        dname = getValue("DEUTSCHNAME")
        description1 = getValue("THISBESCHREIBUNG")
        description2 = getValue("MERKMALEVEGETATIV")
        description3 = getValue("MERKMALE")
        hoehe = getValue("Höhe")
        bluete = getValue("Blütenformel")
        fruchtsame = getValue("FruchtSame")
        chromosomenzahl = getValue("Chromosomenzahl")

        'Blütenzeiten
        lm.Clear()
        ' Each string from the list is converted to Integer by For Each i, used as a key for the
        ' short form, and the forms are joined with ", ".
        lm = StartMain.PiDB.StammPflanzensystemBluetezeitenProperty.GetValueList(Me.id, "Blütezeiten")
        For Each i In lm
            s = StartMain.PiDB.BluetezeitenProperty.GetValue(i, "BKurz")
            If Util.IsEmpty(bluetezeiten) Then
                bluetezeiten = s
            Else
                bluetezeiten = bluetezeiten & ", " & s
            End If
        Next
        ' Free text follows the list after a space, e.g. list "A, B" and text "x" give "A, B x";
        ' Trim removes the space when either part is empty.
        bluetezeiten = (bluetezeiten & " " & getValue("BlütezeitenText")).Trim

        'Ökologie
        lm.Clear()
        lm.Add("Zeigerart")
        lm.Add("Soziologie")
        lm.Add("Vorkommen")
        ' Joins the three columns with ". " through the list overload of getValue.
        oekologie = getValue(lm)


        'Verbreitung
        lm.Clear()
        lm.Add("HäufigkeitText")
        lm.Add("VerbreitungText")
        verbreitung = getValue(lm)
        If LFUtil.lf_IsEmpty(verbreitung) Then
            verbreitung = ""
        End If
        '- Arealbildung
        s = StartMain.PiDB.StammPflanzensystemArealbildungProperty.GetValue(Me.id, "Arealbildung")
        ' s is converted to Integer here; a non-numeric value or a lookup error is logged and
        ' leaves b empty, so only the text part a is appended.
        Try
            i = s
            b = StartMain.PiDB.ArealBildungProperty.GetValue(i, "Arealbildung")
        Catch ex As Exception
            log4.Error("Error in SpecInfo.New: " & ex.Message)
            b = ""
        End Try
        a = StartMain.PiDB.StammPflanzensystemArealbildungProperty.GetValue(Me.id, "Text")
        If Not Util.IsEmpty(b) Then
            ' The lookup value is appended with the literal suffix " ArealBildung", the free text
            ' after ". ".
            verbreitung = verbreitung & " " & b & " ArealBildung"
        End If
        If Not Util.IsEmpty(a) Then
            verbreitung = verbreitung & ". " & a
        End If
        verbreitung = verbreitung.Trim
        ' Häufigkeit
        lm.Clear()
        lm = StartMain.PiDB.StammPflanzensystemHaeufigkeitenProperty.GetValueList(Me.id, "Häufigkeiten")
        a = ""
        For Each i In lm
            s = StartMain.PiDB.HaeufigkeitenProperty.GetValue(i, "Häufigkeiten")
            If Util.IsEmpty(a) Then
                a = "Häufigkeiten: " & s
            Else
                a = a & ", " & s
            End If
        Next
        ' Always appends ". " and a closing "." even when a is empty; the period cleanup in
        ' FillTxt collapses the resulting ". ." sequences.
        verbreitung = (verbreitung & ". " & a & ".").Trim

        'Lebensformen
        lm.Clear()
        ' Non-empty entries are joined with ", " behind a single "Lebensformen: " prefix.
        lm = StartMain.PiDB.StammPflanzensystemLebensformenProperty.GetValueList(Me.id, "Lebensformen")
        For Each i In lm
            s = StartMain.PiDB.LebensformenProperty.GetValue(i, "Lebensformen")
            If Not Util.IsEmpty(s) Then
                If Util.IsEmpty(lebensformen) Then
                    lebensformen = "Lebensformen: " & s
                Else
                    lebensformen = lebensformen & ", " & s
                End If
            End If
        Next
        s = getValue("LebensformText")
        ' With no list entries the free text stands alone; otherwise the list ends with "." or is
        ' followed by ". " and the text.
        If Util.IsEmpty(lebensformen) Then
            lebensformen = s
        Else
            If Not Util.IsEmpty(s) Then
                lebensformen = lebensformen.Trim & ". " & s
            Else
                lebensformen = lebensformen.Trim & "."
            End If
        End If

        'Ausbreitung
        lm.Clear()
        ausbreitung = ""
        ' Same joining as Lebensformen but without prefix or closing period.
        lm = StartMain.PiDB.StammPflanzensystemAusbreitungProperty.GetValueList(Me.id, "Ausbreitung")
        For Each i In lm
            s = StartMain.PiDB.AusbreitungProperty.GetValue(i, "Ausbreitung")
            If Not Util.IsEmpty(s) Then
                If Util.IsEmpty(ausbreitung) Then
                    ausbreitung = s
                Else
                    ausbreitung = ausbreitung & ", " & s
                End If
            End If
        Next
        s = getValue("AusbreitungText")
        If Util.IsEmpty(ausbreitung) Then
            ausbreitung = s
        Else
            If Not Util.IsEmpty(s) Then
                ausbreitung = ausbreitung & ". " & s
            End If
        End If

        'Zeigerwerte
        zeigerwerte = ""
        ll.Clear()
        ' Each record holds the indicator ID at index 1 and its number at index 2; the rating is
        ' looked up with the key "ID/number", e.g. "3/7".
        ll = StartMain.PiDB.StammPflanzensystemZeigerwerteProperty.GetRecordList(Me.id)
        For Each lm In ll
            i = lm(1)
            b = StartMain.PiDB.ZeigerwerteProperty.GetValue(i, "")
            s = lm(1) & "/" & lm(2) ' ID/Kennziffer
            a = StartMain.PiDB.ZeigerwerteWertigkeitenProperty.GetValue(s, "")
            ' Records without a rating are skipped, so the result looks like "name1: a1; name2:
            ' a2".
            If Not Util.IsEmpty(a) Then
                If Util.IsEmpty(zeigerwerte) Then
                    zeigerwerte = b.Trim & ": " & a
                Else
                    zeigerwerte = zeigerwerte & "; " & b.Trim & ": " & a
                End If
            End If
        Next
        s = getValue("ZeigerwerteText")
        If Util.IsEmpty(zeigerwerte) Then
            zeigerwerte = s
        Else
            If Not Util.IsEmpty(s) Then
                zeigerwerte = zeigerwerte & ". " & s
            End If
        End If


        'Schutz (ohne Text)
        schutz = ""
        ll.Clear()
        ' Index 1 keys the protection kind, index 2 the grade; unlike the indicator values every
        ' record is added, even with an empty grade.
        ll = StartMain.PiDB.StammPflanzensystemSchutzProperty.GetRecordList(Me.id)
        For Each lm In ll
            i = lm(1)
            b = StartMain.PiDB.SchutzProperty.GetValue(i, "")
            i = lm(2)
            a = StartMain.PiDB.SchutzGradProperty.GetValue(i, "")
            If Util.IsEmpty(schutz) Then
                schutz = b.Trim & ": " & a
            Else
                schutz = schutz & "; " & b.Trim & ": " & a
            End If
        Next
        s = getValue("SchutzText")
        If Util.IsEmpty(schutz) Then
            schutz = s
        Else
            If Not Util.IsEmpty(s) Then
                schutz = schutz & ". " & s
            End If
        End If


        'Namenserklärung
        namenInfo = getValue("Namenserklärung")
        'sonstige div. Infos
        addDivInfo("MerkmaleWinter", "Merkmale Winter")
        ' The label replaces the column name in the output; calls without a label show the column
        ' name itself.
        addDivInfo("BiologieBlütenökologie", "Blütenökologie")
        addDivInfo("Kulturpflanze")
        addDivInfo("Inhaltsstoffe")
        addDivInfo("Mythologie")
        addDivInfo("Sonstiges")
        'Synonyme
        synlist = StartMain.PiDB.StammPflanzensystemLSynonymeProperty.GetValueList(Me.id, "Text")

        '3 Bilder
        Dim bilist As String() = {"BildName", "BildFundort", "BildDatum"}
        bm = getBildInfo(bilist)
        If Not LFUtil.lf_IsEmpty(bm.Name) Then
            Me.bildliste.Add(bm)
        End If
        bm = getBildInfo(bilist, "2")
        If Not LFUtil.lf_IsEmpty(bm.Name) Then
            Me.bildliste.Add(bm)
        End If
        bm = getBildInfo(bilist, "3")
        If Not LFUtil.lf_IsEmpty(bm.Name) Then
            Me.bildliste.Add(bm)
        End If
        'Template-File lesen
        Dim lf As New LFFile
        ' The template is read from the home directory and the configured species template file.
        fileTpl = lf.GetContent(StartMain.Sett.HomeDir, StartMain.Sett.SpeciesTpl)
        'Text ausfüllen
        If textonlyFlag Then
            'only for text search: no fillTxt
            SetText()
        Else
            FillTxt()
        End If
    End Sub
    ''' <summary>
    ''' Reads name, location and date for one image; BildName must come first in bilist, because an
    ''' empty name or one shorter than 2 characters resets the result to an empty Bild and stops the
    ''' loop, which the caller then drops. Pfad is never filled here.
    ''' </summary>
    Private Function getBildInfo(bilist As String(), Optional addon As String = "") As Bild

        getBildInfo = New Bild
        For Each tmp As String In bilist
            tmp = tmp & addon
            If tmp Like "BildName*" Then
                getBildInfo.Name = getValue(tmp)
                If Not (LFUtil.lf_IsEmpty(getBildInfo.Name) Or
                    getBildInfo.Name.Length < 2) Then
                    Continue For
                Else
                    getBildInfo = New Bild
                    Exit For
                End If
            ElseIf tmp Like "BildFundort*" Then
                getBildInfo.Fundort = getValue(tmp)
            ElseIf tmp Like "BildDatum*" Then
                getBildInfo.Datum = getValue(tmp)
            End If
        Next
    End Function
    ''' <summary>
    ''' Joins several columns with ". " and replaces CRLF with ". ". Empty columns are skipped only
    ''' while the result is still empty: "A", "", "B" gives "A. . B", which FillTxt later reduces to
    ''' "A. B".
    ''' </summary>
    Private Function getValue(c As List(Of String)) As String

        getValue = ""
        For Each s As String In c
            If Util.IsEmpty(getValue) Then
                getValue = getValue(s)
            Else
                getValue = getValue & ". " & getValue(s)
            End If
        Next
        getValue = Replace(getValue, Chr(13) & Chr(10), ". ")

    End Function
    ''' <summary>
    ''' Trims and upper-cases the column name before reading specInfo, so callers may pass names in
    ''' any case; the column must exist in the row.
    ''' </summary>
    Private Function getValue(c As String) As String
        c = c.Trim.ToUpper
        getValue = DBUtil.FormatDBValue(specInfo(c))
    End Function
    Private Sub addDivInfo(c As String, Optional label As String = "")
        Dim t As String = ""
        ' The label defaults to the name as passed, before upper-casing, so "Mythologie" gives
        ' "Mythologie: ...".
        If Util.IsEmpty(label) Then label = c
        c = c.Trim.ToUpper
        t = DBUtil.FormatDBValue(specInfo(c))
        If Not Util.IsEmpty(t) Then
            t = label & ": " & t
            Me.divinfo.Add(t)
        End If
    End Sub
    ''' <summary>
    ''' Replaces each $$...$ placeholder in a copy of the template, then normalizes spacing around
    ''' periods and exclamation marks across the whole text, template markup included.
    ''' </summary>
    Sub FillTxt()
        Dim fx As String

        fx = Me.fileTpl
        Dim tt As String = ""
        fx = Replace(fx, "$$ART$", Me.lnameVollst)
        fx = Replace(fx, "$$FAMILIE$", Me.family)
        fx = Replace(fx, "$$DNAME$", Me.dname)
        'Beschreibung
        tt = Me.description1
        If Not Util.IsEmpty(Me.description2) Then
            tt = tt & " " & Me.description2
        End If
        If Not Util.IsEmpty(Me.description3) Then
            tt = tt & " " & Me.description3
        End If
        If Not Util.IsEmpty(Me.hoehe) Then
            ' Height and chromosome count are appended without a leading space; the later "." to
            ' ". " replacement supplies it after a preceding period.
            tt = tt & "Höhe: " & Me.hoehe & "."
        End If
        If Not Util.IsEmpty(Me.chromosomenzahl) Then
            tt = tt & "Chromosomenzahl: " & Me.chromosomenzahl & "."
        End If
        fx = Replace(fx, "$$BESCHREIBUNG$", tt)
        fx = Replace(fx, "$$BLUETE$", Me.bluete)
        fx = Replace(fx, "$$FRUCHT$", Me.fruchtsame)
        fx = Replace(fx, "$$AUSBREITUNG$", Me.ausbreitung)
        fx = Replace(fx, "$$BLUETEZEITEN$", Me.bluetezeiten)
        fx = Replace(fx, "$$LEBENSFORMEN$", Me.lebensformen)
        fx = Replace(fx, "$$OEKOLOGIE$", Me.oekologie)
        fx = Replace(fx, "$$ZEIGERWERTE$", Me.zeigerwerte)
        fx = Replace(fx, "$$VERBREITUNG$", Me.verbreitung)
        fx = Replace(fx, "$$SCHUTZ$", Me.schutz)
        fx = Replace(fx, "$$NAME$", Me.namenInfo)
        'Synonyme
        tt = ""
        ' The first synonym opens a new RTF paragraph with "Synonyme: "; later ones follow after
        ' "; ".
        For Each s As String In synlist
            If Util.IsEmpty(tt) Then
                tt = " \par Synonyme: " & s
            Else
                tt = RTrim(tt) & "; " & s
            End If
        Next
        fx = Replace(fx, "$$SYN$", tt)
        'sonstige div. INfos
        tt = ""
        ' Each extra entry gets two paragraph breaks; entries after the first are also preceded by
        ' CRLF.
        For Each s As String In divinfo
            If Util.IsEmpty(tt) Then
                tt = "\par \par " & s
            Else
                tt = tt & vbCrLf & "\par \par " & s
            End If
        Next
        fx = Replace(fx, "$$DIV$", tt)
        'Syntax korrigieren
        fx = Replace(fx, ".", ". ")
        fx = Replace(fx, ".  ", ". ")
        fx = Replace(fx, ".  ", ". ")
        fx = Replace(fx, ".  ", ". ")
        fx = Replace(fx, ". ;", ".;")
        ' These steps remove empty sentences: "A. . B" becomes "A.  .  B" above, then "A. . B",
        ' and the ". ." rule leaves "A. B".
        fx = Replace(fx, "..", ".")
        fx = Replace(fx, ".  .", ".")
        fx = Replace(fx, ". .", ".")
        fx = Replace(fx, "!", "! ")
        fx = Replace(fx, "!  ", "! ")

        specText = fx
    End Sub
    ''' <summary>
    ''' Trims the given punctuation and space characters from both ends and appends the rest after a
    ''' space only when more than 2 characters remain.
    ''' </summary>
    Private Sub add2Text(t As String)
        If Not LFUtil.lf_IsEmpty(t) Then
            t = LFUtil.lf_AlltrimSet(t, " ,.;:()[]{}?'!")
            If t.Length > 2 Then
                specFullText = specFullText & " " & t
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the search text from the fields in this fixed order; specText stays unset in this
    ''' mode.
    ''' </summary>
    Sub SetText()
        specFullText = ""
        add2Text(lnameVollst)
        add2Text(dname)
        add2Text(namenInfo)
        add2Text(description1)
        add2Text(description2)
        add2Text(description3)
        add2Text(hoehe)
        add2Text(bluete)
        add2Text(fruchtsame)
        add2Text(chromosomenzahl)
        add2Text(oekologie)
        add2Text(verbreitung)
        add2Text(ausbreitung)
        add2Text(lebensformen)
        add2Text(schutz)
        add2Text(zeigerwerte)
        add2Text(bluetezeiten)
    End Sub
    ''' <summary>
    ''' Image record; getBildInfo fills Name, Fundort and Datum from the row.
    ''' </summary>
    Structure Bild
        Dim Pfad As String
        Dim Name As String
        Dim Datum As String
        Dim Fundort As String
        Sub New(pfad As String, name As String, datum As String, fundort As String)
            Me.Pfad = pfad
            Me.Name = name
            Me.Datum = datum
            Me.Fundort = fundort
        End Sub
    End Structure
#Region "IDisposable Support"
    ''' <summary>
    ''' Set after the first Dispose call so that later calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean ' So erkennen Sie redundante Aufrufe.
    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only an explicit Dispose releases the database helper; the flag is set in either
                ' case.
                Util.DisposeIfNotNull(Me.dbut)
            End If
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region

End Class
