Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection

''' <summary>
''' Settings live as one small text file per key, named Key.dat in the executable's folder, holding
''' a line made of the upper-cased key, a space and the value.
''' </summary>
Module modMisc

    Public tDefaultDir As String
    ''' <summary>
    ''' Shared settings object; every property read goes back to the key's file, and every write
    ''' saves at once.
    ''' </summary>
    Public mSettings As New tSettings
    Public Tilt As Integer

    ''' <summary>
    ''' Returns True and sets Setting to the stored value when Key.dat exists and has a line
    ''' starting with the upper-cased key.
    ''' </summary>
    Public Function CEGetSetting(ByRef strError As Object, _
                              ByVal APPNAME As String, _
                              ByVal Section As String, _
                              ByVal Key As String, _
                              ByRef Setting As String) As Boolean

        Dim tLine As String = ""
        Dim openStream As FileStream
        Dim readStream As StreamReader

        If File.Exists(GetAppPath() & "\" & Key & ".dat") Then          'if file exists
            openStream = New System.IO.FileStream(GetAppPath() & "\" & Key & ".dat", _
                          IO.FileMode.Open, IO.FileAccess.Read)
            tLine = ""
            readStream = New System.IO.StreamReader(openStream)          'read file
            readStream.BaseStream.Seek(0, SeekOrigin.Begin)    'place at beginning of file

            Do While (readStream.Peek() > -1)
                tLine = readStream.ReadLine()
                ' Only the first five characters of a line are compared, so a match needs Key to
                ' be five characters long, as every key used by tSettings is.
                If Left(tLine, 5) = UCase(Key) Then
                    ' E.g. the line "LASTD C:\Music" with Key "LastD" yields "C:\Music".
                    tLine = Replace(tLine, UCase(Key) + " ", "")    'if key is found return the value
                    readStream.Close()
                    Setting = tLine
                    Return True
                End If
            Loop
            readStream.Close()
            ' When the file exists but no line matches, Setting is cleared; when the file is
            ' missing, Setting is left as passed. Both cases return False.
            Setting = ""

        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes the key's line into Key.dat starting at the beginning of the file, and the result is
    ''' always True.
    ''' </summary>
    Public Function CESaveSetting(ByVal strError As String, _
                                ByVal APPNAME As String, _
                                ByVal Section As String, _
                                ByVal Key As String, _
                                ByVal Setting As String) As Boolean

        Dim openStream As New FileStream(GetAppPath() & "\" & Key & ".dat", IO.FileMode.OpenOrCreate, _
                     IO.FileAccess.Write)
        Dim writeStream As New StreamWriter(openStream)

        ' The key is upper-cased and cut to five characters, the form CEGetSetting compares
        ' against.
        writeStream.WriteLine(Left(UCase(Key), 5) + " " + Setting)
        writeStream.Close()
        strError = ""
        CESaveSetting = True
    End Function

    ''' <summary>
    ''' Folder of the running assembly, taken from its CodeBase URI converted to a local path.
    ''' </summary>
    Public Function GetAppPath() As String
        Dim myAssembly As System.Reflection.Assembly
        myAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        GetAppPath = Path.GetDirectoryName(New Uri(myAssembly.GetName().CodeBase).LocalPath)

    End Function

    Public Function VersionNumber() As String
        Dim ver As System.Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version

        VersionNumber = ver.Major.ToString + "." + ver.Minor.ToString + "." + ver.Build.ToString + "." + ver.Revision.ToString

    End Function

    ''' <summary>
    ''' Returns True when the numeric value of RegCode equals the sum of the character codes of
    ''' DeviceID plus a fixed offset.
    ''' </summary>
    Public Function PassSec(ByVal DeviceID As String, ByVal RegCode As String) As Boolean

        Try
            If Val(RegCode) > 0 Then

            End If
        Catch ex As Exception
            RegCode = "001"
        End Try

        Dim uName2 As Integer
        ' Val reads the leading number of RegCode and gives 0 for text with no leading digits.
        uName2 = Val(RegCode)

        Dim i As Integer
        i = 0
        Dim uDev As Integer
        uDev = 0

        For i = 1 To Len(DeviceID)
            uDev = uDev + Asc(Mid(DeviceID, i, 1))
        Next

        uDev = uDev + 18487

        If uDev = uName2 Then
            Return True
        End If
        Return False
    End Function

End Module

''' <summary>
''' Typed front for the stored settings. When no stored value is found, each getter returns a
''' default: "\" for LastDir, True for FastDialog, 0 for OutputType, False for UseBuffer and "0" for
''' RegCode.
''' </summary>
Public Class tSettings

    Private Temp As String
    Private tLastDir As String
    Private tFastDialog As Boolean
    Private tOutputType As Integer
    Private tRegCode As String
    Private tUseBuffer As Boolean

    Public Sub New()
        Temp = ""
    End Sub
    Public Property LastDir() As String
        Get
            If CEGetSetting(Temp, "mixHDJ", "Settings", "LastD", tLastDir) Then
                Return tLastDir
            End If
            Return "\"
        End Get
        Set(ByVal value As String)
            tLastDir = value
            CESaveSetting(Temp, "mixHDJ", "Settings", "LastD", tLastDir)
        End Set
    End Property

    Public Property FastDialog() As Boolean
        Get
            ' The Boolean field goes to a ByRef String parameter, so the stored text, such as
            ' "True", is converted back to Boolean when the call returns.
            If CEGetSetting(Temp, "mixHDJ", "Settings", "FastD", tFastDialog) Then
                Return tFastDialog
            End If
            Return True
        End Get
        Set(ByVal value As Boolean)
            tFastDialog = value
            ' The Boolean is saved as its text form, True or False.
            CESaveSetting(Temp, "mixHDJ", "Settings", "FastD", tFastDialog)
        End Set
    End Property

    Public Property OutputType() As Integer
        Get
            If CEGetSetting(Temp, "mixHDJ", "Settings", "Outpt", tOutputType) Then
                Return tOutputType
            End If
            Return 0
        End Get
        Set(ByVal value As Integer)
            tOutputType = value
            CESaveSetting(Temp, "mixHDJ", "Settings", "Outpt", tOutputType)
        End Set
    End Property

    Public Property UseBuffer() As Boolean
        Get
            Try
                If CEGetSetting(Temp, "mixHDJ", "Settings", "Buffr", tUseBuffer) Then
                    Return tUseBuffer
                End If
                Return False
            Catch
                ' Stored text that cannot be converted to Boolean throws when CEGetSetting
                ' returns; the setting is then rewritten as False.
                CESaveSetting(Temp, "mixHDJ", "Settings", "Buffr", False)
                Return False
            End Try

        End Get
        Set(ByVal value As Boolean)
            tUseBuffer = value
            CESaveSetting(Temp, "mixHDJ", "Settings", "Buffr", tUseBuffer)
        End Set
    End Property

    Public Property RegCode() As String
        Get
            If CEGetSetting(Temp, "mixHDJ", "Settings", "Regcd", tRegCode) Then
                Return tRegCode
            End If
            Return "0"
        End Get
        Set(ByVal value As String)
            tRegCode = value
            CESaveSetting(Temp, "mixHDJ", "Settings", "Regcd", tRegCode)
        End Set
    End Property

End Class

''' <summary>
''' Reads and writes string values in the default value of a key under HKEY_CURRENT_USER, below a
''' fixed path followed by AppName, Section and Key.
''' </summary>
Public Class classRegistry


    Public Function GetReg(ByVal AppName As String, ByVal Section As String, ByVal Key As String) As String
        Dim sPath As String
        Dim oReg As RegistryKey
        Dim oKey As RegistryKey

        sPath = "Software\IxdeLia\" & AppName & "\" & Section & "\" & Key

        oReg = Registry.CurrentUser
        oKey = oReg.OpenSubKey(sPath, False)

        If Not oKey Is Nothing Then
            GetReg = (oKey.GetValue("")).ToString
            oKey.Close()
            Exit Function
        End If
        ' A missing key yields "\".
        Return "\"
    End Function

    Public Sub SetReg(ByVal AppName As String, ByVal Section As String, ByVal Key As String, ByVal Value As String)
        Dim sPath As String
        Dim oReg As RegistryKey
        Dim oKey As RegistryKey

        ' Empty values are not written, so an existing stored value stays.
        If Value.Length <= 0 Then
            Exit Sub
        End If

        sPath = "Software\IxdeLia\" & AppName & "\" & Section & "\" & Key

        oReg = Registry.CurrentUser
        oKey = oReg.OpenSubKey(sPath, True)

        If oKey Is Nothing Then
            ' The key is created when absent and reopened as writable, since SetValue needs a
            ' writable handle.
            oReg.CreateSubKey(sPath).Close()
            oKey = oReg.OpenSubKey(sPath, True)

        End If

        oKey.SetValue("", Value)
        oKey.Close()

    End Sub

End Class
