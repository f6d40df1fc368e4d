''' <summary>
''' Records the transport state of one deck's turntable: stopped, paused, playing, stutter and
''' turntable-off flags, pause, stutter and current positions, two pitch values and one cue point.
''' Each property is a plain stored field. Nothing here keeps the flags mutually exclusive or ties
''' positions to flags, so the code that changes state must update related fields together.
''' </summary>
Public Class classTurntable
    ''' <summary>
    ''' The five flags are independent fields, and a new instance starts with all of them False.
    ''' </summary>
    Private tStopped As Boolean
    Private tOnPause As Boolean
    Private tOnPlay As Boolean
    Private tOnStutter As Boolean
    Private tOnTTOff As Boolean
    ''' <summary>
    ''' Positions, pitches and the cue point default to 0; their units are whatever the callers that
    ''' write them use.
    ''' </summary>
    Private tPausePosition As Integer
    Private tStutterPosition As Integer
    Private tCurrentPosition As Integer
    Private tCurrentPitch As Integer
    Private tCurrentTPitch As Integer
    Private tCue1 As Integer

    Public Property Stopped() As Boolean
        Get
            ' Assigning to the property name sets the getter's return value, as Return does in the
            ' other getters.
            Stopped = tStopped
        End Get
        Set(ByVal value As Boolean)
            tStopped = value
        End Set
    End Property

    Public Property OnPause() As Boolean
        Get
            OnPause = tOnPause
        End Get
        Set(ByVal value As Boolean)
            tOnPause = value
        End Set
    End Property

    Public Property OnPlay() As Boolean
        Get
            OnPlay = tOnPlay
        End Get
        Set(ByVal value As Boolean)
            tOnPlay = value
        End Set
    End Property

    Public Property OnStutter() As Boolean
        Get
            OnStutter = tOnStutter
        End Get
        Set(ByVal value As Boolean)
            tOnStutter = value
        End Set
    End Property

    ''' <summary>
    ''' The lower-case name differs from the field only in letter case; VB is case-insensitive, so
    ''' callers may also write OnTTOff.
    ''' </summary>
    Public Property onTToff() As Boolean
        Get
            Return tOnTTOff
        End Get
        Set(ByVal value As Boolean)
            tOnTTOff = value
        End Set
    End Property

    Public Property PausePosition() As Integer
        Get
            Return tPausePosition
        End Get
        Set(ByVal value As Integer)
            tPausePosition = value
        End Set
    End Property

  

    Public Property CurrentPosition() As Integer
        Get
            Return tCurrentPosition
        End Get
        Set(ByVal value As Integer)
            tCurrentPosition = value
        End Set
    End Property

    Public Property StutterPosition() As Integer
        Get
            Return tStutterPosition
        End Get
        Set(ByVal value As Integer)
            tStutterPosition = value
        End Set
    End Property


    Public Property CurrentPitch() As Integer
        Get
            Return tCurrentPitch
        End Get
        Set(ByVal value As Integer)
            tCurrentPitch = value
        End Set
    End Property


    Public Property CurrentTPitch() As Integer
        Get
            Return tCurrentTPitch
        End Get
        Set(ByVal value As Integer)
            tCurrentTPitch = value
        End Set
    End Property


    Public Property Cue1() As Integer
        Get
            Return tCue1
        End Get
        Set(ByVal value As Integer)
            tCue1 = value
        End Set
    End Property
End Class
