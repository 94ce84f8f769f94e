Imports System.Drawing.Printing
Imports SELTEVIO

Public Class MenuJobTests
    Private ReadOnly f As FEForma1 = TestApp.Main1()

    <Fact>
    Public Sub ExportPictureData_WritesOneRowAPicture()
        f.ExportBilddatenToolStripMenuItem.PerformClick()
        Dim lines As String() = File.ReadAllLines("bratatorpic.csv")
        Assert.Equal(11, lines.Length)
        Assert.Equal("SourceDBCode,ObjectShortName,ObjectLongName,PicturePath,PictureFileName,Location,PictureTimestamp,Link1Key", lines(0))
        Assert.Contains("""SCHFIT"",""Bellis perennis"",""Bellis perennis L."","""",""bellis_perennis_1.jpg"",""Zürich"",""2001-04-12"",""3""", lines)
    End Sub

    <Fact>
    Public Sub Print_LaysOutALongTextOnSeveralPages()
        Dim rtb As New RichTextBox With {.Text = String.Join(vbLf, Enumerable.Range(1, 200).Select(Function(i) "Zeile " & i))}
        Dim starts As New List(Of Integer)
        Using bm As New Bitmap(850, 1100), g As Graphics = Graphics.FromImage(bm)
            Dim pos As Integer = 0
            While pos < rtb.TextLength
                starts.Add(pos)
                pos = Win32Api.Print(rtb, pos, rtb.TextLength, New PrintPageEventArgs(g, New Rectangle(100, 100, 650, 900), New Rectangle(0, 0, 850, 1100), Nothing))
            End While
            Assert.Equal(rtb.TextLength, pos)
        End Using
        Assert.True(starts.Count > 1)
        Assert.True(starts.Skip(1).All(Function(s) rtb.Text(s - 1) = vbLf))
    End Sub
End Class
