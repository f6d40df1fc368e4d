''' <summary>
''' Checks the deck screen just after start: the version label, the splash, the load prompts that a
''' tmr100 tick writes and the default pitch, and then the layout for a small form size given before
''' load.
''' </summary>
Public Class StartTests
    <Fact>
    Sub StartShowsBothDecksWithSoundReady()
        Ui.Run(Sub()
                   Dim decks As frmDECKS = StartDecks()
                   Assert.Equal("Version: 1.3.5", decks.lblVersion.Text)
                   Assert.True(decks.Splash.Visible)
                   Fire(decks.tmr100, "Tick")
                   Assert.Equal("Click to load deck A", decks.lblDisplay1.Text)
                   Assert.Equal("Click to load deck B", decks.lblDisplay2.Text)
                   Assert.Equal(44100, dj_GetPitch(1))
               End Sub)
    End Sub

    <Fact>
    Sub VgaFormGetsTheLandscapeSkin()
        Ui.Run(Sub()
                   Dim message As String = ""
                   Dim watch As Timer = WhenMessage(Sub(text) message = text)
                   ' The form is set to 480 by 640 before it loads; no message box appears and the
                   ' play button lands at top 242.
                   Dim decks As frmDECKS = Restart(Sub(form)
                                                       form.WindowState = FormWindowState.Normal
                                                       form.Size = New Drawing.Size(480, 640)
                                                   End Sub)
                   watch.Stop()
                   Assert.Equal("", message)
                   Assert.Equal(242, decks.cmdPlay.Top)
               End Sub)
    End Sub
End Class
