Imports System.Reflection
Imports System.IO
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Namespace Global.LfUtilities
Module LFUtil
    ''' <summary>
    ''' Logger named after the module's own type; only the recursive directory search writes to it,
    ''' once when a directory's subdirectories cannot be listed and once from its outer handler.
    ''' </summary>
    Private log4 As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' Runs a fixed sample input through many helpers and discards most results. Two worked cases:
    ''' lf_AlltrimSet("abab123", "ab23") strips a, b, a, b from the front and 3, 2 from the back,
    ''' leaving "1". lf_Split of the quoted line yields AA, BB, C,D, 1 and 2, and sets x to 5.
    ''' </summary>
    Sub mainu()
        Dim S As String = "1234"
        Dim x As Long
        S = lf_reverse(S)

        S = "aaaabc"
        lf_EndsWith(S, "bc")

        S = "abab123"
        S = lf_RtrimSet(S, "123")

        S = "abab123"
        S = lf_LtrimSet(S, "ab")

        S = "abab123"
        S = lf_AlltrimSet(S, "ab23")

        S = "asas"
        S = lf_Center(S, 30)

        S = "00203.323"
        lf_CheckNumeric(S, True)

        S = "123abdsfsaa111"
        S = lf_Translate(S, "123", "456")

        S = "123"
        lf_match(S, "^123$", True)

        S = "ABC"
        lf_replaceRegExp(S, "^abc$", "aaa", True)

        S = "ABC"
        lf_matches(S, "^(A)(B)(C)$")
        S = "AA,BB,""C,D"",1,2"
        x = 99
        lf_Split(S, x, ",", """")
    End Sub


    Function lf_reverse(s As String) As String
        ' Nothing is turned into an empty string, so StrReverse always receives a string and the
        ' result is "" rather than Nothing.
        If IsNothing(s) Then s = ""
        lf_reverse = StrReverse(s)
    End Function
    Function lf_eol() As String
        ' A bare line feed, with no carriage return in front of it. lf_ReplaceLine uses this
        ' character both to end a replacement line and to trim the end of its result.
        lf_eol = Chr(10)
    End Function
    Function lf_cr() As String
        lf_cr = Chr(13)
    End Function
    Sub lf_showTestString(TestString As String)
        ' The slashes on both sides make leading and trailing blanks visible in the message box.
        MsgBox("/" & TestString & "/")
    End Sub
    Sub lf_showStringArray(tit As String, sa() As String)
        If IsNothing(tit) Then tit = ""
        Dim i As Long
        ' Everything is collected into one message box: the title line first, then one element per
        ' line. A Nothing array shows only the title.
        Dim TestString As String = tit & ": " & Chr(10)
        If Not IsNothing(sa) Then
            For i = LBound(sa) To UBound(sa)
                TestString = TestString & sa(i) & Chr(10)
            Next
        End If
        MsgBox(TestString)
    End Sub

    Function lf_EndsWith(ByVal s As String, k As String) As Boolean
        ' A Nothing source answers False instead of raising an error on the member call.
        If IsNothing(s) Then
            Return False
        Else
            Return s.EndsWith(k)
        End If
    End Function
    Function lf_StartsWith(ByVal s As String, k As String) As Boolean
        If IsNothing(s) Then
            Return False
        Else
            Return s.StartsWith(k)
        End If
    End Function

    ''' <summary>
    ''' The characters of sr form a set, not a sequence. Any run of them is stripped from the end,
    ''' so ("abab123", "123") gives "abab" and ("ab321", "123") gives "ab" as well.
    ''' </summary>
    Function lf_RtrimSet(ByVal s As String, sr As String) As String
        If IsNothing(s) Then Return Nothing
        Return s.TrimEnd(sr.ToCharArray)
    End Function
    Function lf_LtrimSet(ByVal s As String, sr As String) As String
        If IsNothing(s) Then Return Nothing
        Return s.TrimStart(sr.ToCharArray)
    End Function
    Function lf_AlltrimSet(ByVal s As String, sr As String) As String
        If IsNothing(s) Then Return Nothing
        Return s.Trim(sr.ToCharArray)
    End Function
    ''' <summary>
    ''' Trims s and then centres it in N columns, with the odd extra blank on the right. For ("abc",
    ''' 6): def = 3, so one blank goes left and two go right, giving " abc  ". A trimmed text longer
    ''' than N keeps its first N characters.
    ''' </summary>
    Function lf_Center(s As String, N As Long) As String
        If IsNothing(s) Then
            Return Nothing
        Else
            Dim def As Long
            Dim s1 As String
            s1 = Trim(s)
            def = N - Len(s1)
            If def > 0 Then
                Return Left(Space(def \ 2) & s1 & Space(def - (def \ 2)), N)
            Else
                Return Left(s1, N)
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the second blank-separated word of the line that holds pPosition. For the line "set
    ''' name value" the first blank is at 4 and the next at 9, so positions 5..9 are cut out and
    ''' trimmed to "name". With no second blank, the end of the line closes the word.
    ''' </summary>
    Function lf_GetFirstToken(ByVal pSource As String, pPosition As Integer) As String
        ' trenne erstes k-wort von pPosition aus ab
        Dim eolPos As Integer
        Dim startPos As Integer
        Dim kpos1 As Integer
        Dim kpos2 As Integer

        If lf_IsEmpty(pSource) Then Return ""
        eolPos = lf_GetLineEndPosition(pSource, pPosition)
        startPos = lf_GetLineStartPosition(pSource, pPosition)
        ' die naechsten 2 k-sequenzen aus dem String holen
        kpos1 = lf_Instr(pSource, " ", startPos + 1)
        ' The second blank is searched for in the whole source, not only within the current line.
        ' The range test below therefore throws out hits that lie in a later line.
        kpos2 = lf_Instr(pSource, " ", kpos1 + 1)
        If kpos2 = 0 Then
            kpos2 = eolPos + 1
        Else
            kpos2 = kpos2
        End If

        ' eolPos already covers the line's terminator characters. The result is "" when the line
        ' has no blank, or when either blank found lies past this line.
        If kpos1 < 1 Or kpos2 < 1 Or kpos1 >= eolPos Or kpos2 > eolPos + 1 Then
            Return ""
        Else
            ' The slice runs up to and including kpos2, so the closing blank or line end is
            ' trimmed off together with any CR or LF.
            Return RTrim(lf_AlltrimSet(lf_GetSubstr(pSource, kpos1 + 1, kpos2), (" " & Chr(10) & Chr(13))))
        End If
    End Function

    ''' <summary>
    ''' Accepts only digits, plus a sign in the first position and, when DecValue is set, a single
    ''' decimal point. "00203.323" passes, while "1.2.3" fails at the second point because InStr
    ''' finds an earlier one. No digit is required, so a lone "+" also passes.
    ''' </summary>
    Function lf_CheckNumeric(ByVal text As String, ByVal DecValue As Boolean) As Boolean
        lf_CheckNumeric = False
        If lf_IsEmpty(text) Then Exit Function
        Dim i As Integer
        Dim c As String
        For i = 1 To Len(text)
            c = Mid(text, i, 1)
            If c < "0" Or c > "9" Then
                If c = "-" Or c = "+" Then
                    If i > 1 Then Exit Function
                ElseIf (c = "." And DecValue = True) Then
                    If InStr(text, ".") < i Then Exit Function
                Else
                    Exit Function
                End If
            End If
        Next
        lf_CheckNumeric = True
    End Function
    ''' <summary>
    ''' Counts overlapping hits, because each new search starts one character after the last hit:
    ''' ("aaaa", "aa") gives 3. The default Text compare ignores case.
    ''' </summary>
    Function lf_InstrCount(ByVal source As String, ByVal search As String, Optional ByVal start As Long = 1, Optional ByVal c As CompareMethod = CompareMethod.Text) As Long
        Dim x, n As Long
        If lf_IsEmpty(source) Or lf_IsEmpty(search) Then
            n = 0
        Else
            x = InStr(start, source, search, c)
            Do While x <> 0
                n = n + 1
                x = InStr(x + 1, source, search, c)
            Loop

        End If
        lf_InstrCount = n
    End Function
    ''' <summary>
    ''' Returns the first position, from start on, whose character appears anywhere in searchTable.
    ''' For example ("a,b;c", ",;") gives 2. The result is 0 when nothing matches or the table is
    ''' empty.
    ''' </summary>
    Function lf_InstrTbl(ByVal source As String, ByVal searchTable As String, Optional ByVal start As Long = 1, Optional ByVal c As CompareMethod = CompareMethod.Text) As Long
        Dim i, x As Long
        If lf_IsEmpty(source) Or IsNothing(searchTable) Then
            x = 0
        Else
            For i = start To Len(source)
                If InStr(1, searchTable, Mid(source, i, 1), c) Then
                    x = i
                    Exit For
                End If
            Next
        End If
        lf_InstrTbl = x
    End Function
    ''' <summary>
    ''' Mirror of lf_InstrTbl that scans backwards. A negative start, which is the default, means
    ''' scanning from the last character.
    ''' </summary>
    Function lf_InstrTblRev(ByVal source As String, ByVal searchTable As String, Optional ByVal start As Long = -1, Optional ByVal c As CompareMethod = CompareMethod.Text) As Long
        Dim i, x As Long
        If lf_IsEmpty(source) Or IsNothing(searchTable) Then
            x = 0
        Else
            If start < 0 Then start = Len(source)
            For i = start To 1 Step -1
                If InStr(1, searchTable, Mid(source, i, 1), c) Then
                    x = i
                    Exit For
                End If
            Next
        End If
        lf_InstrTblRev = x
    End Function
    ''' <summary>
    ''' Works like the Unix tr tool. Each character found in rplset is replaced by the character at
    ''' the same index in trlset, so ("123abdsfsaa111", "123", "456") gives "456abdsfsaa444". A
    ''' character whose index lies past the end of trlset is deleted instead: ("a-b.c", "-.", "x")
    ''' gives "axbc". An empty trlset leaves s unchanged.
    ''' </summary>
    Function lf_Translate(ByVal s As String, ByVal rplset As String, ByVal trlset As String, Optional ByVal start As Long = 1, Optional ByVal c As CompareMethod = CompareMethod.Text) As String
        Dim pos(10) As Long
        Dim i, n, sl, rl, tl As Long
        Dim c1 As String
        If IsNothing(trlset) Then trlset = ""

        If lf_IsEmpty(s) Or lf_IsEmpty(rplset) Then
            lf_Translate = s
        Else
            lf_Translate = s
            n = 0
            sl = Len(lf_Translate)
            rl = Len(rplset)
            tl = Len(trlset)
            If sl > 0 And rl > 0 And tl > 0 Then


                For i = 1 To sl
                    c1 = Mid(lf_Translate, i, 1)
                    ' The lookup uses the compare method c, so under the default Text compare an
                    ' upper-case letter in s matches its lower-case form in rplset.
                    Dim sri As Long = InStr(1, rplset, c1, c)
                    If sri Then
                        c1 = Mid(trlset, sri, 1)
                        If c1 = "" Then
                            n = n + 1
                            If n > 10 Then
                                ReDim Preserve pos(n)
                            End If
                            ' Positions to delete are only collected here. Replacing a character
                            ' in place keeps the length, so the recorded indices stay valid.
                            ' Element 0 is never used, and the array grows past 10 entries.
                            pos(n) = i
                        Else
                            Mid(lf_Translate, i, 1) = c1
                        End If
                    End If
                Next

                ' Deletes from the highest position downwards so that removing one character does
                ' not shift the positions still waiting.
                For i = n To 1 Step -1
                    lf_Translate = lf_Remove(lf_Translate, pos(i), 1)
                Next
            End If
        End If
    End Function
    ''' <summary>
    ''' Removes N characters starting at startpos, counted from 1: ("abcdef", 2, 3) gives "aef".
    ''' With keeplenflag the result is padded with blanks back to the original length, giving "aef
    ''' ".
    ''' </summary>
    Function lf_Remove(ByVal s As String, startpos As Long, N As Long, Optional ByVal keeplenflag As Boolean = False) As String
        Dim s1 As String
        Dim li As Long
        li = Len(s)
        s1 = s
        If lf_IsEmpty(s) Then
            Return s
        Else
            s1 = Left(s1, startpos - 1) & Mid(s1, startpos + N)
            If keeplenflag = True Then
                s1 = s1 & Space(li - Len(s1))
            End If
            Return (s1)
        End If
    End Function
    ''' <summary>
    ''' Inserts before startpos: ("abc", "X", 2) gives "aXbc". An empty s returns insert unchanged,
    ''' and an empty insert returns s.
    ''' </summary>
    Function lf_Ins(ByVal s As String, insert As String, startpos As Long) As String
        If lf_IsEmpty(s) Then
            Return insert
        ElseIf lf_IsEmpty(insert) Then
            Return s
        Else
            Return Left(s, startpos - 1) & insert & Mid(s, startpos)
        End If
    End Function
    Function lf_Repeat(ByVal s As String, N As Integer) As String
        ' If the concatenation fails, control jumps to the return and the text built so far is
        ' handed back. N of zero or below returns "".
        On Error GoTo endd
        Dim i As Integer
        Dim res As String
        res = ""
        For i = 1 To N
            res = res & s
        Next
