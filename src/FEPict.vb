' Shows one picture in a zoomable window. SetPic must run before the form loads, because it keeps
' the original bitmap and the legend, start zoom and resize flag that Load then applies. Every
' zoom change, whether from the numeric box or a double-click on the picture, ends in sizeImage.
' sizeImage puts either the original or a scaled copy into the picture box and releases the copy
' it replaces. The form's position is shared with StartMain: it is read on load and written back
' on closing.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports log4net
Imports log4net.Config
Imports LfUtilities

Public Class FEPict
    Private Shared log4 As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType)

    ''' <summary>
    ''' Starts True, so value changes of the zoom box are ignored until SetPic has loaded a bitmap;
    ''' Load sets it again while it applies the start zoom itself.
    ''' </summary>
    Private lockflag As Boolean = True
    Private origImg As Bitmap
    Private fpath As String
    Private legende As String = ""
    Private copyright As String = "Copyright 2001 Beispiel Verlag"
    Private startzoom As Integer = 50
    Private scaleform As Boolean = False

    Public Sub SetPic(ByVal f As String, Optional ByVal legende As String = "", _
                      Optional ByVal startzoom As Integer = 50, _
                      Optional ByVal scaleform As Boolean = False)
        origImg = New Bitmap(f)
        fpath = f
        lockflag = False
        Me.legende = legende
        Me.startzoom = startzoom
        Me.scaleform = scaleform
    End Sub

    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Close()
    End Sub

    Private Sub FEPict_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) _
        Handles Me.FormClosed
        ' Releases whatever is shown, which at zoom 100 is the original bitmap itself.
        PictureBox1.Image.Dispose()
    End Sub

    ''' <summary> Quelle: http://www.codeproject.com/KB/graphics/GDIPlus_Zoom_Image.aspx?fid=1260887&select=3779186
    ''' Re-size Image in PictureBox
    ''' </summary>
    Private Sub sizeImage(ByVal zoom As Integer, ByVal picBox As PictureBox, _
                          Optional ByVal pSizeMode As PictureBoxSizeMode = PictureBoxSizeMode.CenterImage)
        Try
            Dim percent As Double
            Dim newbmp As Bitmap
            Dim gr As Graphics

            picBox.SizeMode = pSizeMode
      
            percent = zoom / 100

            ' At 100 the original bitmap itself is shown, which is why it is excluded when the old
            ' image is disposed; any other zoom draws a scaled copy, e.g. zoom 50 on an 800x600
            ' picture gives percent 0.5 and a 400x300 bitmap.
            Select Case zoom
                Case 100                
                    newbmp = origImg
                Case Else
                    ' A zoom so small that a side rounds to 0 makes the Bitmap constructor throw,
                    ' which ends in the catch below with a log entry and a message box.
                    newbmp = New Bitmap(CInt(origImg.Width * percent), CInt(origImg.Height * percent))
                    newbmp.SetResolution(origImg.HorizontalResolution, origImg.VerticalResolution)
                    gr = Graphics.FromImage(newbmp)
                    gr.InterpolationMode = InterpolationMode.HighQualityBicubic                    
                    gr.DrawImage(origImg, New Rectangle(0, 0, CInt(origImg.Width * percent), CInt(origImg.Height * percent)), 0, 0, origImg.Width, origImg.Height, GraphicsUnit.Pixel)
                    Util.DisposeIfNotNull(gr)
            End Select

            'Assign the new image to the PictureBox; a scaled copy it showed before is released
            Dim oldbmp As Image = picBox.Image
            picBox.Image = newbmp
            If oldbmp IsNot Nothing AndAlso oldbmp IsNot origImg Then oldbmp.Dispose()
        Catch ex As Exception
            log4.Error("Error in FEPict.sizeImage: " & ex.Message)
            MsgBox(ex.ToString())
        End Try
    End Sub

    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles NumericUpDown1.ValueChanged
        If Not lockflag Then
            Dim siz As Integer = Convert.ToInt32(NumericUpDown1.Value)
            sizeImage(siz, PictureBox1, PictureBoxSizeMode.CenterImage)
        End If
    End Sub

    Private Sub FEPict_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
        Handles Me.FormClosing
        StartMain.LastPictLocation = Me.Location
    End Sub

    Private Sub FEPict_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        lockflag = True        
        Me.Location = StartMain.LastPictLocation
        NumericUpDown1.Value = startzoom
        ' Called directly because lockflag suppresses the resize that the value change would
        ' otherwise trigger.
        sizeImage(Convert.ToInt32(NumericUpDown1.Value), PictureBox1, PictureBoxSizeMode.CenterImage)
        txtLegende.Text = legende
        lockflag = False

        ' Fits the form around the already scaled image, e.g. a 400x300 image gives a 450x400
        ' form.
        If scaleform Then
            Me.Width = PictureBox1.Image.Width + 50
            Me.Height = PictureBox1.Image.Height + 100
        End If

        ' Maximize Window automatically if too big
        Dim res() As Integer = StartMain.ScreenResolution()
        If (Me.Width > res(0)) Or (Me.Height > res(1)) Then
            Me.WindowState = FormWindowState.Maximized
        End If
    End Sub

    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles PictureBox1.DoubleClick
        ' Cycles 100 to 150 to 50 and back to 100, and any other zoom jumps to 100; each change
        ' resizes through ValueChanged.
        If NumericUpDown1.Value = 100 Then
            NumericUpDown1.Value = 150
        ElseIf NumericUpDown1.Value = 150 Then
            NumericUpDown1.Value = 50
        Else
            NumericUpDown1.Value = 100
        End If
    End Sub
End Class
