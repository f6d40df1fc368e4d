<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Login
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
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.Label1 = New System.Windows.Forms.Label
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblSoftwareCode = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtRegistration = New System.Windows.Forms.TextBox
        Me.cmdRegister = New System.Windows.Forms.Button
        Me.cmdDemo = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.SystemColors.Control
        Me.Label1.Location = New System.Drawing.Point(12, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(449, 122)
        Me.Label1.Text = "You are using the DEMO version of mixHDJ. To upgrade to the full version please v" & _
            "isit:"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Underline)
        Me.LinkLabel1.Location = New System.Drawing.Point(12, 111)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(426, 40)
        Me.LinkLabel1.TabIndex = 1
        Me.LinkLabel1.Text = "www.deckregistration.example/register"
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.SystemColors.Control
        Me.Label2.Location = New System.Drawing.Point(12, 168)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(449, 86)
        Me.Label2.Text = "When prompted for your software code enter the code shown below."
        '
        'lblSoftwareCode
        '
        Me.lblSoftwareCode.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.lblSoftwareCode.ForeColor = System.Drawing.SystemColors.AppWorkspace
        Me.lblSoftwareCode.Location = New System.Drawing.Point(12, 254)
        Me.lblSoftwareCode.Name = "lblSoftwareCode"
        Me.lblSoftwareCode.Size = New System.Drawing.Size(434, 40)
        Me.lblSoftwareCode.Text = "Software code: "
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.SystemColors.Control
        Me.Label4.Location = New System.Drawing.Point(12, 336)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(406, 40)
        Me.Label4.Text = "Enter your registration code here"
        '
        'txtRegistration
        '
        Me.txtRegistration.Location = New System.Drawing.Point(12, 379)
        Me.txtRegistration.Name = "txtRegistration"
        Me.txtRegistration.Size = New System.Drawing.Size(362, 41)
        Me.txtRegistration.TabIndex = 5
        '
        'cmdRegister
        '
        Me.cmdRegister.Location = New System.Drawing.Point(12, 448)
        Me.cmdRegister.Name = "cmdRegister"
        Me.cmdRegister.Size = New System.Drawing.Size(203, 73)
        Me.cmdRegister.TabIndex = 6
        Me.cmdRegister.Text = "Register"
        '
        'cmdDemo
        '
        Me.cmdDemo.Location = New System.Drawing.Point(249, 448)
        Me.cmdDemo.Name = "cmdDemo"
        Me.cmdDemo.Size = New System.Drawing.Size(197, 73)
        Me.cmdDemo.TabIndex = 7
        Me.cmdDemo.Text = "Demo"
        '
        'Login
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.HotTrack
        Me.ClientSize = New System.Drawing.Size(480, 536)
        Me.Controls.Add(Me.cmdDemo)
        Me.Controls.Add(Me.cmdRegister)
        Me.Controls.Add(Me.txtRegistration)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblSoftwareCode)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label1)
        Me.Location = New System.Drawing.Point(0, 52)
        Me.Menu = Me.mainMenu1
        Me.Name = "Login"
        Me.Text = "mixHDJ"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblSoftwareCode As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtRegistration As System.Windows.Forms.TextBox
    Friend WithEvents cmdRegister As System.Windows.Forms.Button
    Friend WithEvents cmdDemo As System.Windows.Forms.Button
End Class
