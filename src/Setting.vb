' Loads the application's start configuration from an ini file, repairs directory entries that no
' longer point at existing folders, and exposes the results as read-only properties for a property
' grid. The constructor runs three steps in a fixed order: readsettings parses the file into
' fields and keyed collections, fixsettings searches the disk for missing folders and rewrites the
' file if anything changed, and CheckSettings checks for the database file and sets the status
' flags. Options, synonyms, linked taxa and comments are kept in separate collections and read
' back through the Get methods, which return an empty string for unknown keys. The ini file name
' starts as a bare name and is resolved once in the constructor before any reading happens.
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.IO
Imports LfUtilities

Imports System.Reflection
Imports System.Text
Imports log4net

Public Class Setting
    Inherits UITypeEditor

    Private Shared log4 As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' The four collections are keyed by the ini key text. Each Add method replaces an existing
    ''' entry, so the last occurrence of a key in the file wins.
    ''' </summary>
    Private options As Collection
    Private metasyn As Collection
    Private linktaxa As Collection
    Private comment As Collection
    ''' <summary>
    ''' Set in the constructor to the folder of the entry assembly. It is the starting point for
    ''' every directory and file search.
    ''' </summary>
    Private mhomedir As String = ""
    ''' <summary>
    ''' A relative default. It is replaced if the ini file has a RES key, and it is used to build
    ''' template paths that do not exist as given.
    ''' </summary>
    Private mresdir As String = "Resources"
    Private mPrgData As String = StartMain.PrgDataDir
    Private mUserData As String = StartMain.UserDataDir
    Private mprgdir As String = ""
    Private martbilddir As String = ""
    Private mbestbilddir As String = ""
    ''' <summary>
    ''' Holds a bare file name until the constructor replaces it with the result of lf_LocateFile.
    ''' </summary>
    Private minifile As String = "SELTEVIO.ini"
    Private morigprg As String = "Bratator Fitschen.exe"
    Private mgenusTpl As String
    Private mspeciesTpl As String
    Private minfoTpl As String
    Private mIsDropDown As Boolean

    Private mCmdTpl As String = ""

    <Category(" Startup"), DisplayName("DeleteCache"),
    Description("Cache wird beim nächsten Start gelöscht")>
    Public Property DeleteCache As Boolean
        Get
            Return mDelCache
        End Get
        Set(ByVal value As Boolean)
            mDelCache = value
        End Set
    End Property

    ''' <summary>
    ''' Lines from the first "# CFG" marker line to the end of the file, in file order, as read by
    ''' readsettings.
    ''' </summary>
    Private mUnchangeableRest As ArrayList
    Private f As LFFile
    Private mSettingStatusOk As Boolean = False
    Private mSearchStatusOK As Boolean = False
    Private mDBStatusOK As Boolean = False

    Private mDelCache As Boolean = False

    ''' <summary>
    ''' Set by the path-fixing functions whenever a stored path failed its check, even if the search
    ''' then found nothing. fixsettings rewrites the ini file only when this is True.
    ''' </summary>
    Private mChangedFlag As Boolean


    <Category(" Status"), DisplayName("Status of settings is OK"),
    Description("Application funktioniert nur teilweise, falls Status nicht OK.")>
    Public ReadOnly Property SettingStatusOk() As Boolean
        Get
            Return mSettingStatusOk
        End Get
    End Property

    <Category(" Status"), DisplayName("Status der Suchkonfiguration ist OK"),
    Description("Suchfunktion nicht aktiv falls Status nicht OK.")>
    Public ReadOnly Property SearchStatusOK() As Boolean
        Get
            Return mSearchStatusOK
        End Get
    End Property

    <Category(" Status"), DisplayName("Status für DB-Zugriff is OK"),
    Description("Zugriff auf Daten funktioniert nicht, falls Status nicht OK.")>
    Public ReadOnly Property DBStatusOk() As Boolean
        Get
            Return mDBStatusOK
        End Get
    End Property

    <Category("Verzeichnis"), DisplayName("Home Verzeichnis"),
    Description("Arbeitsverzeichnis der Application")>
    Public ReadOnly Property HomeDir() As String
        Get
            Return mhomedir
        End Get
    End Property

    <Category("Verzeichnis"), DisplayName("Program Data Verzeichnis (ini-Files, Such-Indices)"),
    Description("Verzeichnis unter %programdata%")>
    Public ReadOnly Property PrgData() As String
        Get
            Return mPrgData
        End Get
    End Property

    <Category("Verzeichnis"), DisplayName("User Data Verzeichnis (Log-Files)"),
    Description("Verzeichnis unter %userprofile%")>
    Public ReadOnly Property UserData() As String
        Get
            Return mUserData
        End Get
    End Property


    <Category("Verzeichnis"), DisplayName("Programm Verzeichnis"),
    Description("Programm Verzeichnis (mit MDB-Files)")>
    Public ReadOnly Property PRGDir() As String
        Get
            Return mprgdir
        End Get
    End Property

    <Category("Verzeichnis"), DisplayName("Verzeichnis mit Artenbildern"),
    Description("Verzeichnis mit Artenbildern (Format: JPEG)")>
    Public ReadOnly Property ArtBildDir() As String
        Get
            Return martbilddir
        End Get
    End Property


    <Category("Verzeichnis"), DisplayName("Verzeichnis mit Bestimmungsbildern"),
    Description("Verzeichnis mit Bestimmungsbildern (Format: JPEG)")>
    Public ReadOnly Property BestBildDir() As String
        Get
            Return mbestbilddir
        End Get
    End Property

    <Category("Verzeichnis"), DisplayName("Verzeichnis mit Resourcen"),
    Description("Verzeichnis mit Bestimmungsbildern (Format: JPEG)")>
    Public ReadOnly Property ResDir() As String
        Get
            Return mresdir
        End Get
    End Property

    <Category("Dateien"), DisplayName("INI File"),
    Description("File mit Startkonfiguaration")>
    Public ReadOnly Property IniFile() As String
        Get
            Return minifile
        End Get
    End Property


    <Category("Dateien"), DisplayName("Genus Template"),
    Description("File mit Template für Anzeig einer Gattung")>
    Public ReadOnly Property GenusTpl() As String
        Get
            Return mgenusTpl
        End Get
    End Property


    <Category("Dateien"), DisplayName("Art Template"),
    Description("File mit Template für Anzeig einer Art")>
    Public ReadOnly Property SpeciesTpl() As String
        Get
            Return mspeciesTpl
        End Get
    End Property

    <Category("Dateien"), DisplayName("Info Template"),
    Description("Template für Anzeige beliebiger Informationen in RichTextBox")>
    Public ReadOnly Property InfoTpl() As String
        Get
            Return minfoTpl
        End Get
    End Property

    <Category("Dateien"), DisplayName("Original Frontend"),
    Description("Original Frontend der Application Bratator-Fitchen interaktiv")>
    Public ReadOnly Property OrigPrg() As String
        Get
            Return morigprg
        End Get
    End Property

    <Browsable(False)>
    Public Property CmdTpl() As String
        Get
            Return mCmdTpl
        End Get
        Set(ByVal value As String)
            mCmdTpl = value
        End Set
    End Property


    <Browsable(False)>
    Public Overrides ReadOnly Property IsDropDownResizable() As Boolean
        Get
            Return mIsDropDown
        End Get
    End Property

    ''' <summary>
    ''' The collections must exist before readsettings runs, because it adds to them. HomeDir must
    ''' be set before readsettings, which combines it with the ini name. fixsettings needs the
    ''' values just read, and CheckSettings tests the directory that fixsettings may have changed.
    ''' Any exception from these steps is logged and shown to the user, and the setting status is
    ''' cleared.
    ''' </summary>
    Public Sub New()
        options = New Collection
        metasyn = New Collection
        linktaxa = New Collection
        comment = New Collection
        mhomedir = GetApplicationFolderName()
        minifile = LFUtil.lf_LocateFile(minifile, "SELTEVIO")


        Try
            readsettings()
            fixsettings()
            CheckSettings()

        Catch ex As Exception
            log4.Error("Error in Setting.New: " & ex.Message)
            MsgBox(ex.Message)
            mSettingStatusOk = False
        End Try

    End Sub

    ''' <summary>
    ''' Wraps the DirectoryInfo check so that a malformed path, such as an empty string or one with
    ''' invalid characters, gives False instead of throwing.
    ''' </summary>
    Private Function xExistsDir(p As String, Optional name As String = Nothing) As Boolean
        Dim res As Boolean

        Try
            Dim d As New System.IO.DirectoryInfo(p)
            res = xExists(d, name)
        Catch ex As Exception
            log4.Error("Error in Setting.xExistsDir: " & ex.Message)
            res = False
        End Try
        Return res
    End Function

    Private Function xExistsFile(p As String) As Boolean
        Dim res As Boolean
        Try
            Dim d As New System.IO.FileInfo(p)
            res = xExists(d)
        Catch ex As Exception
            log4.Error("Error in Setting.xExistsFile: " & ex.Message)
            res = False
        End Try
        Return res
    End Function
    ''' <summary>
    ''' A directory only counts if it exists and its own last path segment matches name, ignoring
    ''' case. For example, with name "gross", C:\x\gross passes, but an existing C:\x\klein fails.
    ''' Without a name, existence alone decides.
    ''' </summary>
    Private Function xExists(ByVal x As System.IO.DirectoryInfo, Optional ByVal name As String = Nothing) As Boolean
        If x Is Nothing Then
            Return False
        Else
            name = If(name Is Nothing, x.Name, name)
            If x.Exists And x.Name.Equals(name, StringComparison.CurrentCultureIgnoreCase) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Private Function xExists(ByVal x As System.IO.FileInfo) As Boolean
        If x Is Nothing Then
            Return False
        Else
            If x.Exists Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Keeps currentValue, normalised to a full path, if it already names an existing folder called
    ''' foldername. Otherwise it searches recursively for foldername in these places, in order:
    ''' under HomeDir, under the parent of mprgdir if that directory exists, under the parent of
    ''' HomeDir, from the root of HomeDir's drive, and finally from c:\. The first hit wins. If
    ''' every search fails, the original value is returned unchanged.
    ''' </summary>
    Private Function getfixedDirPath(ByVal currentValue As String, ByVal foldername As String) As String
        If xExistsDir(currentValue, foldername) Then
            Return (New System.IO.DirectoryInfo(currentValue)).FullName
        End If

        mChangedFlag = True
        Dim di = LFUtil.lf_DoRecursiveDirectorySearch(HomeDir, foldername)
        If Not xExists(di) Then
            If Directory.Exists(mprgdir) Then
                di = LFUtil.lf_DoRecursiveDirectorySearch(Path.Combine(mprgdir, "../"), foldername)
                If xExists(di) Then
                    Return di.FullName
                End If
            End If
            di = LFUtil.lf_DoRecursiveDirectorySearch(Path.Combine(HomeDir, "../"), foldername)
            If xExists(di) Then
                Return di.FullName
            End If
            di = LFUtil.lf_DoRecursiveDirectorySearch(Path.GetPathRoot(HomeDir), foldername)
            If xExists(di) Then
                Return di.FullName
            End If
            di = LFUtil.lf_DoRecursiveDirectorySearch("c:\", foldername)
            If xExists(di) Then
                Return di.FullName
            End If
            Return currentValue
        End If
        Return di.FullName
    End Function

    ''' <summary>
    ''' Works like getfixedDirPath, but for a file. Only existence is checked, not the name, and the
    ''' fallback searches run in the same order.
    ''' </summary>
    Private Function getfixedFilePath(ByVal currentValue As String, ByVal filename As String) As String
        Dim fi As System.IO.FileInfo
        If xExistsFile(currentValue) Then
            fi = New System.IO.FileInfo(currentValue)
            Return (New System.IO.FileInfo(currentValue)).FullName
        End If

        mChangedFlag = True
        fi = LFUtil.lf_DoRecursiveFileSearch(HomeDir, filename)
        If Not xExists(fi) Then
            If Directory.Exists(mprgdir) Then
                fi = LFUtil.lf_DoRecursiveFileSearch(Path.Combine(mprgdir, "../"), filename)
                If xExists(fi) Then
                    Return fi.FullName
                End If
            End If
            fi = LFUtil.lf_DoRecursiveFileSearch(Path.Combine(HomeDir, "../"), filename)
            If xExists(fi) Then
                Return fi.FullName
            End If
            fi = LFUtil.lf_DoRecursiveFileSearch(Path.GetPathRoot(HomeDir), filename)
            If xExists(fi) Then
                Return fi.FullName
            End If
            fi = LFUtil.lf_DoRecursiveFileSearch("c:\", filename)
            If xExists(fi) Then
                Return fi.FullName
            End If
            Return currentValue
        End If
        Return fi.FullName
    End Function


    ''' <summary>
    ''' mprgdir must be fixed first, because the image-folder searches use its parent as one of
    ''' their roots. An image setting is kept only if it names an existing folder called "gross".
    ''' Otherwise the code looks for the parent folder ("artenbilder" or "bestimmungsbilder") and
    ''' appends "gross" without checking that this subfolder exists.
    ''' </summary>
    Private Sub fixsettings()
        mprgdir = getfixedDirPath(mprgdir, "Bratator Fitschen")
        Dim testresdir As String
        If xExistsDir(martbilddir, "gross") Then
            martbilddir = (New System.IO.DirectoryInfo(martbilddir)).FullName
        Else
            ' Passing mprgdir as the current value means the search runs unless mprgdir is itself
            ' a folder named artenbilder. That search sets mChangedFlag, so the ini file gets
            ' rewritten.
            testresdir = getfixedDirPath(mprgdir, "artenbilder")
            If xExistsDir(testresdir, "artenbilder") Then
                martbilddir = Path.Combine(testresdir, "gross")
            End If
        End If

        If xExistsDir(mbestbilddir, "gross") Then
            mbestbilddir = (New System.IO.DirectoryInfo(mbestbilddir)).FullName
        Else
            testresdir = getfixedDirPath(mprgdir, "bestimmungsbilder")
            If xExistsDir(testresdir, "bestimmungsbilder") Then
                mbestbilddir = Path.Combine(testresdir, "gross")
            End If
        End If

        ' Rewrites the ini file in place. Lines before the first "# FILE" marker have their
        ' PRGDIR, ARTENBILDER and BESTIMMUNGSBILDER values replaced, and the key is written
        ' trimmed and in upper case. From the marker onward, every line is copied unchanged,
        ' including any later lines with those keys.
        If mChangedFlag Then
            'rewritefile
            Dim foundFile As Boolean = False
            Dim key As String


            Dim text As String = File.ReadAllText(IniFile)
            Dim lines() As String = LfUtilities.Util.GetLineList(text, True)
            Dim strb As New StringBuilder
            For Each l As String In lines
                If LfUtilities.Util.Match(l, "#\s*FILE\s*", False, True, False) Then
                    foundFile = True
                End If
                If foundFile Then
                    strb.AppendLine(l)
                Else
                    ' A line with no "=" produces the whole line as its key. Unless that line is
                    ' exactly one of the three keys, it is copied through unchanged.
                    key = GetCmdKey(l, "=").Trim.ToUpper
                    If key.Equals("PRGDIR") Then
                        strb.AppendLine(key & "=" & mprgdir)
                    ElseIf key.Equals("ARTENBILDER") Then
                        strb.AppendLine(key & "=" & martbilddir)
                    ElseIf key.Equals("BESTIMMUNGSBILDER") Then
                        strb.AppendLine(key & "=" & mbestbilddir)
                    Else
                        strb.AppendLine(l)
                    End If
                End If
            Next
            File.WriteAllText(IniFile, strb.ToString)

        End If

    End Sub

    ''' <summary>
    ''' Removes an "(error)" marker from a stored directory value, together with the surrounding
    ''' whitespace, so that it does not become part of the path read back.
    ''' </summary>
    Private Function cleanopt(ByVal o As String) As String
        Return Replace(o, "(error)", "").Trim
    End Function


    ''' <summary>
    ''' Reads the file line by line after trimming each line. Lines starting with "#" are markers
    ''' and are never parsed as keys. Lines starting with "*" or "//" are gathered as a comment,
    ''' joined with "ää", and attached to the next key line through AddCmt. Known keys fill their
    ''' fields. Because foption starts True, every other key goes to AddOption.
    ''' </summary>
    Private Sub readsettings()
        Dim linput As String
        Dim key As String
        Dim opt As String
        Dim f As StreamReader = Nothing
        Dim foption As Boolean = True
        Dim fmetasyn As Boolean = False
        Dim flinktaxa As Boolean = False
        Dim prgsetting As String
        mUnchangeableRest = New ArrayList(1000)

        ' If minifile is already a rooted path, Path.Combine returns it unchanged, so a located
        ' full path is used as is.
        prgsetting = Path.Combine(HomeDir, minifile)

        Dim foundCFG As Boolean = False
        Try
            f = New StreamReader(prgsetting)
            Dim cmt As String = ""
            Do While f.Peek() >= 0

                linput = f.ReadLine.Trim
                ' Once the CFG marker has been seen, this line and every later line, including
                ' comments and other markers, are kept in mUnchangeableRest.
                If LfUtilities.Util.Match(linput, "#\s*CFG\s*", False, True, False) Then foundCFG = True
                If foundCFG Then
                    mUnchangeableRest.Add(linput)
                End If

                If LFUtil.lf_Left(linput, 1) <> "#" Then
                    If LFUtil.lf_StartsWith(linput.TrimStart, "*") Or LFUtil.lf_StartsWith(linput.TrimStart, "//") Then
                        cmt = cmt & linput & "ää"
                    Else
                        If flinktaxa Then
                            key = GetCmdKey(linput, ",")
                            opt = GetCmdOption(linput, ",")
                        Else
                            ' Keys are compared exactly as they appear before "=". For example,
                            ' "PRGDIR=C:\x" sets mprgdir, but "PRGDIR = C:\x" gives the key
                            ' "PRGDIR " and falls through to AddOption.
                            key = GetCmdKey(linput, "=")
                            opt = GetCmdOption(linput, "=")
                        End If
                        If cmt.Length > 0 Then
                            AddCmt(key, cmt)
                            cmt = ""
                        End If
                        If key = "PRGDIR" Then
                            mprgdir = cleanopt(opt)
                        ElseIf key = "ARTENBILDER" Then
                            martbilddir = cleanopt(opt)
                        ElseIf key = "BESTIMMUNGSBILDER" Then
                            mbestbilddir = cleanopt(opt)
                        ElseIf key = "RES" Then
                            mresdir = opt
                        ElseIf key = "CMDTPL" Then
                            CmdTpl = opt
                        ElseIf key = "DELCACHE" Then
                            ' CBool throws on text that is not a boolean or a number. The catch
                            ' below then ends reading, which leaves the remaining lines unread and
                            ' the template paths unresolved.
                            DeleteCache = CBool(opt)
                        ElseIf key = "ORIGAPP" Then
                            morigprg = opt
                        ElseIf key = "GENUSTPL" Then
                            mgenusTpl = opt
                        ElseIf key = "SPECTPL" Then
                            mspeciesTpl = opt
                        ElseIf key = "INFOTPL" Then
                            minfoTpl = opt
                        ElseIf foption Then
                            AddOption(key, opt)
                        ElseIf fmetasyn Then
                            AddMetaSyn(key, opt)
                        ElseIf flinktaxa Then
                            AddLinkTaxa(key, opt)
                        End If
                    End If
                End If

            Loop
            f.Close()
            ' The templates are resolved after the loop, so a RES key counts wherever it appears
            ' in the file.
            mgenusTpl = getRscPath(mgenusTpl)
            mspeciesTpl = getRscPath(mspeciesTpl)
            minfoTpl = getRscPath(minfoTpl)

        Catch ex As Exception
            If f IsNot Nothing Then f.Close()
            log4.Error("Error in Setting.readsettings: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns f if that file exists as given. Otherwise f is joined to mresdir, and the result is
    ''' not checked for existence. For example, "genus.rtf" with mresdir "Resources" gives
    ''' "Resources\genus.rtf".
    ''' </summary>
    Function getRscPath(ByVal f As String) As String
        If File.Exists(f) Then Return f
        Return Path.Combine(mresdir, f)
    End Function

    ''' <summary>
    ''' All three flags start True, and only a missing database file clears them. A negative result
    ''' from Util.FileExists counts as not found. The file is then searched for under PRGDir and
    ''' under HomeDir. Only if both searches fail are the flags cleared and " (error)" appended to
    ''' mprgdir, which is what PRGDir shows afterwards.
    ''' </summary>
    Sub CheckSettings()
        Dim info As New ArrayList(100)
        mSettingStatusOk = True
        mDBStatusOK = True
        mSearchStatusOK = True

        If LfUtilities.Util.FileExists(PRGDir, "BratatorFitschen.mdb") < 0 Then
            Dim dbdir As String = PRGDir
            ' This message is logged whenever the first check fails, even if one of the searches
            ' then finds the file. A file found elsewhere does not change mprgdir.
            info.Add("DBDir /" & dbdir & "/ does not exist!")
            Dim dbfile As System.IO.FileInfo
            dbfile = FileUtil.lf_FindFileInfo(PRGDir, "BratatorFitschen.mdb")
            If dbfile Is Nothing Then dbfile = FileUtil.lf_FindFileInfo(HomeDir, "BratatorFitschen.mdb")
            If dbfile Is Nothing Then
                mSettingStatusOk = False
                mDBStatusOK = False
                mprgdir = PRGDir & " (error)"
            End If
        End If

        If info.Count > 0 Then StartMain.Log.WriteLog(info)

    End Sub

    ''' <summary>
    ''' InStr is 1-based. For "PRGDIR=C:\x", the "=" is at position 7 and Left takes 6 characters,
    ''' giving "PRGDIR". Without the delimiter, the whole string is the key.
    ''' </summary>
    Function GetCmdKey(ByVal c As String, ByVal optdel As String) As String
        Dim iCmdPos As Integer = 0

        iCmdPos = InStr(1, c, optdel)
        If iCmdPos <= 0 Then
            Return c
        End If
        Return Left(c, iCmdPos - 1)

    End Function
    ''' <summary>
    ''' For "PRGDIR=C:\x", Mid starts at position 8 and returns "C:\x". Only the first delimiter
    ''' splits the line, so later "=" signs stay in the option. Without a delimiter, the result is
    ''' an empty string.
    ''' </summary>
    Function GetCmdOption(ByVal c As String, ByVal optdel As String) As String
        Dim iCmdPos As Integer = 0
        iCmdPos = InStr(1, c, optdel)
        If iCmdPos <= 0 Then
            Return ""
        End If
        Return Mid(c, iCmdPos + 1)
    End Function


    ''' <summary>
    ''' Uses the location of the entry assembly, not the current working directory.
    ''' </summary>
    Function GetApplicationFolderName() As String
        Dim n As New System.IO.FileInfo(Assembly.GetEntryAssembly.Location)
        Return n.DirectoryName
    End Function

    ''' <summary>
    ''' The key and the value are both trimmed and upper-cased. Adding a key that already exists
    ''' throws, and the catch replaces the old value, so the last value wins.
    ''' </summary>
    Public Sub AddOption(ByVal k As String, ByVal o As String)
        k = k.Trim.ToUpper
        o = o.Trim.ToUpper
        Try
            options.Add(o, k)

        Catch ex As Exception
            log4.Error("Error in Setting.AddOption: " & ex.Message)
            options.Remove(k)
            options.Add(o, k)
        End Try
    End Sub

    ''' <summary>
    ''' The key is normalised the same way as in AddOption, so lookups ignore spacing and case. A
    ''' missing key makes Item throw, which is logged and turned into an empty string.
    ''' </summary>
    Public Function GetOption(ByVal k As String) As String
        Dim o As String
        Try
            k = k.Trim.ToUpper
            o = CStr(options.Item(k))

        Catch ex As Exception

            log4.Error("Error in Setting.GetOption: " & ex.Message)
            Return ("")
        End Try
        Return o
    End Function

    ''' <summary>
    ''' Stores the pair in both directions, value under key and key under value, so GetMetaSyn finds
    ''' either term from the other. A clash in either direction replaces the older entry.
    ''' </summary>
    Public Sub AddMetaSyn(ByVal k As String, ByVal o As String)
        k = k.Trim.ToUpper
        o = o.Trim.ToUpper

        Try
            metasyn.Add(o, k)
        Catch ex As Exception
            metasyn.Remove(k)
            metasyn.Add(o, k)
        End Try


        Try
            metasyn.Add(k, o)
        Catch ex As Exception
            metasyn.Remove(o)
            metasyn.Add(k, o)
        End Try
    End Sub

    Public Function GetMetaSyn(ByVal k As String) As String
        Dim o As String
        Try
            k = k.Trim.ToUpper
            o = CStr(metasyn.Item(k))
        Catch ex As Exception
            Return ("")
        End Try
        Return (o)
    End Function

    ''' <summary>
    ''' Uses the same two-way storage as AddMetaSyn, so GetLinkTaxa resolves a pair from either
    ''' side.
    ''' </summary>
    Public Sub AddLinkTaxa(ByVal k As String, ByVal o As String)
        k = k.Trim.ToUpper
        o = o.Trim.ToUpper

        Try
            linktaxa.Add(o, k)
        Catch ex As Exception
            linktaxa.Remove(k)
            linktaxa.Add(o, k)
        End Try

        Try
            linktaxa.Add(k, o)
        Catch ex As Exception
            linktaxa.Remove(o)
            linktaxa.Add(k, o)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other Add methods, the key is not trimmed or upper-cased. readsettings passes the
    ''' raw key text, so GetCmt only finds it with exactly the same text.
    ''' </summary>
    Public Sub AddCmt(ByVal k As String, ByVal o As String)
        Try
            comment.Add(o, k)
        Catch ex As Exception
            comment.Remove(k)
            comment.Add(o, k)
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty string for an unknown key, without logging.
    ''' </summary>
    Public Function GetCmt(ByVal k As String) As String
        Dim o As String
        Try
            o = CStr(comment.Item(k))
        Catch ex As Exception
            Return ("")
        End Try
        Return (o)
    End Function

    ''' <summary>
    ''' The key is normalised before the lookup, matching how AddLinkTaxa stored it. A missing key
    ''' gives an empty string.
    ''' </summary>
    Public Function GetLinkTaxa(ByVal k As String) As String
        Dim o As String
        Try
            k = k.Trim.ToUpper
            o = CStr(linktaxa.Item(k))
        Catch ex As Exception
            Return ("")
        End Try
        Return (o)
    End Function

    ''' <summary>
    ''' Writes one line as key, delimiter, value. For example, k "PRGDIR", d "=" and v "C:\x" give
    ''' "PRGDIR=C:\x".
    ''' </summary>
    Private Sub putLine(ByVal k As String, ByVal v As String, ByVal d As String)
        f.PutLine(k & d & v)
    End Sub

End Class
