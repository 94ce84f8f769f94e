Imports System.Data.Common
Imports LfUtilities

''' <summary>
''' The plant system of Stamm_Pflanzensystem_BratatorFitschen: THISHIRARCHIE is the rank (5
''' family, 7 genus, above 7 species), and the rows stand in the order of the system, so a genus
''' belongs to the nearest family before it.
''' </summary>
Public Class PlantIndex
    Public Const RankFamily As Integer = 5
    Public Const RankGenus As Integer = 7

    Private con As DbConnection
    Private genusList As DBSQL
    Private dbut As DBUtil

    Public Sub New(ByVal con As DbConnection)
        Me.con = con
        dbut = New DBUtil(con)
        dbut.StopOnErrFlagProperty = False
        genusList = New DBSQL(con, "SELECT ID, LATNAME AS PNAME FROM Stamm_Pflanzensystem_BratatorFitschen WHERE THISHIRARCHIE = " & RankGenus & " ORDER BY LATNAME")
    End Sub

    ''' <summary>
    ''' Binds the genus list (ID, PNAME) to lb; a filter that is not empty is applied.
    ''' </summary>
    Public Sub Fillcontrol(ByVal lb As ListControl, ByVal flt As String)
        If Not Util.IsEmpty(flt) Then genusList.SetFilter(flt)
        lb.DataSource = genusList.DvSQLProperty
        lb.DisplayMember = "PNAME"
        lb.ValueMember = "ID"
    End Sub

    ''' <summary>
    ''' Filters the genus list, e.g. "PNAME LIKE 'Ab%'"; Nothing removes the filter.
    ''' </summary>
    Public Sub setfilter(ByVal flt As String)
        If flt Is Nothing Then
            genusList.UnSetFilter()
        Else
            genusList.SetFilter(flt)
        End If
    End Sub

    ''' <summary>
    ''' Binds the species of a genus to lb: ID, THISHIRARCHIE, DEUTSCHNAME and the Latin name as
    ''' PNAME in column 3.
    ''' </summary>
    Public Sub Fillcontrol2(ByVal lb As ListControl, ByVal genus As String)
        Dim species As New DBSQL(con, "SELECT ID, THISHIRARCHIE, DEUTSCHNAME, LATNAME AS PNAME FROM Stamm_Pflanzensystem_BratatorFitschen WHERE THISHIRARCHIE > ? AND LATNAME LIKE ? ORDER BY LATNAME", False)
        species.AddPar(RankGenus)
        species.AddPar(genus & " %")
        species.LoadData()
        lb.DataSource = species.DvSQLProperty
        lb.DisplayMember = "PNAME"
        lb.ValueMember = "ID"
    End Sub

    Public Function GetGenusId(ByVal latname As String) As Integer
        Dim genus As String = Split(Trim(latname), " ")(0)
        dbut.SetCMD("SELECT ID FROM Stamm_Pflanzensystem_BratatorFitschen WHERE THISHIRARCHIE = ? AND LATNAME = ?")
        dbut.AddPar(CLng(RankGenus))
        dbut.AddPar(genus)
        Dim id As String = dbut.GetStringScalar()
        Return If(Util.IsEmpty(id), 0, CInt(id))
    End Function

    Public Function IsGenus(ByVal id As Integer) As Boolean
        dbut.SetCMD("SELECT THISHIRARCHIE FROM Stamm_Pflanzensystem_BratatorFitschen WHERE ID = ?")
        dbut.AddPar(CLng(id))
        Return dbut.GetStringScalar() = CStr(RankGenus)
    End Function

    ''' <summary>
    ''' The family is the last family row before the genus; "" when there is none.
    ''' </summary>
    Public Function GetFamily4Genus(ByVal genus As String) As String
        dbut.SetCMD("SELECT LATNAME FROM Stamm_Pflanzensystem_BratatorFitschen WHERE ID = (SELECT MAX(ID) FROM Stamm_Pflanzensystem_BratatorFitschen WHERE THISHIRARCHIE = ? AND ID < (SELECT MIN(ID) FROM Stamm_Pflanzensystem_BratatorFitschen WHERE THISHIRARCHIE = ? AND LATNAME = ?))")
        dbut.AddPar(CLng(RankFamily))
        dbut.AddPar(CLng(RankGenus))
        dbut.AddPar(If(genus, ""))
        Return dbut.GetStringScalar()
    End Function

    ''' <summary>
    ''' A SpecInfo for every species whose Latin name begins with flt ("" for all).
    ''' </summary>
    Public Function GetListOfSpecinfo(ByVal flt As String) As List(Of SpecInfo)
        Dim lst As New List(Of SpecInfo)
        dbut.SetCMD("SELECT ID FROM Stamm_Pflanzensystem_BratatorFitschen WHERE THISHIRARCHIE > ? AND LATNAME LIKE ? ORDER BY LATNAME")
        dbut.AddPar(CLng(RankGenus))
        dbut.AddPar(flt & "%")
        For Each rec As List(Of String) In dbut.GetStringRecordList(New String() {"ID"})
            lst.Add(New SpecInfo(CInt(rec(0))))
        Next
        Return lst
    End Function
End Class
