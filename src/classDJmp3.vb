' Drives two-deck DJ playback on Windows CE through the FMOD sound library. Each baseDeck entry
' carries an FMOD stream handle, a channel number and turntable state, and the dj_ functions wrap
' the native calls while keeping that state in step. Callers initialise the mixer with dj_Init,
' load a track with dj_SetDeck, and then play, pause, stop, seek, pitch and crossfade it. Pause
' and power-off lower the channel frequency step by step on worker threads. The deck number
' reaches those threads through the module fields iThreadHold2 and iThreadHold. Helpers near the
' end tidy track titles, launch programs and build native filename buffers.
Option Explicit On
Option Strict On
Imports VB = Microsoft.VisualBasic
Imports System.Threading
Imports System.Runtime.InteropServices
Public Module classDJmp3

#Region "Pocket PC API DECLARATIONS"
    ''' <summary>
    ''' Native FMOD entry points for the mixer, streams and channels. Stream calls take the IntPtr
    ''' handle returned by fmod_Open, and channel calls take the deck's Channel number. The
    ''' FSOUND_SetFrequency alias is what the pitch functions below use to change playback speed.
    ''' </summary>
    Private Declare Unicode Function fmod_Init Lib "fmodce.dll" Alias "FSOUND_Init" (ByVal mixrate As Int32, ByVal maxsoftwarechannels As Int32, ByVal flags As Int32) As Boolean
    Private Declare Unicode Function fmod_GetLength Lib "fmodce.dll" Alias "FSOUND_Stream_GetLength" (ByVal fstream As IntPtr) As Int32
    Private Declare Unicode Function fmod_GetLengthMs Lib "fmodce.dll" Alias "FSOUND_Stream_GetLengthMs" (ByVal fstream As IntPtr) As Int32
    Private Declare Unicode Function fmod_GetPosition Lib "fmodce.dll" Alias "FSOUND_Stream_GetPosition" (ByVal fstream As IntPtr) As Int32
    Private Declare Unicode Function fmod_Open Lib "fmodce.dll" Alias "FSOUND_Stream_Open" (ByVal data As IntPtr, ByVal mode As Int32, ByVal offset As Int32, ByVal length As Int32) As IntPtr
    Private Declare Unicode Function fmod_Play Lib "fmodce.dll" Alias "FSOUND_Stream_Play" (ByVal channel As Int32, ByVal fstream As IntPtr) As Int32
    Private Declare Unicode Function fmod_SetPosition Lib "fmodce.dll" Alias "FSOUND_Stream_SetPosition" (ByVal fstream As IntPtr, ByVal position As Int32) As Boolean
    Private Declare Unicode Function fmod_Stop Lib "fmodce.dll" Alias "FSOUND_Stream_Stop" (ByVal fstream As IntPtr) As Boolean
    Private Declare Unicode Function fmod_StreamClose Lib "fmodce.dll" Alias "FSOUND_Stream_Close" (ByVal fStream As IntPtr) As Boolean
    Private Declare Unicode Sub fmod_Close Lib "fmodce.dll" Alias "FSOUND_Close" ()
    Private Declare Unicode Function fmod_SetPitch Lib "fmodce.dll" Alias "FSOUND_SetFrequency" (ByVal channel As Int32, ByVal fpitch As Int32) As Boolean
    Private Declare Unicode Function fmod_GetPitch Lib "fmodce.dll" Alias "FSOUND_GetFrequency" (ByVal channel As Int32) As Int32
    Private Declare Unicode Function fmod_ChMute Lib "fmodce.dll" Alias "FSOUND_SetMute" (ByVal channel As Int32, ByVal chartrue As Char) As Boolean
    Private Declare Unicode Function fmod_SetChPan Lib "fmodce.dll" Alias "FSOUND_SetPan" (ByVal channel As Int32, ByVal pan As Int32) As Boolean
    Private Declare Unicode Function fmod_GetChPan Lib "fmodce.dll" Alias "FSOUND_GetPan" (ByVal channel As Int32) As Int32
    Private Declare Unicode Function fmod_SetChVol Lib "fmodce.dll" Alias "FSOUND_SetVolume" (ByVal channel As Int32, ByVal vol As Int32) As Boolean
    Private Declare Unicode Function fmod_GetChVol Lib "fmodce.dll" Alias "FSOUND_GetVolume" (ByVal channel As Int32) As Int32
    Private Declare Unicode Function fmod_GetTime Lib "fmodce.dll" Alias "FSOUND_Stream_GetTime" (ByVal fStream As IntPtr) As Int32
    Private Declare Unicode Function fmod_SetLoop Lib "fmodce.dll" Alias "FSOUND_Stream_SetLoopPoints" (ByVal fstream As IntPtr, ByVal loopStart As Int32, ByVal loopEnd As Int32) As Boolean
    Private Declare Unicode Function fmod_SetLoopMode Lib "fmodce.dll" Alias "FSOUND_Stream_SetMode" (ByVal fStream As IntPtr, ByVal loopMode As Int32) As Boolean
    Private Declare Unicode Function fmod_SetBuffer Lib "fmodce.dll" Alias "FSOUND_Stream_SetBufferSize" (ByVal msBuffer As Int32) As Boolean
    Private Declare Unicode Function fmod_SetBufferNormal Lib "fmodce.dll" Alias "FSOUND_SetBufferSize" (ByVal msBuffer As Int32) As Boolean
    Private Declare Unicode Function fmod_SetStreamBuffer Lib "fmodce.dll" Alias "FSOUND_Stream_SetBufferProperties" (ByVal msBuffer As Int32, ByVal prebuff As Int32, ByVal rebuff As Int32) As Boolean


    '=========================================================================================
    ' NOTE SetSpeakerMode
    '        MODES:
    '         FSOUND_SPEAKERMODE_RAW  0  'NONE of the following, just raw hardware access
    '         FSOUND_SPEAKERMODE_MONO 1  'The speakers are set to mono
    '         FSOUND_SPEAKERMODE_STEREO 2 'The speakes are set to stereo (default value)
    '         FSOUND_SPEAKERMODE_SURROUND 3 '4.0 Speaker setup.  Front stereo, rears stereo
    '         FSOUND_SPEAKERMODE_DOLBY 5 'Dolby Pro-logic or Dolby Pro-logic 2 decoder
    '========================================================================================
    Private Declare Unicode Function fmod_SetSpeakerMode Lib "fmodce.dll" Alias "FSOUND_SetSpeakerMode" (ByVal Mode As UInt32) As Boolean


    ' NOTE: SAMPLE MODE => DOES NOT support SETPOSITION, and position has to be set using SetCurrentPosition(index,milliseconds)
    Private Declare Unicode Function fmod_SampleLoad Lib "fmodce.dll" Alias "FSOUND_Sample_Load" (ByVal index As Int32, ByVal source As String, ByVal mode As Int32, ByVal offset As Int32, ByVal length As Int32) As IntPtr

    ''' <summary>
    ''' Windows CE heap calls from coredll.dll; LocalAlloc backs fmod_getStream_New, with
    ''' LMEM_ZEROINIT so the block starts zeroed.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="LocalAlloc", SetLastError:=True)> _
    Public Function LocalAlloc(ByVal uFlags As Integer, ByVal uBytes As Integer) As IntPtr
    End Function
    <DllImport("coredll.dll", EntryPoint:="LocalFree", SetLastError:=True)> _
    Public Function LocalFree(ByVal hMem As IntPtr) As IntPtr
    End Function
    <DllImport("coredll.dll", EntryPoint:="LocalReAlloc", SetLastError:=True)> _
    Public Function LocalReAlloc(ByVal hMem As IntPtr, ByVal uBytes As Integer, ByVal fuFlags As Integer) As IntPtr
    End Function
    Public Const LMEM_FIXED As Integer = &H0
    Public Const LMEM_MOVEABLE As Integer = &H2
    Public Const LMEM_ZEROINIT As Integer = &H40

