Imports System.Runtime.InteropServices
Imports System.Threading

Public Class frmDECKS

    'keybresses are distinuged so the user doesnt click a layer button then accidently hit play etc.
    Dim SkinMode As Integer = 0 ' default skin mode is portrait(0=portrait, 1=landscape)
    Dim TimeMode As Integer = 0 'playtime mode 0=timeelapsed 1=timeremaining
    ''' <summary>
    ''' These are knob pixel limits for the crossfader and pitch slider. SortScreenSize replaces
    ''' them for each skin.
    ''' </summary>
    Dim xFaderMaxLeft As Integer = 65
    Dim xFaderMaxRight As Integer = 450
    Dim xPitchTop As Integer = 425
    Dim xPitchBottom As Integer = 595
    Dim DisplayMode As Integer = 0 ' 0 = manu/instructive display 1 = pitch nudge display
    Dim FadeHolder As Integer = 0
    Dim sLastFolder As String = "" 'memory variable for the last accessed folder
    Dim iPlatter As Integer = 1
    Dim iPlatterMem As Integer = 1
    Dim bMouseDown As Boolean = False ' for testing for the drag operations
    Dim FadeLeft As Boolean = False 'autofade direction
    Dim bFwd As Boolean = False, bRev As Boolean = False 'for fast skipping
    Dim tReset As Integer = 0 ' timer for reseting idle time on unit
    ''' <summary>
    ''' This is the pitch change per pixel of scratch drag.
    ''' </summary>
    Dim scratchrange As Integer = 4000
    Dim StartScratchPos As Integer 'found out for mouse scratching
    Dim ScratchPos As Integer = 0 'found out for mouse scratching
    Dim PlatterMode As Integer = 0 '0=pitch track 1=scratch mode
    Dim MouseX, MouseY As Integer
    Dim FlipFlop As Boolean = False
    Dim bAFset As Boolean = False ' are we setting autofade amounts now?
    ''' <summary>
    ''' Autofade time in seconds, adjusted in steps of 5 between 5 and 60.
    ''' </summary>
    Dim AFtime As Integer = 15

