Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.LfUtilities

    ''' <summary>
    ''' Shared helpers of the LfUtilities library: empty tests for strings and database values,
    ''' regular expressions, files and CSV joining.
    ''' </summary>
    Public Class Util

        ''' <summary>
        ''' Nothing, DBNull and the empty string count as empty.
        ''' </summary>
        Public Shared Function IsEmpty(ByVal o As Object) As Boolean
            Return o Is Nothing OrElse IsDBNull(o) OrElse (TypeOf o Is String AndAlso CStr(o).Length = 0)
        End Function

        Public Shared Sub DisposeIfNotNull(ByVal o As Object)
            If TypeOf o Is IDisposable Then CType(o, IDisposable).Dispose()
        End Sub

        Private Shared Function getOptions(ignoreCase As Boolean, multiLine As Boolean, singleLine As Boolean) As RegexOptions
            Dim opt As RegexOptions = RegexOptions.None
            If ignoreCase Then opt = opt Or RegexOptions.IgnoreCase
            If multiLine Then opt = opt Or RegexOptions.Multiline
            If singleLine Then opt = opt Or RegexOptions.Singleline
            Return opt
        End Function

        Public Shared Function Match(ByVal s As String, ByVal p As String, ByVal ignoreCase As Boolean,
                                     ByVal multiLine As Boolean, ByVal singleLine As Boolean) As Boolean
            Return Regex.IsMatch(s, p, getOptions(ignoreCase, multiLine, singleLine))
        End Function

        ''' <summary>
        ''' The first match: element 0 is the whole match, then one element a group. Nothing when
        ''' the pattern does not match.
        ''' </summary>
        Public Shared Function Matches(ByVal s As String, ByVal p As String, ByVal ignoreCase As Boolean,
                                       ByVal multiLine As Boolean, ByVal singleLine As Boolean) As String()
            Dim m As System.Text.RegularExpressions.Match = Regex.Match(s, p, getOptions(ignoreCase, multiLine, singleLine))
            If Not m.Success Then Return Nothing
            Return (From g As Group In m.Groups Select g.Value).ToArray
        End Function

        ''' <summary>
        ''' 0 when the file exists in the folder, -1 when it does not.
        ''' </summary>
        Public Shared Function FileExists(ByVal folder As String, ByVal fileName As String) As Integer
            Return If(File.Exists(Path.Combine(folder, fileName)), 0, -1)
        End Function

        ''' <summary>
        ''' Splits at CR LF, LF or CR. A line break at the end adds no empty line.
        ''' </summary>
        Public Shared Function GetLineList(ByVal text As String, ByVal keepEmptyLines As Boolean) As String()
            Dim lines As String() = Regex.Split(text, "\r\n|\n|\r")
            If lines.Length > 0 AndAlso lines(lines.Length - 1).Length = 0 Then ReDim Preserve lines(lines.Length - 2)
            If keepEmptyLines Then Return lines
            Return lines.Where(Function(l) l.Trim.Length > 0).ToArray
        End Function

        Public Shared Function GetApplicationFolderName() As String
            Return LFUtil.lf_GetApplicationFolderName()
        End Function

        ''' <summary>
        ''' Joins the values with sep, each one wrapped in quote with inner quotes doubled. The
        ''' option "T" trims each value. Nothing becomes an empty value.
        ''' </summary>
        Public Shared Function JoinE(ByVal values As String(), ByVal sep As String, ByVal quote As String,
                                     Optional ByVal opt As String = "") As String
            Dim parts As New List(Of String)
            For Each v As String In values
                v = If(v, "")
                If opt.ToUpper.Contains("T") Then v = v.Trim
                If quote.Length > 0 Then v = quote & v.Replace(quote, quote & quote) & quote
                parts.Add(v)
            Next
            Return String.Join(sep, parts)
        End Function
    End Class

    Public Module StringExtensions
        <Extension()>
        Public Function AlltrimSet(ByVal s As String, ByVal trimset As String) As String
            Return LFUtil.lf_AlltrimSet(s, trimset)
        End Function

        <Extension()>
        Public Function IsEmpty(ByVal s As String) As Boolean
            Return Util.IsEmpty(s)
        End Function
    End Module

    ''' <summary>
    ''' A text file read whole, or written line by line.
    ''' </summary>
    Public Class LFFile
        Private writer As StreamWriter

        Public Function GetContent(ByVal folder As String, ByVal fileName As String) As String
            Return File.ReadAllText(Path.Combine(folder, fileName), Encoding.Default)
        End Function

        Public Sub OpenfileForWrite(ByVal fileName As String, ByVal folder As String, ByVal appendFlag As Boolean,
                                    ByVal enc As Encoding)
            writer = New StreamWriter(Path.Combine(folder, fileName), appendFlag, If(enc, Encoding.UTF8))
        End Sub

        Public Sub PutLine(ByVal s As String)
            writer.WriteLine(s)
        End Sub

        Public Sub CloseFile()
            writer.Close()
        End Sub
    End Class

    Public Class FileUtil
        ''' <summary>
        ''' The first file of that name in the folder or below it, or Nothing.
        ''' </summary>
        Public Shared Function lf_FindFileInfo(ByVal folder As String, ByVal fileName As String) As FileInfo
            Return LFUtil.lf_DoRecursiveFileSearch(folder, fileName)
        End Function
    End Class

End Namespace
