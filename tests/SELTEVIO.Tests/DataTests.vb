Imports SELTEVIO

Public Class DataTests
    ''' <summary>
    ''' xUnit creates a new instance of the class for each Fact, so TestApp.MainWindow runs before
    ''' every test body.
    ''' </summary>
    Private ReadOnly f As FEForma1 = TestApp.MainWindow()

    <Fact>
    Public Sub Lookups_NumberedTableCompositeKeyAndStammQuery()
        Assert.Equal("IV", StartMain.PiDB.BluetezeitenProperty.GetValue(2, "BKurz"))
        Assert.Equal("europäisch", StartMain.PiDB.ArealBildungProperty.GetValue(1))
        ' The composite key is given here as one string with a slash, and on the next line as an
        ' array of its two parts.
        Assert.Equal("Lichtpflanze", StartMain.PiDB.ZeigerwerteWertigkeitenProperty.GetValue("1/8"))
        Assert.Equal("stickstoffreich", StartMain.PiDB.ZeigerwerteWertigkeitenProperty.GetValue({"3", "8"}))
        ' GetValueList gives every value of that column for ID 7, in order, and here that is two
        ' values.
        Assert.Equal({"4", "5"}, StartMain.PiDB.StammPflanzensystemBluetezeitenProperty.GetValueList(7, "Blütezeiten").ToArray)
        Assert.Equal("In Nordamerika eingebürgert", StartMain.PiDB.StammPflanzensystemArealbildungProperty.GetValue(3, "Text"))
        ' An ID with no rows gives an empty list, not Nothing.
        Assert.Empty(StartMain.PiDB.StammPflanzensystemSchutzProperty.GetRecordList(3))
        ' An ID far above the row count, as deleted rows leave.
        Assert.Equal("sehr selten", StartMain.PiDB.HaeufigkeitenProperty.GetValue(20))
        ' Tables whose Fill method has not run are skipped.
        Call New PlantInfoDB().Dispose()
    End Sub

    <Fact>
    Public Sub SpeciesText_FillsTheTemplateWithItsLookups()
        ' The species is built from its ID alone, and its text is RTF, so the asserts look for
        ' fragments rather than whole lines.
        Dim si As New SpecInfo(7)
        Dim t As String = si.SpecTextProperty
        Assert.StartsWith("{\rtf1", t)
        Assert.Contains("Arnica montana L.", t)
        Assert.Contains("Asteraceae", t)
        ' RTF writes ü as the escape \'fc, so it is turned back into ü before the search.
        Assert.Contains("Blütezeit: VI, VII", t.Replace("\'fc", "ü"))
        Assert.Contains("Licht: Halblichtpflanze; Stickstoff: mäßig stickstoffarm", t)
        Assert.Contains("Bundesartenschutzverordnung: besonders geschützt; Rote Liste: gefährdet", t)
        Assert.Contains("Häufigkeiten: selten", t)
        Assert.Contains("Lebensformen: Hemikryptophyt", t)
        Assert.DoesNotContain("$$", t)
        ' Only the file names are compared, so the path of the picture folder does not affect the
        ' result.
        Assert.Equal({"arnica_montana_1.jpg"}, si.BildListeProperty.Select(Function(b) b.Name).ToArray)
    End Sub

    <Fact>
    Public Sub GenusText_FillsTheTemplate()
        Dim gi As New GenusInfo(11)
        Dim t As String = gi.GenusTextProperty
        Assert.Equal("Rosa", gi.LNameProperty)
        Assert.Contains("Rosa L. ", t)
        Assert.Contains("Rose - Rosaceae", t)
        Assert.Contains("Synonyme: Rhodon Mill. ", t)
        Assert.Contains("Vorkommen: Gebüsche und Waldränder", t)
        Assert.DoesNotContain("$$", t)
    End Sub

    <Fact>
    Public Sub FailingQuery_SetsErrorFlagAndMessageWithoutThrowing()
        Dim db As New DBUtil(StartMain.ConnFlora)
        ' With StopOnErrFlagProperty off, each failing call below returns an empty result, or
        ' Nothing for the scalar, and sets ErrorFlagProperty instead of throwing.
        db.StopOnErrFlagProperty = False
        Assert.Equal(0, db.GetStringRecordList("SELECT * FROM NoSuchTable", Nothing).Count)
        Assert.True(db.ErrorFlagProperty)
        Assert.Contains("NoSuchTable", db.MsgProperty)
        Assert.Null(db.GetStringScalar("SELECT NoSuchColumn FROM Abb"))
        Assert.True(db.ErrorFlagProperty)
        Assert.Empty(db.GetStringList("SELECT * FROM NoSuchTable"))
        Assert.True(db.ErrorFlagProperty)
        Assert.Empty(db.GetStringRecord("SELECT * FROM NoSuchTable", {"ID"}))
        Assert.True(db.ErrorFlagProperty)
        Assert.Empty(db.GetObjectRecord("SELECT * FROM NoSuchTable", {"ID"}))
        Assert.True(db.ErrorFlagProperty)
        ' The two-argument DBSQL constructor runs its query at once, because the error flag is
        ' already set here without any load call.
        Dim dq As New DBSQL(StartMain.ConnFlora, "SELECT * FROM NoSuchTable")
        Assert.True(dq.ErrorFlagProperty)
        Assert.Contains("NoSuchTable", dq.ErrorMessageProperty)
        Assert.Equal(0, dq.DvSQLProperty.Count)
    End Sub

    <Fact>
    Public Sub MissingDatabase_StopsTheStart()
        ' The folder name is unique and ends like the real data folder, and only
        ' BratatorFitschen.mdb is copied into it, so Fachbegriffe.mdb is absent.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "seltevio-db-" & Guid.NewGuid.ToString("N"), "Bratator Fitschen")
        Directory.CreateDirectory(dir)
        File.Copy(Path.Combine(StartMain.Sett.PRGDir, "BratatorFitschen.mdb"), Path.Combine(dir, "BratatorFitschen.mdb"))
        ' The ini file goes one level up, where the working directory is set below. PRGDIR points
        ' at the new folder, while the picture folders stay the real ones.
        File.WriteAllText(Path.Combine(dir, "..", "SELTEVIO.ini"), "PRGDIR=" & dir & vbLf & "ARTENBILDER=" & StartMain.Sett.ArtBildDir & vbLf &
                          "BESTIMMUNGSBILDER=" & StartMain.Sett.BestBildDir & vbLf & "RES=Resources" & vbLf & "GENUSTPL=g" & vbLf & "SPECTPL=s" & vbLf & "INFOTPL=i" & vbLf)
        ' The shared state of StartMain is saved here and restored in Finally, so that later tests
        ' see the real settings and connection.
        Dim sett As Setting = StartMain.Sett
        Dim conn = StartMain.ConnFachbegriffe
        Dim cwd As String = Environment.CurrentDirectory
        Try
            Environment.CurrentDirectory = Path.Combine(dir, "..")
            StartMain.Sett = New Setting
            ' The settings pass their database check with only BratatorFitschen.mdb present. The
            ' missing Fachbegriffe.mdb shows up only when InitConnection opens its connection,
            ' which throws FileNotFoundException.
            Assert.True(StartMain.Sett.DBStatusOk)
            Dim ex = Assert.Throws(Of FileNotFoundException)(Sub() StartMain.InitConnection())
            Assert.Contains("Fachbegriffe.mdb", ex.Message)
        Finally
            Environment.CurrentDirectory = cwd
            StartMain.Sett = sett
            StartMain.ConnFachbegriffe = conn
        End Try
    End Sub
End Class