#End Region

#Region "Arrays"
    ''' <summary>
    ''' Deck records indexed by deck number. The deck functions index this array with no bounds or
    ''' Nothing check, so it must be sized and filled before any call. Deck numbers start at 1,
    ''' because 0 in iThreadHold means no power-off is running.
    ''' </summary>
    Public baseDeck() As classDeck
#End Region
#Region " other stuff "
    ''' <summary>
    ''' Crossfader modes read by dj_SetFade in this order: LSmode wins and returns early, LSsplit1
    ''' only pans, and LSmixer1 hard-pans, overriding whatever LSsplit1 set.
    ''' </summary>
    Public LSmode As Boolean = True     ' DEFAULT DJ DECK CROSSFADER
    Public LSsplit1 As Boolean = False  ' Middle Ground on crossfader
    Public LSmixer1 As Boolean = False  ' Stereo Sound Mixer CrossFader
    ''' <summary>
    ''' Frequency step added or subtracted by dj_PitchNudgeUp/Down; from 44100 one nudge gives 45750
    ''' or 42450.
    ''' </summary>
    Public PITCH_NUDGE As Int32 = 1650
#End Region

#Region " dj globals "
    ''' <summary>
    ''' Last crossfader value, which dj_PlayDeck re-applies through dj_SetFade whenever a deck
    ''' starts; values from 0 to 255 keep both LSmode volumes in range.
    ''' </summary>
    Public xFader As Int32 = 0

    Public PT1 As Int32 = 44100     ' OK TEMP VALUE
    Public PitchHi As Int32 = 100   ' Pitch + adjust ... FAST
    Public PitchLo As Int32 = 0     ' Pitch - adjust ... SLOW

#End Region
#Region " variables "
    ''' <summary>
    ''' Worker threads for the power-off and pause ramps; each new request replaces the reference
    ''' without waiting for the previous thread.
    ''' </summary>
    Dim tt As System.Threading.Thread
    Dim ttt As System.Threading.Thread
    ''' <summary>
    ''' Power-off helper whose ThreadComplete event is handled by bPowerOff_ThreadComplete;
    ''' WithEvents moves the handler to each new instance that dj_PowerOff2 assigns.
    ''' </summary>
    Private WithEvents bPowerOff As clsPowerOff
    ''' <summary>
    ''' Pins the filename bytes from fmod_getStream so the address handed to fmod_Open stays valid;
    ''' dj_SetDeck frees it straight after fmod_Open returns.
    ''' </summary>
    Private gch As GCHandle

    ''' <summary>
    ''' Deck number handed to the power-off thread, and also its busy flag. 0 means no ramp is
    ''' running, so dj_PowerOff and dj_PowerOff2 refuse a second request until it is back at 0.
    ''' </summary>
    Private iThreadHold As Int32 = 0    ' used to prevent double histing button
    ''' <summary>
    ''' Deck number handed to dj_PauseThread, which reads it once when it starts.
    ''' </summary>
    Private iThreadHold2 As Int32 = 0    ' used to prevent double histing button