#Region "Imports"
    ''' <summary>
    ''' SystemIdleTimerReset in coredll restarts the device's idle countdown so it does not suspend
    ''' while mixing.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="SystemIdleTimerReset", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Sub IdleTimerReset()
    End Sub
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Main Class Functions"

    Private Sub UpdateDisplay()
        'need to return desired display for deck a and b
        'first check for user instruction

        If tmrExit.Enabled = True Then
            Exit Sub 'the exit function is active so do nothing
        End If
        ' DisplayMode 1 comes from a nudge. That tick leaves the track names alone and drops back
        ' to 0 for the next one.
        If DisplayMode = 0 Then
            If FlipFlop = False Then
                lblDisplay1.Text = baseDeck(1).Track.TrackName
                lblDisplay2.Text = baseDeck(2).Track.TrackName
            End If
        ElseIf DisplayMode = 1 Then
            DisplayMode = 0
            FlipFlop = False
        End If

        'update new pitch:
        If baseDeck(1).Track.OrginalPitch > 0 Then
            ' Only a positive original pitch is divided by. For example, 45423 over 44100 shows
            ' 3.00%. Otherwise 0.00% is shown.
            lblPitch1.Text = Format(((baseDeck(1).TurnTable.CurrentPitch / baseDeck(1).Track.OrginalPitch) * 100) - 100, "0.00") & "%"
        Else
            lblPitch1.Text = "0.00%"
        End If
        If baseDeck(2).Track.OrginalPitch > 0 Then
            lblPitch2.Text = Format(((baseDeck(2).TurnTable.CurrentPitch / baseDeck(2).Track.OrginalPitch) * 100) - 100, "0.00") & "%"
        Else
            lblPitch2.Text = "0.00%"
        End If

        cmdLight2.Image.Dispose()
        cmdLight3.Image.Dispose()

        If baseDeck(1).TurnTable.OnPlay Then
            cmdLight2.Image = ILlights.Images(11)
        Else
            cmdLight2.Image = ILlights.Images(10)
        End If
        If baseDeck(2).TurnTable.OnPlay Then
            cmdLight3.Image = ILlights.Images(13)
        Else
            cmdLight3.Image = ILlights.Images(12)
        End If

        If baseDeck(1).TurnTable.onTToff = False And baseDeck(2).TurnTable.onTToff = False Then
            cmdPowerOff.Image = ILlights.Images(18)
            cmdPowerOff.SizeMode = PictureBoxSizeMode.StretchImage
        End If

        ' Every 500 ms tick writes the polled position into PausePosition and CurrentPosition.
        ' Skip, stutter and cue logic read these, so they can be up to one tick old.
        Dim tPos1 As Integer = dj_GetPosition(1)
        Dim tPos2 As Integer = dj_GetPosition(2)

        baseDeck(1).TurnTable.PausePosition = tPos1
        baseDeck(1).TurnTable.CurrentPosition = baseDeck(1).TurnTable.PausePosition

        baseDeck(2).TurnTable.PausePosition = tPos2
        baseDeck(2).TurnTable.CurrentPosition = baseDeck(2).TurnTable.PausePosition

        Try
            ' Dividing by 1000 matches the scaling of PB1/PB2.Maximum in cmdLoad. A value outside
            ' Minimum..Maximum throws, and the Catch leaves the bar where it was.
            PB1.Value = tPos1 / 1000
            PB2.Value = tPos2 / 1000
        Catch
            'for 1.0.9
        End Try


        If tPos1 >= baseDeck(1).Track.TrackLength Then
            dj_StopDeck(1)
            cmdPlay.Image.Dispose()
            cmdPlay.Image = ILlights.Images(16)
            cmdPlay.SizeMode = PictureBoxSizeMode.StretchImage
        End If

        ' Deck 2 stops once the polled position reaches or passes its length.
        If tPos2 >= baseDeck(2).Track.TrackLength Then
            dj_StopDeck(2)
            cmdPlay.Image.Dispose()
            cmdPlay.Image = ILlights.Images(16)
            cmdPlay.SizeMode = PictureBoxSizeMode.StretchImage
        End If

        ' The play and cue lights show only the active deck.
        If baseDeck(iCurrentDeck).TurnTable.OnPlay = True Then
            cmdPlay.Image.Dispose()
            cmdPlay.Image = ILlights.Images(17)
            cmdPlay.SizeMode = PictureBoxSizeMode.StretchImage
        Else
            cmdPlay.Image.Dispose()
            cmdPlay.Image = ILlights.Images(16)
            cmdPlay.SizeMode = PictureBoxSizeMode.StretchImage
        End If
        cmdCue.Image.Dispose()
        ' The cue light is lit only when the position equals Cue1 exactly.
        If baseDeck(iCurrentDeck).TurnTable.CurrentPosition = baseDeck(iCurrentDeck).TurnTable.Cue1 Then
            cmdCue.Image = ILlights.Images(3)
        Else
            cmdCue.Image = ILlights.Images(2)
        End If


        If baseDeck(1).TimeMode = 0 Then
            lblTime1.Text = dj_GetTime(1)
        Else
            lblTime1.Text = "-" & dj_GetTimeRemaining(1)
        End If

        If baseDeck(2).TimeMode = 0 Then
            lblTime2.Text = dj_GetTime(2)
        Else
            lblTime2.Text = "-" & dj_GetTimeRemaining(2)
        End If

    End Sub

    Private Sub SortScreenSize()
        ' Only exactly 480x800 or 480x640 changes SkinMode. Any other size keeps the portrait
        ' limits.
        If Me.Width = 480 And Me.Height = 800 Then
            SkinMode = 0 'ugh
        ElseIf Me.Width = 480 And Me.Height = 640 Then
            SkinMode = 1
        End If

        If SkinMode = 0 Then
            xFaderMaxLeft = 65
            xFaderMaxRight = 420
            xPitchTop = 423
            xPitchBottom = 595
        End If
        If SkinMode = 1 Then

            ' The landscape limits are set before the skin loads, so they apply even if the skin
            ' file is missing.
            xFaderMaxLeft = 32
            xFaderMaxRight = 222
            xPitchTop = 144
            xPitchBottom = 250
            PictureBox1.Width = Me.Width
            PictureBox1.Height = Me.Height
            cmdLight1.Top = 1
            cmdLight2.Top = 1
            cmdLight3.Top = 1
            cmdLight4.Top = 1
            lblDisplay1.Top = 15
            lblDisplay2.Top = 15
            lblPitch1.Top = 79
            lblPitch2.Top = 79
            lblTime1.Top = 91
            lblTime2.Top = 91
            PB1.Top = 108
            PB2.Top = 108
            Ppd1.Top = 128
            Ppu1.Top = 232
            pTpd1.Top = 183
            pTpu1.Top = 183
            cmdAutofade.Top = 158
            cmdCue.Top = 207
            cmdPlay.Top = 242
            cmdForward.Top = 250
            cmdRewind.Top = 250
            Platter.Top = 185

            Try
                PictureBox1.Image.Dispose()
                PictureBox1.Image = New Bitmap(System.IO.Path.Combine(GetAppPath(), "skin_vga.png"))
                PictureBox1.Refresh()

                ' 99 marks the landscape skin as loaded. If loading fails, SkinMode stays 1.
                SkinMode = 99
            Catch
                MsgBox("Could not find the skin file!")
            End Try
        End If

    End Sub

#End Region

#Region "CMD 100 Timer is the sub timer that updates the GUI"


    Private Sub frmDECKS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load



        '-----------------------------------------------------------------------------------------
        'show the splash screen & update version number:

        Dim OSreg As New mixHDJ.reg

        Splash.Visible = True
        lblVersion.Visible = True

        lblVersion.Text = "Version: 1.3.5"
        Splash.BringToFront()
        lblVersion.BringToFront()

        '-----------------------------------------------------------------------------------------
        mSettings = New tSettings()

        ' The array covers indices 0 to 2. Decks are 1 and 2, and index 0 stays Nothing.
        baseDeck = New classDeck(2) {}
        baseDeck(1) = New classDeck()
        baseDeck(2) = New classDeck()
        baseDeck(1).Track = New classTrack()
        baseDeck(1).TurnTable = New classTurntable()
        baseDeck(2).Track = New classTrack()
        baseDeck(2).TurnTable = New classTurntable()
        baseDeck(1).Channel = 0
        baseDeck(2).Channel = 2

        PB1.Value = 0
        PB2.Value = 0

        SortScreenSize()

        'Streamer initialisation
        If dj_Init(44100, 16, 0) = False Then
            lblDisplay1.Text = "There was a problem with the sound"
            lblDisplay2.Text = "Try restarting mixHDJ."
        End If

        baseDeck(1).TurnTable.Stopped = True
        baseDeck(2).TurnTable.Stopped = True
        ' CurrentPitch must be set before the first load, because SetupPitch builds its 8% range
        ' from it.
        baseDeck(1).TurnTable.CurrentPitch = 44100
        baseDeck(2).TurnTable.CurrentPitch = 44100

        cmdLight1.Image = ILlights.Images(9)
        cmdLight4.Image = ILlights.Images(14)

        cmdLight2.Image = ILlights.Images(10)
        cmdLight3.Image = ILlights.Images(12)

        cmdLight2.SizeMode = PictureBoxSizeMode.StretchImage
        cmdLight3.SizeMode = PictureBoxSizeMode.StretchImage
        cmdLight1.SizeMode = PictureBoxSizeMode.StretchImage
        cmdLight4.SizeMode = PictureBoxSizeMode.StretchImage

        baseDeck(1).Track.TrackName = "Click to load deck A"
        baseDeck(2).Track.TrackName = "Click to load deck B"

        MouseX = xKnob.Left - (xKnob.Width / 2)
        ' This needs baseDeck built, since cmdLayer2 sets HeadphoneMode on the deck.
        cmdLayer2(1)

        If mSettings.FastDialog = True Then
            bMP3search = False
        Else
            bMP3search = True
        End If

        ' bMP3search ends False whatever FastDialog holds.
        bMP3search = False 'over-ride because this reeks
        'reset the output type

        If mSettings.OutputType = 0 Then
            LSmode = True
            LSsplit1 = False
        ElseIf mSettings.OutputType = 1 Then
            LSmode = False
            LSsplit1 = True
        End If

        Try
            frmScratch.Close()
        Catch

        End Try

        '******************************************************************************************************
        '1.3.0 code:
        Dim NewReg As New classRegistry
        ' Only a stored 1 selects remaining time. Anything else means elapsed.
        If Val(NewReg.GetReg("mixHDJ", "Settings", "TimeMode1")) = 1 Then
            baseDeck(1).TimeMode = 1
        Else
            baseDeck(1).TimeMode = 0
        End If
        If Val(NewReg.GetReg("mixHDJ", "Settings", "TimeMode2")) = 1 Then
            baseDeck(2).TimeMode = 1
        Else
            baseDeck(2).TimeMode = 0
        End If

        'autofade
        AFtime = Val(NewReg.GetReg("mixHDJ", "Settings", "AFtime")) ' in seconds
        ' Val gives 0 for text that does not start with a number, so any such stored value falls
        ' back to 15 seconds.
        If AFtime = 0 Then
            AFtime = 15
        End If
        ' The fade moves the knob one pixel per tick, so the interval is per pixel. 15 s gives 38
        ' ms. Portrait spans 355 pixels (65 to 420), about 13.5 s end to end; landscape spans 190
        ' pixels (32 to 222).
        tmrAutoFade.Interval = AFtime * 2.55

        If PassSec(OSreg.ReturnDeviceID, mSettings.RegCode) = False Then
            'we fall through so just return back without doing anything
            Exit Sub
        End If

    End Sub
    Private Sub cmdLoad1()
        ' A deck cannot be reloaded while it is playing.
        If baseDeck(1).TurnTable.OnPlay = True Then
            lblDisplay1.Text = "Stop Deck First"
            Exit Sub
        End If

        iCurrentDeck = 1

        sLastFolder = mSettings.LastDir


        If sLastFolder <> "" Then
            tDefaultDir = sLastFolder
        Else
            tDefaultDir = "\"
        End If
NewBrowserDeck1:
        Dim ofd As frmDialog
        Dim tTxt As String = lblDisplay1.Text 'backup old text
        lblDisplay1.Text = "Please wait... searching for mp3s..."
        Application.DoEvents()
        ofd = New frmDialog
        ofd.ShowDialog()
        lblDisplay1.Text = tTxt 'return back browse name
        ' An empty sSelectedFile after the dialog leaves the deck as it was.
        If sSelectedFile = "" Then
            Exit Sub
        End If

        If System.IO.File.Exists(sSelectedFile) Then
            ' The old stream on this deck is closed before the new file is set up.
            dj_StreamClose(1)

            baseDeck(1).Track.TrackName = UCase(FormatNames(System.IO.Path.GetFileName(sSelectedFile), False))

            mSettings.LastDir = ReturnParent(sSelectedFile)
            sLastFolder = ReturnParent(sSelectedFile)

            baseDeck(1).Track.Filename = sSelectedFile
            baseDeck(1).TurnTable.Stopped = True

            'auto loading of pitch and disable
            dj_SetDeck(1)
            SetupPitch(1)
            dj_SetPitch(1, baseDeck(1).Track.OrginalPitch)

            'set progress bar
            PB1.Maximum = baseDeck(1).Track.TrackLength / 1000
            PB1.Minimum = 0

            cmdLayer2(1)
        Else
            lblDisplay1.Text = "File doesnt exist!"
        End If

        baseDeck(iCurrentDeck).HeadphoneMode = 1

        'set eq & pitch ranges back to normal
        dj_SetFade(xFader) 'needed or iRangeMode wont work
        ' These are the same values as range 1 in Platter_Click, so loading a track always returns
        ' to the widest range.
        iRangeMode = 1
        iPitchRange = 125
        iCueRange = 125
        PITCH_NUDGE = 1650

    End Sub

    Private Sub cmdLoad2()
        If baseDeck(2).TurnTable.OnPlay = True Then
            lblDisplay2.Text = "Stop Deck First"
            Exit Sub
        End If

        iCurrentDeck = 2
        sLastFolder = mSettings.LastDir

        If sLastFolder <> "" Then
            tDefaultDir = sLastFolder
        Else
            tDefaultDir = "\"
        End If
NewBrowserDeck2:
        Dim ofd As frmDialog

        Dim tTxt As String = lblDisplay2.Text 'backup old text
        lblDisplay2.Text = "Please wait... searching for mp3s..."
        Application.DoEvents()

        ofd = New frmDialog
        ofd.ShowDialog()

        lblDisplay2.Text = tTxt 'return back browse name
        If sSelectedFile = "" Then
            Exit Sub
        End If

        If System.IO.File.Exists(sSelectedFile) Then
            dj_StreamClose(2)

            baseDeck(2).Track.TrackName = UCase(FormatNames(System.IO.Path.GetFileName(sSelectedFile), False))

            baseDeck(2).Track.Filename = sSelectedFile

            mSettings.LastDir = ReturnParent(sSelectedFile)
            sLastFolder = ReturnParent(sSelectedFile)

            baseDeck(2).TurnTable.Stopped = True
            dj_SetDeck(2)
            SetupPitch(2)
            dj_SetPitch(2, baseDeck(2).Track.OrginalPitch)

            'set progress bar
            PB2.Maximum = baseDeck(2).Track.TrackLength / 1000
            PB2.Minimum = 0

            cmdLayer2(2)

        End If

        baseDeck(iCurrentDeck).HeadphoneMode = 2

        'set eq & pitch ranges back to normal
        dj_SetFade(xFader) 'needed or iRangeMode wont work
        iRangeMode = 1
        iPitchRange = 125
        iCueRange = 125
        PITCH_NUDGE = 1650

    End Sub

    Private Sub cmdPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPlay.Click

    End Sub

    Private Sub cmdPlay_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPlay.MouseDown

        '****************************************************************************************************************
        'the subs that deal with the three function buttons
        'top level logic check
        If baseDeck(iCurrentDeck).Track.Filename = "" Then
            If iCurrentDeck = 1 Then
                lblDisplay1.Text = "Load Track First"
            Else
                lblDisplay2.Text = "Load Track First"
            End If
            Exit Sub
        End If

        'turncicuit the KeyPress logic for launching the CF Recorder.
        If bKeyFlag = True Then
            Exit Sub
        End If

        bKeyFlag = True
        tmrKeyWait.Enabled = True

        If baseDeck(iCurrentDeck).TurnTable.OnPlay = False Then
            dj_PlayDeck(iCurrentDeck)
            If iCurrentDeck = 1 Then
                lblTime1.Text = "Play"
            Else
                lblTime2.Text = "Play"
            End If
        Else
            dj_PauseDeck(iCurrentDeck)
            ' Pausing also clears onTToff.
            If baseDeck(iCurrentDeck).TurnTable.onTToff = True Then
                baseDeck(iCurrentDeck).TurnTable.onTToff = False
            End If

            If iCurrentDeck = 1 Then
                lblTime1.Text = "Paused"
            Else
                lblTime2.Text = "Paused"
            End If
        End If
    End Sub

    Private Sub cmdPlay_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPlay.MouseUp

    End Sub

    Private Sub cmdCue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCue.Click

    End Sub

    Private Sub cmdCue_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCue.MouseDown
        If baseDeck(iCurrentDeck).Track.Filename = "" Then
            If iCurrentDeck = 1 Then
                lblDisplay1.Text = "Load Track First"
            Else
                lblDisplay2.Text = "Load Track First"
            End If
            Exit Sub
        End If
        'put on pause if it is on toggle off

        If baseDeck(iCurrentDeck).TurnTable.onTToff = True Then
            baseDeck(iCurrentDeck).TurnTable.onTToff = False
        End If

        ' Cue plays only while held. The platter frame is saved here and restored on release.
        iPlatterMem = iPlatter

        dj_PlayDeck(iCurrentDeck)
    End Sub

    Private Sub cmdCue_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCue.MouseUp
        dj_StopDeck(iCurrentDeck)
        iPlatter = iPlatterMem
        Platter.Image = ImageList1.Images(iPlatter)
        cmdCue.Image = ILlights.Images(3)
        If iCurrentDeck = 1 Then
            lblTime1.Text = "Cue"
        Else
            lblTime2.Text = "Cue"
        End If

    End Sub

    Private Sub pTpd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pTpd1.Click

    End Sub

    ''' <summary>
    ''' While bAFset is set, this press cancels autofade setting. bAFset goes False, so the wait
    ''' loop in cmdAutofade_MouseUp ends without saving to the registry.
    ''' </summary>
    Private Sub pTpd1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pTpd1.MouseDown
        'do we wanna just save the fucking time...

        If bAFset = True Then
            lblDisplay2.Text = "CANCELLED SAVE"
            bAFset = False
            Exit Sub
        End If

        ' An enabled tmrStutter means a burst is still pending, so new presses are ignored until
        ' it fires.
        If tmrStutter.Enabled = True Then
            'skip because we already setup the stutter mode
            Exit Sub
        End If

        If baseDeck(iCurrentDeck).TurnTable.onTToff = True Then
            Exit Sub
        End If

        'top level logic check
        If baseDeck(iCurrentDeck).Track.Filename = "" Then
            If iCurrentDeck = 1 Then
                lblDisplay1.Text = "Load Track First"
            Else
                lblDisplay2.Text = "Load Track First"
            End If
            Exit Sub
        End If

        bMouseDown = True


        ' A playing deck gets a pitch nudge. A stopped or paused deck stutters instead: each pass
        ' steps Cue1 back by iCueRange*10 (1250 at range 1, 200 at range 3), plays about 500 ms
        ' and stops. This repeats until MouseUp clears bMouseDown.
        If baseDeck(iCurrentDeck).TurnTable.Stopped = False And baseDeck(iCurrentDeck).TurnTable.OnPause = False Then
            dj_PitchNudgeDown(iCurrentDeck)
            DisplayMode = 1
        Else 'now we do some stuttering....
            Do
                With baseDeck(iCurrentDeck)

                    'alter cue 1 so it cuts to that "new" position
                    If .TurnTable.OnPause Then
                        ' A paused deck first moves its cue to the pause point. A stopped deck
                        ' steps from the existing Cue1.
                        .TurnTable.Cue1 = .TurnTable.PausePosition
                    End If

                    'alter cue1 so it cuts back 100 positions <- the stutter will be progressive*******************************************
                    .TurnTable.Cue1 -= (iCueRange * 10)
                    'tell the streamer to go into stutter mode
                    .TurnTable.OnStutter = True
                    .TurnTable.PausePosition = .TurnTable.Cue1

                    'the timer will then stop the track
                    tmrStutter.Enabled = True
                    dj_PlayDeck(iCurrentDeck)
                    Thread.Sleep(500)
                    ' DoEvents is the only point where pTpd1_MouseUp can clear bMouseDown and
                    ' where tmrStutter can tick. Thread.Sleep blocks both.
                    Application.DoEvents()
                    If dj_StopDeck(iCurrentDeck) = True Then
                        Thread.Sleep(100)
                    End If
                    'this should loop tmrStutterInterval differently
                End With

            Loop While bMouseDown
        End If
    End Sub

    Private Sub pTpd1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pTpd1.MouseUp
        bMouseDown = False

        If baseDeck(iCurrentDeck).TurnTable.OnStutter = False And baseDeck(iCurrentDeck).TurnTable.OnPlay = True Then
            dj_PitchReset(iCurrentDeck)
            DisplayMode = 0
        Else
            If baseDeck(iCurrentDeck).TurnTable.OnPlay = False Then
                ' UpdateDisplay replaces CurrentPosition with the polled position on its next
                ' tick.
                baseDeck(iCurrentDeck).TurnTable.CurrentPosition = baseDeck(iCurrentDeck).TurnTable.Cue1
            End If
        End If
    End Sub

    Private Sub pTpu1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pTpu1.Click

    End Sub

    Private Sub pTpu1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pTpu1.MouseDown


        'saving autofade:
        If bAFset = True Then
            ' The value is saved on press. pTpu1_MouseUp then clears bAFset, and that release is
            ' what ends the wait loop.
            Dim newreg As New classRegistry
            newreg.SetReg("mixHDJ", "Settings", "AFtime", AFtime)
            lblDisplay2.Text = "AUTO FADE SAVED"
            Exit Sub
        End If

        If PlatterMode = 1 Then
            ' Scratch mode keeps the running pitch in CurrentTPitch and sets the pitch to 0.
            ' pTpu1_MouseUp restores it.
            baseDeck(iCurrentDeck).TurnTable.CurrentTPitch = dj_GetPitch(iCurrentDeck)
            baseDeck(iCurrentDeck).TurnTable.StutterPosition = dj_GetPosition(iCurrentDeck) - 1000 'somewhere in the maidle of the track...
            dj_SetPitch(iCurrentDeck, 0)
            ScratchPos = e.Y
            StartScratchPos = e.Y
            Exit Sub
        End If


        If baseDeck(iCurrentDeck).Track.Filename = "" Then
            If iCurrentDeck = 1 Then
                lblDisplay1.Text = "Load Track First"
            Else
                lblDisplay2.Text = "Load Track First"
            End If
            Exit Sub
        End If

        If tmrStutter.Enabled = True Then
            'skip because we already setup the stutter mode
            Exit Sub
        End If

        If baseDeck(iCurrentDeck).TurnTable.onTToff = True Then
            Exit Sub
        End If

        bMouseDown = True


        If baseDeck(iCurrentDeck).TurnTable.Stopped = False And baseDeck(iCurrentDeck).TurnTable.OnPause = False Then
            dj_PitchNudgeUp(iCurrentDeck)
            DisplayMode = 1
        Else 'now we do some stuttering....
            Do
                With baseDeck(iCurrentDeck)
                    'alter cue 1 so it cuts to that "new" position
                    If .TurnTable.OnPause Then
                        .TurnTable.Cue1 = .TurnTable.PausePosition
                    End If
                    'alter cue1 so it moves on 100 positions <- the stutter will be progressive
                    .TurnTable.Cue1 += (iCueRange * 10)
                    'tell the streamer to go into stutter mode
                    .TurnTable.OnStutter = True
                    .TurnTable.PausePosition = .TurnTable.Cue1
                    'the timer will then stop the track
                    tmrStutter.Enabled = True
                    dj_PlayDeck(iCurrentDeck)
                End With
                Thread.Sleep(500)
                Application.DoEvents()
                If dj_StopDeck(iCurrentDeck) = True Then
                    Thread.Sleep(100)
                End If
                'this should loop tmrStutterInterval differently

            Loop While bMouseDown
        End If
    End Sub

    Private Sub pTpu1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pTpu1.MouseMove

        If PlatterMode = 0 Then Exit Sub
        Dim liScratch As Integer

        ' xTemp is the pixels moved since the last move event, downward positive. ScratchPos is
        ' updated each event, so the pitch follows drag speed. At 4000 per pixel, 23 or more
        ' pixels hit the 90000 clamp.
        Dim xTemp As Integer = 0 - ((ScratchPos) - e.Y) 'sizing of the scratch value depandant on static start pos -scratchPos


        If xTemp < 0 Then
            liScratch = scratchrange * xTemp
        Else
            liScratch = scratchrange * xTemp
        End If

        'set limits
        If liScratch < -90000 Then liScratch = -90000
        If liScratch > 90000 Then liScratch = 90000

        dj_SetPitch(iCurrentDeck, liScratch)
        ScratchPos = e.Y
    End Sub

    Private Sub pTpu1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pTpu1.MouseUp
        'saveAFtime

        If bAFset = True Then
            bAFset = False
            Exit Sub
        End If

        bMouseDown = False


        If PlatterMode = 1 Then 'scratch mode
            dj_SetPitch(iCurrentDeck, baseDeck(iCurrentDeck).TurnTable.CurrentTPitch)
        Else 'default
            If baseDeck(iCurrentDeck).TurnTable.OnStutter = False And baseDeck(iCurrentDeck).TurnTable.OnPlay = True Then
                dj_PitchReset(iCurrentDeck)
                DisplayMode = 0
            Else
                If baseDeck(iCurrentDeck).TurnTable.OnPlay = False Then
                    baseDeck(iCurrentDeck).TurnTable.CurrentPosition = baseDeck(iCurrentDeck).TurnTable.Cue1
                End If
            End If

        End If
    End Sub

    Private Sub Ppd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ppd1.Click

    End Sub

    Private Sub Ppd1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Ppd1.MouseDown
        If bAFset = True Then
            ' Each press lowers AFtime by 5 while it is above 5. Otherwise the press is not
            ' consumed and falls through to the pitch-down below.
            If AFtime > 5 Then
                AFtime -= 5
                Exit Sub
            End If
        End If

        If baseDeck(iCurrentDeck).Track.Filename = "" Then
            If iCurrentDeck = 1 Then
                lblDisplay1.Text = "Load Track First"
            Else
                lblDisplay2.Text = "Load Track First"
            End If
            Exit Sub
        End If
        Dim iTmpPitch As Integer = dj_GetPitch(iCurrentDeck)

        If baseDeck(iCurrentDeck).TurnTable.onTToff = True Then
            Exit Sub
        End If
        ' iPitchRange per press: 125 at range 1 is about 0.28% of 44100. The pitch knob does not
        ' move.
        baseDeck(iCurrentDeck).TurnTable.CurrentPitch -= iPitchRange

        dj_SetPitch(iCurrentDeck, baseDeck(iCurrentDeck).TurnTable.CurrentPitch)
        If iCurrentDeck = 1 Then
            lblTime1.Text = "Pitch Down -"
        Else
            lblTime2.Text = "Pitch Down -"
        End If
    End Sub

    Private Sub Ppu1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ppu1.Click

    End Sub

    Private Sub Ppu1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Ppu1.MouseDown


        If bAFset = True Then
            ' Each press raises AFtime by 5 while it is below 60, so 55 becomes 60. At 60 or more
            ' the press falls through to the pitch-up below.
            If AFtime < 60 Then
                AFtime += 5
                Exit Sub
            End If
        End If


        If baseDeck(iCurrentDeck).Track.Filename = "" Then
            If iCurrentDeck = 1 Then
                lblDisplay1.Text = "Load Track First"
            Else
                lblDisplay2.Text = "Load Track First"
            End If
            Exit Sub
        End If

        If baseDeck(iCurrentDeck).TurnTable.onTToff = True Then
            Exit Sub
        End If

        baseDeck(iCurrentDeck).TurnTable.CurrentPitch += iPitchRange

        dj_SetPitch(iCurrentDeck, baseDeck(iCurrentDeck).TurnTable.CurrentPitch)
        If iCurrentDeck = 1 Then
            lblTime1.Text = "Pitch Up +"
        Else
            lblTime2.Text = "Pitch Up +"
        End If
    End Sub

    Private Sub cmdLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '******************************************************************************************************
        'NO LONGER COMMITED!!!

        If iCurrentDeck = 1 Then
            cmdLayer2(2)
        ElseIf iCurrentDeck = 2 Then
            cmdLayer2(1)
        End If
    End Sub

    ''' <summary>
    ''' Only 1 and 2 change the active deck. SizeMode is set again because the images are replaced.
    ''' </summary>
    Sub cmdLayer2(ByVal iToDeck As Integer)
        'Used in edit to flip layers between deckKill old decks

        If iToDeck = 2 Then 'here we flip the numbers around, so all deck 1 becomes deck 2 so...
            iCurrentDeck = 2
            baseDeck(iCurrentDeck).HeadphoneMode = 2
            lblTime2.Text = "DECK ACTIVE"
            lblDisplay2.ForeColor = Color.LightBlue
            lblDisplay1.ForeColor = Color.Gray
            cmdLight1.Image = ILlights.Images(8)
            cmdLight4.Image = ILlights.Images(15)

        ElseIf iToDeck = 1 Then
            iCurrentDeck = 1
            baseDeck(iCurrentDeck).HeadphoneMode = 1
            lblTime1.Text = "DECK ACTIVE"
            lblDisplay1.ForeColor = Color.LightBlue
            lblDisplay2.ForeColor = Color.Gray
            cmdLight1.Image = ILlights.Images(9)
            cmdLight4.Image = ILlights.Images(14)
        End If

        cmdLight1.SizeMode = PictureBoxSizeMode.StretchImage
        cmdLight4.SizeMode = PictureBoxSizeMode.StretchImage

    End Sub

    Private Sub cmdPowerOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPowerOff.Click

        ' The running pitch is kept in CurrentTPitch before dj_PowerOff2; during a power-off the
        ' channel frequency is mid-ramp, so the saved pitch is left alone.
        If baseDeck(iCurrentDeck).TurnTable.onTToff = False Then
            baseDeck(iCurrentDeck).TurnTable.CurrentTPitch = dj_GetPitch(iCurrentDeck)
        End If
        dj_PowerOff2(iCurrentDeck)
    End Sub

    Private Sub PT1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub UpdatePitchKnob()
        'sets the range of the pitch knob in graphical form

    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click

    End Sub

    ''' <summary>
    ''' Holding Exit for one tmrExit interval (2000 ms) ends the application. MouseUp disables the
    ''' timer before then.
    ''' </summary>
    Private Sub tmrExit_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrExit.Tick
        Application.Exit()
    End Sub

    Private Sub cmdExit_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdExit.MouseDown

        cmdExit.Image = ILlights.Images(1)
        cmdExit.SizeMode = PictureBoxSizeMode.StretchImage
        tmrExit.Enabled = True
        lblDisplay1.Text = "POWER OFF" & vbCrLf & "HOLD FOR 3 SECS"
    End Sub

    Private Sub cmdExit_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdExit.MouseUp
        tmrExit.Enabled = False
        cmdExit.Image = ILlights.Images(0)
        cmdExit.SizeMode = PictureBoxSizeMode.StretchImage
    End Sub

    Private Sub tmr100_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmr100.Tick
        UpdateDisplay()


        ' tmr100 runs at 500 ms, so the idle timer is reset every 11 ticks, about 5.5 s.
        tReset += 1
        If tReset > 10 Then
            'reset the idle time on the PDA
            tReset = 0
            IdleTimerReset()
        End If

    End Sub

    Private Sub tmrPlatter_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPlatter.Tick
        DoPlatter()
    End Sub

    Private Sub DoPlatter()

        ' In scratch mode the platter blinks by toggling visibility each tick.
        If PlatterMode = 1 Then 'flip/flop the visibility on this one:
            If Platter.Visible = True Then
                Platter.Visible = False
            Else
                Platter.Visible = True
            End If
        Else
            Platter.Visible = True
        End If
        Dim iFrameStep As Integer
        ' Frames advanced per 90 ms tick: 3, 2 or 1 by range mode. An iRangeMode outside 1..3
        ' leaves iFrameStep at 0 and the platter still.
        If iRangeMode = 1 Then
            iFrameStep = 3
        ElseIf iRangeMode = 2 Then
            iFrameStep = 2
        ElseIf iRangeMode = 3 Then
            iFrameStep = 1
        End If

        If baseDeck(iCurrentDeck).TurnTable.Stopped = False And baseDeck(iCurrentDeck).TurnTable.OnPause = False Then
            ' The 36 frames are 0 to 35. A step that would pass 35 wraps to 0, so from 33 at step
            ' 3 frame 35 is skipped.
            If iPlatter + iFrameStep > 35 Then
                iPlatter = 0
            Else
                iPlatter += iFrameStep
            End If

            Platter.Image.Dispose()
            Thread.Sleep(25)

            Platter.Image = ImageList1.Images(iPlatter)
            Platter.SizeMode = PictureBoxSizeMode.StretchImage

        End If
    End Sub

    ''' <summary>
    ''' One-shot end of a stutter burst. It returns the deck to Cue1 so the next burst starts from
    ''' the stepped cue.
    ''' </summary>
    Private Sub tmrStutter_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStutter.Tick
        dj_StopDeck(iCurrentDeck)
        tmrStutter.Enabled = False
        baseDeck(iCurrentDeck).TurnTable.OnStutter = False
        dj_SetPosition(iCurrentDeck, baseDeck(iCurrentDeck).TurnTable.Cue1)
    End Sub

    Private Sub tmrSkip_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSkip.Tick
        Dim iOrgP As Integer = baseDeck(iCurrentDeck).Track.OrginalPitch
        If bFwd = True Then

            If iCurrentDeck = 1 Then
                ' Skipping deck 1 needs the crossfader above 230, and deck 2 below 25, on the
                ' 0-255 scale.
                If xFader > 230 Then
                    If (baseDeck(iCurrentDeck).TurnTable.CurrentPosition) < baseDeck(iCurrentDeck).Track.TrackLength - iOrgP Then
                        lblPitch2.Text = "Forward"
                        ' The step is one OrginalPitch in position units, and rewind is 1.3 times
                        ' that. At 44100 that is 44100 forward and 57330 back. Ticks between
                        ' UpdateDisplay refreshes jump from the same CurrentPosition.
                        dj_SetPosition(iCurrentDeck, baseDeck(iCurrentDeck).TurnTable.CurrentPosition + iOrgP)
                    End If
                End If
            ElseIf iCurrentDeck = 2 Then
                If xFader < 25 Then
                    If (baseDeck(iCurrentDeck).TurnTable.CurrentPosition) < baseDeck(iCurrentDeck).Track.TrackLength - iOrgP Then
                        lblPitch2.Text = "Forward"
                        dj_SetPosition(iCurrentDeck, baseDeck(iCurrentDeck).TurnTable.CurrentPosition + iOrgP)
                    End If
                End If
            End If
        End If

        If bRev = True Then
            If iCurrentDeck = 1 Then
                If xFader > 230 Then
                    If baseDeck(iCurrentDeck).TurnTable.CurrentPosition > iOrgP Then
                        lblPitch1.Text = "Rewind"
                        dj_SetPosition(iCurrentDeck, CInt(baseDeck(iCurrentDeck).TurnTable.CurrentPosition - iOrgP * 1.3))
                    End If
                End If
            ElseIf iCurrentDeck = 2 Then
                If xFader < 25 Then
                    If baseDeck(iCurrentDeck).TurnTable.CurrentPosition > iOrgP Then
                        lblPitch1.Text = "Rewind"
                        dj_SetPosition(iCurrentDeck, CInt(baseDeck(iCurrentDeck).TurnTable.CurrentPosition - iOrgP * 1.3))
                    End If
                End If

            End If

        End If
        Application.DoEvents()
    End Sub

    Private Sub SetupPitch(ByVal iDeck As Integer)
        Dim iLo As Integer
        Dim iHi As Integer
        Dim iOrg As Integer
        Dim iPitchRange As Integer

        iLo = 0
        iHi = 0
        iPitchRange = 0
        ' 8% of the current pitch: 44100 gives 3528, so the range is 40572 to 47628. This local
        ' iPitchRange shadows the shared one, so the nudge step set elsewhere is not changed here.
        iPitchRange = baseDeck(iDeck).TurnTable.CurrentPitch * 0.08 '8% ** this can be default at the moement **
        iLo = baseDeck(iDeck).TurnTable.CurrentPitch - iPitchRange
        iHi = baseDeck(iDeck).TurnTable.CurrentPitch + iPitchRange
        If iDeck = 1 Then
            'pitch knob (1/2) NO LONGER USED ******************************************************<<<<<<
            PitchHi = iHi
            PitchLo = iLo

            PT1 = baseDeck(iDeck).TurnTable.CurrentPitch
        Else
            PitchHi = iHi
            PitchLo = iLo
            PT1 = baseDeck(iDeck).TurnTable.CurrentPitch
        End If
        ' The range is centred on the pitch as it stands, and the knob goes back to the middle of
        ' its travel.
        PitchKnob_Reset()
    End Sub


    Private Sub Platter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Platter.Click
        If PlatterMode = 1 Then
            PlatterMode = 0
        Else

            iRangeMode = iRangeMode + 1
            If iRangeMode = 4 Then
                iRangeMode = 1
            End If

            ' Range modes in order (pitch step, cue step, nudge): 1 is 125/125/1650, 2 is
            ' 50/75/850, 3 is 10/20/500. A tap in scratch mode only leaves scratch mode.
            If iRangeMode = 1 Then
                iPitchRange = 125
                iCueRange = 125
                PITCH_NUDGE = 1650
            ElseIf iRangeMode = 2 Then
                iPitchRange = 50
                iCueRange = 75
                PITCH_NUDGE = 850
            ElseIf iRangeMode = 3 Then
                iPitchRange = 10
                iCueRange = 20
                PITCH_NUDGE = 500
            End If
            lblTime2.Text = "RANGE: " & iRangeMode

        End If
    End Sub

    Private Sub Platter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Platter.MouseDown
        tmrKeyWait.Enabled = True
        bKeyFlag = True
    End Sub

    Private Sub cmdPlatterBlank_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPlatterBlank.Click
        If PlatterMode = 1 Then
            PlatterMode = 0
        End If
    End Sub

    Private Sub cmdPlatterBlank_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPlatterBlank.MouseDown
        tmrKeyWait.Enabled = True
        bKeyFlag = True
    End Sub

    ''' <summary>
    ''' Same long-hold rule as Platter_MouseUp, but here a long hold only toggles PlatterMode.
    ''' </summary>
    Private Sub cmdPlatterBlank_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPlatterBlank.MouseUp
        If bKeyFlag = False Then

            If PlatterMode = 0 Then
                PlatterMode = 1
            Else
                PlatterMode = 0
                Platter.Visible = True 'resets platter
            End If
        End If
        bKeyFlag = False
        tmrKeyWait.Enabled = False
    End Sub

    ''' <summary>
    ''' Platter acts on release only if tmrKeyWait (1200 ms) has already cleared bKeyFlag, so only a
    ''' long hold opens the scratch screen. A short tap is left to Platter_Click, which cycles the
    ''' range.
    ''' </summary>
    Private Sub Platter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Platter.MouseUp
        '1 = Platter up
        If bKeyFlag = False Then

            If PlatterMode = 0 Then
                PlatterMode = 1

                ' The GUI timers are stopped while the modal scratch screen is open so
                ' UpdateDisplay and DoPlatter do not run behind it. They are restarted and
                ' PlatterMode goes back to 0 when it closes.
                tmr100.Enabled = False
                tmrPlatter.Enabled = False

                Try
                    Dim ofd As frmScratch

                    ofd = New frmScratch
                    ofd.ShowDialog()
                    ofd.Dispose()
                Catch ex As Exception
                    lblDisplay1.Text = If(ex.InnerException, ex).Message
                End Try


                'resume timers
                tmr100.Enabled = True
                tmrPlatter.Enabled = True

                PlatterMode = 0

            Else
                PlatterMode = 0
                Platter.Visible = True 'resets platter
            End If
        End If
        bKeyFlag = False
        tmrKeyWait.Enabled = False
    End Sub

    Private Sub tmrKeyWait_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrKeyWait.Tick
        bKeyFlag = False
    End Sub

    ''' <summary>
    ''' Every 60 s: a registered copy stops the timer; otherwise the fifth minute of demo use shows
    ''' the Login nag.
    ''' </summary>
    Private Sub tmrTt_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTt.Tick
        Dim OSreg As New mixHDJ.reg
        If PassSec(OSreg.ReturnDeviceID, mSettings.RegCode) = True Then
            tmrTt.Enabled = False
            Exit Sub
        End If

        Tilt += 1
        If Tilt = 5 Then
            Dim frmLogin As New Login
            frmLogin.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Runs once, 3500 ms after start, to hide the splash.
    ''' </summary>
    Private Sub tmrSplash_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSplash.Tick
        Splash.Visible = False
        Splash.Image.Dispose()
        lblVersion.Visible = False
        tmrSplash.Enabled = False
        tmrSplash.Interval = 500
    End Sub

    Private Sub PunchRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub PunchRight_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        FadeHolder = xFader
        xFader = 254
    End Sub

    Private Sub PunchRight_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        xFader = FadeHolder
    End Sub

    Private Sub PunchLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub PunchLeft_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        FadeHolder = xFader
        xFader = 0
    End Sub

    Private Sub PunchLeft_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        xFader = FadeHolder
    End Sub

    Private Sub cmdLight1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLight1.Click
        cmdLayer2(1)
    End Sub

    Private Sub cmdLight4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLight4.Click
        cmdLayer2(2)
    End Sub

    Private Sub lblDisplay1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDisplay1.Click
        ' Tapping the active deck opens the loader unless it is playing. Tapping the inactive deck
        ' only switches to it.
        If iCurrentDeck = 1 Then
            If baseDeck(1).TurnTable.OnPlay = True Then
                cmdLayer2(1)
            Else
                cmdLoad1()
            End If
        ElseIf iCurrentDeck = 2 Then
            cmdLayer2(1)
        End If
    End Sub

    Private Sub lblDisplay2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDisplay2.Click
        ' The placeholder text loads deck B directly, even when deck A is active.
        If lblDisplay2.Text = "Click to load deck B" Then
            cmdLoad2()
        Else
            If iCurrentDeck = 2 Then
                If baseDeck(2).TurnTable.OnPlay = True Then
                    cmdLayer2(2)
                Else
                    cmdLoad2()
                End If
            ElseIf iCurrentDeck = 1 Then
                cmdLayer2(2)
            End If
        End If
    End Sub

    Private Sub cmdAutofade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAutofade.Click


    End Sub

    Private Sub tmrAutoFade_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrAutoFade.Tick

        Dim iStep As Integer = 1
        ' MoveXfader adds iStep pixels to MouseX and then overwrites xFader from the knob position.
        ' The increment above is replaced, and the end test sees the scaled 0-255 value.
        MouseX = xKnob.Left + 21
        'adjust MouseX by 21 pixels so it works with MoveXfader
        '(MoveXfader deducts 21 tp get its orginal pos)

        If FadeLeft = False Then
            'fade to right
            xFader += iStep
            MoveXfader(iStep)
            If xFader >= 254 Then
                tmrAutoFade.Enabled = False
                cmdAutofade.Image = ILlights.Images(20)
            End If
        Else
            xFader -= iStep
            MoveXfader(-iStep)
            If xFader <= 0 Then
                tmrAutoFade.Enabled = False
                cmdAutofade.Image = ILlights.Images(20)

            End If

        End If

    End Sub

    Private Sub cmdAutofade_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdAutofade.MouseDown
        tmrFadeMode.Enabled = True

    End Sub

    Private Sub cmdAutofade_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdAutofade.MouseUp
        tmrFadeMode.Enabled = False
        If bAFset = False Then
            Platter.Visible = True

            cmdAutofade.Image = ILlights.Images(21)
            ' A tap while the fade is running stops it where it is.
            If tmrAutoFade.Enabled = True Then
                tmrAutoFade.Enabled = False
            Else

                ' Auto fade only starts when both decks are playing. Below the midpoint 127 it
                ' runs toward 254; otherwise it runs toward 0.
                If baseDeck(1).TurnTable.OnPlay = True And baseDeck(2).TurnTable.OnPlay = True Then
                    If xFader < 127 Then
                        FadeLeft = False
                    Else
                        FadeLeft = True

                    End If
                    tmrAutoFade.Enabled = True
                    lblDisplay1.Text = "AUTO FADE ENGAGED"
                End If
            End If
        Else

            Dim newreg As New classRegistry

            ' tmr100 is stopped so UpdateDisplay does not overwrite the seconds readout and prompt
            ' while AFtime is being set. It is turned back on after the loop.
            tmr100.Enabled = False 'for  timing purposes...
            cmdAutofade.Capture = False

            lblDisplay2.Text = "AUTOFADE TIME - Platter Up/Down to adjust value, Platter Right to save"
            ' This loop keeps the UI thread here while bAFset is set. DoEvents lets the platter
            ' buttons run: Ppd1/Ppu1 change AFtime, pTpd1 cancels, and pTpu1 saves on press and
            ' clears bAFset on release, which ends the loop.
            Do
                lblDisplay1.Text = AFtime & " seconds"
                Application.DoEvents()
            Loop While bAFset = True

            Application.DoEvents()
            Thread.Sleep(500)
            ' The adjusted AFtime is applied here even after a cancel. A cancel only skips the
            ' registry write in pTpu1.
            tmrAutoFade.Interval = AFtime * 2.55

            tmr100.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' tmrFadeMode is a 1000 ms one-shot. Holding cmdAutofade for a second sets bAFset before
    ''' MouseUp, so the release opens fade-time setting instead of toggling the fade.
    ''' </summary>
    Private Sub tmrFadeMode_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrFadeMode.Tick
        tmrFadeMode.Enabled = False
        bAFset = True
    End Sub

    Private Sub xKnob_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xKnob.Click

    End Sub

    Private Sub xKnob_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xKnob.MouseDown
        ' Grabbing the knob stops an auto fade. Taking MouseX from the current left lets
        ' MoveXfader add the pointer offset.
        If tmrAutoFade.Enabled = True Then
            tmrAutoFade.Enabled = False
        End If
        MouseX = xKnob.Left

    End Sub

    Private Sub xKnob_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xKnob.MouseMove
        MoveXfader(e.X)
    End Sub

    Sub MoveXfader(ByVal eMouseX As Integer, Optional ByVal bDontConvert As Boolean = False)
        'places the x-fader next to the center, and calculate the cross fader amount, bdontconvert doesnt convert
        'the x-fade value (used for stutter to re-position the fader for "release ness"

        'changes MoveXfader from standlone pos to "last" pos
        Dim xTemp As Integer
        Dim NewMouseX As Integer
        Dim iKnobOffset As Integer
        'this is needed to be deducted from the new pos
        'due to the fact when a user clicks on the fader
        'the fader moves to the pos of the mouse click
        'thus adjust the controls width so we get a "real" width position
        Dim newPos As Integer 'this is the return value from mouserpos /255 x 100
        iKnobOffset = -21
        Dim MaxMove As Integer 'sizeX
        Dim MinMove As Integer 'sizeY
        MaxMove = xFaderMaxRight
        MinMove = xFaderMaxLeft

        ' MouseX holds the knob's last left edge. From xKnob_MouseMove, eMouseX is the pointer X
        ' inside the knob, so the knob's new left is the old left plus e.X minus 21.
        NewMouseX = MouseX + eMouseX
        newPos = 0

        '(cross fade range from 27 1/2 to 410 1/2)
        '383
        'exp., for (0-255 map to multiple of 383 / 256 = 1.4960 ) ** this will divide evenly
        'hence not worry about decimal places

        If NewMouseX < MinMove Then
            NewMouseX = MinMove
        ElseIf NewMouseX > MaxMove Then
            NewMouseX = MaxMove
        End If

        'scale the mouse number to (cross fade range from 27 1/2 to 410 1/2)
        If bDontConvert = False Then
            ' The clamped pixel is mapped onto 0-255. Portrait example: pixel 242 gives
            ' (242-65)*255/355 = 127. With bDontConvert True, newPos stays 0, so xFader and
            ' dj_SetFade get 0 while the knob still moves.
            newPos = CInt(((NewMouseX - MinMove) * (255 / (MaxMove - MinMove))))
        End If

        'fader value is calculated by taking full scroll value
        '(cross fade range from 27 1/2 to 410 1/2) and then adjusting to a percentage value (255)
        '% value * 255

        'lets limit it
        If newPos < 0 Then
            newPos = 0
        End If
        If newPos > 255 Then
            newPos = 255
        End If
        xFader = newPos 'HARD MOVE this puppy ** very important!

        xKnob.Left = NewMouseX + iKnobOffset
        'changes the faders actual pos to where it but be
        dj_SetFade(newPos) 'the streamer rewrites the window with its new values     
        MouseX = xKnob.Left
        'updates last known pos for MoveXfader, for MoveXfader to work this needs to be last!
    End Sub

    Private Sub PitchKnob_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PitchKnob.Click

    End Sub

    Private Sub PitchKnob_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PitchKnob.DoubleClick
        ' The knob goes back to the middle of its travel in either skin.
        PitchKnob_Reset()
        MouseY = PitchKnob.Top
        dj_SetPitch(iCurrentDeck, baseDeck(iCurrentDeck).Track.OrginalPitch)
    End Sub



    Private Sub PitchKnob_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PitchKnob.MouseDown
        If baseDeck(iCurrentDeck).Track.Filename = "" Then
            If iCurrentDeck = 1 Then
                lblDisplay1.Text = "Load Track First"
            Else
                lblDisplay2.Text = "Load Track First"
            End If
            Exit Sub
        End If
        MouseY = PitchKnob.Top
    End Sub

    Private Sub PitchKnob_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PitchKnob.MouseMove
        'get the new Mouse Y coord
        If baseDeck(iCurrentDeck).Track.Filename = "" Then
            If iCurrentDeck = 1 Then
                lblDisplay1.Text = "Load Track First"
            Else
                lblDisplay2.Text = "Load Track First"
            End If
            Exit Sub
        End If

        'CONVERT all this shit into a ratio * times in order to figure out the % of the new current value
        '(that the user wants to run)
        '1) The track is displayed in value (%), this then needs to be created into a % of the 5 first:

        'current relative % (of the file) then, needs to be exported into the .Pitch value for the track. (somehow!) 
        'the dj speed is relative to these values.

        Dim iTopBound As Integer 'is the half head with for bound limiting

        Dim NewMouseY As Integer

        '5 pixels is needed, 1/2 of image head

        iTopBound = PitchKnob.Height / 2
        'sets the highest bound before image stops
        Dim MaxMove As Integer 'sizeX
        Dim MinMove As Integer 'sizeY

        MaxMove = xPitchTop
        MinMove = xPitchBottom
        Dim iMiddle As Integer
        iMiddle = ((MinMove - MaxMove) / 2) + MaxMove

        ' MouseY is the knob's top from MouseDown or the last move. Subtracting half the knob
        ' height keeps the knob centred under the pointer.
        NewMouseY = MouseY + e.Y - iTopBound
        'calculates the "virtual mouse cord" (for haeder position/insertion of mouse)
        Dim icalcPerc As Double
        'here is where we dash the "pitch scale" factor

        If NewMouseY < MaxMove Then
            NewMouseY = MaxMove
        ElseIf NewMouseY > MinMove Then
            NewMouseY = MinMove
        End If

        ' 0 at the top limit and 1 at the bottom, so dragging down raises the pitch. MaxMove holds
        ' the top (smaller Y) despite its name.
        icalcPerc = (NewMouseY - MaxMove) / (MinMove - MaxMove)

        '1b - the pitch slider scale is static - the f(y) is "PitchLo -> PitchHigh"
        Dim PitchDelta As Integer
        Dim iLo As Integer
        Dim iHi As Integer

        Dim iOrg As Integer

        iLo = PitchLo
        iHi = PitchHi
        iOrg = ((PitchHi - PitchLo) / 2) + PitchLo

        'only this line counts:
        PitchDelta = iHi - iLo
        '2) once we have the pitch value (in pixels) we then work out the "pitch percentage" (point between low & high and the orginal pitchmid point)

        '1 pixel -> 1 value in the c_a() class

        'pitchdelta : pitchhi-pithcLo = w (range)

        'a0 - get new Y cord (ncy)
        'a1 is the mid point "orgY" 

        'part 1:
        'w (this is the range of the pitch) NewY = c_a, MaxY = Y range  = pitch % (255) return as in double format so
        'that the c_a() class can scale it back up! (x%)
        '(oy - ncy) / w = get perc (0-1) , * (pitchDelta / 255) 

        'MaxMin Y images: 442 max Y
        '589 min Y
        'u = ncy - pty = new pos

        'Part 2: get the new pitch value based off new Y co-ords

        '3) recreate the mouse position from using the mouse changes to get the new value

        'this is the "virtual" mouse position used as a point of reference for the pitch/mouse change over and over
        Dim NewPitch As Integer

        ' With CurrentPitch 44100, SetupPitch gives PitchLo 40572 and PitchHi 47628, a delta of
        ' 7056. The middle (0.5) gives 44100 and the top gives 40572.
        Dim iPitchOffset As Integer = PitchDelta * icalcPerc
        NewPitch = PitchLo + iPitchOffset


        PitchKnob.Top = NewMouseY

        ' Storing the clamped top makes the next move relative to where the knob actually sits.
        MouseY = NewMouseY


        Call dj_SetPitch(iCurrentDeck, NewPitch)
    End Sub


    Private Sub PitchKnob_Reset()
        Dim iTopBound As Integer 'is the half head with for bound limiting
        iTopBound = PitchKnob.Height / 2
        'sets the highest bound before image stops

        Dim MaxMove As Integer 'sizeX
        Dim MinMove As Integer 'sizeY

        MaxMove = xPitchTop
        MinMove = xPitchBottom
        Dim iMiddle As Integer
        iMiddle = ((MinMove - MaxMove) / 2) + MaxMove
        PitchKnob.Top = iMiddle
        'of knob is set to center line
    End Sub

    Private Sub cmdRewind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRewind.Click

    End Sub

    Private Sub cmdRewind_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdRewind.MouseDown
        ' The first rewind step is 1.2*1.1 = 1.32 times OrginalPitch: 58212 at 44100. Later steps
        ' come from tmrSkip.
        Dim iOrgP As Integer = baseDeck(iCurrentDeck).Track.OrginalPitch * 1.2

        If iCurrentDeck = 1 Then
            If xFader > 230 Then
                If baseDeck(iCurrentDeck).TurnTable.CurrentPosition > iOrgP Then
                    bRev = True
                    tmrSkip.Enabled = True
                    lblPitch1.Text = "Rewind"
                    dj_SetPosition(iCurrentDeck, CInt(baseDeck(iCurrentDeck).TurnTable.CurrentPosition - iOrgP * 1.1))
                End If
            End If
        ElseIf iCurrentDeck = 2 Then
            If xFader < 25 Then
                If baseDeck(iCurrentDeck).TurnTable.CurrentPosition > iOrgP Then
                    bRev = True
                    tmrSkip.Enabled = True
                    lblPitch1.Text = "Rewind"
                    dj_SetPosition(iCurrentDeck, CInt(baseDeck(iCurrentDeck).TurnTable.CurrentPosition - iOrgP * 1.1))
                End If
            End If
        End If

    End Sub

    Private Sub cmdRewind_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdRewind.MouseUp
        bRev = False
        tmrSkip.Enabled = False
    End Sub

    Private Sub cmdForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdForward.Click

    End Sub

    Private Sub cmdForward_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdForward.MouseDown
        ' The first forward step is 1.1 times OrginalPitch: 48510 at 44100.
        Dim iOrgP As Integer = baseDeck(iCurrentDeck).Track.OrginalPitch * 1.1
        If iCurrentDeck = 1 Then
            If xFader > 230 Then
                If (baseDeck(iCurrentDeck).TurnTable.CurrentPosition) < baseDeck(iCurrentDeck).Track.TrackLength - iOrgP Then
                    bFwd = True
                    tmrSkip.Enabled = True
                    lblPitch2.Text = "Forward"
                    dj_SetPosition(iCurrentDeck, baseDeck(iCurrentDeck).TurnTable.CurrentPosition + iOrgP)
                End If
            End If
        ElseIf iCurrentDeck = 2 Then
            If xFader < 25 Then
                If (baseDeck(iCurrentDeck).TurnTable.CurrentPosition) < baseDeck(iCurrentDeck).Track.TrackLength - iOrgP Then
                    bFwd = True
                    tmrSkip.Enabled = True
                    lblPitch2.Text = "Forward"
                    dj_SetPosition(iCurrentDeck, baseDeck(iCurrentDeck).TurnTable.CurrentPosition + iOrgP)
                End If
            End If
        End If

    End Sub


    Private Sub cmdForward_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdForward.MouseUp
        bFwd = False
        tmrSkip.Enabled = False
    End Sub

    Private Sub lblTime1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblTime1.Click
        Dim NewReg As New classRegistry

        ' The time mode is saved at once. frmDECKS_Load reads it back.
        With baseDeck(1)
            If .TimeMode = 0 Then
                .TimeMode = 1
                NewReg.SetReg("mixHDJ", "Settings", "TimeMode1", 1)
            Else
                .TimeMode = 0
                NewReg.SetReg("mixHDJ", "Settings", "TimeMode1", 0)
            End If
        End With


    End Sub

    Private Sub lblTime2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblTime2.Click
        Dim NewReg As New classRegistry

        With baseDeck(2)
            If .TimeMode = 0 Then
                .TimeMode = 1
                NewReg.SetReg("mixHDJ", "Settings", "TimeMode2", 1)
            Else
                .TimeMode = 0
                NewReg.SetReg("mixHDJ", "Settings", "TimeMode2", 0)
            End If
        End With

    End Sub

#End Region

End Class
