''' <summary>
''' Holds the state of one player deck: its number, channel, a native sound handle, active flag,
''' headphone and time-display modes, and references to a turntable state object and the loaded
''' track. Each property stores and returns its field unchanged with no checks, so callers own the
''' consistency between them. TimeString is the only logic, turning a count of seconds into an
''' hh:mm:ss label.
''' </summary>
Public Class classDeck
    Private tDeckNo As Integer
    Private tChannel As Integer
    Private tSoundHandle As IntPtr
    Private tDeckAtive As Boolean
    Private tHeadPhoneMode As Integer
    Private tTurnTable As classTurntable
    Private tTrack As classTrack
    Private tTimeMode As Integer
    Public Property DeckNo() As Integer
        Get
            Return tDeckNo
        End Get
        Set(ByVal value As Integer)
            tDeckNo = value
        End Set
    End Property

    Public Property Channel() As Integer
        Get
            Return tChannel
        End Get
        Set(ByVal value As Integer)
            tChannel = value
        End Set
    End Property

    Public Property SoundHandle() As IntPtr
        Get
            Return tSoundHandle
        End Get
        Set(ByVal value As IntPtr)
            tSoundHandle = value
        End Set
    End Property

    Public Property DeckActive() As Boolean
        Get
            Return tDeckAtive
        End Get
        Set(ByVal value As Boolean)
            tDeckAtive = value
        End Set
    End Property

    Public Property HeadphoneMode() As Integer
        Get
            Return tHeadPhoneMode
        End Get
        Set(ByVal value As Integer)
            tHeadPhoneMode = value
        End Set
    End Property

    Public Property TurnTable() As classTurntable
        Get
            Return tTurnTable
        End Get
        Set(ByVal value As classTurntable)
            tTurnTable = value
        End Set
    End Property

    Public Property Track() As classTrack
        Get
            Return tTrack
        End Get
        Set(ByVal value As classTrack)
            tTrack = value
        End Set
    End Property

    Public Property TimeMode() As Integer
        Get
            Return tTimeMode
        End Get
        Set(ByVal value As Integer)
            tTimeMode = value
        End Set
    End Property

    ''' <summary>
    ''' Splits Seconds with floor division; for 3725, Hours = Int(1.03) = 1, Mins = Int(62.08) - 60
    ''' = 2 and Sec = 3725 Mod 60 = 5, giving "01:02:05".
    ''' </summary>
    Public Function TimeString(ByVal Seconds As Long) As String
        Dim Sec As Long
        Dim Hours As Long
        Dim Mins As Long

        Sec = Seconds

        ' Int floors the floating-point quotient, so 3599 seconds still gives 0 hours.
        Hours = Int(Sec / 3600)
        Mins = Int(Sec / 60) - (Hours * 60)
        Sec = Int(Sec Mod 60)

        If Sec = 60 Then
            Mins = Mins + 1
            Sec = 0
        End If

        If Mins = 60 Then
            Mins = 0
            Hours = Hours + 1
        End If

        ' The "00" format pads to two digits but does not cut longer values, so 360000 seconds
        ' yields "100:00:00".
        TimeString = Format(Hours, "00") & ":" & Format(Mins, "00") & ":" & Format(Sec, "00")

    End Function


End Class
