<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FEWeb
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.btBack = New System.Windows.Forms.Button()
        Me.btForward = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(584, 420)
        Me.WebBrowser1.TabIndex = 0
        '
        'btBack
        '
        Me.btBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btBack.Location = New System.Drawing.Point(12, 426)
        Me.btBack.Name = "btBack"
        Me.btBack.Size = New System.Drawing.Size(75, 23)
        Me.btBack.TabIndex = 1
        Me.btBack.Text = "< Zurück"
        Me.btBack.UseVisualStyleBackColor = True
        '
        'btForward
        '
        Me.btForward.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btForward.Location = New System.Drawing.Point(93, 426)
        Me.btForward.Name = "btForward"
        Me.btForward.Size = New System.Drawing.Size(75, 23)
        Me.btForward.TabIndex = 2
        Me.btForward.Text = "Vor >"
        Me.btForward.UseVisualStyleBackColor = True
        '
        'FEWeb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 461)
        Me.Controls.Add(Me.btForward)
        Me.Controls.Add(Me.btBack)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Name = "FEWeb"
        Me.Text = "FEWeb"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents btBack As System.Windows.Forms.Button
    Friend WithEvents btForward As System.Windows.Forms.Button
End Class
