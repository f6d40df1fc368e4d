''' <summary>
''' Drives the deck screen's rules from the UI thread: each test starts the screen with StartDecks
''' or QuietDecks, loads tracks through the browser, presses buttons with Fire and lets timers run
''' with Wait or Later, then reads the engine through the dj_ calls and the TurnTable fields of
''' baseDeck. Globals such as xFader and the LS speaker flags are shared, so a test sets them before
''' acting. TimeString needs no screen and is called on a bare classDeck.
''' </summary>
Public Class DeckRuleTests
    ''' <summary>A deck screen with a track in deck A, and no display updates to move the positions it keeps.</summary>
    Private Shared Function QuietDecks() As frmDECKS
        Dim decks As frmDECKS = StartDecks()
        LoadTrack(decks, 1, 30)
        ' Switched off only after the load, because loading goes through the browser, whose list
        ' fills while timers run.
        decks.tmr100.Enabled = False
        Return decks
    End Function

    <Fact>
    Sub PauseRampStopsTheDeckAndItResumesWhereItWasPaused()
        Ui.Run(Sub()
                   LoadTrack(QuietDecks(), 2, 30)
                   dj_PlayDeck(1)
                   dj_PlayDeck(2)
                   Wait(500)
                   dj_PauseDeck(1)
                   ' Read at the press, before the slow-down moves the deck on; resuming must come
                   ' back here.
                   Dim pressedAt As Integer = baseDeck(1).TurnTable.StutterPosition
                   ' The second deck is paused while the first one still slows down.
                   Wait(150)
                   dj_PauseDeck(2)
                   Wait(800)
                   ' After 800 ms the ramp is over: the position ran past the press point, yet
                   ' PausePosition kept it, and both pitches are back at 44100.
                   Assert.True(dj_GetPosition(1) > pressedAt)
                   Assert.Equal(pressedAt, baseDeck(1).TurnTable.PausePosition)
                   Assert.Equal({44100, 44100}, {dj_GetPitch(1), dj_GetPitch(2)})
                   Assert.Equal(baseDeck(2).TurnTable.StutterPosition, baseDeck(2).TurnTable.PausePosition)
                   dj_PlayDeck(1)
                   ' Resuming jumps back to within 500 of the press point rather than to where the
                   ' ramp stopped.
                   Assert.InRange(dj_GetPosition(1), pressedAt, pressedAt + 500)
                   Assert.False(baseDeck(1).TurnTable.OnPause)
               End Sub)
    End Sub

    <Fact>
    Sub StutterWhilePausedStepsOnFromThePausePoint()
        Ui.Run(Sub()
                   Dim decks As frmDECKS = QuietDecks()
                   Fire(decks.cmdPlay, "MouseDown")
                   WaitFor(Function() Not bKeyFlag)
                   Fire(decks.cmdPlay, "MouseDown")
                   Wait(800)
                   Dim pausedAt As Integer = baseDeck(1).TurnTable.PausePosition
                   ' The MouseDown of pTpu1 keeps the program in a loop until release, so the
                   ' MouseUp is queued on a timer before the press.
                   Later(200, Sub() Fire(decks.pTpu1, "MouseUp"))
                   Fire(decks.pTpu1, "MouseDown")
                   Assert.Equal(pausedAt + 1250, baseDeck(1).TurnTable.Cue1)
               End Sub)
    End Sub

    <Fact>
    Sub SetPitchSilencesTheDeadBandButKeepsTheValue()
        Ui.Run(Sub()
                   QuietDecks()
                   For Each pitch As Integer In {100, -100, 0}
                       dj_SetPitch(1, pitch)
                       ' 100, -100 and 0 fall in the dead band: the engine pitch reads 0 while
                       ' CurrentPitch keeps the value; 101 and -101 pass through.
                       Assert.Equal(0, dj_GetPitch(1))
                       Assert.Equal(pitch, baseDeck(1).TurnTable.CurrentPitch)
                   Next
                   For Each pitch As Integer In {101, -101}
                       dj_SetPitch(1, pitch)
                       Assert.Equal(pitch, dj_GetPitch(1))
                   Next
               End Sub)
    End Sub

    <Fact>
    Sub ResetUndoesOnlyTheLastNudge()
        Ui.Run(Sub()
                   QuietDecks()
                   dj_PitchNudgeUp(1)
                   dj_PitchNudgeUp(1)
                   Assert.Equal(44100 + 2 * 1650, dj_GetPitch(1))
                   dj_PitchReset(1)
                   ' Two nudges give 44100 + 3300; reset takes back only the second, leaving
                   ' 45750.
                   Assert.Equal(44100 + 1650, dj_GetPitch(1))
                   dj_PitchNudgeDown(1)
                   Assert.Equal(44100, baseDeck(1).TurnTable.CurrentPitch)
                   dj_PitchReset(1)
                   ' Reset after the nudge down undoes that nudge, so reset reverses the most
                   ' recent nudge only.
                   Assert.Equal(44100 + 1650, dj_GetPitch(1))
               End Sub)
    End Sub

    <Fact>
    Sub CrossfaderVolumesAndPansFollowTheSpeakerMode()
        Ui.Run(Sub()
                   StartDecks()
                   dj_SetFade(64)
                   ' In the startup speaker mode, fade 64 sets deck B's volume to 64, deck A's to
                   ' 255 - 64 = 191, and both fades to 128.
                   Assert.Equal({64, 191, 128, 128}, {dj_GetVol(2), dj_GetVol(1), dj_GetFade(2), dj_GetFade(1)})

                   LSmode = False : LSsplit1 = True
                   baseDeck(1).HeadphoneMode = 1
                   dj_SetFade(40)
                   ' In split mode the fade pans the decks apart, 40 and 255 - 40 = 215, while the
                   ' volumes keep the 64 and 191 set earlier.
                   Assert.Equal({40, 215, 64, 191}, {dj_GetFade(1), dj_GetFade(2), dj_GetVol(2), dj_GetVol(1)})
                   baseDeck(1).HeadphoneMode = 2
                   dj_SetFade(50)
                   Assert.Equal({50, 205}, {dj_GetFade(1), dj_GetFade(2)})
                   baseDeck(1).HeadphoneMode = 0
                   dj_SetFade(50)
                   Assert.Equal({-1, -1}, {dj_GetFade(1), dj_GetFade(2)})

                   LSsplit1 = False : LSmixer1 = True
                   dj_SetFade(50)
                   ' With fade 50, mixer mode puts the decks at 0 and 255 and leaves the volumes
                   ' unchanged.
                   Assert.Equal({0, 255, 64, 191}, {dj_GetFade(1), dj_GetFade(2), dj_GetVol(2), dj_GetVol(1)})
               End Sub)
    End Sub

    <Fact>
    Sub MoveXfaderScalesTheKnobAndClampsIt()
        Ui.Run(Sub()
                   Dim decks As frmDECKS = StartDecks()
                   Fire(decks.xKnob, "MouseDown")
                   ' MoveXfader adds its argument to the knob's Left: reaching 242 gives xFader
                   ' 127, and Left is set 21 below that point.
                   decks.MoveXfader(242 - decks.xKnob.Left)
                   Assert.Equal(127, xFader)
                   Assert.Equal(242 - 21, decks.xKnob.Left)
                   ' Offsets past the ends clamp at 420 (xFader 255) and, downwards, at 65 (xFader
                   ' 0).
                   decks.MoveXfader(1000)
                   Assert.Equal(255, xFader)
                   Assert.Equal(420 - 21, decks.xKnob.Left)
                   decks.MoveXfader(-1000, True)
                   Assert.Equal(0, xFader)
                   Assert.Equal(255, dj_GetVol(1))
                   Assert.Equal(65 - 21, decks.xKnob.Left)
               End Sub)
    End Sub

    <Fact>
    Sub AutofadeTimeStaysBetweenFiveAndSixtySeconds()
        Ui.Run(Sub()
                   Dim decks As frmDECKS = QuietDecks()
                   SetFadeTime(decks, decks.Ppu1, 10)
                   ' Ten pitch-up presses end at the 60-second top; the interval is the seconds
                   ' times 2.55, here 153.
                   Assert.Equal(CInt(60 * 2.55), decks.tmrAutoFade.Interval)
                   Assert.Equal(44100 + 125, dj_GetPitch(1))
                   SetFadeTime(decks, decks.Ppd1, 12)
                   ' Twelve pitch-down presses stop at the 5-second floor: CInt(12.75) = 13.
                   Assert.Equal(CInt(5 * 2.55), decks.tmrAutoFade.Interval)
                   Assert.Equal(44100, dj_GetPitch(1))
               End Sub)
    End Sub

    <Fact>
    Sub DeckBSkipsOnlyWithTheCrossfaderLeftAndRewindNeedsRoom()
        Ui.Run(Sub()
                   Dim decks As frmDECKS = StartDecks()
                   LoadTrack(decks, 2, 30)
                   Fire(decks.cmdForward, "MouseDown")
                   Fire(decks.cmdForward, "MouseUp")
                   ' At the startup crossfader position, forward moves deck B to 48510, and rewind
                   ' from there leaves it in place.
                   Assert.Equal(48510, dj_GetPosition(2))
                   Fire(decks.cmdRewind, "MouseDown")
                   Fire(decks.cmdRewind, "MouseUp")
                   Assert.Equal(48510, dj_GetPosition(2))
                   Fire(decks.xKnob, "MouseDown")
                   Fire(decks.xKnob, "MouseMove", 500)
                   Fire(decks.cmdForward, "MouseDown")
                   ' After the knob is dragged to x 500, forward leaves deck B where it was and
                   ' does not start tmrSkip.
                   Assert.Equal(48510, dj_GetPosition(2))
                   Assert.False(decks.tmrSkip.Enabled)
               End Sub)
    End Sub

    <Fact>
    Sub TimeStringCarriesSecondsAndMinutes()
        Dim deck As New classDeck
        ' 3725 s is 1 h 2 min 5 s; 360000 s shows that the hour field grows past two digits.
        Assert.Equal("01:02:05", deck.TimeString(3725))
        Assert.Equal("00:00:59", deck.TimeString(59))
        Assert.Equal("100:00:00", deck.TimeString(360000))
    End Sub
End Class
