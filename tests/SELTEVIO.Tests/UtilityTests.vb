Imports LfUtilities

Public Class UtilityTests

    <Fact>
    Public Sub Strings_NthOccurrenceTokensSplitAndRepeat()
        ' Finds the second backslash at 4, counted from 1; a start of -1 gives the same result.
        Assert.Equal(4, LFUtil.lf_Instr("a\b\c\d", "\", 1, 2))
        Assert.Equal(4, LFUtil.lf_Instr("a\b\c\d", "\", -1, 2))
        ' An opening quote that is never closed takes the rest of the line.
        Dim tok As String = ""
        Dim pos As Long = 1
        Assert.Equal("a,b", LFUtil.lf_GetNextToken("""a,b", tok, pos))
        ' After the last token, pos is set to -1.
        Assert.Equal(-1, pos)
        Dim n As Long = -1
        ' With n = -1 every field is split; the quote character keeps "C,D" together and is
        ' stripped; the final 1 drops the first field.
        Assert.Equal({"AA", "C,D", "1"}, LFUtil.lf_Split("AA,""C,D"",1", n, ",", """"))
        n = 3
        Assert.Equal({"C,D", "1"}, LFUtil.lf_Split("AA,""C,D"",1", n, ",", """", 1))
        Assert.Equal("abab", LFUtil.lf_Repeat("ab", 2))
    End Sub

    <Fact>
    Public Sub Files_LocateDirOverwriteAndIndexCache()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "seltevio-util-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        ' The first folder in the list that exists is returned.
        Assert.Equal(dir, LFUtil.lf_locatedir(New List(Of String) From {Path.Combine(dir, "none"), dir}).FullName)
        Dim f As String = Path.Combine(dir, "ftidx.dat")
        File.WriteAllText(f, "0123456789")
        LFUtil.lf_WriteMemoryStreamToFile(New MemoryStream(New Byte() {65, 66}), f)
        ' The write overwrites the file, so none of the old ten characters remain.
        Assert.Equal("AB", File.ReadAllText(f))
        LFUtil.lf_SerObject(New Dictionary(Of String, List(Of Int32)) From {{"ROSE", New List(Of Int32) From {12, 13}}}, f)
        ' The dictionary survives the serialize and deserialize round trip unchanged.
        Assert.Equal({12, 13}, CType(LFUtil.lf_DeSerObject(f), Dictionary(Of String, List(Of Int32)))("ROSE"))
        ' The cache is read back only as the index's own types.
        LFUtil.lf_SerObject(New Version(1, 2), f)
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() LFUtil.lf_DeSerObject(f))
    End Sub
End Class
