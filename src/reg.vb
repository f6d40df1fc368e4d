' Produces a short device identifier on Windows CE by calling GetDeviceUniqueID from coredll,
' hex-encoding the result and keeping a fixed-length prefix. It also stores a user name and e-mail
' as plain properties.
Imports System.Runtime.InteropServices

Public Class reg
    Private tUser As String
    Private teMail As String

    <DllImport("coredll.dll")> _
    Private Shared Function GetDeviceUniqueID(ByVal appdata As Byte(), _
    ByVal cbApplictionData As Integer, ByVal dwDeviceIDVersion As Integer, _
    ByVal deviceIDOuput As Byte(), ByRef pcbDeviceIDOutput As Integer) As Integer

    End Function

    Private Function GetDeviceId(ByVal appData As String) As Byte()
        Dim appDataBin As Byte() = System.Text.Encoding.ASCII.GetBytes(appData)
        Dim didSize As Integer = 20
        ' An upper bound of 19 gives the 20-byte buffer whose size didSize reports to the native
        ' call.
        Dim outputArray(19) As Byte
        Dim hr As Integer = GetDeviceUniqueID(appDataBin, _
                appDataBin.Length, 1, outputArray, didSize)
        Return outputArray
    End Function
    Public Function ReturnDeviceID() As String
        Dim didBin As Byte() = Me.GetDeviceId("telreza")
        Dim didStr As New System.Text.StringBuilder
        Dim b As Byte
        For Each b In didBin
            didStr.Append(String.Format("{0:x2}", b))
        Next
        ' Each byte becomes two hex digits, so 20 bytes give 40 characters, and the first 10 cover
        ' the first five bytes; bytes 0a ff start the result as "0AFF".
        Return UCase(Mid(didStr.ToString(), 1, 10))
    End Function

    Public Property User() As String
        Get
            Return tUser
        End Get
        Set(ByVal value As String)
            tUser = value
        End Set
    End Property


    Public Property eMail() As String
        Get
            Return teMail
        End Get
        Set(ByVal value As String)
            teMail = value
        End Set
    End Property

    
End Class
