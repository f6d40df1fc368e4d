<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuLoad As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCancel As System.Windows.Forms.MenuItem
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents mnuSpeakerSetup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHandsetMode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSplit1Mode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMixerMode As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUseBuffer As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRescan As System.Windows.Forms.MenuItem
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents tmrBringToFront As System.Windows.Forms.Timer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuLoad = New System.Windows.Forms.MenuItem
        Me.mnuSpeakerSetup = New System.Windows.Forms.MenuItem
        Me.mnuHandsetMode = New System.Windows.Forms.MenuItem
        Me.mnuSplit1Mode = New System.Windows.Forms.MenuItem
        Me.mnuMixerMode = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuUseBuffer = New System.Windows.Forms.MenuItem
        Me.mnuRescan = New System.Windows.Forms.MenuItem
        Me.mnuCancel = New System.Windows.Forms.MenuItem
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.ListBox2 = New System.Windows.Forms.ListBox
        Me.lblWait = New System.Windows.Forms.Label
        Me.tmrBringToFront = New System.Windows.Forms.Timer
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.mnuLoad)
        Me.mainMenu1.MenuItems.Add(Me.mnuCancel)
        '
        'mnuLoad
        '
        Me.mnuLoad.MenuItems.Add(Me.mnuSpeakerSetup)
        Me.mnuLoad.MenuItems.Add(Me.MenuItem1)
        Me.mnuLoad.Text = "MENU"
        '
        'mnuSpeakerSetup
        '
        Me.mnuSpeakerSetup.MenuItems.Add(Me.mnuHandsetMode)
        Me.mnuSpeakerSetup.MenuItems.Add(Me.mnuSplit1Mode)
        Me.mnuSpeakerSetup.MenuItems.Add(Me.mnuMixerMode)
        Me.mnuSpeakerSetup.Text = "Speaker Setup"
        '
        'mnuHandsetMode
        '
        Me.mnuHandsetMode.Checked = True
        Me.mnuHandsetMode.Text = "Handset"
        '
        'mnuSplit1Mode
        '
        Me.mnuSplit1Mode.Text = "HP + Speaker"
        '
        'mnuMixerMode
        '
        Me.mnuMixerMode.Text = "Mixer"
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.mnuUseBuffer)
        Me.MenuItem1.MenuItems.Add(Me.mnuRescan)
        Me.MenuItem1.Text = "Folder lists"
        '
        'mnuUseBuffer
        '
        Me.mnuUseBuffer.Text = "Use buffer"
        '
        'mnuRescan
        '
        Me.mnuRescan.Text = "Rescan folder"
        '
        'mnuCancel
        '
        Me.mnuCancel.Text = "CANCEL"
        '
        'ListBox1
        '
        Me.ListBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.ListBox1.Font = New System.Drawing.Font("Agency FB", 14.0!, System.Drawing.FontStyle.Regular)
        Me.ListBox1.ForeColor = System.Drawing.SystemColors.Info
        Me.ListBox1.Location = New System.Drawing.Point(0, 0)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(240, 266)
        Me.ListBox1.TabIndex = 1
        '
        'ListBox2
        '
        Me.ListBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBox2.Location = New System.Drawing.Point(202, 3)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(35, 30)
        Me.ListBox2.TabIndex = 3
        Me.ListBox2.Visible = False
        '
        'lblWait
        '
        Me.lblWait.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblWait.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.lblWait.ForeColor = System.Drawing.Color.Red
        Me.lblWait.Location = New System.Drawing.Point(4, 268)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(234, 20)
        Me.lblWait.Text = "Scanning... may take a while..."
        Me.lblWait.Visible = False
        '
        'tmrBringToFront
        '
        Me.tmrBringToFront.Interval = 20000
        '
        'frmDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.Controls.Add(Me.lblWait)
        Me.Controls.Add(Me.ListBox2)
        Me.Controls.Add(Me.ListBox1)
        Me.ForeColor = System.Drawing.SystemColors.Info
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.mainMenu1
        Me.Name = "frmDialog"
        Me.Text = "Load Track"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
End Class
