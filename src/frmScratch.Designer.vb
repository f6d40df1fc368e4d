<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScratch
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmScratch))
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.pbPlatter = New System.Windows.Forms.PictureBox
        Me.pbExitScratch = New System.Windows.Forms.PictureBox
        Me.tmrExit = New System.Windows.Forms.Timer
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblScratch = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList
        Me.SuspendLayout()
        '
        'pbPlatter
        '
        Me.pbPlatter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbPlatter.Image = CType(resources.GetObject("pbPlatter.Image"), System.Drawing.Image)
        Me.pbPlatter.Location = New System.Drawing.Point(0, 0)
        Me.pbPlatter.Name = "pbPlatter"
        Me.pbPlatter.Size = New System.Drawing.Size(480, 780)
        Me.pbPlatter.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'pbExitScratch
        '
        Me.pbExitScratch.Image = CType(resources.GetObject("pbExitScratch.Image"), System.Drawing.Image)
        Me.pbExitScratch.Location = New System.Drawing.Point(0, 290)
        Me.pbExitScratch.Name = "pbExitScratch"
        Me.pbExitScratch.Size = New System.Drawing.Size(62, 219)
        '
        'tmrExit
        '
        Me.tmrExit.Interval = 2000
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(356, 667)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(112, 111)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'lblScratch
        '
        Me.lblScratch.Location = New System.Drawing.Point(47, 385)
        Me.lblScratch.Name = "lblScratch"
        Me.lblScratch.Size = New System.Drawing.Size(15, 29)
        Me.lblScratch.Text = "-"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(112, 111)
        Me.ImageList1.Images.Clear()
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        '
        'frmScratch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ClientSize = New System.Drawing.Size(480, 780)
        Me.Controls.Add(Me.lblScratch)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.pbExitScratch)
        Me.Controls.Add(Me.pbPlatter)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmScratch"
        Me.Text = "frmScratch"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Private mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents pbPlatter As System.Windows.Forms.PictureBox
    Friend WithEvents pbExitScratch As System.Windows.Forms.PictureBox
    Friend WithEvents tmrExit As System.Windows.Forms.Timer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblScratch As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
End Class