endd:
        Return res
    End Function
    ''' <summary>
    ''' PadLeft takes a single character, so only the first character of pchar is used. If s is
    ''' already at least l long, it is returned as it is.
    ''' </summary>
    Function lf_Lpad(ByVal s As String, l As Long, Optional ByVal pchar As String = " ") As String
        If IsNothing(s) Then
            Return Nothing
        Else
            Return s.PadLeft(l, pchar)
        End If
    End Function
    Function lf_Rpad(ByVal s As String, l As Long, Optional ByVal pchar As String = " ") As String
        If IsNothing(s) Then
            Return Nothing
        Else
            Return s.PadRight(l, pchar)
        End If
    End Function
    Function lf_Fill(ByVal s As String, l As Long) As String
        If IsNothing(s) Then
            Return Nothing
        Else
            ' Same as lf_Rpad with a blank as the fill character.
            Return s.PadRight(l)
        End If
    End Function


    ''' <summary>
    ''' Returns the first position from startpos on whose character is not in ns: ("   abc", " ", 1)
    ''' gives 4. The result is 0 when every remaining character belongs to ns. With an empty ns,
    ''' startpos itself is returned.
    ''' </summary>
    Function lf_NotInstr(ByVal s As String, ByVal ns As String, startpos As Long, Optional ByVal c As CompareMethod = CompareMethod.Text) As Long
        If IsNothing(ns) Then ns = ""
        If lf_IsEmpty(s) Then
            Return 0
        Else
            Dim i As Long = startpos
            Do While InStr(1, ns, Mid(s, i, 1), c)
                If i >= Len(s) Then
                    Return 0
                End If
                i = i + 1
            Loop
            Return (i)
        End If
    End Function
    Function lf_ReplaceBlock(ByVal s As String, startpos As Long, endpos As Long, rplstring As String) As String
        Dim s1 As String
        ' Both ends are inclusive: ("abcdef", 2, 4, "X") gives "aXef". lf_RemoveBlock relies on
        ' this and passes an empty replacement.
        s1 = Left(s, startpos - 1) & rplstring & Mid(s, endpos + 1)
        Return s1
    End Function

    Function lf_ReplaceLine(ByVal pString As String, pPos As Integer, pRplString As String) As String
        ' entferne Zeile von Zeilenanfang bis eol
        Dim eolPos As Integer
        Dim startPos As Integer = 1
        Dim lenPString As Integer = Len(pString)
        If lf_IsEmpty(pString) Then Return ""
        If IsNothing(pRplString) Then pRplString = ""

        Dim s As String
        s = pString
        ' wo faengt die Zeile an
        startPos = lf_GetLineStartPosition(s, pPos)
        ' wo ist die Zeile zu Ende ?
        eolPos = lf_GetLineEndPosition(s, pPos)

        ' neuen String zwischenspeichern
        If Right(pRplString, 1) <> lf_eol() And eolPos < lenPString Then
            ' A replacement that lacks a trailing LF gets one, but only when the replaced line was
            ' not the last. This keeps the following line separate.
            s = lf_ReplaceBlock(s, startPos, eolPos, pRplString & lf_eol())
        Else
            s = lf_ReplaceBlock(s, startPos, eolPos, pRplString)
        End If

        ' letzte EOL Zeichen am Ende auf max 1 reduzieren
        s = lf_RtrimSet(s, lf_eol()) & lf_eol()

        ' ergebnis zurückliefern
        lf_ReplaceLine = s
    End Function

    ''' <summary>
    ''' endpos is inclusive: ("abcdef", 2, 4) gives "bcd". An endpos below 1 means to the end of the
    ''' string, and an endpos before startpos gives "".
    ''' </summary>
    Function lf_GetSubstr(ByVal s As String, startpos As Long, Optional ByVal endpos As Long = -1) As String
        If endpos < 1 Then
            Return Mid(s, startpos)
        ElseIf endpos < startpos Then
            Return ""
        Else
            Return Mid(s, startpos, endpos - startpos + 1)
        End If
    End Function
    ''' <summary>
    ''' Length-based counterpart of lf_GetSubstr. A negative ln, which is the default, takes the
    ''' rest of the string.
    ''' </summary>
    Function lf_Substr(ByVal s As String, startpos As Long, Optional ByVal ln As Long = -1) As String
        If lf_IsEmpty(s) Then
            Return ""
        Else
            If ln >= 0 Then
                Return Mid(s, startpos, ln)
            Else
                Return Mid(s, startpos)
            End If
        End If
    End Function
    Function lf_Left(ByVal s As String, N As Long) As String
        If lf_IsEmpty(s) Then
            Return ""
        Else
            Return Left(s, N)
        End If
    End Function
    Function lf_Right(ByVal s As String, N As Long) As String
        If lf_IsEmpty(s) Then
            Return ""
        Else
            Return Right(s, N)
        End If
    End Function

    Function lf_IsEmpty(ByVal s As String) As Boolean
        ' Or does not short-circuit, but a Nothing string compared with "" is equal under Visual
        ' Basic rules. A Nothing s therefore makes the test true and raises no error.
        If IsNothing(s) Or IsDBNull(s) Or (s = "") Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Treats DBNull, Nothing, the Variant Empty and Null types, and zero-length strings as empty.
    ''' Anything else, including 0 or a blank, counts as a value.
    ''' </summary>
    Function lf_IsEmptyObject(ByRef a As Object) As Boolean
        If IsDBNull(a) Then
            Return True
        ElseIf IsNothing(a) Then
            Return True
        ElseIf VarType(a) = vbEmpty Then
            Return True
        ElseIf VarType(a) = vbNull Then
            Return True
        ElseIf VarType(a) = vbString And Len(a) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Function lf_IsEmptyVariant(ByRef a As Object) As Boolean
        Return lf_IsEmptyObject(a)
    End Function
    Function lf_RemoveDblspaces(s As String) As String
        Dim s1 As String
        If lf_IsEmpty(s) Then Return ""
        s1 = s
        ' Only the blank character is collapsed: runs of blanks shrink to one, while tabs and line
        ' breaks are left as they are.
        lf_RemoveDblspaces = lf_replaceRegExp(s1, " +", " ")
    End Function

    ''' <summary>
    ''' Reads one field starting at startpos and moves startpos, passed by reference, to the
    ''' character after the delimiter. When no delimiter follows, startpos becomes -1, which tells
    ''' lf_Split to stop. Only the first character of dl and sdl is used. For s = AA,"C,D",1 with
    ''' startpos 4, the quote leads to the closing quote at 8, the token becomes C,D, the comma is
    ''' found at 9, and startpos becomes 10.
    ''' </summary>
    Function lf_GetNextToken(ByVal s As String, ByRef token As String, Optional ByRef startpos As Long = 1, Optional ByVal dl As String = ",", Optional ByVal sdl As String = """") As String
        ' bruecke fuer kompatibilitaet zu access
        Dim pos1 As Long
        Dim eofstr As Long
        Dim cdl, csdl As String
        Dim ls As String
        If lf_IsEmpty(s) Then Return ""

        cdl = Left(dl, 1)
        csdl = Left(sdl, 1)
        If startpos < 1 Then startpos = 1
        pos1 = startpos
        ls = s
        If Mid(ls, pos1, 1) = csdl Then
            ' A quoted field is ended by lf_GetEofString, which skips doubled quote characters.
            ' Those doubled quotes stay doubled in the token.
            eofstr = lf_GetEofString(ls, pos1 + 1, csdl)
            ' An unterminated quote takes the rest of the string as the token and marks it as the
            ' last field.
            If eofstr <= 0 Then
                token = Mid(ls, pos1 + 1)
                eofstr = -1
            Else
                token = lf_GetSubstr(ls, pos1 + 1, eofstr - 1)
                ' After a quoted field, the search skips everything up to the next delimiter, so
                ' text between the closing quote and that delimiter is dropped.
                eofstr = lf_Instr(ls, cdl, eofstr)
                If eofstr > 0 Then
                    eofstr = eofstr + 1
                Else
                    eofstr = -1
                End If
            End If
        Else
            eofstr = lf_Instr(ls, cdl, pos1)
            If eofstr = 0 Then
                token = Mid(ls, pos1)
                eofstr = -1
            Else
                token = lf_GetSubstr(ls, pos1, eofstr - 1)
                eofstr = eofstr + 1
            End If
        End If
        startpos = eofstr
        Return (token)
    End Function

    ''' <summary>
    ''' Extended InStr. startpos 0 counts as 1, and a negative startpos searches backwards from
    ''' Abs(startpos), with -1 meaning from the end. nocc picks the n-th hit. Forward with ("a,b,c",
    ''' ",", 1, 2) gives 2 and then 4, so the result is 4. Backward with ("a,b,c", ",", -5, 2) gives
    ''' 4 and then 2, so the result is 2. The default Text compare ignores case.
    ''' </summary>
    Function lf_Instr(ByVal s As String, ByVal ss As String, Optional ByVal startpos As Long = 1, Optional ByVal nocc As Long = 1, Optional ByVal c As CompareMethod = CompareMethod.Text) As Long
        Dim ipos1 As Long
        Dim occ As Long
        Dim minusflag As Boolean = False
        ipos1 = startpos
        occ = 0
        If lf_IsEmpty(s) Or lf_IsEmpty(ss) Then Return 0

        If startpos = 0 Then
            ipos1 = 1
            startpos = 1
        ElseIf startpos < 0 Then
            minusflag = True
            startpos = Math.Abs(startpos)
            ' -1 is kept as -1 because InStrRev reads it as "start at the end". In the repeat loop
            ' below, ipos1 - 1 is then -1 again.
            If startpos = 1 Then startpos = -1
        End If

        If minusflag = True Then
            If nocc = 1 Then
                lf_Instr = InStrRev(s, ss, startpos, c)
            Else
                ' Each further pass looks only left of the last hit; a hit at 1 leaves none.
                ipos1 = startpos + 1
                Do
                    ipos1 = If(ipos1 = 1, 0, InStrRev(s, ss, ipos1 - 1, c))
                    occ = occ + 1
                Loop Until occ >= nocc Or ipos1 = 0
                lf_Instr = ipos1
            End If
        Else
            If nocc = 1 Then
                lf_Instr = InStr(startpos, s, ss, c)
            Else ' next lines added for compatibility issues ... 28.4.03
                ' Each further pass starts behind the last hit.
                ipos1 = startpos - Len(ss)
                Do
                    ipos1 = InStr(ipos1 + Len(ss), s, ss, c)
                    occ = occ + 1
                Loop Until occ >= nocc Or ipos1 = 0
                lf_Instr = ipos1
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns Len(s) instead of 0 when ss is missing, so callers can use the result as the end of
    ''' a field without a special case. For example ("abc", ";") gives 3.
    ''' </summary>
    Function lf_InstrS(ByVal s As String, ByVal ss As String, Optional ByVal startpos As Integer = 1) As Long
        'InstrS rechnet immer wie wenn eine nicht vorhandene Zeichenfolge am ende (danach abgeschlossen)
        Dim LastChar As Integer
        If lf_IsEmpty(s) Or lf_IsEmpty(ss) Then Return 0

        LastChar = lf_Instr(s, ss, startpos)
        If LastChar = 0 Then LastChar = Len(s)
        Return (LastChar)

    End Function
    ''' <summary>
    ''' Finds the closing quote at or after startpos, where two adjacent quote characters count as
    ''' an escaped pair. For a"b",1 read from position 2, the quotes sit at 3, 4 and 6. The pair 3-4
    ''' is skipped and 6 is returned. The result is -1 when there is no quote or when more than 999
    ''' pairs are met.
    ''' </summary>
    Function lf_GetEofString(ByVal s As String, ByRef startpos As Long, sdl As String) As Long
        Dim noc, p1, p2 As Long
        noc = 1
        If lf_IsEmpty(s) Then Return -1
        ' -10 means "still searching". Every exit path sets a larger value, and that ends the
        ' loop.
        lf_GetEofString = -10
        Do
            p1 = lf_Instr(s, sdl, startpos, noc)
            p2 = lf_Instr(s, sdl, startpos, noc + 1)
            If p1 = 0 Then ' nix da
                lf_GetEofString = -1
                Exit Do
            ElseIf p2 = 0 Then 'string liegt vor
                lf_GetEofString = p1
                Exit Do
            End If

            If (p2 - p1) = 1 Then 'string liegt vor
                ' Together with the increment at the end of the loop, this moves two occurrences
                ' ahead, past both quotes of the pair.
                noc = noc + 1
            Else
                lf_GetEofString = p1
                Exit Do
            End If

            If noc > 999 Then
                lf_GetEofString = -1 'error
                Exit Do
            End If

            noc = noc + 1
        Loop Until lf_GetEofString > -10

    End Function

    ''' <summary>
    ''' Turns , ; . ( ) into blanks, collapses the blanks and splits the text. It returns the first
    ''' of the longest words, because a tie does not replace the earlier pick. Starting maxlen at -1
    ''' makes sure the first item is taken even when it is empty.
    ''' </summary>
    Function lf_getLongestWord(s As String) As String
        Dim sa() As String
        Dim itemlen As Long
        Dim maxlen As Long
        Dim item As String
        lf_getLongestWord = s
        s = lf_Translate(s, ",;.()", "      ")
        s = lf_RemoveDblspaces(s)
        sa = Split(s, " ")
        maxlen = -1
        For Each item In sa
            itemlen = item.Trim.Length
            If itemlen > maxlen Then
                maxlen = itemlen
                lf_getLongestWord = item.Trim
            End If
        Next
    End Function
    ''' <summary>
    ''' Builds a regex that matches s loosely. Punctuation becomes a gap pattern, and each accented
    ''' letter becomes \w so any spelling of it matches. For "Müller, Hans" the steps are "Müller
    ''' Hans", then "M-ller  Hans", then "M\wller Hans", and finally M\wller[\s\.,():\-;?]*Hans.
    ''' </summary>
    Function lf_getRegExp(s As String) As String
        Dim r As String = "$$X$"
        Dim x As String = ""
        Dim sb As String = "[\s\.,():\-;?]*"

        ' The hyphen is among the characters blanked here, so only the accented letters from the
        ' next step reach the "-" to \w replacement.
        x = lf_Translate(s, ".-,:()?", "          ")
        x = lf_Translate(x, "üöäÜÖÄéàèÉÀÈáéúí", "-----------------")
        x = Replace(x, "-", "\w")
        x = lf_RemoveDblspaces(x).Trim
        x = Replace(x, " ", sb)
        ' The template consists only of the placeholder, so the result is x itself.
        x = Replace(r, "$$X$", x)

        Return x
    End Function
    ''' <summary>
    ''' Splits s into fields. nel is passed by reference: on entry it is the most fields to produce,
    ''' where a negative value means no limit, and on return it holds the number of fields read. The
    ''' last allowed field takes the rest of the string without further parsing. opt letters: T
    ''' trims, U gives upper case, L gives lower case, and U wins over L.
    ''' </summary>
    Function lf_Split(ByVal s As String, ByRef nel As Long, Optional ByVal dl As String = ",", Optional ByVal sdl As String = "", Optional ByVal offsetel As Long = 0, _
       Optional ByVal offsetpos As Long = 0, Optional ByVal opt As String = "") As String()
        ' opt selectors: (can be concatinated. e.g. "TUL")
        ' T=Trim quoted values also
        ' U=UCASE
        ' L=lcase
        Dim tok As String = ""
        Dim items() As String = Nothing
        Dim i, noi, pos1 As Long
        Dim tflag, utflag, ltflag As Boolean
        If lf_IsEmpty(s) Then Return Nothing
        ReDim items(1)
        items(0) = ""
        If Not lf_IsEmpty(opt) Then
            opt = UCase(opt)
            tflag = InStr(1, opt, "T")
            utflag = InStr(1, opt, "U")
            ltflag = InStr(1, opt, "L")
        End If
        Dim ss As String
        ss = s
        pos1 = 1 : noi = 0
        ' offsetpos drops the characters before that position, while offsetel, used further down,
        ' skips whole leading fields.
        If offsetpos > 0 Then ss = Mid(ss, offsetpos)
        ' With a blank as delimiter, runs of blanks act as one separator and the fields are
        ' trimmed.
        If dl = " " Then
            ss = Trim(ss)
            ss = lf_RemoveDblspaces(ss)

        End If

        ' Without a quote character or a field offset, the plain Split is used. Quotes then have
        ' no special meaning and nel becomes the array length.
        If sdl = "" And offsetel = 0 Then
            ' einfaches splitten wenn kein sonderzeichen und kein offset
            If nel < 0 Then
                items = Split(ss, dl)
            Else
                items = Split(ss, dl, nel)
            End If
            nel = UBound(items) + 1
            Return items
        End If

        ' Walks through the fields with lf_GetNextToken until it sets pos1 to -1 or the field
        ' count reaches nel. The skipped leading fields are read but not stored.
        Do
            noi = noi + 1
            If noi <= offsetel Then
                ' noch nicht gefunden
                tok = lf_GetNextToken(ss, tok, pos1, dl, sdl)
            Else
                i = noi - offsetel
                ' The array is resized on every field. It starts with two slots, so this can also
                ' shrink it to the count actually read.
                ReDim Preserve items(i - 1)
                ' When the limit is reached, the rest of the string from pos1 on becomes the last
                ' item, quotes and delimiters included.
                If noi = nel Then
                    If dl = " " Or tflag Then
                        items(i - 1) = Trim(Mid(ss, pos1))
                    Else
                        items(i - 1) = Mid(ss, pos1)
                    End If
                Else
                    tok = lf_GetNextToken(ss, tok, pos1, dl, sdl)
                    If dl = " " Or tflag Then
                        items(i - 1) = Trim(tok)
                    Else
                        items(i - 1) = tok
                    End If
                End If
                If utflag Then
                    items(i - 1) = UCase(items(i - 1))
                ElseIf ltflag Then
                    items(i - 1) = LCase(items(i - 1))
                End If
            End If
        Loop Until pos1 < 0 Or (nel >= 0 And noi >= nel)
        ' noi also counts the fields skipped through offsetel, so nel can be larger than the array
        ' returned.
        nel = noi
        Return items
    End Function

    ''' <summary>
    ''' Splits a file name into a folder, which keeps its trailing backslash, a bare name and an
    ''' extension of at most 3 characters. For example "C:/data/report.txt" gives "C:\data\",
    ''' "report" and "txt". Text without any separator gets a leading backslash, so its folder
    ''' becomes "\".
    ''' </summary>
    Sub lf_SplitFilePath(ff As String, ByRef pfad As String, ByRef fina As String, ByRef art As String)
        'zerlegt Pfadname
        'und Dateiname
        Dim pos, le, bl As Integer
        pfad = "" : fina = "" : art = ""
        If lf_IsEmpty(ff) Then Exit Sub

        Dim ff2 As String
        ff2 = ff
        'zunächst slash und doppeslash
        ff = Replace(ff, "/", "\")
        ' Adds a backslash after a drive colon, then removes the doubled backslash this creates,
        ' so "C:x" and "C:\x" both become "C:\x".
        ff = Replace(ff, ":", ":\")
        ff = Replace(ff, ":\\", ":\")

        If InStr(ff, "\") = 0 Then ff = "\" & ff
        ff = Replace(ff, "\\", "\")
        le = Len(ff)
        If le < 2 Then
            pfad = "" : fina = "" : art = ""
            Exit Sub
        End If

        'von hinten erst den postfix suchen
        bl = 1
        ' Scans from the end. A dot cuts off the extension and shortens ff. The first backslash
        ' reached then sets the name and folder and ends the loop. A dot met further left before
        ' that backslash overwrites the extension again, so "x.tar.gz" gives the name "x" and the
        ' extension "tar".
        pos = le
        Do
            Select Case Mid(ff, pos, 1)
                Case "."
                    art = Mid(ff, pos + 1, 3)
                    ff = Left(ff, pos - 1)
                    bl = 2
            End Select

            Select Case Mid(ff, pos, 1)
                Case "\"
                    ' The name is taken from the text that has already been shortened by the
                    ' extension cut, and is limited to 80 characters.
                    fina = Mid(ff, pos + 1, 80)
                    pfad = Left(ff, pos)
                    bl = 3
            End Select
            pos = pos - 1
        Loop Until bl > 2 Or pos < 1

        ff = ff2

    End Sub

    ''' <summary>
    ''' Splits at the last ':', '\' or '/', dropping the separator from both parts. For example
    ''' "C:\a\b.txt" gives the path "C:\a" and the file "b.txt". Without any separator, the loop
    ''' ends at i = 0, so the path is empty and the file is the whole of s.
    ''' </summary>
    Sub lf_PathName(s As String, ByRef pfad As String, ByRef f As String)
        ' Spezielle for win32 Pfade:
        ' den Filenamen abtrennen, Pfad komplett zurueckliefern
        Dim i As Integer
        If lf_IsEmpty(s) Then
            pfad = ""
            f = ""
            Exit Sub
        End If
        i = 0
        pfad = "" : f = ""
        If Len(s) = 0 Then Exit Sub

        ' s durchsuchen von hinten nach vorne auf : oder auf \
        For i = Len(s) To 1 Step -1
            If Mid(s, i, 1) = ":" Or Mid(s, i, 1) = "\" Or Mid(s, i, 1) = "/" Then
                Exit For
            End If
        Next
        If i > 1 Then pfad = Left(s, i - 1)
        f = Mid(s, i + 1)
    End Sub

    ''' <summary>
    ''' Joins four parts with backslashes and always ends with one. Empty parts leave doubled
    ''' backslashes that the replacements collapse, so ("C:\data", "", "x") gives "C:\data\x\".
    ''' </summary>
    Function lf_CleanPathName(p1 As String, Optional p2 As String = "", Optional p3 As String = "", Optional p4 As String = "") As String
        ' baut aus bis zu 4 Pfadbestaneilen einen einwandreien Pfad zusammen

        lf_CleanPathName = p1 & "\" & p2 & "\" & p3 & "\" & p4 & "\"
        ' Ersetzen der diversen Verhauer bzw. Konvertierung /\ usw...
        lf_CleanPathName = Replace(lf_CleanPathName, "//", "\")
        ' The three passes of "\\" to "\" each shrink a run of backslashes, so even the long runs
        ' left by several empty parts come down to one.
        lf_CleanPathName = Replace(lf_CleanPathName, "/\", "\")
        lf_CleanPathName = Replace(lf_CleanPathName, "\/", "\")
        lf_CleanPathName = Replace(lf_CleanPathName, "\\", "\")
        lf_CleanPathName = Replace(lf_CleanPathName, "\\", "\")
        lf_CleanPathName = Replace(lf_CleanPathName, "\\", "\")

    End Function

    ''' <summary>
    ''' Replaces an extension of up to three characters, or appends one. "report.txt" with "csv"
    ''' gives "report.csv", and with "" gives "report". "archive.json" has a dot five characters
    ''' from the end, so it becomes "archive.json.csv".
    ''' </summary>
    Function lf_ChFileType(ByVal f As String, ByVal ty As String) As String
        Dim s1 As String = ""

        If lf_IsEmpty(f) Then Return s1
        If IsNothing(ty) Then ty = ""
        Dim s As String
        Dim pos As Integer
        Dim c As Integer
        s = Trim(f)
        ty = Trim(ty)
        ' bei kleiner 2 chars geht das nie mit ".xxx"

        If s >= "  " Then
            c = 0
            pos = Len(s)
            Do
                If Mid(s, pos, 1) = "." Then Exit Do
                c = c + 1
                pos = pos - 1
            Loop Until c > 3 Or pos < 1
            If c > 3 Or pos < 1 Then
                If ty > "" Then
                    s1 = s & "." & ty
                Else
                    s1 = s
                End If
            Else
                If ty > "" Then
                    s1 = Left(s, pos) & ty
                Else
                    s1 = Left(s, pos - 1)
                End If
            End If
        End If

        lf_ChFileType = s1
    End Function
    ''' <summary>
    ''' Returns the position of the ")" that matches a "(" expected at p1 + 1. Reading starts at p1
    ''' + 2 with one bracket already open. For "f(a(b)c)" with p1 = 1, the nesting goes 2, then 1,
    ''' then 0 at position 8, so 8 is returned. Without a match, the loop stops only after 10001
    ''' steps, at a position past the text.
    ''' </summary>
    Function lf_MKL(ByVal w As String, ByVal p1 As Long) As Long
        Dim ps2 As Long
        Dim nok As Long
        Dim ch As String
        Dim ml As Long
        If lf_IsEmpty(w) Then
            lf_MKL = 0
        Else
            ps2 = p1 + 1
            nok = 1
            ml = 0
            Do
                ps2 = ps2 + 1
                ml = ml + 1
                ch = Mid(w, ps2, 1)
                If ch = "(" Then nok = nok + 1
                If ch = ")" Then nok = nok - 1
            Loop Until (nok = 0 And ch = ")") Or ml > 10000
            lf_MKL = ps2
        End If
    End Function

    Sub lf_StrSwap(ByRef s1 As String, ByRef s2 As String)
        Dim s As String
        s = s1
        s1 = s2
        s2 = s
    End Sub

    Function lf_In(ByVal pkey As String, ByVal p1 As String, Optional ByVal p2 As String = "", Optional ByVal p3 As String = "", Optional ByVal p4 As String = "", Optional ByVal p5 As String = "") As Boolean
        lf_In = False
        If Not lf_IsEmpty(pkey) Then
            ' An empty pkey is rejected above, so the unused optional arguments, which default to
            ' "", can never produce a match.
            If pkey = p1 Or pkey = p2 Or pkey = p3 Or pkey = p4 Or pkey = p5 Then lf_In = True
        End If
    End Function
    ''' <summary>
    ''' Finds pSKey from pPosition on and returns the whole line that contains it, without its line
    ''' break.
    ''' </summary>
    Function lf_GetNextLine(ByVal pSource As String, pSKey As String, Optional ByVal pPosition As Integer = 1) As String
        Dim keyStart As Integer
        If lf_IsEmpty(pSource) Or lf_IsEmpty(pSKey) Then Return ""
        keyStart = lf_Instr(pSource, pSKey, pPosition)
        If keyStart = 0 Then Return ""
        lf_GetNextLine = lf_getline(pSource, keyStart)
    End Function


    ''' <summary>
    ''' Scans backwards from p, p included, to the nearest CR or LF and returns the position after
    ''' it. Without one it returns 1, since pos1 stays 0. An empty s or a p of 0 gives -1. If p
    ''' itself is a terminator, the next line's start is returned.
    ''' </summary>
    Function lf_GetLineStartPosition(ByVal s As String, ByVal p As Long) As Long
        Dim pos1 As Long
        Dim pos As Long
        lf_GetLineStartPosition = -1
        If lf_IsEmpty(s) Or p = 0 Then Exit Function
        For pos = p To 1 Step -1
            If lf_In(Mid(s, pos, 1), Chr(10), Chr(13)) Then
                pos1 = pos
                Exit For
            End If
        Next
        lf_GetLineStartPosition = pos1 + 1
    End Function
    Function lf_GetLineEndPosition(ByVal s As String, ByVal p As Long) As Long
        ' wird immer auf erstes Zeilenende gemappt. (abhaengig vom Systemtyp/os/effen sortiert kommen
        ' 2 oder eins vor... )
        '     win   unix    mac
        ' 1.  /r/n   /r     /n
        ' 2.  /r     /n        die anziege fuer /n kommt daher das es immer <= aktueller CR/LF pos ist

        Dim pR, pN As Long
        Dim eP As Long
        Dim pos1 As Long
        lf_GetLineEndPosition = -1
        If lf_IsEmpty(s) Or p = 0 Then Exit Function

        ' Both line-break characters are searched for from p. The earlier of the two marks where
        ' the line content ends.
        pN = lf_Instr(s, Chr(10), p) ' suche auf \n 
        pR = lf_Instr(s, Chr(13), p) ' suche auf \r 

        If pN + pR = 0 Then
            ' eof
            eP = Len(s)
        ElseIf pN > 0 And pR > 0 Then
            ' muessen gleich gross sein. hier kann immer nur ein treffer kommen.
            eP = lf_maxL(lf_minL(pN, pR) - 1, 0)
        Else
            eP = lf_maxL(pN + pR - 1, 0)
        End If

        ' Extends the end over up to five following CR or LF characters, so the result points at
        ' the last terminator. For "ab\r\ncd" from p 1, the end is first 2 and then 4. Blank lines
        ' directly after the line are absorbed too. If all five characters are terminators, the
        ' end stays in front of them.
        For pos1 = eP + 1 To eP + 5
            If lf_Substr(s, pos1, 1) <> Chr(10) And lf_Substr(s, pos1, 1) <> Chr(13) Then
                eP = pos1 - 1
                Exit For
            End If
        Next
        lf_GetLineEndPosition = eP

    End Function
    ''' <summary>
    ''' The far-off defaults make sure that optional arguments left out never win the comparison.
    ''' </summary>
    Function lf_maxL(ByVal v1 As Long, ByVal v2 As Long, Optional ByVal v3 As Long = -90000000000, Optional ByVal v4 As Long = -90000000000) As Long
        lf_maxL = v1
        If lf_maxL < v2 Then lf_maxL = v2
        If lf_maxL < v3 Then lf_maxL = v3
        If lf_maxL < v4 Then lf_maxL = v4
    End Function

    Function lf_minL(ByVal v1 As Long, ByVal v2 As Long, Optional ByVal v3 As Long = 90000000000, Optional ByVal v4 As Long = 90000000000) As Long
        lf_minL = v1
        If lf_minL > v2 Then lf_minL = v2
        If lf_minL > v3 Then lf_minL = v3
        If lf_minL > v4 Then lf_minL = v4
    End Function


    Function lf_RemoveLine(ByVal s As String, ByVal p As Long) As String
        Dim sb As Long = 1
        lf_RemoveLine = s
        If lf_IsEmpty(s) Or p = 0 Then Exit Function
        sb = lf_GetLineStartPosition(s, p)
        Dim ee As Long = lf_GetLineEndPosition(s, p)
        ' The line is removed together with its terminators. A line whose start is not before its
        ' end, such as one character at the very end of the text, is left in place.
        If sb < ee And sb > 0 Then
            lf_RemoveLine = lf_RemoveBlock(s, sb, ee)
        Else
            Exit Function
        End If
    End Function

    Function lf_RemoveBlock(ByVal s As String, ByVal startpos As Long, ByVal endpos As Long) As String
        lf_RemoveBlock = lf_ReplaceBlock(s, startpos, endpos, "")
    End Function

    ''' <summary>
    ''' Returns the line around p without the trailing CR and LF. For "ab\r\ncd" with p 5, the start
    ''' is 5, the end is 6, and the result is "cd".
    ''' </summary>
    Function lf_getline(ByVal s As String, ByVal p As Long) As String
        Dim sb, eb As Long
        Dim ss As String
        lf_getline = ""
        If lf_IsEmpty(s) Or p = 0 Then Exit Function
        ss = s
        sb = lf_GetLineStartPosition(ss, p)
        eb = lf_GetLineEndPosition(ss, p)
        lf_getline = lf_RtrimSet(lf_GetSubstr(ss, sb, eb), Chr(10) & Chr(13))
    End Function

    ''' <summary>
    ''' Iterator form of lf_getline. After each call p points at the next line, or is -1 after the
    ''' last one. Callers loop while p &gt; 0. For "ab\ncd" starting at 1, the first call gives "ab"
    ''' and sets p to 4, and the second gives "cd" and sets p to -1.
    ''' </summary>
    Sub lf_GetCurrentLine(ByVal s As String, ByRef p As Long, ByRef l As String)
        Dim sb, eb As Long
        If lf_IsEmpty(s) Then Exit Sub
        sb = lf_GetLineStartPosition(s, p)
        eb = lf_GetLineEndPosition(s, p) ' pos für Zeilenterminatoren kommt dazu.
        If sb > eb Then eb = sb
        l = lf_RtrimSet(lf_GetSubstr(s, sb, eb), Chr(10) & Chr(13))
        If eb < Len(s) Then
            p = eb + 1
        Else
            p = -1
        End If
    End Sub

    Function lf_DirPath(ByVal dir As String) As DirectoryInfo
        ' Required: Imports System.IO
        If Directory.Exists(dir) Then Return New DirectoryInfo(dir)
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first directory in list order that exists. An empty list or no existing
    ''' directory gives Nothing.
    ''' </summary>
    Function lf_locatedir(dirlist As List(Of String)) As DirectoryInfo
        ' Loop thru the directories to find the path.
        Dim path As DirectoryInfo = Nothing
        For Each p As String In dirlist
            path = lf_DirPath(p)
            ' If found exit the loop
            If Not path Is Nothing Then Exit For
        Next
        Return path
    End Function

    ''' <summary>
    ''' Depth-first search by name, ignoring case, starting with the root itself. Each child is
    ''' compared and then searched fully before the next sibling, so a deep match under an early
    ''' child wins over a later sibling. A directory that cannot be listed is logged and only ends
    ''' that branch.
    ''' </summary>
    Function lf_DoRecursiveDirectorySearch(ByVal DirPath As String, ByVal dirname As String) As DirectoryInfo

        Try

            Dim rootDir As New DirectoryInfo(DirPath)
            Dim ReturnDir As DirectoryInfo = Nothing
            Dim directories() As FileSystemInfo
            Dim d As DirectoryInfo
            Dim i As Integer

            dirname = dirname.Trim.ToLower
            ' Is this the directory we're looking for?

            If rootDir.Name.Equals(dirname, StringComparison.CurrentCultureIgnoreCase) Then
                Return rootDir
            End If
            Try
                ' If not, get all subdirectories
                directories = rootDir.GetDirectories()
            Catch ex As Exception
                ' This can occur because of limited permissions at the root directory level, so handle it and display a message if you want.
                log4.Error("Error getting directories in " & DirPath & ": " & ex.Message)
                Return Nothing
            End Try
            ' Now, loop through those subdirectories
            For i = 0 To directories.Length - 1

                d = CType(directories(i), DirectoryInfo)

                ' Is this subdirectory the one we want?
                If d.Name.Equals(dirname, StringComparison.CurrentCultureIgnoreCase) Then
                    Return d
                End If

                ' no, keep checking recursively
                If Not d Is Nothing Then
                    ' Nothing from the recursive call only means "not below this child", and the
                    ' loop goes on with the next sibling.
                    ReturnDir = lf_DoRecursiveDirectorySearch(d.FullName, dirname)
                    If Not ReturnDir Is Nothing Then
                        Return ReturnDir
                    End If
                End If
            Next
            Return Nothing
        Catch ex As Exception
            log4.Error("Error in lf_DoRecursiveDirectorySearch: " & ex.Message)
            MsgBox(ex.Message)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Checks the files of the current directory before descending into subdirectories one by one.
    ''' A file listing that fails ends that branch silently. A failing subdirectory listing goes to
    ''' the outer handler, which shows a message box.
    ''' </summary>
    Function lf_DoRecursiveFileSearch(ByVal DirPath As String, ByVal filename As String) As FileInfo

        Try

            Dim rootDir As New DirectoryInfo(DirPath)
            Dim ReturnFile As FileInfo = Nothing
            Dim dirs() As FileSystemInfo
            Dim files() As FileSystemInfo
            Dim i As Integer
            Dim thisfile As FileInfo

            filename = filename.Trim.ToLower

            ' Is this the file we're looking for?
            Try
                files = rootDir.GetFiles()
            Catch ex As Exception
                ' This can occur because of limited permissions at the root directory level, so handle it and display a message if you want.
                Return Nothing
            End Try
            For i = 0 To files.Length - 1
                thisfile = CType(files(i), FileInfo)

                If thisfile.Name.Equals(filename, StringComparison.CurrentCultureIgnoreCase) Then
                    Return thisfile
                End If
            Next
            ' If not, get all subdirectories
            dirs = rootDir.GetDirectories()
            ' Now, loop through those subdirectories
            For Each d As DirectoryInfo In dirs

                ' no, keep checking recursively
                ReturnFile = lf_DoRecursiveFileSearch(d.FullName, filename)
                If Not ReturnFile Is Nothing Then
                    Return ReturnFile
                End If
            Next
            Return Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' The arguments are only read, even though they are declared by reference.
    ''' </summary>
    Function lf_match(ByRef s As String, ByRef p As String, Optional ByRef ignorecaseflag As Boolean = False) As Boolean
        If ignorecaseflag = True Then
            lf_match = System.Text.RegularExpressions.Regex.IsMatch(s, p, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Else
            lf_match = System.Text.RegularExpressions.Regex.IsMatch(s, p)
        End If
    End Function

    ''' <summary>
    ''' r may use .NET substitutions such as $1 for captured groups.
    ''' </summary>
    Function lf_replaceRegExp(ByVal s As String, p As String, r As String, Optional ByVal ignorecaseflag As Boolean = False) As String
        If ignorecaseflag = True Then
            lf_replaceRegExp = System.Text.RegularExpressions.Regex.Replace(s, p, r, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Else
            lf_replaceRegExp = System.Text.RegularExpressions.Regex.Replace(s, p, r)
        End If
    End Function
    ''' <summary>
    ''' Replaces pKey while trying to keep the column layout. Equal lengths are a plain Replace. A
    ''' shorter replacement is padded with blanks to the key length. A longer one overwrites as many
    ''' characters as it has, starting at the key, so "ab KEY   cd" with "VALUE" becomes "ab VALUE
    ''' cd" at the same length.
    ''' </summary>
    Function lf_ReplaceFix(ByVal pString As String, pKey As String, pRString As String) As String
        '-- pRString und Len(pKey) müssen gleichgross sein
        '-- je nach fall wird entweder blanks angefügt oder Ersetzen bzw gekürzt.
        lf_ReplaceFix = pString
        If lf_IsEmpty(pString) Then Exit Function

        Dim spos, lkey, lrpl, epos As Integer

        ' lf_Instr uses the Text compare, so the key is found regardless of case.
        spos = lf_Instr(pString, pKey)
        If spos <= 0 Then Exit Function ' fertig, nix mehr zum tun
        lkey = Len(pKey)
        lrpl = Len(pRString)
        epos = spos + lrpl - 1
        Dim s1 As String
        Dim x1 As String
        Dim s3 As String
        If lrpl = lkey Then
            lf_ReplaceFix = Replace(pString, pKey, pRString)
            Exit Function
        ElseIf lrpl > lkey Then
            lf_ReplaceFix = pString
            Dim a As Integer = 0

            Do
                s1 = lf_GetSubstr(lf_ReplaceFix, spos, epos)
                x1 = ""
                ' CR /LF müssen zurückbehalten werden !
                If lf_Instr(s1, Chr(13)) > 0 Then x1 = x1 & Chr(13)
                If InStr(s1, Chr(10)) > 0 Then x1 = x1 & Chr(10)
                s3 = lf_Substr(lf_ReplaceFix, 1, spos - 1)
                lf_ReplaceFix = s3 & pRString & x1 & lf_Substr(lf_ReplaceFix, epos + 1)
                spos = lf_Instr(lf_ReplaceFix, pKey)
                lkey = Len(pKey)
                epos = spos + lrpl - 1
                ' Each pass searches again from the start of the string, and the counter caps the
                ' work at 10000 passes.
                spos = lf_Instr(lf_ReplaceFix, pKey)
                a = a + 1
            Loop Until spos = 0 Or a > 9999

        ElseIf lrpl < lkey Then
            If lrpl = 0 Then
                lf_ReplaceFix = Replace(pString, pKey, lf_Rpad(" ", lkey))
            Else
                lf_ReplaceFix = Replace(pString, pKey, lf_Rpad(pRString, lkey))
            End If

            Exit Function

        End If

    End Function

    ''' <summary>
    ''' Returns the whole text of the first match at index 0, followed by the capture groups of
    ''' every match in order. Group 0 of later matches is not included. For "ABC" and "^(A)(B)(C)$"
    ''' the result is {"ABC", "A", "B", "C"}. With no match the result is Nothing. Ignore-case and
    ''' multiline are on by default.
    ''' </summary>
    Function lf_matches(ByVal s As String, p As String, Optional ByVal ignorecaseflag As Boolean = True, Optional ByVal multilineflag As Boolean = True) As String()
        Dim i, j As Integer
        Dim lastresultel As Long
        Dim m As System.Text.RegularExpressions.Match
        Dim ms As System.Text.RegularExpressions.MatchCollection
        Dim g As System.Text.RegularExpressions.Group
        Dim r As System.Text.RegularExpressions.Regex
        Dim result() As String = Nothing
        ' Builds the option set from the two flags. Multiline lets ^ and $ match at every line
        ' break.
        If ignorecaseflag And multilineflag Then
            r = New System.Text.RegularExpressions.Regex(p, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Multiline)
        ElseIf ignorecaseflag Then
            r = New System.Text.RegularExpressions.Regex(p, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ElseIf multilineflag Then
            r = New System.Text.RegularExpressions.Regex(p, System.Text.RegularExpressions.RegexOptions.Multiline)
        Else
            r = New System.Text.RegularExpressions.Regex(p)
        End If

        ms = r.Matches(s)
        ReDim result(0)
        lastresultel = 0
        If ms.Count > 0 Then
            For i = 0 To ms.Count - 1
                m = ms.Item(i)
                If m.Success Then
                    If i = 0 Then
                        result(lastresultel) = m.Groups(0).Value
                        lastresultel = lastresultel + 1
                    End If
                    For j = 1 To m.Groups.Count - 1
                        g = m.Groups(j)
                        ReDim Preserve result(lastresultel)
                        result(lastresultel) = g.Value
                        lastresultel = lastresultel + 1
                    Next
                End If
            Next
            If lastresultel > 0 Then
                Return result
            End If
        End If
        Return Nothing
    End Function
    Function lf_NVL(ByVal s1 As String, s2 As String) As String
        If lf_IsEmpty(s1) Then
            Return s2
        Else
            Return s1
        End If
    End Function
    ''' <summary>
    ''' Tells whether pPosition lies inside a block. That is the case when the last start tag in the
    ''' first pPosition characters comes after the last end tag there. For "a&lt;bc" with "&lt;" and
    ''' "&gt;" at position 4, the start is at 2 and no end exists, so the answer is True.
    ''' </summary>
    Function lf_IsWithin(ByVal pSource As String, pPosition As Integer, pBlockStartTag As String, pBlockEndTag As String) As Boolean
        '-- wird innerhalb von Block geparst ??
        ' e.g.  block begin und end <> ...
        lf_IsWithin = False
        If lf_IsEmpty(pSource) Or lf_IsEmpty(pBlockStartTag) Or lf_IsEmpty(pBlockEndTag) Then Return False

        Dim blockstart, blockend As Integer
        Dim tmpstring As String
        tmpstring = lf_Left(pSource, pPosition)
        ' -1 makes lf_Instr search backwards from the end of the cut text, so the last occurrence
        ' of each tag is compared.
        blockstart = lf_Instr(tmpstring, pBlockStartTag, -1)
        blockend = lf_Instr(tmpstring, pBlockEndTag, -1)
        If blockstart > 0 And blockend < blockstart Then
            lf_IsWithin = True
            ' new_pos=start+ block-end+2-1
            ' e.g. start=10  blockend=2  new_pos=10+2+2 -1  = 13
        Else
            blockstart = 0
        End If
        pPosition = blockstart + 5
    End Function

    Sub lf_getCmdInfo(cmd As String, ByRef cmdkey As String, ByRef cmdvalue As String)
        cmdkey = ""
        cmdvalue = ""
        If lf_IsEmpty(cmd) Then Exit Sub
        ' Splits at the first "=", so the value may contain more of them. " mode = fast " gives
        ' "mode" and "fast". Without an "=", both outputs stay empty.
        Dim l As Long = lf_Instr(cmd, "=", 1)
        If l > 0 Then
            cmdkey = Trim(Left(cmd, l - 1))
            cmdvalue = Trim(lf_Substr(cmd, l + 1))
        End If
    End Sub
    Function lf_AllUpperCase(ByVal stringToCheck As String) As Boolean
        ' The comparison is binary and exact, so text without letters, such as "123" or "", counts
        ' as both all upper and all lower case.
        Return (StrComp(stringToCheck, UCase(stringToCheck), CompareMethod.Binary) = 0)
    End Function
    Function lf_AllLowerCase(ByVal stringToCheck As String) As Boolean
        Return (StrComp(stringToCheck, LCase(stringToCheck), CompareMethod.Binary) = 0)
    End Function
    Function lf_FirstUpperCase(ByVal stringToCheck As String) As Boolean
        ' Tests the first non-blank character. An empty or all-blank text gives "", which counts
        ' as upper case.
        Return (lf_AllUpperCase(lf_Left(stringToCheck.Trim, 1)))
    End Function
    Function lf_FirstLowerCase(ByVal stringToCheck As String) As Boolean
        Return (lf_AllLowerCase(lf_Left(stringToCheck.Trim, 1)))
    End Function
    ''' <summary>
    ''' Folder of the assembly that started the process, which is not necessarily the current
    ''' working directory.
    ''' </summary>
    Function lf_GetApplicationFolderName() As String
        ' required : Imports System.Reflection, Imports System.IO
        Return New System.IO.FileInfo(Assembly.GetEntryAssembly().Location).DirectoryName
    End Function

    Sub lf_WriteBytesToFile(b() As Byte, f As String)
        ' binary og bitmap bytes to file
        File.WriteAllBytes(f, b)
    End Sub
    Function lf_GetBytesFromFile(f As String) As Byte()
        ' bits to array(of byte) to file
        Return File.ReadAllBytes(f)
    End Function

    ''' <summary>
    ''' CopyTo reads from the stream's current position, so a stream that has just been written must
    ''' be rewound first, or the file comes out short or empty.
    ''' </summary>
    Sub lf_WriteMemoryStreamToFile(ms As MemoryStream, f As String)
        Using file1 As FileStream = New FileStream(f, FileMode.Create)
            ms.CopyTo(file1)
            file1.Flush()
        End Using

    End Sub

    ''' <summary>
    ''' FileMode.Create overwrites an existing file.
    ''' </summary>
    Sub lf_SerObject(o As Object, f As String)
        ' serialze object to file
        Using fs As FileStream = New FileStream(f, FileMode.Create)

            Dim formatter As BinaryFormatter = New BinaryFormatter()
            formatter.Serialize(fs, o)
        End Using

    End Sub
    ''' <summary>
    ''' The file must already exist because of FileMode.Open. Each type named in the stream passes
    ''' through CacheTypesBinder before any object is built.
    ''' </summary>
    Function lf_DeSerObject(f As String) As Object
        ' de-serialze object from file; only the types of the cached index are made
        Using fs As FileStream = New FileStream(f, FileMode.Open)

            Dim formatter As BinaryFormatter = New BinaryFormatter() With {.Binder = New CacheTypesBinder}
            Dim o As Object

            o = formatter.Deserialize(fs)

            Return o
        End Using
    End Function

    ''' <summary>
    ''' Binds only strings, integers and the generic lists and dictionaries of them that
    ''' lf_SerObject writes for the full-text index; a file naming any other type is refused.
    ''' </summary>
    Private Class CacheTypesBinder
        Inherits SerializationBinder

        ''' <summary>
        ''' Resolves the type with throwOnError set, so an unknown name fails at once. A type that
        ''' can be found but is not on the list raises a SerializationException.
        ''' </summary>
        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            Dim t As Type = Type.GetType(typeName & ", " & assemblyName, True)
            If Not isCacheType(t) Then Throw New SerializationException("Type not allowed in cache: " & typeName)
            Return t
        End Function

        ''' <summary>
        ''' Checks generic types recursively through their arguments. Dictionary(Of String, List(Of
        ''' Int32)) passes because Dictionary, String, List and Int32 all pass. The default String
        ''' comparer is allowed because a Dictionary stores its comparer along with its entries, and
        ''' KeyValuePair covers the stored pairs.
        ''' </summary>
        Private Shared Function isCacheType(t As Type) As Boolean
            If t Is EqualityComparer(Of String).Default.GetType Then Return True
            If t.IsGenericType Then
                Return {GetType(Dictionary(Of ,)), GetType(List(Of )), GetType(KeyValuePair(Of ,))}.Contains(t.GetGenericTypeDefinition) AndAlso
                    t.GetGenericArguments.All(AddressOf isCacheType)
            End If
            Return t Is GetType(String) OrElse t Is GetType(Int32)
        End Function
    End Class

    Function lf_WildcardToRegex(pattern As String) As String
        ' Escapes everything, then turns the escaped * and ? back into wildcards. For example
        ' "*.txt" becomes ^.*\.txt$ and matches the whole name only.
        Return "^" & System.Text.RegularExpressions.Regex.Escape(pattern).Replace("\*", ".*").Replace("\?", ".") & "$"
    End Function

    ''' <summary>
    ''' Expands only the two exact lower-case tokens %userprofile% and %programdata%. Any other
    ''' spelling or variable is left as it is.
    ''' </summary>
    Function lf_CompletePath(p As String) As String
        Dim s As String
        s = Environment.GetEnvironmentVariable("userprofile")
        p = p.Replace("%userprofile%", s)
        s = Environment.GetEnvironmentVariable("programdata")
        p = p.Replace("%programdata%", s)

        Return p
    End Function

    Function lf_GetFullName(f As String) As String
        ' A relative name is resolved against the current working directory.
        Dim fi As New IO.FileInfo(f)
        Return fi.FullName
    End Function
    ''' <summary>
    ''' Searches in this order: the name with its tokens expanded; %programdata%\[appname\]name; the
    ''' name unexpanded, relative to the working directory; %userprofile%\local\[appname\]name. If
    ''' none of these exists, the caller's original string is returned unchanged, so a missing file
    ''' only shows up when it is opened.
    ''' </summary>
    Function lf_LocateFile(ByVal f As String, Optional appname As String = "") As String
        Dim ts, fol, r As String
        ts = f
        f = lf_CompletePath(f)
        If System.IO.File.Exists(f) Then
            r = lf_GetFullName(f)
            Return r
        Else
            ' standard windows folders durchsuchem
            If lf_IsEmpty(appname) Then
                fol = lf_CompletePath("%programdata%\" & ts)
            Else
                fol = lf_CompletePath("%programdata%\" & appname & "\" & ts)
            End If
            Dim fi As New IO.FileInfo(fol)

            If fi.Exists Then
                Return fi.FullName ' vollqualifizierten dateinamen zurückliefern
            End If
            ' probier exe Dir, kann eine devel umgebung sein
            fi = New IO.FileInfo(ts)
            If fi.Exists Then
                Return fi.FullName
            End If
            ' standard windows folders durchsuchem
            If lf_IsEmpty(appname) Then
                fol = lf_CompletePath("%userprofile%\local\" & ts)
            Else
                fol = lf_CompletePath("%userprofile%\local\" & appname & "\" & ts)
            End If
            fi = New IO.FileInfo(fol)

            If fi.Exists Then
                Return fi.FullName ' vollqualifizierten dateinamen zurückliefern
            End If
        End If

        ' letzter strohahm:  da ein options file muss da sein
        Return ts
    End Function


End Module
End Namespace