#End Region
#Region " intergers"
    ''' <summary>
    ''' Deck whose HeadphoneMode dj_SetFade consults in LSsplit1 mode.
    ''' </summary>
    Public iCurrentDeck As Int32 = 1
    Public iRangeMode As Int32 = 1
    Public iCueRange As Int32 = 125
    Public iPitchRange As Int32 = 125
#End Region

#Region " booleans "
    ''' <summary>
    ''' Cleared by dj_PauseThread when its ramp finishes.
    ''' </summary>
    Public bKeyFlag As Boolean = False
    Public ARMfix As Boolean = False

#End Region

#Region " main DJ functions "

    '=========================================
    '  which hardware to use on startup?
    '=========================================
    Public Function dj_Init(ByVal mixRate As Int32, ByVal channels As Int32, ByVal flags As Int32) As Boolean
        ' Set before fmod_Init is called; the argument is a length in milliseconds, as the
        ' parameter name says.
        fmod_SetBufferNormal(60)        ' 75 - 50 = ok
        ' Callers must check this result before loading decks, since later calls assume an
        ' initialised mixer.
        If fmod_Init(mixRate, channels, flags) Then
            Return True
        Else
            Return False
        End If
    End Function

    '=========================================
    ' set deck variable and setup DSP units
    '=========================================
    Public Function dj_SetDeck(ByVal iDeck As Int32) As Boolean
        ' Loads Track.Filename into a new stream and resets the turntable to stopped with the cue
        ' at 0. The result is True when fmod_Open returned a positive handle. Speaker mode 0 and a
        ' 2000 ms stream buffer are applied on each load, not just once.
        fmod_SetSpeakerMode(0)
        ' stream buffer => 2 seconds
        fmod_SetBuffer(2000)
        ' The channel frequency is reset before fmod_GetPitch reads it back, so OrginalPitch and
        ' CurrentPitch are not taken from whatever the previous track left.
        fmod_SetPitch(baseDeck(iDeck).Channel, 44100)
        ' fmod_getStream pins the filename bytes in gch and returns their address, which fmod_Open
        ' takes as its data argument. The pin has to last through that call, so it is released
        ' only afterwards.
        Dim stream As IntPtr = fmod_getStream(baseDeck(iDeck).Track.Filename)
        baseDeck(iDeck).SoundHandle = fmod_Open(stream, &H20, 0, 0)
        'Release 'lock' on memory location.
        If gch.IsAllocated Then gch.Free()

        ' TrackLength uses FSOUND_Stream_GetLength, in the units fmod_GetPosition reports, unlike
        ' the millisecond length used by dj_GetTotalTime.
        baseDeck(iDeck).Track.TrackLength = fmod_GetLength(baseDeck(iDeck).SoundHandle)
        baseDeck(iDeck).Track.OrginalPitch = fmod_GetPitch(baseDeck(iDeck).Channel)
        Application.DoEvents()
        baseDeck(iDeck).TurnTable.CurrentPitch = baseDeck(iDeck).Track.OrginalPitch

        baseDeck(iDeck).TurnTable.Cue1 = 0
        baseDeck(iDeck).TurnTable.OnPause = False
        baseDeck(iDeck).TurnTable.OnStutter = False
        baseDeck(iDeck).TurnTable.Stopped = True
        ' A failed open yields a zero handle, so the load reports False.
        Return baseDeck(iDeck).SoundHandle.ToInt32 > 0
    End Function


    '=========================================
    ' PLAY A DECK
    '=========================================
    Public Function dj_PlayDeck(ByVal iDeck As Int32) As Boolean

        ' A paused deck resumes from PausePosition; otherwise it starts from Cue1. The seek is
        ' issued before fmod_Play.
        If baseDeck(iDeck).TurnTable.OnPause = True Then
            dj_SetPosition(iDeck, baseDeck(iDeck).TurnTable.PausePosition)
            baseDeck(iDeck).TurnTable.OnPause = False
        Else
            dj_SetPosition(iDeck, baseDeck(iDeck).TurnTable.Cue1)
        End If

        ' Pitch and crossfade are set again after play starts, so the deck runs at its stored
        ' CurrentPitch and the current xFader balance.
        fmod_Play(baseDeck(iDeck).Channel, baseDeck(iDeck).SoundHandle)
        fmod_SetPitch(baseDeck(iDeck).Channel, baseDeck(iDeck).TurnTable.CurrentPitch)
        dj_SetFade(xFader)
        baseDeck(iDeck).TurnTable.OnPause = False
        baseDeck(iDeck).TurnTable.Stopped = False
        baseDeck(iDeck).TurnTable.OnPlay = True

    End Function


    '============================================================
    ' TRY TO DECODE 2 INSTANCES FOR 2 CHANNELS OF SAME TRACK
    '============================================================
    Public Sub Decode(ByVal iDeck As Int32)


        ' SEEM OK BUT NO SOUND COMES OUT
        Dim ReadHandle As IntPtr = baseDeck(iDeck).SoundHandle

    End Sub


    '=========================================
    ' stop Deck
    '=========================================
    Public Function dj_StopDeck(ByVal iDeck As Int32) As Boolean
        ' Acts only on a deck with an open handle. The stop position is saved to PausePosition,
        ' but OnPause is cleared, so dj_PlayDeck restarts from Cue1 rather than from that
        ' position.
        If baseDeck(iDeck).SoundHandle.ToInt32 > 0 Then
            baseDeck(iDeck).TurnTable.PausePosition = fmod_GetPosition(baseDeck(iDeck).SoundHandle)
            fmod_Stop(baseDeck(iDeck).SoundHandle)
            baseDeck(iDeck).TurnTable.OnPause = False
            baseDeck(iDeck).TurnTable.Stopped = True
            baseDeck(iDeck).TurnTable.OnPlay = False
        End If

    End Function
    '=========================================
    ' pause Deck
    '=========================================
    Public Function dj_PauseDeck(ByVal iDeck As Int32) As Boolean

        ' Pausing happens in two parts. Here the position goes into StutterPosition and the flags
        ' change at once. dj_PauseThread then slows the channel, stops the stream and copies
        ' StutterPosition into PausePosition, where dj_PlayDeck resumes from.
        If baseDeck(iDeck).SoundHandle.ToInt32 > 0 Then
            baseDeck(iDeck).TurnTable.StutterPosition = fmod_GetPosition(baseDeck(iDeck).SoundHandle)

            ' While a power-off ramp runs, onTToff is True and the channel frequency is already
            ' falling, so CurrentTPitch keeps its stored value instead of taking a mid-ramp
            ' reading.
            If baseDeck(iDeck).TurnTable.onTToff = False Then
                baseDeck(iDeck).TurnTable.CurrentTPitch = fmod_GetPitch(baseDeck(iDeck).Channel)
            End If

            ' The thread start takes no argument, so the deck number goes through the module field
            ' and must be set before Start.
            iThreadHold2 = iDeck
            ttt = New System.Threading.Thread(AddressOf dj_PauseThread)
            ttt.Start()

            baseDeck(iDeck).TurnTable.OnPause = True
            baseDeck(iDeck).TurnTable.Stopped = False
            baseDeck(iDeck).TurnTable.OnPlay = False
        End If
    End Function

    '==============================================
    ' pause Thread
    '==============================================

    ' THROTTLE UP
    Private Sub dj_PauseThread()

        ' Lowers the channel frequency from CurrentPitch in steps of 250 every 2 ms. Once the next
        ' value is below 500, it restores CurrentTPitch, stops the stream and ends the thread.
        ' From 44100, the last frequency set is 600 after 175 steps (about 350 ms of sleeping);
        ' the stop comes at 350. If CurrentPitch is below 1, the loop body does not run.
        Dim i As Int32

        Dim iDeck As Int32 = iThreadHold2
        Dim iTempPitch As Int32 = baseDeck(iDeck).TurnTable.CurrentPitch

        For i = iTempPitch To 1 Step -250
            If i < 500 Then
                ' The channel is set back to the frequency captured by dj_PauseDeck, so the
                ' slowdown does not stay on the channel.
                fmod_SetPitch(baseDeck(iDeck).Channel, baseDeck(iDeck).TurnTable.CurrentTPitch)
                fmod_Stop(baseDeck(iDeck).SoundHandle)
                baseDeck(iDeck).TurnTable.PausePosition = baseDeck(iDeck).TurnTable.StutterPosition
                bKeyFlag = False
                ' Abort raises ThreadAbortException in this thread and ends it here, so the Exit
                ' For after it is not reached.
                Thread.CurrentThread.Abort()
                Exit For
            End If
            Thread.Sleep(2)
            fmod_SetPitch(baseDeck(iDeck).Channel, i)
        Next

    End Sub

    ''' <summary>
    ''' Pause without a ramp: the position goes to PausePosition for dj_PlayDeck to resume from.
    ''' Unlike dj_PauseDeck, it also marks the deck Stopped.
    ''' </summary>
    Private Sub dj_PauseFast(ByVal iDeck As Int32)
        If baseDeck(iDeck).SoundHandle.ToInt32 > 0 Then
            baseDeck(iDeck).TurnTable.PausePosition = fmod_GetPosition(baseDeck(iDeck).SoundHandle)
            fmod_Stop(baseDeck(iDeck).SoundHandle)

            baseDeck(iDeck).TurnTable.OnPause = True
            baseDeck(iDeck).TurnTable.Stopped = True
            baseDeck(iDeck).TurnTable.OnPlay = False
        End If
    End Sub

    '========================================
    ' close deck
    ' - should close Stream/open sound
    '========================================
    Public Sub dj_CloseDeck()
        ' Shuts down the whole FMOD system rather than one deck, so every stream handle stops
        ' being usable until dj_Init runs again.
        fmod_Close()
    End Sub

    Public Sub dj_StreamClose(ByVal iDeck As Int32)
        ' Closes this deck's stream; SoundHandle itself is not cleared here.
        fmod_StreamClose(baseDeck(iDeck).SoundHandle)
    End Sub

    '=========================================
    ' set track position
    ' set channel postion and write to variable
    '=========================================
    Public Function dj_SetPosition(ByVal iDeck As Int32, ByVal iPos As Int32) As Boolean
        ' The result of fmod_SetPosition is not checked, so CurrentPosition records the requested
        ' position rather than a confirmed one.
        fmod_SetPosition(baseDeck(iDeck).SoundHandle, iPos)
        baseDeck(iDeck).TurnTable.CurrentPosition = iPos

    End Function

    '=========================================
    ' get track's current position
    '=========================================
    Public Function dj_GetPosition(ByVal iDeck As Int32) As Int32
        ' Reads the live position from FMOD rather than CurrentPosition, so it advances during
        ' playback.
        Return fmod_GetPosition(baseDeck(iDeck).SoundHandle)

    End Function

    '=========================================
    ' set sound channel volume
    '=========================================
    Public Function dj_SetVol(ByVal iDeck As Int32, ByVal iVol As Int32) As Boolean
        ' Clamps to FMOD's 0 to 255 channel volume: -10 becomes 0 and 300 becomes 255.
        If iVol < 0 Then iVol = 0
        If iVol > 255 Then iVol = 255
        fmod_SetChVol(baseDeck(iDeck).Channel, iVol)
    End Function

    '=========================================
    ' Get sound channel volume
    '=========================================
    Public Function dj_GetVol(ByVal ideck As Int32) As Int32
        Return fmod_GetChVol(baseDeck(ideck).Channel)
    End Function

    '=========================================
    ' set fader position
    '=========================================
    Public Function dj_SetFade(ByVal iFadeVal As Int32) As Boolean
        ' REMOVE ALL PANNING
        fmod_SetChPan(0, -1)
        fmod_SetChPan(2, -1)

        ' Works on FMOD channels 0 and 2 directly rather than on baseDeck Channel values. In
        ' LSmode both channels are centred at 128 and the fade value splits the volume: 64 gives
        ' channel 2 volume 64 and channel 0 volume 191. Values outside 0 to 255 are passed on
        ' unclamped.
        Dim iFade As Int32 = iFadeVal
        If LSmode Then
            fmod_SetChPan(0, 128)
            fmod_SetChPan(2, 128)
            fmod_SetChVol(2, iFade)
            fmod_SetChVol(0, 255 - iFade)
            Return True
        End If

        ' LSsplit1 uses the fade value as pan, moving the two channels in opposite directions: a
        ' fade of 64 pans channel 0 to 64 and channel 2 to 191. 255 - (255 - iFadeVal) reduces to
        ' the fade value, so mode 2 sets the same pans as mode 1. Other modes keep the pans set at
        ' the top.
        If LSsplit1 Then
            ' HEADPHONE SPLITTER WITH FADER
            If baseDeck(iCurrentDeck).HeadphoneMode = 1 Then
                'headphone mode #1  - Left Speaker PROGRAM / Right Speaker HEADPHONE
                fmod_SetChPan(0, iFade)
                fmod_SetChPan(2, 255 - iFade)
            ElseIf baseDeck(iCurrentDeck).HeadphoneMode = 2 Then
                fmod_SetChPan(2, 255 - iFade)
                fmod_SetChPan(0, 255 - (255 - iFadeVal))
            End If
        End If

        ' LSmixer1 is tested after LSsplit1 with no Else, so when both are set these hard pans,
        ' channel 0 left and channel 2 right, replace the split pans.
        If LSmixer1 Then
            fmod_SetChPan(0, 0)
            fmod_SetChPan(2, 255)
            Return True
        End If

    End Function
    '=========================================
    ' Get track's current fade position
    '=========================================
    Public Function dj_GetFade(ByVal iDeck As Int32) As Int32
        ' Returns the deck channel's pan, not xFader; in LSmode a deck on channel 0 or 2 reports
        ' 128.
        Return fmod_GetChPan(baseDeck(iDeck).Channel)

    End Function

    Public Function dj_SetHeadPhoneMode() As Boolean

        If baseDeck(iCurrentDeck).HeadphoneMode = 1 Then
            'headphone mode #1  - Left Speaker PROGRAM / Right Speaker HEADPHONE
        ElseIf baseDeck(iCurrentDeck).HeadphoneMode = 2 Then

        End If

        Application.DoEvents()

    End Function
    '=========================================
    ' Get track's pitch
    '=========================================
    Public Function dj_GetPitch(ByVal iDeck As Int32) As Int32
        ' Reads the live channel frequency, which differs from TurnTable.CurrentPitch while a
        ' pause or power-off ramp is running.
        Return fmod_GetPitch(baseDeck(iDeck).Channel)
    End Function
    '=========================================
    ' Set track's pitch ... stutter reset?
    '=========================================
    Public Function dj_SetPitch(ByVal iDeck As Int32, ByVal iPitch As Int32) As Int32
        ' Values from -100 to 100 send frequency 0 to the channel, while CurrentPitch still stores
        ' the value asked for: 150 is applied as given, but 50 sets the channel to 0.
        ' clsPowerOff's ramp passes through here, so from 44100 its step at 100 sets frequency 0
        ' before the ramp ends at 20.
        If iPitch > 100 Or iPitch < -100 Then
            fmod_SetPitch(baseDeck(iDeck).Channel, iPitch)
            baseDeck(iDeck).TurnTable.CurrentPitch = iPitch
        Else
            fmod_SetPitch(baseDeck(iDeck).Channel, 0)
            baseDeck(iDeck).TurnTable.CurrentPitch = iPitch
        End If

    End Function

    '=========================================
    ' Reset track's pitch to saved value
    ' - called after stutter
    '=========================================
    Public Function dj_PitchReset(ByVal iDeck As Int32) As Int32
        ' Restores the frequency last saved in CurrentTPitch by dj_PauseDeck or a nudge, and makes
        ' it the current pitch again.
        fmod_SetPitch(baseDeck(iDeck).Channel, baseDeck(iDeck).TurnTable.CurrentTPitch)
        baseDeck(iDeck).TurnTable.CurrentPitch = baseDeck(iDeck).TurnTable.CurrentTPitch
    End Function

    '=========================================
    ' Nudge Up track's pitch
    '=========================================
    Public Function dj_PitchNudgeUp(ByVal iDeck As Int32) As Int32
        ' CurrentTPitch keeps the pre-nudge frequency so dj_PitchReset can undo the nudge. Two
        ' nudges from 44100 give 45750 and then 47400, with CurrentTPitch at 45750, so a reset
        ' goes back one step only.
        Dim iCpitchTemp As Int32 = baseDeck(iDeck).TurnTable.CurrentPitch
        baseDeck(iDeck).TurnTable.CurrentTPitch = baseDeck(iDeck).TurnTable.CurrentPitch
        fmod_SetPitch(baseDeck(iDeck).Channel, iCpitchTemp + PITCH_NUDGE)
        baseDeck(iDeck).TurnTable.CurrentPitch = iCpitchTemp + PITCH_NUDGE
    End Function
    ''' <summary>
    ''' Mirror of the nudge up with PITCH_NUDGE subtracted, so 44100 becomes 42450; no lower bound
    ''' is applied.
    ''' </summary>
    Public Function dj_PitchNudgeDown(ByVal iDeck As Int32) As Int32
        Dim iCpitchTemp As Int32 = baseDeck(iDeck).TurnTable.CurrentPitch
        baseDeck(iDeck).TurnTable.CurrentTPitch = baseDeck(iDeck).TurnTable.CurrentPitch
        fmod_SetPitch(baseDeck(iDeck).Channel, baseDeck(iDeck).TurnTable.CurrentPitch - PITCH_NUDGE)
        baseDeck(iDeck).TurnTable.CurrentPitch = iCpitchTemp - PITCH_NUDGE
    End Function

    '=========================================
    ' Return track current time
    ' - save to baseDeck(iDeck).Track.CurTrackTime
    '=========================================
    Public Function dj_GetTime(ByVal iDeck As Int32) As String
        ' GetTime gives milliseconds, and / makes a Double that CLng rounds half to even, so 1500
        ' ms shows as 2 s and 2500 ms also as 2 s.
        Dim iTSec As Int64 = CLng(fmod_GetTime(baseDeck(iDeck).SoundHandle) / 1000)
        Return baseDeck(iDeck).TimeString(iTSec)
    End Function

    '=========================================
    ' return track total time
    '=========================================
    Public Function dj_GetTotalTime(ByVal iDeck As Int32) As String
        ' The total length in milliseconds is rounded to whole seconds the same way.
        Dim iTSec As Int64 = CLng(fmod_GetLengthMs(baseDeck(iDeck).SoundHandle) / 1000)
        Return baseDeck(iDeck).TimeString(iTSec)
    End Function

    '=========================================
    ' RETURN time left of track
    '=========================================
    Public Function dj_GetTimeRemaining(ByVal iDeck As Int32) As String
        ' Elapsed and total are rounded separately before subtracting: 61400 ms of 200600 ms gives
        ' 201 - 61 = 140 s.
        Dim iCur As Int64 = CLng((fmod_GetTime(baseDeck(iDeck).SoundHandle) / 1000))
        Dim iTotal As Int64 = CLng(fmod_GetLengthMs(baseDeck(iDeck).SoundHandle) / 1000)

        Return baseDeck(iDeck).TimeString((iTotal - iCur))
    End Function
    '=========================================
    ' RETURN current time of track in seconds
    '=========================================
    Public Function dj_GetTimesec(ByVal iDeck As Int32) As String
        ' Returns the rounded elapsed seconds as plain digits, without going through TimeString.
        Dim iCur As Int64 = CLng((fmod_GetTime(baseDeck(iDeck).SoundHandle) / 1000))
        Return CStr(iCur)

    End Function
