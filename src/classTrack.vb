''' <summary>
''' Describes one track by its file path, display name, length and original pitch, each stored and
''' returned unchanged.
''' </summary>
Public Class classTrack
    Private tFilename As String
    Private tTrackName As String
    Private tTrackLength As Integer
    Private tOrginalPitch As Integer

    Public Property Filename() As String
        Get
            ' Assigning to the property name sets the getter's return value; VB names are
            ' case-insensitive, so FileName and tFileName here are the declared Filename and
            ' tFilename.
            FileName = tFileName
        End Get
        Set(ByVal value As String)
            tFilename = value
        End Set
    End Property

    Public Property TrackName() As String
        Get
            Trackname = tTrackName
        End Get
        Set(ByVal value As String)
            tTrackName = value
        End Set
    End Property

    Public Property TrackLength() As Integer
        Get
            TrackLength = tTracklength
        End Get
        Set(ByVal value As Integer)
            tTrackLength = value
        End Set
    End Property

    Public Property OrginalPitch() As Integer
        Get
            OrginalPitch = tOrginalPitch
        End Get
        Set(ByVal value As Integer)
            tOrginalPitch = value
        End Set
    End Property

    Public ReadOnly Property TrackRealTimeLength() As Integer
        Get

        End Get
    End Property


End Class
