' Writes a comma-separated export with one line per picture for every SpecInfo returned by
' StartMain.Pi.GetListOfSpecinfo(""). A header line comes first, and each picture line starts with
' "SCHFIT" and ends with the owning SpecInfo's ID.
Imports log4net
Imports LfUtilities.Util
Imports LfUtilities


Public Class ExportPictureData
    Private fileName As String
    ReadOnly Property FileNameProperty As String
        Get
            Return fileName
        End Get
    End Property

    ''' <summary>
    ''' Only stores the path; no file is opened until Export is called.
    ''' </summary>
    Public Sub New(ByVal fileName As String)
        Me.fileName = fileName
    End Sub
    Public Sub Export()
        Dim daten As LFFile = New LFFile
        Dim us As String = ""
        ' Open File
        daten.OpenfileForWrite(fileName, "", False, Nothing)
        ' The Finally block closes the file even when fetching or writing fails partway.
        Try
            ' Fetch all SpecInfos
            Dim spli As List(Of SpecInfo) = StartMain.Pi.GetListOfSpecinfo("")

            ' Write a Header
            us = "SourceDBCode,ObjectShortName,ObjectLongName,PicturePath,PictureFileName,Location,PictureTimestamp,Link1Key"
            daten.PutLine(us)
            ' Create a pass through all Specinfos
            For Each sp As SpecInfo In spli
                ' Fetch Bestimmungsbilder
                For Each bilder As SpecInfo.Bild In sp.BildListeProperty
                    ' Write all Pintures
                    us = JoinE(New String() {"SCHFIT", sp.LnameProperty, sp.LnameVollstProperty, bilder.Pfad, bilder.Name, bilder.Fundort, bilder.Datum, CStr(sp.IdProperty)}, ",", Chr(34), "T")

                    ' The column order here must match the header written above.
                    daten.PutLine(us)
                Next
            Next
        Finally
            daten.CloseFile()
        End Try
    End Sub

End Class