#End Region
#Region " Power Off "
    ' Trying to do a "PowerOff"

    Private Sub dj_PowerOffThread()

        ' Turntable power-off: lowers the channel frequency by 80 every 10 ms from CurrentPitch.
        ' It finishes when the value drops below 50 or onTToff is cleared elsewhere. It then stops
        ' the deck, restores CurrentTPitch, clears onTToff and frees iThreadHold. From 44100 that
        ' takes 551 steps, about 5.5 s of sleeping, ending at 20.
        Dim i As Int32
        Dim iDeck As Int32 = iThreadHold
        Dim iTempPitch As Int32 = baseDeck(iDeck).TurnTable.CurrentPitch

        For i = iTempPitch To 1 Step -80
            If i < 50 Or baseDeck(iDeck).TurnTable.onTToff = False Then
                ' iThreadHold is cleared before the stop, so dj_PowerOff accepts the next request
                ' from this point on.
                iThreadHold = 0
                dj_StopDeck(iDeck)
                baseDeck(iDeck).TurnTable.CurrentPitch = baseDeck(iDeck).TurnTable.CurrentTPitch
                baseDeck(iDeck).TurnTable.onTToff = False
                fmod_SetPitch(baseDeck(iDeck).Channel, baseDeck(iDeck).TurnTable.CurrentTPitch)
                ' The old image is disposed before the off-state image is set, on the deck screen's
                ' own thread, where frmDECKS is the shown form.
                Application.OpenForms("frmDECKS").Invoke(New MethodInvoker(Sub()
                    frmDECKS.cmdPowerOff.Image.Dispose()
                    frmDECKS.cmdPowerOff.Image = frmDECKS.ILlights.Images(18)
                    frmDECKS.cmdPowerOff.SizeMode = PictureBoxSizeMode.StretchImage
                End Sub))
                Application.DoEvents()
                Thread.CurrentThread.Abort()
                Exit For
            End If
            Thread.Sleep(10)
            fmod_SetPitch(baseDeck(iDeck).Channel, i)

        Next

    End Sub

    Sub bPowerOff_ThreadComplete() Handles bPowerOff.ThreadComplete

        ' Runs on the thread that raises ThreadComplete, which is the clsPowerOff worker rather
        ' than the UI thread. It repeats the dj_PowerOffThread cleanup and clears iThreadHold
        ' last, so a new power-off is refused until the stop and pitch restore are done.
        Dim iDeck As Int32 = bPowerOff.SetDeck

        ' reset some values
        dj_StopDeck(iDeck)
        baseDeck(iDeck).TurnTable.CurrentPitch = baseDeck(iDeck).TurnTable.CurrentTPitch
        baseDeck(iDeck).TurnTable.onTToff = False
        fmod_SetPitch(baseDeck(iDeck).Channel, baseDeck(iDeck).TurnTable.CurrentTPitch)
        Application.DoEvents()
        iThreadHold = 0

    End Sub

    Public Sub dj_PowerOff(ByVal iDeck As Int32)

        ' A nonzero iThreadHold means a ramp is running, so the request is refused. Deck 1 then
        ' shows UNABLE in lblDisplay1, and any other deck number in lblDisplay2.
        If iThreadHold = 0 Then
            ' onTToff must be True before the thread starts, because the ramp loop ends on its
            ' first pass when it finds onTToff False.
            baseDeck(iDeck).TurnTable.onTToff = True
            iThreadHold = iDeck
            tt = New System.Threading.Thread(AddressOf dj_PowerOffThread)
            tt.Start()
            ' The image is set on the UI thread here; the worker swaps it for index 18 when the
            ' ramp ends.
            frmDECKS.cmdPowerOff.Image = frmDECKS.ILlights.Images(19)
            frmDECKS.cmdPowerOff.SizeMode = PictureBoxSizeMode.StretchImage
        Else
            If iDeck = 1 Then
                frmDECKS.lblDisplay1.Text = " UNABLE!"
            Else
                frmDECKS.lblDisplay2.Text = " UNABLE!"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same guard and light as dj_PowerOff, but the ramp runs in a clsPowerOff on its own thread and
    ''' bPowerOff_ThreadComplete stops the deck; the worker thread touches no form.
    ''' </summary>
    Public Sub dj_PowerOff2(ByVal iDeck As Int32)

        If iThreadHold = 0 Then
            baseDeck(iDeck).TurnTable.onTToff = True
            iThreadHold = iDeck
            ' A new clsPowerOff is created per request, and SetDeck must be set before the thread
            ' calls PowerDeckOff.
            bPowerOff = New clsPowerOff
            bPowerOff.SetDeck = iDeck
            tt = New System.Threading.Thread(AddressOf bPowerOff.PowerDeckOff)
            tt.Start()
            frmDECKS.cmdPowerOff.Image = frmDECKS.ILlights.Images(19)
            frmDECKS.cmdPowerOff.SizeMode = PictureBoxSizeMode.StretchImage
        Else
            If iDeck = 1 Then
                frmDECKS.lblDisplay1.Text = " UNABLE!"
            Else
                frmDECKS.lblDisplay2.Text = " UNABLE!"
            End If
        End If

    End Sub

