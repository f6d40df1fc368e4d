''' <summary>
''' Lets the user scratch the current deck by dragging up and down on the platter picture. Mouse
''' movement becomes deck pitch through the dj_ routines, and in stop mode it also sets volume. On
''' release, pitch eases back to the pitch captured when the form was created. Clicking the exit
''' picture switches between stop mode, which scratches from rest with a large per-pixel multiplier,
''' and a nudge mode that keeps pitch within 5000 of the entry pitch. Platter MouseDown must come
''' before MouseMove so that ScratchPos holds the last Y, and dragging across the exit picture
''' closes the form.
''' </summary>
Public Class frmScratch
    Dim ScratchPos As Integer = 0
    Dim StartScratchPos As Integer = 0
    ''' <summary>
    ''' Pitch change per pixel of vertical drag. MouseDown sets it to 3000 in stop mode and to 10 in
    ''' nudge mode.
    ''' </summary>
    Dim ScratchRange As Integer = 3000
    Dim Tock As Integer = 0
    Dim StopMode As Boolean = True
    ''' <summary>
    ''' Pitch step added or subtracted every 20 ms by the MouseUp return loop. MouseMove scales it
    ''' by drag speed, and MouseUp resets it to 2500.
    ''' </summary>
    Dim ReturnSpeedStep As Integer = 2500
    ''' <summary>
    ''' Read once, when the form instance is constructed, for whichever deck iCurrentDeck names at
    ''' that moment.
    ''' </summary>
    Dim EntryPitch As Integer = dj_GetPitch(iCurrentDeck)
    Dim mDownX As Integer = 0
    Dim mDownY As Integer = 0

    Private Sub frmScratch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub pbExitScratch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbExitScratch.Click
        'lock button
        If StopMode = True Then

            ' lblScratch is shown only while stop mode is on.
            StopMode = False
            lblScratch.Visible = False
        Else

            StopMode = True
            lblScratch.Visible = True

        End If


        '--end button
    End Sub

    Private Sub pbExitScratch_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbExitScratch.MouseDown
        mDownX = e.X
        mDownY = e.Y
    End Sub


    Private Sub pbExitScratch_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbExitScratch.MouseMove
        Dim dx As Integer
        Dim dy As Integer
        ' Adds the press position to the current position. For example, mDownX 200 and e.X 120
        ' give dx 320, so the form closes if dy is between 141 and 299.
        dx = mDownX + e.X
        dy = mDownY + e.Y

        If dx > 300 And dy > 140 And dy < 300 Then
            Me.Close()

        End If
    End Sub
    Private Sub pbExitScratch_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbExitScratch.MouseUp
        ' Cancels any pending timed close before the entry pitch is put back.
        tmrExit.Enabled = False
        ' Restores the pitch the screen was entered with.
        dj_SetPitch(iCurrentDeck, EntryPitch)
    End Sub

    Private Sub tmrExit_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrExit.Tick
        tmrExit.Enabled = False
        Me.Close()
    End Sub

    Private Sub pbPlatter_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbPlatter.MouseDown

        If StopMode = True Then
            baseDeck(iCurrentDeck).TurnTable.CurrentTPitch = dj_GetPitch(iCurrentDeck)
            ' Stores the current pitch and a position 1000 before the current one on the deck's
            ' TurnTable.
            baseDeck(iCurrentDeck).TurnTable.StutterPosition = dj_GetPosition(iCurrentDeck) - 1000
            ' Pitch 0 halts the deck so the drag drives it from rest.
            dj_SetPitch(iCurrentDeck, 0)
            dj_SetVol(iCurrentDeck, CInt(0.01 * (baseDeck(iCurrentDeck).TurnTable.CurrentPitch)))
            ScratchPos = e.Y
            StartScratchPos = e.Y
            ScratchRange = 3000
        Else
            baseDeck(iCurrentDeck).TurnTable.CurrentTPitch = dj_GetPitch(iCurrentDeck)
            baseDeck(iCurrentDeck).TurnTable.StutterPosition = dj_GetPosition(iCurrentDeck) - 1000
            ScratchPos = e.Y
            StartScratchPos = e.Y
            ScratchRange = 10
        End If

    End Sub

    Private Sub pbPlatter_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbPlatter.MouseMove
        Dim newpitch As Integer
        Dim movement As Integer
        ' Equals e.Y minus the last Y, so it is positive when dragging down. For example,
        ' ScratchPos 100 and e.Y 104 give 4, which in stop mode yields pitch 12000 and
        ' ReturnSpeedStep 800.
        movement = (0 - (ScratchPos - e.Y))

        ' newpitch is a local that starts at 0, so a move with no vertical change sets pitch 0 in
        ' stop mode and halts the deck.
        If StopMode = True Then
            If movement < 0 Then
                newpitch = (ScratchRange * movement)
                ReturnSpeedStep = (150 * (0 - movement))
            ElseIf movement > 0 Then
                newpitch = (ScratchRange * movement)
                ReturnSpeedStep = (200 * movement)
            End If

            If newpitch < -90000 Then newpitch = -90000
            If newpitch > 90000 Then newpitch = 90000

            dj_SetPitch(iCurrentDeck, newpitch)
            ' Volume follows the absolute pitch: 0.005 × 12000 gives 60.
            If baseDeck(iCurrentDeck).TurnTable.CurrentPitch > 0 Then
                dj_SetVol(iCurrentDeck, CInt(0.005 * (baseDeck(iCurrentDeck).TurnTable.CurrentPitch)))
            Else
                dj_SetVol(iCurrentDeck, CInt(0.005 * (0 - baseDeck(iCurrentDeck).TurnTable.CurrentPitch)))


            End If


            ScratchPos = e.Y

        Else
            If movement < 0 Then
                ' Nudge mode offsets the current pitch instead of replacing it. With CurrentPitch
                ' 1000 and movement -3, newpitch is 970.
                newpitch = (baseDeck(iCurrentDeck).TurnTable.CurrentPitch + (ScratchRange * movement))
                ReturnSpeedStep = (150 * (0 - movement))
            ElseIf movement > 0 Then
                newpitch = (baseDeck(iCurrentDeck).TurnTable.CurrentPitch + (ScratchRange * movement))
                ReturnSpeedStep = (200 * movement)
            Else
                ' A purely horizontal move snaps pitch back to the entry pitch.
                newpitch = EntryPitch

            End If
            ' Clamps pitch to within 5000 of the entry pitch. With EntryPitch 1000, the range is
            ' -4000 to 6000.
            If newpitch < (EntryPitch - 5000) Then newpitch = (EntryPitch - 5000)
            If newpitch > (EntryPitch + 5000) Then newpitch = (EntryPitch + 5000)
            dj_SetPitch(iCurrentDeck, newpitch)
            ScratchPos = e.Y

        End If
    End Sub

    Private Sub pbPlatter_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbPlatter.MouseUp

        Dim cp As Integer
        cp = baseDeck(iCurrentDeck).TurnTable.CurrentPitch

        If StopMode = True Then

            ' Steps pitch toward EntryPitch with volume tracking it. DoEvents keeps the form
            ' responsive and Sleep paces the steps. For example, pitch -12000, entry 0 and step
            ' 600 take 20 steps, about 400 ms.
            If (baseDeck(iCurrentDeck).TurnTable.CurrentPitch) < EntryPitch Then
                Do Until (baseDeck(iCurrentDeck).TurnTable.CurrentPitch) >= EntryPitch
                    Application.DoEvents()

                    dj_SetPitch(iCurrentDeck, (baseDeck(iCurrentDeck).TurnTable.CurrentPitch + ReturnSpeedStep))
                    cp = baseDeck(iCurrentDeck).TurnTable.CurrentPitch
                    If cp < 0 Then cp = 0 - cp
                    dj_SetVol(iCurrentDeck, CInt(0.005 * cp))
                    System.Threading.Thread.Sleep(20)

                Loop
            ElseIf (baseDeck(iCurrentDeck).TurnTable.CurrentPitch) > EntryPitch Then
                Do Until (baseDeck(iCurrentDeck).TurnTable.CurrentPitch) <= EntryPitch
                    Application.DoEvents()

                    dj_SetPitch(iCurrentDeck, (baseDeck(iCurrentDeck).TurnTable.CurrentPitch - ReturnSpeedStep))
                    cp = baseDeck(iCurrentDeck).TurnTable.CurrentPitch
                    If cp < 0 Then cp = 0 - cp
                    dj_SetVol(iCurrentDeck, CInt(0.005 * cp))
                    System.Threading.Thread.Sleep(20)

                Loop
            End If
        End If
        ' The loop stops once pitch reaches or passes the entry value and can overshoot, so pitch
        ' is set exactly here.
        ReturnSpeedStep = 2500
        dj_SetPitch(iCurrentDeck, EntryPitch)
        dj_SetVol(iCurrentDeck, CInt(0.01 * (baseDeck(iCurrentDeck).TurnTable.CurrentPitch)))
    End Sub

    ''' <summary>
    ''' Tock cycles 0, 1, 2, 0 on each tick. If disposing the platter image fails, the handler beeps
    ''' instead and still refreshes.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            pbPlatter.Image.Dispose()
            If Tock = 0 Then
                Tock = 1
            ElseIf Tock = 1 Then
                Tock = 2
            ElseIf Tock >= 2 Then
                Tock = 0
            End If
        Catch
            Beep()
        End Try
        pbPlatter.Refresh()

    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        ' Ignores the press when the track is under a second long, no file is loaded, or bKeyFlag
        ' is already set. Otherwise it sets the flag and starts frmDECKS.tmrKeyWait.
        If dj_GetTimesec(iCurrentDeck) < 1 Then Exit Sub
        If baseDeck(iCurrentDeck).Track.Filename = "" Then Exit Sub
        If bKeyFlag = True Then
            Exit Sub
        Else
            bKeyFlag = True

        End If
        frmDECKS.tmrKeyWait.Enabled = True

        ' Toggles between play and pause. The button shows image 1 while playing and image 0 while
        ' paused, and pausing also clears onTToff.
        If baseDeck(iCurrentDeck).TurnTable.OnPlay = False Then
            dj_PlayDeck(iCurrentDeck)
            PictureBox1.Image.Dispose()
            PictureBox1.Image = ImageList1.Images(1)

        Else
            dj_PauseDeck(iCurrentDeck)
            If baseDeck(iCurrentDeck).TurnTable.onTToff = True Then
                baseDeck(iCurrentDeck).TurnTable.onTToff = False
            End If

            PictureBox1.Image.Dispose()
            PictureBox1.Image = ImageList1.Images(0)

        End If
    End Sub



    Private Sub pbPlatter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbPlatter.Click

    End Sub
End Class
