Imports System.Text.RegularExpressions

Public Class RegistrationTests
    <Fact>
    Sub FifthMinuteOfDemoShowsTheNagAndDemoGoesOn()
        Ui.Run(Sub()
                   Dim decks As frmDECKS = StartDecks()
                   Dim nags As Integer = 0
                   Dim code As String = ""
                   ' The watcher plays the user: it counts each Login shown, keeps its code label
                   ' and presses Demo.
                   Dim watch As Timer = WhenShown(Of Login)(Sub(login)
                                                                nags += 1
                                                                code = login.lblSoftwareCode.Text
                                                                login.cmdDemo.PerformClick()
                                                            End Sub)
                   For minute As Integer = 1 To 4
                       Fire(decks.tmrTt, "Tick")
                   Next
                   Assert.Equal(0, nags)
                   ' Four ticks show nothing; the fifth brings up Login once.
                   Fire(decks.tmrTt, "Tick")
                   Assert.Equal(1, nags)
                   Assert.Matches("^Software code: [0-9A-F]{10}$", code)
                   ' The code shown is the device ID from reg, ten hexadecimal digits.
                   Assert.Equal("Software code: " & New reg().ReturnDeviceID, code)
                   ' Choosing demo keeps Tilt at 0, the tick timer running and the deck screen
                   ' enabled.
                   Assert.Equal(0, Tilt)
                   Assert.True(decks.tmrTt.Enabled)
                   Assert.True(decks.Enabled)

                   watch = WhenShown(Of Login)(Sub(login)
                                                   nags += 1
                                                   login.cmdDemo.PerformClick()
                                               End Sub)
                   For minute As Integer = 1 To 4
                       Fire(decks.tmrTt, "Tick")
                   Next
                   ' This watcher never fired during the next four ticks, so its poll timer is
                   ' stopped by hand.
                   watch.Stop()
                   Assert.Equal(1, nags)
               End Sub)
    End Sub

    <Fact>
    Sub WrongCodeIsRefusedAndLoginStaysOpen()
        Ui.Run(Sub()
                   Dim decks As frmDECKS = StartDecks()
                   ' Starting from 4, a single tick is enough for Login to appear.
                   Tilt = 4
                   Dim messages As New List(Of String)
                   Dim stillOpen As New List(Of Boolean)
                   WhenShown(Of Login)(Sub(login)
                                           For Each wrong As String In {"123", ""}
                                               login.txtRegistration.Text = wrong
                                               WhenMessage(Sub(text) messages.Add(text))
                                               ' Each wrong code, a short one and an empty box,
                                               ' brings the same refusal while the form stays
                                               ' visible.
                                               login.cmdRegister.PerformClick()
                                               stillOpen.Add(login.Visible AndAlso Not login.IsDisposed)
                                           Next
                                           login.cmdDemo.PerformClick()
                                       End Sub)
                   Fire(decks.tmrTt, "Tick")
                   Assert.Equal({"The registration code you have entered is incorrect", "The registration code you have entered is incorrect"}, messages)
                   Assert.Equal({True, True}, stillOpen)
                   ' The saved RegCode stays at its default of 0, and Demo keeps the timer
                   ' running.
                   Assert.Equal("0", mSettings.RegCode)
                   Assert.True(decks.tmrTt.Enabled)
               End Sub)
    End Sub
End Class
