' Builds and searches a word index over species texts read from the database. The constructor
' loads the index, word counts and id-to-name array from three cache files; if any is missing or
' holds 1000 or fewer entries, it rebuilds from the database and rewrites the cache. Search
' upper-cases each query term, resolves it by exact key, wildcard or substring, intersects the ids
' across terms, and fills Searchresult keyed by each item's text.
Imports System.IO
Imports System.Text.RegularExpressions
Imports LfUtilities

Public Class FullTextIndex
    'iso-8859-15
    Private Shared log4 As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    Private dbut As DBUtil = New DBUtil(StartMain.ConnFlora)
    Private cn() As String
    Private prgdatadir As String = StartMain.PrgDataDir
    ''' <summary>
    ''' Counts every occurrence of each indexed word over all texts; its keys are the vocabulary
    ''' that wildcard and substring matching scan.
    ''' </summary>
    Private _wordfreq As Dictionary(Of String, Integer)
    Private _wordtb As DataTable
    Private _idtb As DataTable
    ''' <summary>
    ''' Maps each upper-case word to the ids of species whose text contains it, each id listed once
    ''' per word.
    ''' </summary>
    Private _idx As Dictionary(Of String, List(Of Int32))
    ''' <summary>
    ''' Indexed directly by species id, slots 0 to 6000, holding the trimmed full name from
    ''' SpecInfo; ids rejected during the build keep Nothing.
    ''' </summary>
    Private _idLatName(6000) As String
    Private _dataLoadedFlag As Boolean = False
    Private stopWords As List(Of String)
    Private minlen As Int32
    Private _searchIdList As List(Of Int32)
    Private _searchresult As SortedList(Of String, FullTextIndexItem)

    Public Property Wordfreq As Dictionary(Of String, Integer)
        Get
            Return _wordfreq
        End Get
        Set(value As Dictionary(Of String, Integer))
            _wordfreq = value
        End Set
    End Property
    Public Property Idx As Dictionary(Of String, List(Of Int32))
        Get
            Return _idx
        End Get
        Set(value As Dictionary(Of String, List(Of Int32)))
            _idx = value
        End Set
    End Property
    Public Property IdLatName As String()
        Get
            Return _idLatName
        End Get
        Set(value As String())
            _idLatName = value
        End Set
    End Property
    Public Property Searchresult As SortedList(Of String, FullTextIndexItem)
        Get
            Return _searchresult
        End Get
        Set(value As SortedList(Of String, FullTextIndexItem))
            _searchresult = value
        End Set
    End Property

    ''' <summary>
    ''' stopWords and minlen are stored before loading because buildIndex uses both; a loaded cache
    ''' ignores them, except minlen still filters query terms.
    ''' </summary>
    Public Sub New(stopWords As List(Of String), minlen As Int32)
        Me.stopWords = stopWords
        Me.minlen = minlen
        deSerialize()
        If Not _dataLoadedFlag Then
            ' The rebuild starts empty, not on what an incomplete cache left.
            _wordfreq = New Dictionary(Of String, Integer)
            _idx = New Dictionary(Of String, List(Of Int32))
            ReDim _idLatName(6000)
            buildIndex()
        End If

    End Sub
    Private Sub addToResultSet(srlist As List(Of Int32))
        ' Nothing means no term seen yet, so the first term seeds the set and each later term
        ' narrows it by intersection; a term that matches nothing empties it.
        If _searchIdList Is Nothing Then
            _searchIdList = srlist
        Else
            _searchIdList = _searchIdList.Intersect(srlist).ToList
        End If

    End Sub
    ''' <summary>
    ''' Unions two id lists; an empty accumulator returns srlist itself, so later unions build new
    ''' lists and never alter the index's own lists. Example: {3,5} with {5,9} gives {3,5,9}.
    ''' </summary>
    Private Function addToIdList(idlist As List(Of Int32), srlist As List(Of Int32)) As List(Of Int32)
        Dim rr As List(Of Int32)
        If idlist.Count = 0 Then
            rr = srlist
        Else
            rr = idlist.Union(srlist).ToList
        End If
        Return rr
    End Function
    ''' <summary>
    ''' Replaces Searchresult with one item per id, named from _idLatName; an id whose item text
    ''' equals an existing key is dropped, and the list comes out sorted by that text.
    ''' </summary>
    Private Sub createResultSet(l As List(Of Int32))
        _searchresult = New SortedList(Of String, FullTextIndexItem)
        For Each id As Int32 In l
            Dim fti = New FullTextIndexItem(id, Me._idLatName(id))
            If Not _searchresult.ContainsKey(fti.ToString) Then
                _searchresult.Add(fti.ToString, fti)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns a term with wildcards into a regex, scans every known word, and unions the id lists of
    ''' all words where the pattern finds a match.
    ''' </summary>
    Private Function getWildCardSearchIdList(s As String) As List(Of Int32)
        Dim rs = LfUtilities.LFUtil.lf_WildcardToRegex(s)
        Dim sr = New Regex(rs)
        Dim idList = New List(Of Int32) ' list of id s of species
        Dim mcol = From w In _wordfreq.Keys.ToList Select New With {.w = w, .matches = sr.Matches(w)}
        Dim mc2 = From m In mcol Where m.matches.Count > 0 Select m.w
        Dim found As Boolean = False
        For Each w As String In mc2
            If _idx.ContainsKey(w) Then
                idList = addToIdList(idList, Me._idx(w))
                found = True
            End If
        Next
        ' When no word matched, retries with the term as a literal substring, escaping any regex
        ' characters it contains.
        If Not found Then
            'search for chars contained in s
            sr = New Regex(Regex.Escape(s))
            mcol = From w In _wordfreq.Keys.ToList Select New With {.w = w, .matches = sr.Matches(w)}
            mc2 = From m In mcol Where m.matches.Count > 0 Select m.w
            For Each w As String In mc2
                If _idx.ContainsKey(w) Then
                    idList = addToIdList(idList, Me._idx(w))
                    found = True
                End If
            Next
        End If
        Return idList
    End Function
    ''' <summary>
    ''' Example: with ROSA indexing ids {1,2,5} and CANINA {2,7}, the query "rosa canina" yields
    ''' {2}. A term matching nothing adds an empty list, which empties the whole result.
    ''' </summary>
    Public Sub Search(q As String)
        q = LfUtilities.LFUtil.lf_AlltrimSet(q, " " & Microsoft.VisualBasic.vbCrLf & Microsoft.VisualBasic.vbTab)
        Dim qterms = q.Split(New Char() {" "c})
        Dim srlist As List(Of Int32)
        _searchIdList = Nothing
        ' Index keys are upper case, so terms are upper-cased; terms shorter than the index's words
        ' (minlen), including empty ones from repeated spaces, are ignored.
        For Each qterm As String In qterms
            qterm = qterm.ToUpper.Trim
            If qterm.Length >= minlen Then
                If _idx.ContainsKey(qterm) Then
                    addToResultSet(Me._idx(qterm))
                Else
                    srlist = getWildCardSearchIdList(qterm)
                    addToResultSet(srlist)
                End If
            End If
        Next
        ' If no term reached minlen the list is still Nothing, and an empty list then gives an
        ' empty Searchresult.
        createResultSet(If(_searchIdList, New List(Of Int32)))

    End Sub
    Private Sub updCount(w As String)
        If Wordfreq.ContainsKey(w) Then
            Dim anz = Wordfreq(w)
            Wordfreq.Remove(w)
            anz = anz + 1
            Wordfreq.Add(w, anz)
        Else
            Wordfreq.Add(w, 1)
        End If

    End Sub
    ''' <summary>
    ''' Adds id to the word's list only once, so a word repeated in one text counts again in
    ''' Wordfreq but not here.
    ''' </summary>
    Private Sub updIdx(w As String, id As Int32)
        If Idx.ContainsKey(w) Then
            If Not Idx(w).Contains(id) Then
                Idx(w).Add(id)
            End If
        Else
            Dim newlist = New List(Of Int32)
            newlist.Add(id)
            Idx.Add(w, newlist)
        End If
    End Sub
    Private Sub addToDict(tkl As List(Of String), id As Int32)
        For Each tok As String In tkl
            updCount(tok)
            updIdx(tok, id)
        Next
    End Sub
    ''' <summary>
    ''' Splits on runs of non-word characters, upper-cases, trims the listed punctuation, then drops
    ''' tokens shorter than minlen or in stopWords, which must hold upper-case entries to match.
    ''' Example with minlen 3: "Rosa canina L." gives ROSA and CANINA.
    ''' </summary>
    Private Function getWordList(t As String, minlen As Int32) As List(Of String)
        Dim toks As String() = Regex.Split(t, "\W+")
        Dim tk As String
        Dim tokl = New List(Of String)
        For Each tk1 As String In toks
            tk = tk1.ToUpper
            tk = LFUtil.lf_AlltrimSet(tk, " ()$£[]_-,;." & vbCrLf & vbTab)
            If tk.Length >= minlen Then
                If Not stopWords.Contains(tk) Then
                    tokl.Add(tk)
                End If
            End If
        Next
        Return tokl
    End Function
    Private Sub serialize()
        LFUtil.lf_SerObject(_idx, Path.Combine(prgdatadir, "ftidx.dat"))
        LFUtil.lf_SerObject(_wordfreq, Path.Combine(prgdatadir, "ftwordfreq.dat"))
        LFUtil.lf_SerObject(_idLatName, Path.Combine(prgdatadir, "ftidLatName.dat"))

    End Sub
    ''' <summary>
    ''' Loads only when all three files exist and flags success only if each holds over 1000
    ''' entries; otherwise the constructor discards what was read.
    ''' </summary>
    Private Sub deSerialize()
        If File.Exists(Path.Combine(prgdatadir, "ftidx.dat")) And File.Exists(Path.Combine(prgdatadir, "ftwordfreq.dat")) And File.Exists(Path.Combine(prgdatadir, "ftidLatName.dat")) Then
            _idx = CType(LFUtil.lf_DeSerObject(Path.Combine(prgdatadir, "ftidx.dat")), Dictionary(Of String, List(Of Int32)))
            _wordfreq = CType(LFUtil.lf_DeSerObject(Path.Combine(prgdatadir, "ftwordfreq.dat")), Dictionary(Of String, Integer))
            _idLatName = CType(LFUtil.lf_DeSerObject(Path.Combine(prgdatadir, "ftidLatName.dat")), String())
            If _idLatName.Length > 1000 And _idx.Count > 1000 And _wordfreq.Count > 1000 Then
                _dataLoadedFlag = True
            End If

        End If
    End Sub
    Private Sub buildIndex()
        ' Only rows with THISHIRARCHIE above 7 are indexed; each returned string is trimmed and
        ' parsed as an integer id.
        Dim sql As String = "select ID, THISHIRARCHIE, LATNAME from  [Stamm_Pflanzensystem_BratatorFitschen] where THISHIRARCHIE > 7"
        Dim l As List(Of String) = dbut.GetStringList(sql, "")
        Dim id As Int32 = 0
        Dim lnameVollst As String = ""
        Try

            For Each idstr As String In l
                id = CType(idstr.Trim, Int32)
                Dim specrec = New SpecInfo(id, True)

                lnameVollst = specrec.LnameVollstProperty.Trim
                ' Names that start with "[" or have four characters or fewer are neither recorded
                ' nor indexed.
                If Not lnameVollst.StartsWith("[") And lnameVollst.Length > 4 Then
                    Me.IdLatName(id) = lnameVollst
                    Dim tokl As List(Of String) = getWordList(specrec.SpecFullTextProperty, minlen)
                    If tokl.Count > 0 Then
                        addToDict(tokl, id)
                    End If
                Else
                    Debug.Print("rejecting: " & lnameVollst)
                End If
            Next
            _dataLoadedFlag = True
        Catch ex As Exception
            log4.Error("Error in FullTextIndex.buildIndex: " & ex.Message)
            MsgBox(ex.Message)
        End Try


        serialize()
    End Sub
End Class
