' Holds the application's lookup tables as LookupTable instances, one field and property per
' table; each is created only when its Fill method is called and is Nothing before that. Most
' Basis fills cache a whole table with numeric keys, so values are read by integer ID.
' FillZeigerwerteWertigkeiten caches with the composite key ZeigerwerteID/Wertigkeit, and
' FillAnmerkung reads from the separate Anmerkungen connection. The FillPflanzensystem methods
' build Stammdaten tables that store only a query template and query the database on every read by
' ArtID. Dispose disposes every table that has been created.
Imports System.Windows.Forms
Imports LfUtilities.Util

Imports log4net
Imports System.Reflection
Imports System.Data.OleDb

Public Class PlantInfoDB
    Implements IDisposable

    Private Shared log4 As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Numeric-key cache of Basis_Arealbildung, Nothing until FillArealBildung runs; values are
    ''' read with GetValue(Integer) by ArealbildungID.
    ''' </summary>
    Private arealBildung As LookupTable

    Public ReadOnly Property ArealBildungProperty As LookupTable
        Get
            Return arealBildung
        End Get
    End Property

    Private ausbreitung As LookupTable

    Public ReadOnly Property AusbreitungProperty As LookupTable
        Get
            Return ausbreitung
        End Get
    End Property

    Private autoren As LookupTable

    Public ReadOnly Property AutorenProperty As LookupTable
        Get
            Return autoren
        End Get
    End Property

    Private bluetezeiten As LookupTable

    Public ReadOnly Property BluetezeitenProperty As LookupTable
        Get
            Return bluetezeiten
        End Get
    End Property

    Private haeufigkeiten As LookupTable

    Public ReadOnly Property HaeufigkeitenProperty As LookupTable
        Get
            Return haeufigkeiten
        End Get
    End Property

    Private lebensformen As LookupTable

    Public ReadOnly Property LebensformenProperty As LookupTable
        Get
            Return lebensformen
        End Get
    End Property

    Private schutz As LookupTable

    Public ReadOnly Property SchutzProperty As LookupTable
        Get
            Return schutz
        End Get
    End Property

    Private schutz_grad As LookupTable

    Public ReadOnly Property SchutzGradProperty As LookupTable
        Get
            Return schutz_grad
        End Get
    End Property

    Private verbreitung As LookupTable

    Public ReadOnly Property VerbreitungProperty As LookupTable
        Get
            Return verbreitung
        End Get
    End Property

    Private zeigerwerte As LookupTable

    Public ReadOnly Property ZeigerwerteProperty As LookupTable
        Get
            Return zeigerwerte
        End Get
    End Property

    Private zeigerwerte_wertigkeiten As LookupTable

    ''' <summary>
    ''' Unlike the other properties this one has a setter, so a caller can swap in another table;
    ''' Dispose then disposes whichever table is assigned.
    ''' </summary>
    Public Property ZeigerwerteWertigkeitenProperty As LookupTable
        Get
            Return zeigerwerte_wertigkeiten
        End Get
        Set(ByVal value As LookupTable)
            zeigerwerte_wertigkeiten = value
        End Set
    End Property

    Private anmerkung As LookupTable

    Public ReadOnly Property AnmerkungProperty As LookupTable
        Get
            Return anmerkung
        End Get
    End Property

    ' Stammdaten

    Private stamm_pflanzensystem_arealbildung As LookupTable

    ''' <summary>
    ''' Stammdaten tables hold no rows; each read queries the table by ArtID through the stored
    ''' template.
    ''' </summary>
    Public ReadOnly Property StammPflanzensystemArealbildungProperty As LookupTable
        Get
            Return stamm_pflanzensystem_arealbildung
        End Get
    End Property

    Private stamm_pflanzensystem_ausbreitung As LookupTable

    Public ReadOnly Property StammPflanzensystemAusbreitungProperty As LookupTable
        Get
            Return stamm_pflanzensystem_ausbreitung
        End Get
    End Property

    Private stamm_pflanzensystem_bluetezeiten As LookupTable

    Public ReadOnly Property StammPflanzensystemBluetezeitenProperty As LookupTable
        Get
            Return stamm_pflanzensystem_bluetezeiten
        End Get
    End Property

    Private stamm_pflanzensystem_dsynonyme As LookupTable

    Public ReadOnly Property StammPflanzensystemDSynonymeProperty As LookupTable
        Get
            Return stamm_pflanzensystem_dsynonyme
        End Get
    End Property

    Private stamm_pflanzensystem_haeufigkeiten As LookupTable

    Public ReadOnly Property StammPflanzensystemHaeufigkeitenProperty As LookupTable
        Get
            Return stamm_pflanzensystem_haeufigkeiten
        End Get
    End Property

    Private stamm_pflanzensystem_lebensformen As LookupTable

    Public ReadOnly Property StammPflanzensystemLebensformenProperty As LookupTable
        Get
            Return stamm_pflanzensystem_lebensformen
        End Get
    End Property

    Private stamm_pflanzensystem_lsynonyme As LookupTable

    ''' <summary>
    ''' GenusInfo reads its synonyms from this table with GetValueList(id, "Text").
    ''' </summary>
    Public ReadOnly Property StammPflanzensystemLSynonymeProperty As LookupTable
        Get
            Return stamm_pflanzensystem_lsynonyme
        End Get
    End Property

    Private stamm_pflanzensystem_schutz As LookupTable

    Public ReadOnly Property StammPflanzensystemSchutzProperty As LookupTable
        Get
            Return stamm_pflanzensystem_schutz
        End Get
    End Property

    Private stamm_pflanzensystem_verbreitung As LookupTable

    Public ReadOnly Property StammPflanzensystemVerbreitungProperty As LookupTable
        Get
            Return stamm_pflanzensystem_verbreitung
        End Get
    End Property

    Private stamm_pflanzensystem_zeigerwerte As LookupTable

    Public ReadOnly Property StammPflanzensystemZeigerwerteProperty As LookupTable
        Get
            Return stamm_pflanzensystem_zeigerwerte
        End Get
    End Property

    Public Sub FillArealBildung()
        ' Yields 'SELECT ArealbildungID AS LOOKUPID, A.* FROM Basis_Arealbildung A ORDER BY
        ' ArealbildungID' and stores each row in the array slot equal to its ID.
        arealBildung = New LookupTable("Basis_Arealbildung", "ArealbildungID", StartMain.ConnFlora, True)
    End Sub

    Public Sub FillAusbreitung()
        ' Each numeric-key Basis fill reads the whole table at once over StartMain.ConnFlora and
        ' assigns a new table to its field, replacing any earlier one.
        ausbreitung = New LookupTable("Basis_Ausbreitung", "AusbreitungID", StartMain.ConnFlora, True)
    End Sub

    Public Sub FillAutoren()
        autoren = New LookupTable("Basis_Autoren", "AutorenID", StartMain.ConnFlora, True)
    End Sub

    Public Sub FillBluetezeiten()
        ' Table and key column names contain umlauts and are placed in the query exactly as
        ' written here.
        bluetezeiten = New LookupTable("Basis_Blütezeiten", "BlütezeitenID", StartMain.ConnFlora, True)
    End Sub

    Public Sub FillHaeufigkeiten()
        haeufigkeiten = New LookupTable("Basis_Häufigkeiten", "HäufigkeitenID", StartMain.ConnFlora, True)
    End Sub

    Public Sub FillLebensformen()
        lebensformen = New LookupTable("Basis_Lebensformen", "LebensformenID", StartMain.ConnFlora, True)
    End Sub

    Public Sub FillSchutz()
        schutz = New LookupTable("Basis_Schutz", "SchutzID", StartMain.ConnFlora, True)
    End Sub

    Public Sub FillSchutzGrad()
        ' Here the key column is GradID rather than a name derived from the table.
        schutz_grad = New LookupTable("Basis_Schutz_Grad", "GradID", StartMain.ConnFlora, True)
    End Sub

    Public Sub FillVerbreitung()
        verbreitung = New LookupTable("Basis_Verbreitung", "VerbreitungID", StartMain.ConnFlora, True)
    End Sub

    Public Sub FillZeigerwerte()
        zeigerwerte = New LookupTable("Basis_Zeigerwerte", "ZeigerwerteID", StartMain.ConnFlora, True)
    End Sub

    Public Sub FillZeigerwerteWertigkeiten()
        Dim idcolNames As String()
        ' Lookups must pass the parts in this same order, e.g. GetValue({"3", "5"}) for
        ' ZeigerwerteID 3 and Wertigkeit 5, which gives the key '3/5'.
        idcolNames = {"ZeigerwerteID", "Wertigkeit"}
        zeigerwerte_wertigkeiten = New LookupTable("Basis_Zeigerwerte_Wertigkeiten", idcolNames, StartMain.ConnFlora)
    End Sub

    Public Sub FillAnmerkung()
        ' Anmerkung is the only table read over StartMain.ConnAnmerkungen; all others use
        ' StartMain.ConnFlora.
        anmerkung = New LookupTable("Anmerkung", "ID", StartMain.ConnAnmerkungen, True)
    End Sub

    ' Stammdaten

    Public Sub FillPflanzensystemArealbildung()
        ' The empty sql argument selects the built-in template 'SELECT $$COL$ FROM
        ' Stamm_Pflanzensystem_Arealbildung WHERE ArtID = $$ID$'; nothing is read until a getter
        ' runs.
        stamm_pflanzensystem_arealbildung = New LookupTable("Stamm_Pflanzensystem_Arealbildung", StartMain.ConnFlora, "")
    End Sub

    Public Sub FillPflanzensystemAusbreitung()
        stamm_pflanzensystem_ausbreitung = New LookupTable("Stamm_Pflanzensystem_Ausbreitung", StartMain.ConnFlora, "")
    End Sub

    Public Sub FillPflanzensystemBluetezeiten()
        ' Like the other Stammdaten fills, this only stores the query template, so it does not
        ' touch the database until a later read.
        stamm_pflanzensystem_bluetezeiten = New LookupTable("Stamm_Pflanzensystem_Blütezeiten", StartMain.ConnFlora, "")
    End Sub

    Public Sub FillPflanzensystemDSynonyme()
        stamm_pflanzensystem_dsynonyme = New LookupTable("Stamm_Pflanzensystem_DSynonyme", StartMain.ConnFlora, "")
    End Sub

    Public Sub FillPflanzensystemHaeufigkeiten()
        stamm_pflanzensystem_haeufigkeiten = New LookupTable("Stamm_Pflanzensystem_Häufigkeiten", StartMain.ConnFlora, "")
    End Sub

    Public Sub FillPflanzensystemLebensformen()
        stamm_pflanzensystem_lebensformen = New LookupTable("Stamm_Pflanzensystem_Lebensformen", StartMain.ConnFlora, "")
    End Sub

    Public Sub FillPflanzensystemLSynonyme()
        ' GetValueList on this table supplies the names that GenusInfo lists after 'Synonyme:'.
        stamm_pflanzensystem_lsynonyme = New LookupTable("Stamm_Pflanzensystem_LSynonyme", StartMain.ConnFlora, "")
    End Sub

    Public Sub FillPflanzensystemSchutz()
        stamm_pflanzensystem_schutz = New LookupTable("Stamm_Pflanzensystem_Schutz", StartMain.ConnFlora, "")
    End Sub

    Public Sub FillPflanzensystemVerbreitung()
        stamm_pflanzensystem_verbreitung = New LookupTable("Stamm_Pflanzensystem_Verbreitung", StartMain.ConnFlora, "")
    End Sub

    Public Sub FillPflanzensystemZeigerwerte()
        ' Dispose below covers all twelve Basis and Anmerkung tables and all ten Stammdaten tables
        ' declared in this class.
        stamm_pflanzensystem_zeigerwerte = New LookupTable("Stamm_Pflanzensystem_Zeigerwerte", StartMain.ConnFlora, "")
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' A table whose Fill method has not run is Nothing and skipped.
            If disposing Then
                ' Lookup tables
                arealBildung?.Dispose()
                ausbreitung?.Dispose()
                autoren?.Dispose()
                bluetezeiten?.Dispose()
                haeufigkeiten?.Dispose()
                lebensformen?.Dispose()
                schutz?.Dispose()
                schutz_grad?.Dispose()
                verbreitung?.Dispose()
                zeigerwerte?.Dispose()
                zeigerwerte_wertigkeiten?.Dispose()
                anmerkung?.Dispose()
                ' Stammdaten
                stamm_pflanzensystem_arealbildung?.Dispose()
                stamm_pflanzensystem_ausbreitung?.Dispose()
                stamm_pflanzensystem_bluetezeiten?.Dispose()
                stamm_pflanzensystem_dsynonyme?.Dispose()
                stamm_pflanzensystem_haeufigkeiten?.Dispose()
                stamm_pflanzensystem_lebensformen?.Dispose()
                stamm_pflanzensystem_lsynonyme?.Dispose()
                stamm_pflanzensystem_schutz?.Dispose()
                stamm_pflanzensystem_verbreitung?.Dispose()
                stamm_pflanzensystem_zeigerwerte?.Dispose()
            End If

        End If
        ' Set even when disposing is False, so any later call does nothing.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

End Class
