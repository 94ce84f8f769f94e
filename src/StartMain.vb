' Starts the program and keeps its shared state in public module fields. Main installs a
' thread-exception handler, creates the data folders, splits the command line into genus and
' species, builds the logger and settings, and opens five Jet .mdb databases when the settings
' allow. It then loads the private font and the plant data objects and passes the search terms to
' FEForma1. Members that read Sett or the connections depend on Main having set them. The rest are
' helpers for the clipboard, text conversion, external processes and an RTF legend of
' abbreviations, and ExitApplication ends the run.
Imports System.Data.OleDb
Imports System.Drawing.Text
Imports System.IO.Directory
Imports System.Reflection
Imports System.Windows.Forms
Imports LfUtilities
Imports log4net

Module StartMain

    ''' <summary>
    ''' Main creates both folders when they are missing; PrgDataDir also holds the full-text cache
    ''' files that ExitApplication deletes when DeleteCache is set.
    ''' </summary>
    Public PrgDataDir As String = lf_CompletePath("%programdata%\GUIBRATATOR")
    Public UserDataDir As String = lf_CompletePath("%userprofile%\AppData\Roaming\SELTEVIO")
    ''' <summary>
    ''' Main adds BOTANICA.TTF from Sett.PRGDir through addFont; GetBotanicaFont uses the first
    ''' family, so the file must be added before that call.
    ''' </summary>
    Public BotanicaFont As New PrivateFontCollection
    Public CmdLineArgs As New List(Of String)
    Public MinWordLength As Integer = 3
    Public Sett As Setting
    Public Pi As PlantIndex
    Public PiDB As PlantInfoDB
    Public Gl As Glossary
    Public Bb As Bestimmungsbilder
    Public Log As Logger

    ''' <summary>
    ''' InitConnection fills each string and connection pair; both stay Nothing when Main skips that
    ''' call because DBStatusOk is false.
    ''' </summary>
    Public ConnStrFachbegriffe As String
    Public ConnFachbegriffe As System.Data.OleDb.OleDbConnection
    Public ConnStrAbbildungen As String
    Public ConnAbbildungen As System.Data.OleDb.OleDbConnection
    Public ConnStrFlora As String
    Public ConnFlora As System.Data.OleDb.OleDbConnection
    Public ConnStrAnmerkungen As String
    Public ConnAnmerkungen As System.Data.OleDb.OleDbConnection
    Public ConnStrLiteratur As String
    Public ConnLiteratur As System.Data.OleDb.OleDbConnection

    Public CmdSearchGenus As String
    Public CmdSearchSpecies As String
    Public LastPictLocation As Point
    Public Fulltxtidx As FullTextIndex
    Public Stopwords As List(Of String)
    Public PrdVersion As String
    Private ReadOnly log4 As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private Sub addFont(fontpath As String)
        BotanicaFont.AddFontFile(fontpath)
    End Sub

    Private Sub setVersion()
        Dim appv = My.Application.Info.Version
    End Sub

    ''' <summary>
    ''' Builds a font from the first family of BotanicaFont with the size, style and unit of
    ''' currentFont, so only the face changes; if no font file was added, Families is empty and
    ''' indexing it throws.
    ''' </summary>
    Public Function GetBotanicaFont(currentFont As Font) As Font
        Dim ffs As FontFamily() = BotanicaFont.Families
        GetBotanicaFont = New Font(ffs(0), currentFont.Size, currentFont.Style, currentFont.Unit)
    End Function

    Public Function GetClip() As String
        GetClip = Clipboard.GetText()
    End Function

    Public Sub SetClip(t As String)
        Clipboard.SetText(t)
    End Sub

    ''' <summary>
    ''' Each umlaut becomes its two-letter spelling and each accented e a plain e of the same case,
    ''' e.g. "Größe" becomes "Groesse".
    ''' </summary>
    Public Function ConvertUmlaute(ByVal t As String) As String
        ' Only these ten letters are mapped, and ß and other accents pass through unchanged, so
        ' "Größe" gives "Groeße".
        t = Replace(t, "ö", "oe")
        t = Replace(t, "ä", "ae")
        t = Replace(t, "ü", "ue")
        t = Replace(t, "Ö", "Oe")
        t = Replace(t, "Ä", "Ae")
        t = Replace(t, "Ü", "Ue")
        t = Replace(t, "È", "E")
        t = Replace(t, "è", "e")
        t = Replace(t, "é", "e")
        t = Replace(t, "É", "E")

        Return t
    End Function

    ''' <summary>
    ''' Builds one connection string per .mdb file in Sett.PRGDir and opens a connection on each;
    ''' Main calls it only when DBStatusOk is true.
    ''' </summary>
    Public Sub InitConnection()
        Dim fn As String
        Dim ConnStr As String
        ' The $$DS$ placeholder is replaced by each full path; for example, PRGDir C:\Prg gives
        ' Data Source='C:\Prg\Fachbegriffe.mdb'.
        ConnStr = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source='$$DS$';"

        fn = System.IO.Path.Combine(Sett.PRGDir, "Fachbegriffe.mdb")
        ConnStrFachbegriffe = Replace(ConnStr, "$$DS$", fn)
        ConnFachbegriffe = New OleDbConnection(ConnStrFachbegriffe)
        ' The connections open one after another, so if one throws, the exception leaves
        ' InitConnection and every connection after it stays unset.
        ConnFachbegriffe.Open()

        fn = System.IO.Path.Combine(Sett.PRGDir, "Abbildungen.mdb")
        ConnStrAbbildungen = Replace(ConnStr, "$$DS$", fn)
        ConnAbbildungen = New OleDbConnection(ConnStrAbbildungen)
        ConnAbbildungen.Open()

        fn = System.IO.Path.Combine(Sett.PRGDir, "BratatorFitschen.mdb")
        ConnStrFlora = Replace(ConnStr, "$$DS$", fn)
        ConnFlora = New OleDbConnection(ConnStrFlora)
        ConnFlora.Open()

        fn = System.IO.Path.Combine(Sett.PRGDir, "Anmerkungen.mdb")
        ConnStrAnmerkungen = Replace(ConnStr, "$$DS$", fn)
        ConnAnmerkungen = New OleDbConnection(ConnStrAnmerkungen)
        ConnAnmerkungen.Open()

        fn = System.IO.Path.Combine(Sett.PRGDir, "Literatur.mdb")
        ConnStrLiteratur = Replace(ConnStr, "$$DS$", fn)
        ConnLiteratur = New OleDbConnection(ConnStrLiteratur)
        ConnLiteratur.Open()
    End Sub

    ''' <summary>
    ''' Returns the primary screen's pixel size as {width, height}, for example {1920, 1080}; other
    ''' monitors are not considered.
    ''' </summary>
    Public Function ScreenResolution() As Integer()
        Dim width As Integer
        Dim height As Integer

        width = Screen.PrimaryScreen.Bounds.Width
        height = Screen.PrimaryScreen.Bounds.Height
        ScreenResolution = {width, height}
    End Function

    Public Sub CheckInst()
        Dim cinst As String
        Dim iniLFDir As String
        cinst = "SELTEVIO.ini"
        iniLFDir = Util.GetApplicationFolderName()
        Dim gdl As New GetDirectoryList

        If Not Util.FileExists(iniLFDir, cinst) Then

        End If
    End Sub
    Public Sub ExitApplication()
        ' With DeleteCache set, the full-text index is built anew from the database at the next
        ' start.
        If Sett.DeleteCache Then
            For Each f As String In {"ftidx.dat", "ftwordfreq.dat", "ftidLatName.dat"}
                ' File.Delete does not throw for a missing file, so a cache that was never written
                ' does not stop the exit.
                System.IO.File.Delete(System.IO.Path.Combine(PrgDataDir, f))
            Next
        End If
        ' Each Close has its own empty Catch, so a form that fails to close neither blocks the
        ' others nor skips Application.Exit.
        Try
            FEForma1.Close()
        Catch ex As Exception
        End Try
        Try
            FEForma3.Close()
        Catch ex As Exception
        End Try
        Try
            FEForma4.Close()
        Catch ex As Exception
        End Try
        Application.Exit()
    End Sub


    ''' <summary>
    ''' Because a handler is attached, Windows Forms shows no error dialog for UI-thread exceptions,
    ''' and the message loop carries on after this writes the message.
    ''' </summary>
    Private Sub app_ThreadException(sender As Object, e As System.Threading.ThreadExceptionEventArgs)
        Console.WriteLine("Caught unhandled exception")
        ' Written to the log once it is open; the start raises one before that.
        Log?.WriteLog("Error in StartMain.app_ThreadException: " & e.Exception.Message)
    End Sub

    ''' <summary>
    ''' Runs f without the shell, reads all of its standard output, logs it and waits for the
    ''' process to end. Waiting happens either way; waitflag only decides whether the output is also
    ''' shown in a message box.
    ''' </summary>
    Public Sub StartShellCmd(f As String, Optional waitflag As Boolean = False)
        Dim proc As New Process()
        ' Redirecting standard output requires UseShellExecute to be False.
        proc.StartInfo.UseShellExecute = False
        proc.StartInfo.RedirectStandardOutput = True

        proc.StartInfo.FileName = f

        Try
            proc.Start()
        Catch ex As Exception
            Call ExceptionUtil.ShowException(ex, "")
            proc.Dispose()
            Exit Sub
        End Try

        Dim op As String = ""
        ' Reading to the end before WaitForExit keeps the child process from blocking on a full
        ' output pipe while this side waits.
        op = proc.StandardOutput.ReadToEnd()
        If waitflag Then
            MsgBox(op)
        End If
        Log.WriteLog(op)
        proc.WaitForExit()
        proc.Dispose()
    End Sub

    ''' <summary>
    ''' Starts cmd with an optional single argument and working directory and returns at once
    ''' without waiting; a start error is shown in a message box instead of being raised.
    ''' </summary>
    Public Sub ExecCmd(ByVal cmd As String, Optional ByVal cmdLinePar As String = "",
                            Optional ByVal wrkdir As String = "")
        ' Wraps the argument in double quotes so a path with spaces stays one argument, for
        ' example C:\My Files\a.txt becomes "C:\My Files\a.txt"; an argument that already starts
        ' with a quote is left alone.
        If Not lf_IsEmpty(cmdLinePar) AndAlso Not cmdLinePar.StartsWith("""") Then
            cmdLinePar = """" & cmdLinePar & """"
        End If
        Try
            Dim psi As System.Diagnostics.ProcessStartInfo

            If lf_IsEmpty(cmdLinePar) Then
                psi = New System.Diagnostics.ProcessStartInfo(cmd)
            Else
                psi = New System.Diagnostics.ProcessStartInfo(cmd,
                                                              cmdLinePar)
            End If
            If Not lf_IsEmpty(wrkdir) Then
                psi.WorkingDirectory = wrkdir
            End If
            psi.WindowStyle = ProcessWindowStyle.Normal
            System.Diagnostics.Process.Start(psi)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Reads the info template named by Sett.InfoTpl from Sett.HomeDir and puts infotext where the
    ''' template has $$INFO$.
    ''' </summary>
    Public Function FillInfoTpl(infotext As String) As String
        Dim tpd As New LFFile
        FillInfoTpl = Replace(tpd.GetContent(Sett.HomeDir, Sett.InfoTpl), _
                              "$$INFO$", infotext)
    End Function

    ''' <summary>
    ''' Joins a heading and the three legends with \par\par, the RTF paragraph mark twice, so an
    ''' empty paragraph sets off each block, then wraps the result in the info template.
    ''' </summary>
    Public Function GetAbkAllText() As String
        Dim t0 As String
        Dim t1 As String
        Dim t2 As String
        Dim t3 As String

        t0 = "Erklärung der im Text verwendeten Abkürzungen"

        t1 = GetAbkText()

        t2 = GetAbkText2()

        t3 = GetAbkText3()

        GetAbkAllText = FillInfoTpl(t0 & "\par\par" & _
                                    t1 & "\par\par" & _
                                    t2 & "\par\par" & _
                                    t3)
    End Function

    ''' <summary>
    ''' Each line is tab, symbol, tab, meaning, ending in \par; the symbols come from al1 in the
    ''' same order as a, and all but one are a single character.
    ''' </summary>
    Public Function GetAbkText() As String
        Dim a() As String = {
            "mehr oder weniger",
            "einjährige Pflanzen",
            "zweijährige Pflanzen",
            "ausdauernde Pflanzen",
            "männliche Blüte",
            "weibliche Blüte",
            "zwittrige Blüte",
            "größer als",
            "kleiner als",
            "in Deutschland geschützte Art",
            "in Deutschland geschützte und vom Aussterben bedrohte Art",
            "außerhalb Deutschlands geschützte Art"}
        Dim spc As String = vbTab
        Dim al1 As String = "±ð¤Ð‡ÏÉ><ŸŸ!Ê"
        Dim c As Integer
        Dim t02 As String
        GetAbkText = ""
        c = 0
        For Each s As String In a
            ' The eleventh entry takes two characters, positions 10 and 11, and c then skips one
            ' extra place, so the twelfth entry reads position 12; al1 therefore needs 13
            ' characters for 12 entries.
            If c = 10 Then
                t02 = spc & al1.Substring(c, 2) & spc & s
                c += 1
            Else
                t02 = spc & al1.Substring(c, 1) & spc & s
            End If
            GetAbkText &= t02 & "\par"
            c += 1
        Next
    End Function


    ''' <summary>
    ''' Pairs each letter of al2 with the entry of a at the same position, giving lines such as tab,
    ''' (g), tab, then the gemein text; al2 and a must keep the same length.
    ''' </summary>
    Public Function GetAbkText2() As String
        Dim a() As String
        Dim c As Integer
        Dim t02 As String
        Dim spc As String = vbTab
        Dim al2 As String = "gvzsfh"
        a = {
            "gemein: im gesamten Gebiet (fast) lückenlos verbreitet",
            "verbreitet: Verbreitungsgebiet mit regionale Lücken",
            "zerstreut: Verbreitungsgebiet mit größeren Lücken",
            "selten: nur an wenigen, ökologisch oft spezialisierten Fundorten",
            "fehlend: kommt in dem (den) genannten Gebiet(en) überhaupt nicht vor",
            "häufig: kommt in der Regel an ihren Fundplätzen in großer Individuenzahl vor"}
        GetAbkText2 = ""
        c = 0
        For Each s As String In a
            t02 = spc & "(" & al2.Substring(c, 1) & ")" & spc & s
            GetAbkText2 &= t02 & "\par"
            c += 1
        Next
    End Function

    Public Function GetAbkText3() As String
        Dim a() As String
        Dim c As Integer
        Dim t02 As String
        Dim spc As String = vbTab

        ' 36 abbreviations are matched by position to the 36 region names in a, so a new region
        ' must go into both lists at the same place.
        Dim al3() As String = Split("Ba,Be,Bgl,Br,BW,CH,CR,Da,E,He,Ho,Kt,Lx,MeVp,NÖ,NrWe,NS,NTi,OÖ,Opr,OTi,Pf,Pl,Po,RhPf,Sa,SaAn,Sb,Schl,SH,St,Th,Vb,We,Wpr,Württ",
                              ",")
        a = {"Bayern",
            "Belgien",
            "Burgenland",
            "Brandenburg",
            "Baden-Württemberg",
            "Schweiz",
            "Tschechische Republik",
            "Dänemark",
            "Elsaß",
            "Hessen",
            "Holland (Niederlande)",
            "Kärnten",
            "Luxemburg",
            "Mecklenburg-Vorpommern",
            "Niederösterreich",
            "Nordrhein-Westfalen",
            "Niedersachsen",
            "Nordtirol",
            "Oberösterreich",
            "Ostpreußen",
            "Osttirol",
            "Pfalz",
            "Polen",
            "Pommern",
            "Rheinland-Pfalz",
            "Sachsen",
            "Sachsen-Anhalt",
            "Salzburg",
            "Schlesien",
            "Schleswig-Holstein",
            "Steiermark",
            "Thüringen",
            "Vorarlberg",
            "Westfalen",
            "Westpreußen",
            "Württemberg"}
        GetAbkText3 = ""
        c = 0
        For Each s As String In a
            ' Positions 13, 15 and 26 are MeVp, NrWe and SaAn, which get one tab before the name;
            ' every other abbreviation gets two.
            If c = 13 Or c = 15 Or c = 26 Then
                t02 = spc & al3(c) & spc & s
            Else
                t02 = spc & al3(c) & spc & spc & s
            End If

            GetAbkText3 &= t02 & "\par"
            c += 1
        Next
    End Function

    ''' <summary>
    ''' Splits the first argument at spaces into genus and species, so "Bellis perennis" gives
    ''' Bellis and perennis; words after the second are dropped.
    ''' </summary>
    Public Sub AnaCmd()
        CmdSearchGenus = ""
        CmdSearchSpecies = ""
        If CmdLineArgs.Count > 0 Then
            Dim t01() As String = Split(CmdLineArgs(0), " ")
            If t01.Length > 1 Then
                CmdSearchGenus = t01(0)
                CmdSearchSpecies = t01(1)
            Else
                CmdSearchGenus = CmdLineArgs(0)
            End If
        End If
        ' A second argument supplies the species only if the first held no space, so Bellis and
        ' perennis given as two arguments give the same result as one quoted argument.
        If CmdLineArgs.Count > 1 And CmdSearchSpecies.Length = 0 Then
            CmdSearchSpecies = CmdLineArgs(1)
        End If

    End Sub

    ''' <summary>
    ''' Order matters here: the handler is set before anything else runs, the arguments are read
    ''' before AnaCmd, Sett exists before InitConnection and addFont read PRGDir, and InitConnection
    ''' runs before PlantIndex receives ConnFlora.
    ''' </summary>
    Public Sub Main()

        ' .NET keeps only the last ThreadException handler added, Mono keeps them all: the earlier
        ' ones, such as the application framework's, are dropped so that this one alone handles.
        GetType(Application).GetField("ThreadException", BindingFlags.NonPublic Or BindingFlags.Static)?.SetValue(Nothing, Nothing)
        AddHandler Application.ThreadException, AddressOf app_ThreadException
        ' Calls the handler just attached directly; the exception is never thrown, so Main carries
        ' on.
        Application.OnThreadException(New System.IO.InvalidDataException("There"))
        If Not Exists(PrgDataDir) Then
            CreateDirectory(PrgDataDir)
        End If
        If Not Exists(UserDataDir) Then
            CreateDirectory(UserDataDir)
        End If
        setVersion()

        CmdLineArgs = My.Application.CmdLineListProperty

        AnaCmd()

        Log = New Logger(True)
        log4.Info("Start")
        Sett = New Setting
        If Not Sett.SettingStatusOk Then
            MessageBox.Show("Errors in Settings. Please correct setting in SELTEVIO.ini.")
        End If

        If Sett.DBStatusOk Then
            InitConnection()
        End If
        Bb = New Bestimmungsbilder
        Gl = New Glossary
        addFont(System.IO.Path.Combine(Sett.PRGDir, "BOTANICA.TTF"))
        Pi = New PlantIndex(ConnFlora)
        PiDB = New PlantInfoDB

        PiDB.FillArealBildung()
        PiDB.ArealBildungProperty.GetValue(1, "Arealbildung")
        PiDB.FillAusbreitung()
        PiDB.AusbreitungProperty.GetValue(1)
        PiDB.FillAutoren()
        PiDB.AutorenProperty.GetValue(1)
        PiDB.FillBluetezeiten()
        PiDB.BluetezeitenProperty.GetValue(1)
        PiDB.FillHaeufigkeiten()
        PiDB.HaeufigkeitenProperty.GetValue(1)
        PiDB.FillLebensformen()
        PiDB.LebensformenProperty.GetValue(1)
        PiDB.FillSchutz()
        PiDB.SchutzProperty.GetValue(1)
        PiDB.FillSchutzGrad()
        PiDB.SchutzGradProperty.GetValue(1)
        PiDB.FillVerbreitung()
        PiDB.VerbreitungProperty.GetValue(1)
        PiDB.VerbreitungProperty.GetValue(1, "PARA1")
        PiDB.FillZeigerwerte()
        PiDB.ZeigerwerteProperty.GetValue(1)
        PiDB.FillZeigerwerteWertigkeiten()
        PiDB.ZeigerwerteWertigkeitenProperty.GetValue("0/1")
        ' With strict typing off, the integers 0 and 1 become the strings "0" and "1".
        Dim z() As String = {0, 1}
        PiDB.ZeigerwerteWertigkeitenProperty.GetValue(z)
        PiDB.FillAnmerkung()
        PiDB.AnmerkungProperty.GetValue(1)

        PiDB.FillPflanzensystemArealbildung()
        PiDB.StammPflanzensystemArealbildungProperty.GetValue(651, "Arealbildung")
        PiDB.FillPflanzensystemAusbreitung()
        PiDB.StammPflanzensystemAusbreitungProperty.GetValueList(53, "Ausbreitung")
        PiDB.FillPflanzensystemBluetezeiten()
        PiDB.StammPflanzensystemBluetezeitenProperty.GetValueList(653, "Blütezeiten")
        PiDB.FillPflanzensystemDSynonyme()
        PiDB.StammPflanzensystemDSynonymeProperty.GetValueList(1319, "Text")
        PiDB.FillPflanzensystemHaeufigkeiten()
        PiDB.StammPflanzensystemHaeufigkeitenProperty.GetValueList(1319, "Häufigkeiten")
        PiDB.FillPflanzensystemLebensformen()
        PiDB.StammPflanzensystemLebensformenProperty.GetValueList(291, "Lebensformen")
        PiDB.FillPflanzensystemLSynonyme()
        PiDB.StammPflanzensystemLSynonymeProperty.GetValueList(25, "Text")
        PiDB.FillPflanzensystemSchutz()
        PiDB.StammPflanzensystemSchutzProperty.GetValueList(288, "Schutz")
        PiDB.FillPflanzensystemVerbreitung()
        PiDB.StammPflanzensystemVerbreitungProperty.GetValueList(288, "Verbreitung")
        PiDB.FillPflanzensystemZeigerwerte()
        PiDB.StammPflanzensystemZeigerwerteProperty.GetValueList(288, "Zeigerwerte")
        Stopwords = New List(Of String)(New String() {"UND", "EIGENTLICH", "DASS", "ALLE", "JEDES", "VORHANDEN", "PFLANZE"})
        ' Genus and species are empty strings when no argument was given, because AnaCmd resets
        ' both first.
        FEForma1.SetStartFlt(CmdSearchGenus, CmdSearchSpecies)

    End Sub

End Module