#End Region

#Region " set track loop "
    ''' <summary>
    ''' Loop points go straight to the deck's FMOD stream, and FMOD's boolean result is returned.
    ''' </summary>
    Public Function dj_SetLoop(ByVal iDeck As Int32, ByVal loopStart As Int32, ByVal loopEnd As Int32) As Boolean
        Return fmod_SetLoop(baseDeck(iDeck).SoundHandle, loopStart, loopEnd)
    End Function
    Public Function dj_SetLoopMode(ByVal iDeck As Int32, ByVal loopMode As Int32) As Boolean
        Return fmod_SetLoopMode(baseDeck(iDeck).SoundHandle, loopMode)
    End Function

#End Region
#Region " STREAM FUNCTIONS "
    ''' <summary>
    ''' Encodes the filename and a terminating null with the system default code page, pins the
    ''' array in gch and returns an address inside it. The caller must free gch once fmod_Open has
    ''' returned, as dj_SetDeck does.
    ''' </summary>
    Private Function fmod_getStream(ByVal Filename As String) As IntPtr
        ' NOTE::023 NOT SURE THIS WORKS FOR NON NET CF 1.5
        Dim data() As Byte = System.Text.Encoding.Default.GetBytes(Filename & vbNullChar)
        Dim stream As IntPtr

        ' Root the object in memory
        gch = GCHandle.Alloc(data, GCHandleType.Pinned)
        ' Get the memory address of the string object.
        ' NOTE::023 NOT SURE THIS WORKS FOR NON NET CF 1.5


        If Environment.Version.Major = 1 Then
            ' I KNOW .net 1.5 ARM'ers use this sub
            stream = New IntPtr(gch.AddrOfPinnedObject.ToInt32 + 4)
        Else
            ' WTF you using .net 2 or higher for?
            stream = gch.AddrOfPinnedObject
        End If

        Return stream
    End Function
