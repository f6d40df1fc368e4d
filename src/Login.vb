''' <summary>
''' Shows a code from reg.ReturnDeviceID and checks the typed registration text against it with
''' PassSec. Success saves the text to mSettings.RegCode, stops frmDECKS.tmrTt, sets Tilt to -2000
''' and closes; the demo button sets Tilt to 0 and closes.
''' </summary>
Public Class Login

    Private Sub Login_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rg As New reg
        Me.lblSoftwareCode.Text = "Software code: " & rg.ReturnDeviceID
    End Sub

    Private Sub cmdRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegister.Click
        Dim rg As New reg
        ' The ID is fetched again rather than read from the label, so PassSec gets it without the
        ' "Software code: " prefix.
        If PassSec(rg.ReturnDeviceID, Me.txtRegistration.Text) = True Then
            MsgBox("Thank you, your software is now registered")
            ' Runs only after PassSec accepts, so a rejected code leaves RegCode, Tilt and the
            ' timer untouched and keeps the form open.
            mSettings.RegCode = Me.txtRegistration.Text
            My.Forms.frmDECKS.tmrTt.Enabled = False
            Tilt = -2000
            Me.Close()
        Else
            MsgBox("The registration code you have entered is incorrect")
        End If
    End Sub

    Private Sub cmdDemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDemo.Click
        Tilt = 0
        Me.Close()
    End Sub

    Private Sub LinkLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabel1.Click
        Dim var As String = "http://www.deckregistration.example/register"
        ' Hands the URL to the shell, which opens it with the default handler.
        System.Diagnostics.Process.Start(var, "")
    End Sub
End Class
