<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDECKS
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDECKS))
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PB2 = New System.Windows.Forms.ProgressBar
        Me.PB1 = New System.Windows.Forms.ProgressBar
        Me.cmdCue = New System.Windows.Forms.PictureBox
        Me.cmdPlay = New System.Windows.Forms.PictureBox
        Me.pTpu1 = New System.Windows.Forms.PictureBox
        Me.pTpd1 = New System.Windows.Forms.PictureBox
        Me.Ppu1 = New System.Windows.Forms.PictureBox
        Me.Ppd1 = New System.Windows.Forms.PictureBox
        Me.lblPitch1 = New System.Windows.Forms.Label
        Me.lblPitch2 = New System.Windows.Forms.Label
        Me.tmr100 = New System.Windows.Forms.Timer
        Me.ImageList1 = New System.Windows.Forms.ImageList
        Me.Platter = New System.Windows.Forms.PictureBox
        Me.cmdPowerOff = New System.Windows.Forms.PictureBox
        Me.tmrPlatter = New System.Windows.Forms.Timer
        Me.tmrStutter = New System.Windows.Forms.Timer
        Me.cmdLight2 = New System.Windows.Forms.PictureBox
        Me.ILlights = New System.Windows.Forms.ImageList
        Me.cmdLight1 = New System.Windows.Forms.PictureBox
        Me.cmdExit = New System.Windows.Forms.PictureBox
        Me.tmrExit = New System.Windows.Forms.Timer
        Me.cmdAutofade = New System.Windows.Forms.PictureBox
        Me.cmdLight3 = New System.Windows.Forms.PictureBox
        Me.cmdLight4 = New System.Windows.Forms.PictureBox
        Me.xKnob = New System.Windows.Forms.PictureBox
        Me.PitchKnob = New System.Windows.Forms.PictureBox
        Me.tmrAutoFade = New System.Windows.Forms.Timer
        Me.tmrKeyWait = New System.Windows.Forms.Timer
        Me.tmrSplash = New System.Windows.Forms.Timer
        Me.tmrSkip = New System.Windows.Forms.Timer
        Me.lblDisplay1 = New System.Windows.Forms.LinkLabel
        Me.lblDisplay2 = New System.Windows.Forms.LinkLabel
        Me.cmdRewind = New System.Windows.Forms.PictureBox
        Me.cmdForward = New System.Windows.Forms.PictureBox
        Me.Splash = New System.Windows.Forms.PictureBox
        Me.cmdPlatterBlank = New System.Windows.Forms.PictureBox
        Me.lblVersion = New System.Windows.Forms.Label
        Me.tmrTt = New System.Windows.Forms.Timer
        Me.lblTime1 = New System.Windows.Forms.LinkLabel
        Me.lblTime2 = New System.Windows.Forms.LinkLabel
        Me.tmrFadeMode = New System.Windows.Forms.Timer
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(480, 800)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'PB2
        '
        Me.PB2.Location = New System.Drawing.Point(244, 268)
        Me.PB2.Name = "PB2"
        Me.PB2.Size = New System.Drawing.Size(224, 13)
        '
        'PB1
        '
        Me.PB1.Location = New System.Drawing.Point(14, 268)
        Me.PB1.Name = "PB1"
        Me.PB1.Size = New System.Drawing.Size(225, 13)
        '
        'cmdCue
        '
        Me.cmdCue.Image = CType(resources.GetObject("cmdCue.Image"), System.Drawing.Image)
        Me.cmdCue.Location = New System.Drawing.Point(5, 514)
        Me.cmdCue.Name = "cmdCue"
        Me.cmdCue.Size = New System.Drawing.Size(56, 66)
        Me.cmdCue.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'cmdPlay
        '
        Me.cmdPlay.Image = CType(resources.GetObject("cmdPlay.Image"), System.Drawing.Image)
        Me.cmdPlay.Location = New System.Drawing.Point(6, 616)
        Me.cmdPlay.Name = "cmdPlay"
        Me.cmdPlay.Size = New System.Drawing.Size(56, 70)
        Me.cmdPlay.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'pTpu1
        '
        Me.pTpu1.Image = CType(resources.GetObject("pTpu1.Image"), System.Drawing.Image)
        Me.pTpu1.Location = New System.Drawing.Point(278, 480)
        Me.pTpu1.Name = "pTpu1"
        Me.pTpu1.Size = New System.Drawing.Size(122, 97)
        Me.pTpu1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'pTpd1
        '
        Me.pTpd1.Image = CType(resources.GetObject("pTpd1.Image"), System.Drawing.Image)
        Me.pTpd1.Location = New System.Drawing.Point(79, 480)
        Me.pTpd1.Name = "pTpd1"
        Me.pTpd1.Size = New System.Drawing.Size(123, 97)
        Me.pTpd1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'Ppu1
        '
        Me.Ppu1.Image = CType(resources.GetObject("Ppu1.Image"), System.Drawing.Image)
        Me.Ppu1.Location = New System.Drawing.Point(189, 578)
        Me.Ppu1.Name = "Ppu1"
        Me.Ppu1.Size = New System.Drawing.Size(101, 109)
        Me.Ppu1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'Ppd1
        '
        Me.Ppd1.Image = CType(resources.GetObject("Ppd1.Image"), System.Drawing.Image)
        Me.Ppd1.Location = New System.Drawing.Point(184, 368)
        Me.Ppd1.Name = "Ppd1"
        Me.Ppd1.Size = New System.Drawing.Size(107, 109)
        Me.Ppd1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'lblPitch1
        '
        Me.lblPitch1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.lblPitch1.Font = New System.Drawing.Font("Agency FB", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblPitch1.ForeColor = System.Drawing.Color.Khaki
        Me.lblPitch1.Location = New System.Drawing.Point(14, 202)
        Me.lblPitch1.Name = "lblPitch1"
        Me.lblPitch1.Size = New System.Drawing.Size(229, 25)
        Me.lblPitch1.Text = "Pitch Deck A"
        Me.lblPitch1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPitch2
        '
        Me.lblPitch2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.lblPitch2.Font = New System.Drawing.Font("Agency FB", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblPitch2.ForeColor = System.Drawing.Color.Khaki
        Me.lblPitch2.Location = New System.Drawing.Point(244, 202)
        Me.lblPitch2.Name = "lblPitch2"
        Me.lblPitch2.Size = New System.Drawing.Size(225, 25)
        Me.lblPitch2.Text = "Pitch Deck B"
        Me.lblPitch2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tmr100
        '
        Me.tmr100.Enabled = True
        Me.tmr100.Interval = 500
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(82, 82)
        Me.ImageList1.Images.Clear()
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource10"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource11"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource12"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource13"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource14"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource15"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource16"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource17"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource18"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource19"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource20"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource21"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource22"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource23"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource24"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource25"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource26"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource27"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource28"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource29"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource30"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource31"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource32"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource33"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource34"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource35"), System.Drawing.Image))
        '
        'Platter
        '
        Me.Platter.Image = CType(resources.GetObject("Platter.Image"), System.Drawing.Image)
        Me.Platter.Location = New System.Drawing.Point(198, 485)
        Me.Platter.Name = "Platter"
        Me.Platter.Size = New System.Drawing.Size(82, 82)
        Me.Platter.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'cmdPowerOff
        '
        Me.cmdPowerOff.Image = CType(resources.GetObject("cmdPowerOff.Image"), System.Drawing.Image)
        Me.cmdPowerOff.Location = New System.Drawing.Point(8, 318)
        Me.cmdPowerOff.Name = "cmdPowerOff"
        Me.cmdPowerOff.Size = New System.Drawing.Size(56, 68)
        Me.cmdPowerOff.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'tmrPlatter
        '
        Me.tmrPlatter.Enabled = True
        Me.tmrPlatter.Interval = 90
        '
        'tmrStutter
        '
        Me.tmrStutter.Interval = 80
        '
        'cmdLight2
        '
        Me.cmdLight2.Image = CType(resources.GetObject("cmdLight2.Image"), System.Drawing.Image)
        Me.cmdLight2.Location = New System.Drawing.Point(143, 34)
        Me.cmdLight2.Name = "cmdLight2"
        Me.cmdLight2.Size = New System.Drawing.Size(87, 23)
        Me.cmdLight2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'ILlights
        '
        Me.ILlights.ImageSize = New System.Drawing.Size(100, 100)
        Me.ILlights.Images.Clear()
        Me.ILlights.Images.Add(CType(resources.GetObject("resource36"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource37"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource38"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource39"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource40"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource41"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource42"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource43"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource44"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource45"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource46"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource47"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource48"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource49"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource50"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource51"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource52"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource53"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource54"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource55"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource56"), System.Drawing.Image))
        Me.ILlights.Images.Add(CType(resources.GetObject("resource57"), System.Drawing.Image))
        '
        'cmdLight1
        '
        Me.cmdLight1.Image = CType(resources.GetObject("cmdLight1.Image"), System.Drawing.Image)
        Me.cmdLight1.Location = New System.Drawing.Point(35, 34)
        Me.cmdLight1.Name = "cmdLight1"
        Me.cmdLight1.Size = New System.Drawing.Size(87, 23)
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.Image = CType(resources.GetObject("cmdExit.Image"), System.Drawing.Image)
        Me.cmdExit.Location = New System.Drawing.Point(435, 1)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(43, 56)
        Me.cmdExit.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'tmrExit
        '
        Me.tmrExit.Interval = 2000
        '
        'cmdAutofade
        '
        Me.cmdAutofade.Image = CType(resources.GetObject("cmdAutofade.Image"), System.Drawing.Image)
        Me.cmdAutofade.Location = New System.Drawing.Point(7, 424)
        Me.cmdAutofade.Name = "cmdAutofade"
        Me.cmdAutofade.Size = New System.Drawing.Size(56, 66)
        Me.cmdAutofade.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'cmdLight3
        '
        Me.cmdLight3.Image = CType(resources.GetObject("cmdLight3.Image"), System.Drawing.Image)
        Me.cmdLight3.Location = New System.Drawing.Point(236, 34)
        Me.cmdLight3.Name = "cmdLight3"
        Me.cmdLight3.Size = New System.Drawing.Size(87, 23)
        '
        'cmdLight4
        '
        Me.cmdLight4.Image = CType(resources.GetObject("cmdLight4.Image"), System.Drawing.Image)
        Me.cmdLight4.Location = New System.Drawing.Point(339, 34)
        Me.cmdLight4.Name = "cmdLight4"
        Me.cmdLight4.Size = New System.Drawing.Size(87, 23)
        '
        'xKnob
        '
        Me.xKnob.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.xKnob.Image = CType(resources.GetObject("xKnob.Image"), System.Drawing.Image)
        Me.xKnob.Location = New System.Drawing.Point(57, 702)
        Me.xKnob.Name = "xKnob"
        Me.xKnob.Size = New System.Drawing.Size(65, 67)
        Me.xKnob.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'PitchKnob
        '
        Me.PitchKnob.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PitchKnob.Image = CType(resources.GetObject("PitchKnob.Image"), System.Drawing.Image)
        Me.PitchKnob.Location = New System.Drawing.Point(436, 489)
        Me.PitchKnob.Name = "PitchKnob"
        Me.PitchKnob.Size = New System.Drawing.Size(45, 45)
        Me.PitchKnob.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'tmrAutoFade
        '
        Me.tmrAutoFade.Interval = 500
        '
        'tmrKeyWait
        '
        Me.tmrKeyWait.Interval = 1200
        '
        'tmrSplash
        '
        Me.tmrSplash.Enabled = True
        Me.tmrSplash.Interval = 3500
        '
        'lblDisplay1
        '
        Me.lblDisplay1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.lblDisplay1.Font = New System.Drawing.Font("Agency FB", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblDisplay1.ForeColor = System.Drawing.Color.DodgerBlue
        Me.lblDisplay1.Location = New System.Drawing.Point(14, 64)
        Me.lblDisplay1.Name = "lblDisplay1"
        Me.lblDisplay1.Size = New System.Drawing.Size(229, 138)
        Me.lblDisplay1.TabIndex = 100
        Me.lblDisplay1.TabStop = False
        Me.lblDisplay1.Text = "Click to load deck A"
        '
        'lblDisplay2
        '
        Me.lblDisplay2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.lblDisplay2.Font = New System.Drawing.Font("Agency FB", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblDisplay2.ForeColor = System.Drawing.Color.DodgerBlue
        Me.lblDisplay2.Location = New System.Drawing.Point(244, 64)
        Me.lblDisplay2.Name = "lblDisplay2"
        Me.lblDisplay2.Size = New System.Drawing.Size(225, 138)
        Me.lblDisplay2.TabIndex = 99
        Me.lblDisplay2.TabStop = False
        Me.lblDisplay2.Text = "Click to load deck B"
        '
        'cmdRewind
        '
        Me.cmdRewind.Image = CType(resources.GetObject("cmdRewind.Image"), System.Drawing.Image)
        Me.cmdRewind.Location = New System.Drawing.Point(89, 611)
        Me.cmdRewind.Name = "cmdRewind"
        Me.cmdRewind.Size = New System.Drawing.Size(76, 71)
        Me.cmdRewind.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'cmdForward
        '
        Me.cmdForward.Image = CType(resources.GetObject("cmdForward.Image"), System.Drawing.Image)
        Me.cmdForward.Location = New System.Drawing.Point(309, 612)
        Me.cmdForward.Name = "cmdForward"
        Me.cmdForward.Size = New System.Drawing.Size(71, 73)
        Me.cmdForward.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'Splash
        '
        Me.Splash.Image = CType(resources.GetObject("Splash.Image"), System.Drawing.Image)
        Me.Splash.Location = New System.Drawing.Point(13, 64)
        Me.Splash.Name = "Splash"
        Me.Splash.Size = New System.Drawing.Size(454, 216)
        Me.Splash.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Splash.Visible = False
        '
        'cmdPlatterBlank
        '
        Me.cmdPlatterBlank.BackColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer))
        Me.cmdPlatterBlank.Location = New System.Drawing.Point(198, 485)
        Me.cmdPlatterBlank.Name = "cmdPlatterBlank"
        Me.cmdPlatterBlank.Size = New System.Drawing.Size(82, 82)
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.lblVersion.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblVersion.Location = New System.Drawing.Point(14, 64)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(455, 25)
        Me.lblVersion.Text = "Version:"
        Me.lblVersion.Visible = False
        '
        'tmrTt
        '
        Me.tmrTt.Enabled = True
        Me.tmrTt.Interval = 60000
        '
        'lblTime1
        '
        Me.lblTime1.BackColor = System.Drawing.Color.FromArgb(CType(CType(55, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lblTime1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.lblTime1.ForeColor = System.Drawing.Color.Green
        Me.lblTime1.Location = New System.Drawing.Point(13, 226)
        Me.lblTime1.Name = "lblTime1"
        Me.lblTime1.Size = New System.Drawing.Size(230, 46)
        Me.lblTime1.TabIndex = 125
        Me.lblTime1.TabStop = False
        Me.lblTime1.Text = "0:00"
        Me.lblTime1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblTime2
        '
        Me.lblTime2.BackColor = System.Drawing.Color.FromArgb(CType(CType(55, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lblTime2.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.lblTime2.ForeColor = System.Drawing.Color.Green
        Me.lblTime2.Location = New System.Drawing.Point(244, 226)
        Me.lblTime2.Name = "lblTime2"
        Me.lblTime2.Size = New System.Drawing.Size(225, 46)
        Me.lblTime2.TabIndex = 154
        Me.lblTime2.TabStop = False
        Me.lblTime2.Text = "0:00"
        Me.lblTime2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'tmrFadeMode
        '
        Me.tmrFadeMode.Interval = 1000
        '
        'frmDECKS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.BackColor = System.Drawing.SystemColors.Desktop
        Me.ClientSize = New System.Drawing.Size(480, 780)
        Me.Controls.Add(Me.lblTime2)
        Me.Controls.Add(Me.lblTime1)
        Me.Controls.Add(Me.cmdPowerOff)
        Me.Controls.Add(Me.lblPitch2)
        Me.Controls.Add(Me.lblPitch1)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblDisplay1)
        Me.Controls.Add(Me.xKnob)
        Me.Controls.Add(Me.cmdForward)
        Me.Controls.Add(Me.cmdRewind)
        Me.Controls.Add(Me.PB1)
        Me.Controls.Add(Me.PB2)
        Me.Controls.Add(Me.PitchKnob)
        Me.Controls.Add(Me.cmdLight4)
        Me.Controls.Add(Me.cmdLight3)
        Me.Controls.Add(Me.cmdAutofade)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdLight1)
        Me.Controls.Add(Me.cmdLight2)
        Me.Controls.Add(Me.Platter)
        Me.Controls.Add(Me.Ppd1)
        Me.Controls.Add(Me.Ppu1)
        Me.Controls.Add(Me.pTpd1)
        Me.Controls.Add(Me.pTpu1)
        Me.Controls.Add(Me.cmdPlay)
        Me.Controls.Add(Me.cmdCue)
        Me.Controls.Add(Me.cmdPlatterBlank)
        Me.Controls.Add(Me.lblDisplay2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Splash)
        Me.ForeColor = System.Drawing.SystemColors.Control
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmDECKS"
        Me.Text = "mixHDJ"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Private mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PB2 As System.Windows.Forms.ProgressBar
    Friend WithEvents PB1 As System.Windows.Forms.ProgressBar
    Friend WithEvents cmdCue As System.Windows.Forms.PictureBox
    Friend WithEvents cmdPlay As System.Windows.Forms.PictureBox
    Friend WithEvents pTpu1 As System.Windows.Forms.PictureBox
    Friend WithEvents pTpd1 As System.Windows.Forms.PictureBox
    Friend WithEvents Ppu1 As System.Windows.Forms.PictureBox
    Friend WithEvents Ppd1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblPitch1 As System.Windows.Forms.Label
    Friend WithEvents lblPitch2 As System.Windows.Forms.Label
    Friend WithEvents tmr100 As System.Windows.Forms.Timer
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Platter As System.Windows.Forms.PictureBox
    Friend WithEvents cmdPowerOff As System.Windows.Forms.PictureBox
    Friend WithEvents tmrPlatter As System.Windows.Forms.Timer
    Friend WithEvents tmrStutter As System.Windows.Forms.Timer
    Friend WithEvents cmdLight2 As System.Windows.Forms.PictureBox
    Friend WithEvents ILlights As System.Windows.Forms.ImageList
    Friend WithEvents cmdLight1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdExit As System.Windows.Forms.PictureBox
    Friend WithEvents tmrExit As System.Windows.Forms.Timer
    Friend WithEvents cmdAutofade As System.Windows.Forms.PictureBox
    Friend WithEvents cmdLight3 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdLight4 As System.Windows.Forms.PictureBox
    Friend WithEvents xKnob As System.Windows.Forms.PictureBox
    Friend WithEvents PitchKnob As System.Windows.Forms.PictureBox
    Friend WithEvents tmrAutoFade As System.Windows.Forms.Timer
    Friend WithEvents tmrKeyWait As System.Windows.Forms.Timer
    Friend WithEvents tmrSplash As System.Windows.Forms.Timer
    Friend WithEvents tmrSkip As System.Windows.Forms.Timer
    Friend WithEvents lblDisplay1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblDisplay2 As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdRewind As System.Windows.Forms.PictureBox
    Friend WithEvents cmdForward As System.Windows.Forms.PictureBox
    Friend WithEvents Splash As System.Windows.Forms.PictureBox
    Friend WithEvents cmdPlatterBlank As System.Windows.Forms.PictureBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents tmrTt As System.Windows.Forms.Timer
    Friend WithEvents lblTime1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTime2 As System.Windows.Forms.LinkLabel
    Friend WithEvents tmrFadeMode As System.Windows.Forms.Timer

End Class