#End Region

    ''' <summary>
    ''' UseShellExecute is False, so sProgram is started directly as an executable; the process is
    ''' not waited on.
    ''' </summary>
    Sub RunProgram(ByVal sProgram As String, ByVal Args As String, Optional ByVal sWorkingDir As String = "")
        ' executes a program
        Dim myProcessStartInfo As New System.Diagnostics.ProcessStartInfo
        myProcessStartInfo.FileName = sProgram
        myProcessStartInfo.UseShellExecute = False
        myProcessStartInfo.WorkingDirectory = sWorkingDir
        myProcessStartInfo.Arguments = Args
        Dim myProcess As New System.Diagnostics.Process
        myProcess.StartInfo = myProcessStartInfo
        myProcess.Start()
    End Sub

    ''' <summary>
    ''' Each Replace removes every case-sensitive match anywhere in the title, in the order listed:
    ''' '03-my_song.mp3' becomes '03-my song.mp3', then '03-my song', then 'my song'. The matches
    ''' are not tied to the start, so 'rehab-mix' gives 'rehamix' and '11-Intro' gives '1Intro'.
    ''' '.MP3' and 'A-' are left alone.
    ''' </summary>
    Public Function FormatNames(ByVal sTitle As String, Optional ByVal SkipMP3 As Boolean = False) As String

        sTitle = Replace(sTitle, "_", " ")

        If SkipMP3 = False Then
            sTitle = Replace(sTitle, ".mp3", "")
        End If
        sTitle = Replace(sTitle, "01-", "")
        sTitle = Replace(sTitle, "aa-", "")
        sTitle = Replace(sTitle, "a-", "")
        sTitle = Replace(sTitle, "b-", "")
        sTitle = Replace(sTitle, "01-", "")
        sTitle = Replace(sTitle, "02-", "")
        sTitle = Replace(sTitle, "03-", "")
        sTitle = Replace(sTitle, "04-", "")
        sTitle = Replace(sTitle, "05-", "")
        sTitle = Replace(sTitle, "06-", "")
        sTitle = Replace(sTitle, "07-", "")
        sTitle = Replace(sTitle, "08-", "")
        sTitle = Replace(sTitle, "09-", "")
        sTitle = Replace(sTitle, "10-", "")
        sTitle = Replace(sTitle, "1-", "")
        sTitle = Replace(sTitle, "2-", "")
        sTitle = Replace(sTitle, "3-", "")
        sTitle = Replace(sTitle, "4-", "")
        sTitle = Replace(sTitle, "5-", "")
        sTitle = Replace(sTitle, "6-", "")
        sTitle = Replace(sTitle, "7-", "")
        sTitle = Replace(sTitle, "8-", "")
        sTitle = Replace(sTitle, "9-", "")
        sTitle = Replace(sTitle, "10-", "")

        Return sTitle


    End Function

    ''' <summary>
    ''' Copies the null-terminated filename bytes into a zeroed LocalAlloc block, which needs no
    ''' GCHandle but must be released with LocalFree by whoever uses it. If allocation fails,
    ''' IntPtr.Zero is returned and nothing is copied.
    ''' </summary>
    Private Function fmod_getStream_New(ByVal filename As String) As IntPtr
        Dim data() As Byte = System.Text.Encoding.Default.GetBytes(filename & vbNullChar)
        Dim BufferHandle As IntPtr = LocalAlloc(LMEM_ZEROINIT, data.Length)

        If Not BufferHandle.Equals(IntPtr.Zero) Then
            Marshal.Copy(data, 0, BufferHandle, data.Length)
        End If
        Return BufferHandle
    End Function


End Module
