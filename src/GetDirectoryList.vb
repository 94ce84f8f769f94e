' Walks a folder tree recursively, either to collect file paths or to find one file by name.
' FindFile compares names without regard to case or surrounding spaces and skips folders
' registered through AddSkipDir. It leaves the full path of a match in FullFileName. FillList
' appends every file path it reaches to DirectoryList. Errors, such as a folder that can't be
' read, are logged and end the walk of that folder only.
Imports System.IO
Imports log4net
Imports log4net.Config

Public Class GetDirectoryList
    Private Shared log4 As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType)

    Private dirList As ArrayList
    Private skipdirlist As Collection
    Private ffname As String

    Public ReadOnly Property DirectoryList() As ArrayList
        Get
            Return dirList
        End Get
    End Property

    Public ReadOnly Property FullFileName() As String
        Get
            Return ffname
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        dirList = New ArrayList(30000)
        skipdirlist = New Collection
    End Sub

    Public Sub AddSkipDir(ByVal d As String)
        Try
            ' The upper-cased, trimmed path is stored as the item, with the path as given as its
            ' key; a key already present makes Add throw, which is only logged.
            skipdirlist.Add(d.ToUpper().Trim(), d)
        Catch ex As Exception
            log4.Error("Error in GetDirectoryList.AddSkipDir: " & ex.Message)
        End Try
    End Sub

    Public Function IsInSkipDir(ByVal d As String) As Boolean
        Try
            ' An unlisted folder makes the lookup throw, so it is logged and reported as False.
            If CStr(skipdirlist.Item(d.ToUpper().Trim())) = d.ToUpper().Trim() Then
                Return True
            End If
        Catch ex As Exception
            log4.Error("Error in GetDirectoryList.IsInSkipDir: " & ex.Message)
            Return False
        End Try
    End Function


    Private Sub FillList(ByVal Folder As String)
        Try
            Dim di As New DirectoryInfo(Folder)
            Dim diar As DirectoryInfo() = di.GetDirectories
            Dim filearr As FileInfo() = di.GetFiles()

            ' Files are added before the subfolders are walked, so each folder's files come before
            ' those of its subfolders.
            For Each file As FileInfo In filearr
                dirList.Add(file.FullName)
            Next

            If Not diar Is Nothing Then
                For Each ldir As DirectoryInfo In diar
                    FillList(Folder & "\\" & ldir.Name)
                Next
            End If
        Catch ex As Exception
            log4.Error("Error in GetDirectoryList.FillList: " & ex.Message)
        End Try
    End Sub

    Public Sub FindFile(ByVal Folder As String, ByVal filename As String)
        Try
            Dim di As New DirectoryInfo(Folder)
            Dim diar() As DirectoryInfo = di.GetDirectories
            Dim filearr() As FileInfo = di.GetFiles
            Dim fn As String = filename.Trim.ToUpper

            If IsInSkipDir(Folder) Then
                Return
            End If

            ' A match returns from this level without searching its subfolders. FullFileName is
            ' never cleared, so it keeps an earlier result when nothing is found.
            For Each file As FileInfo In filearr
                If (file.Name.Trim.ToUpper() = fn) Then
                    ffname = file.FullName
                    Return
                End If
            Next

            If Not diar Is Nothing Then
                For Each ldir As DirectoryInfo In diar
                    FindFile(Folder & "\" & ldir.Name, filename)
                Next
            End If

        Catch ex As Exception
            log4.Error("Error in GetDirectoryList.FindFile: " & ex.Message)
        End Try
    End Sub
End Class
