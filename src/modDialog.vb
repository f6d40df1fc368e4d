''' <summary>
''' Lists MP3 files and folders for a file browser, keeping results in the shared arrays ListMP3 and
''' ListFolderCurrent, where slot 0 is reserved and real entries start at index 1. GetFileList fills
''' ListMP3 for one folder. It either reads a hdj.dat cache in that folder when UseBuffer is set, or
''' scans for .mp3 files, filters them by SEARCH, sorts them by ShortName and writes the cache.
''' ListSubDirectory fills ListFolderCurrent with a start folder and its subfolders; with bMP3search
''' set it probes each subfolder through FileInSubDirectories and the recursive ListSubDirectories,
''' both of which call GetFileList. Because that probing overwrites ListMP3 and writes hdj.dat into
''' scanned folders, a folder listing must come before the file listing that is meant to be shown.
''' </summary>
Module modDialog


    ''' <summary>
    ''' Slot 0 holds a placeholder entry set by GetFileList; listed files occupy 1 to UBound, so
    ''' UBound equals the count GetFileList returns.
    ''' </summary>
    Public ListMP3() As classMP3file
    ''' <summary>
    ''' Slot 0 holds the path passed to ListSubDirectory; the folders found are appended from index
    ''' 1.
    ''' </summary>
    Public ListFolderCurrent() As String

    ''' <summary>
    ''' When True, GetFileList reads a folder's hdj.dat cache, if it exists, instead of scanning the
    ''' disk.
    ''' </summary>
    Public UseBuffer As Boolean = False

    ''' <summary>
    ''' When True, ListSubDirectory keeps only subfolders with MP3 files at their own level or
    ''' deeper; when False it keeps every direct subfolder.
    ''' </summary>
    Public bMP3search As Boolean = True
    Public sSelectedFile As String = ""
    ''' <summary>
    ''' Case-insensitive substring filter applied to file names by CheckSearch; an empty value keeps
    ''' every file.
    ''' </summary>
    Public SEARCH As String = ""

    ''' <summary>
    ''' Gives each array one slot so UBound and index 0 are valid before any listing has run.
    ''' </summary>
    Public Sub InitArrays()
        ReDim ListMP3(0)
        ReDim ListFolderCurrent(0)
    End Sub

    ''' <summary>
    ''' Returns the number of files kept, which matches UBound(ListMP3). With UseBuffer set and a
    ''' cache present, the count comes from the cache and the scan is skipped.
    ''' </summary>
    Public Function GetFileList(ByVal sDir As String) As Integer
        ReDim ListMP3(0)
        ListMP3(0) = New classMP3file
        Dim j As Integer
        Dim CurrentIndex As Integer

        ' The placeholder fills slot 0 so real entries start at index 1, which is where the sort
        ' and cache loops begin.
        With ListMP3(0)
            .FileName = "aaa"
            .FullFilename = "aaa"
            .Path = "aaa"
        End With

        CurrentIndex = 0

        If UseBuffer Then
            ' The cache holds four lines per file, FileName, FullFilename, Path and ShortName, in
            ' the order written below; entries were sorted when written, so no sort runs here.
            If System.IO.File.Exists(sDir & "\hdj.dat") Then          'if file exists
                Dim readStream As New System.IO.FileStream(sDir & "\hdj.dat", IO.FileMode.Open, IO.FileAccess.Read)
                Dim streamReader As New System.IO.StreamReader(readStream)
                Do While streamReader.EndOfStream = False
                    ReDim Preserve ListMP3(UBound(ListMP3) + 1)
                    ListMP3(UBound(ListMP3)) = New classMP3file
                    ListMP3(UBound(ListMP3)).FileName = streamReader.ReadLine
                    ListMP3(UBound(ListMP3)).FullFilename = streamReader.ReadLine
                    ListMP3(UBound(ListMP3)).Path = streamReader.ReadLine
                    ListMP3(UBound(ListMP3)).ShortName = streamReader.ReadLine
                    CurrentIndex = CurrentIndex + 1
                    ' Each entry is appended first and dropped by shrinking the array when its
                    ' name fails the filter, so only matches remain; e.g. SEARCH "mix" keeps "Club
                    ' MIX.mp3" because both sides are upper-cased.
                    If CheckSearch(ListMP3(UBound(ListMP3)).FileName) = False Then
                        ReDim Preserve ListMP3(UBound(ListMP3) - 1)
                        CurrentIndex = CurrentIndex - 1
                    End If
                Loop
                streamReader.Close()
                readStream.Close()
                GetFileList = CurrentIndex
                Exit Function
            End If

        End If

        Try
            Dim sItem As String
            sItem = ""
            Dim CurrentFile As IO.FileInfo
            Dim ParentDir As New System.IO.DirectoryInfo(sDir)
            If IsDBNull(ParentDir) Then Exit Function
            Dim afArrayOfFiles() As System.IO.FileInfo = ParentDir.GetFiles("*.mp3")


            For Each CurrentFile In afArrayOfFiles
                sItem = System.Math.Round(CurrentFile.Length / 1024).ToString
                ' The extension is checked again because a three-letter wildcard such as *.mp3 can
                ' also return files whose extension only starts with .mp3.
                If UCase(Microsoft.VisualBasic.Right(CurrentFile.FullName, 4)) = ".MP3" Then
                    ReDim Preserve ListMP3(UBound(ListMP3) + 1)
                    ListMP3(UBound(ListMP3)) = New classMP3file
                    ListMP3(UBound(ListMP3)).FileName = CurrentFile.Name
                    ListMP3(UBound(ListMP3)).FullFilename = CurrentFile.FullName
                    ListMP3(UBound(ListMP3)).Path = CurrentFile.DirectoryName
                    ' ShortName is the key that SortClass_byShortname orders by.
                    ListMP3(UBound(ListMP3)).ShortName = classDJmp3.FormatNames(CurrentFile.Name, False)

                    CurrentIndex = CurrentIndex + 1
                    If CheckSearch(ListMP3(UBound(ListMP3)).FileName) = False Then
                        ReDim Preserve ListMP3(UBound(ListMP3) - 1)
                        CurrentIndex = CurrentIndex - 1
                    End If
                End If
            Next CurrentFile
            ' Sorting before the write stores the cache in display order, which lets the cached
            ' read path skip sorting.
            SortClass_byShortname()
            ' FileMode.Create replaces any older cache; only entries that passed SEARCH are
            ' written, so the cache reflects the filter in force when it was built.
            Dim writeStream As New System.IO.FileStream(sDir & "\hdj.dat", System.IO.FileMode.Create, System.IO.FileAccess.Write)
            Dim streamWriter As New System.IO.StreamWriter(writeStream)
            For j = 1 To UBound(ListMP3)
                streamWriter.WriteLine(ListMP3(j).FileName)
                streamWriter.WriteLine(ListMP3(j).FullFilename)
                streamWriter.WriteLine(ListMP3(j).Path)
                streamWriter.WriteLine(ListMP3(j).ShortName)
            Next
            streamWriter.Close()
            writeStream.Close()

            GetFileList = CurrentIndex
        Catch
            ' An unreadable folder or a failed cache write lands here; ListMP3 keeps whatever was
            ' appended before the failure.
            GetFileList = CurrentIndex
        End Try
    End Function


    ''' <summary>
    ''' Returns True when SEARCH is empty or appears anywhere in sCurrent, ignoring case through
    ''' UCase on both sides.
    ''' </summary>
    Private Function CheckSearch(ByVal sCurrent As String) As Boolean
        If SEARCH = "" Then
            Return True
        Else
            If InStr(UCase(sCurrent), UCase(SEARCH)) > 0 Then
                Return True
            End If
        End If
        Return False

    End Function
    ''' <summary>
    ''' A path that does not exist is replaced by the root "\" for enumeration, yet slot 0 still
    ''' records FullPath as passed. Folders whose full path contains "RECYCLE.BIN" or "System Volume
    ''' Information" are skipped, and the match is case-sensitive.
    ''' </summary>
    Public Sub ListSubDirectory(ByVal FullPath As String)
        Dim di As New System.IO.DirectoryInfo(FullPath)
        If di.Exists = False Then
            di = New System.IO.DirectoryInfo("\")
        End If

        ReDim ListFolderCurrent(0)

        ListFolderCurrent(0) = FullPath

        Try
            Dim currentSubDirectory As System.IO.DirectoryInfo
            For Each currentSubDirectory In di.GetDirectories()
                If InStr(currentSubDirectory.FullName, "RECYCLE.BIN") = 0 Then
                    If InStr(currentSubDirectory.FullName, "System Volume Information") = 0 Then
                        If bMP3search Then
                            ' This adds the subfolder only when MP3s sit directly in it; when they
                            ' are only deeper, the call itself appends those deeper folders to
                            ' ListFolderCurrent and returns False.
                            If FileInSubDirectories(currentSubDirectory.FullName) Then
                                ReDim Preserve ListFolderCurrent(UBound(ListFolderCurrent) + 1)
                                ListFolderCurrent(UBound(ListFolderCurrent)) = currentSubDirectory.FullName
                            End If
                        Else
                            ReDim Preserve ListFolderCurrent(UBound(ListFolderCurrent) + 1)
                            ListFolderCurrent(UBound(ListFolderCurrent)) = currentSubDirectory.FullName
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' If enumerating subfolders throws, the whole tree below is walked by
            ' ListSubDirectories instead, which appends every folder holding MP3s; DoEvents then
            ' processes pending window messages.
            Call ListSubDirectories(di.FullName)
            System.Windows.Forms.Application.DoEvents()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True as soon as GetFileList finds at least one file in the folder itself, a call
    ''' that also replaces ListMP3 with that folder's files.
    ''' </summary>
    Public Function FileInSubDirectories(ByVal FullPath As String) As Boolean
        Dim di As New System.IO.DirectoryInfo(FullPath)

        If di.Exists = False Then
            di = New System.IO.DirectoryInfo("\")
        End If
        If GetFileList(di.FullName) > 0 Then
            FileInSubDirectories = True
            Exit Function
        End If
        Try
            Dim currentSubDirectory As System.IO.DirectoryInfo
            For Each currentSubDirectory In di.GetDirectories()
                If InStr(currentSubDirectory.FullName, "RECYCLE.BIN") = 0 Then
                    If InStr(currentSubDirectory.FullName, "System Volume Information") = 0 Then
                        Call ListSubDirectories(currentSubDirectory.FullName)

                    End If
                End If
            Next
        Catch ex As Exception
            Call ListSubDirectories(di.FullName)
            System.Windows.Forms.Application.DoEvents()
        End Try
        ' False is returned even when the walk above found and appended descendants, since the
        ' folder itself held no matching files.
        FileInSubDirectories = False
    End Function

    ''' <summary>
    ''' Depth-first walk that appends a folder to ListFolderCurrent before its subfolders, so
    ''' parents come before their descendants; a folder counts when GetFileList finds at least one
    ''' file in it.
    ''' </summary>
    Private Sub ListSubDirectories(ByVal FullPath As String)
        Dim di As New System.IO.DirectoryInfo(FullPath)

        If di.Exists = False Then
            di = New System.IO.DirectoryInfo("\")
        End If

        If GetFileList(di.FullName) > 0 Then
            ReDim Preserve ListFolderCurrent(UBound(ListFolderCurrent) + 1)
            ListFolderCurrent(UBound(ListFolderCurrent)) = di.FullName
        End If

        Try
            Dim currentSubDirectory As System.IO.DirectoryInfo
            For Each currentSubDirectory In di.GetDirectories()
                If InStr(currentSubDirectory.FullName, "RECYCLE.BIN") = 0 Then
                    If InStr(currentSubDirectory.FullName, "System Volume Information") = 0 Then
                        Call ListSubDirectories(currentSubDirectory.FullName)
                    End If
                End If
            Next
        Catch ex As Exception
            ' An error while enumerating children silently ends this folder's walk; the folder
            ' itself may already have been appended.
            System.Windows.Forms.Application.DoEvents()
        End Try
    End Sub

    ''' <summary>
    ''' Returns everything before the last separator, e.g. "C:\Music\Rock" gives "C:\Music" and
    ''' "C:\Music" gives "C:". A result of one character or less becomes "\", so "\Music" gives "\".
    ''' A string with no separator comes back unchanged.
    ''' </summary>
    Public Function ReturnParent(ByVal sFolder As String) As String
        Dim i As Integer
        i = 0
        i = Len(sFolder)
        While i >= 1
            If Mid(sFolder, i, 1) = "\" Or Mid(sFolder, i, 1) = System.IO.Path.DirectorySeparatorChar Then
                If Len(Mid(sFolder, 1, i - 1)) > 1 Then
                    Return Mid(sFolder, 1, i - 1)
                End If
                Return "\"

            End If
            i = i - 1
        End While
        Return sFolder
    End Function

    ''' <summary>
    ''' Bubble sort of ListMP3 over indexes 1 to UBound, leaving the placeholder in slot 0. It makes
    ''' UBound-1 full passes, compares neighbours character by character after UCase, and swaps at
    ''' the first differing character. E.g. "beta" before "Alpha": 'B' (66) exceeds 'A' (65), so the
    ''' pair swaps. Equal names, or a name that is a prefix of the next, stay in place.
    ''' </summary>
    Public Sub SortClass_byShortname()
        Dim i As Integer
        Dim j As Integer
        Dim tempItem As classMP3file
        Dim i2 As Integer
        Dim cur, nxt As Char

        j = 0
        For i = 1 To UBound(ListMP3) - 1
            For i2 = 1 To UBound(ListMP3) - 1
                For j = 1 To Len(ListMP3(i2).ShortName)
                    cur = Mid(ListMP3(i2).ShortName, j, 1)
                    nxt = Mid(ListMP3(i2 + 1).ShortName, j, 1)
                    cur = UCase(cur)
                    nxt = UCase(nxt)
                    If Asc(cur) > Asc(nxt) Then
                        tempItem = ListMP3(i2 + 1)
                        ListMP3(i2 + 1) = ListMP3(i2)
                        ListMP3(i2) = tempItem
                        Exit For
                    ElseIf Asc(cur) < Asc(nxt) Then
                        Exit For
                    End If
                Next j
            Next i2
        Next
    End Sub
    ''' <summary>
    ''' Uses the same comparison as SortClass_byShortname on full folder paths from index 1, so the
    ''' start folder in slot 0 stays first.
    ''' </summary>
    Public Sub SortClass_byFolder()
        Dim i As Integer
        Dim j As Integer
        Dim tempItem As String
        Dim i2 As Integer
        Dim cur, nxt As Char

        j = 0
        For i = 1 To UBound(ListFolderCurrent) - 1
            For i2 = 1 To UBound(ListFolderCurrent) - 1
                For j = 1 To Len(ListFolderCurrent(i2))
                    cur = Mid(ListFolderCurrent(i2), j, 1)
                    nxt = Mid(ListFolderCurrent(i2 + 1), j, 1)
                    cur = UCase(cur)
                    nxt = UCase(nxt)
                    If Asc(cur) > Asc(nxt) Then
                        tempItem = ListFolderCurrent(i2 + 1)
                        ListFolderCurrent(i2 + 1) = ListFolderCurrent(i2)
                        ListFolderCurrent(i2) = tempItem
                        Exit For
                    ElseIf Asc(cur) < Asc(nxt) Then
                        Exit For
                    End If
                Next j
            Next i2
        Next
    End Sub

    ''' <summary>
    ''' Deleting the cache makes the next GetFileList on sDir rescan the disk even with UseBuffer
    ''' set.
    ''' </summary>
    Public Sub RemoveBuffer(ByVal sDir)
        If System.IO.File.Exists(sDir & "\hdj.dat") Then          'if file exists
            System.IO.File.Delete(sDir & "\hdj.dat")
        End If
    End Sub

End Module

''' <summary>
''' One listed file: its bare name, full path, containing folder, and the ShortName used for sorting
''' and stored in the cache.
''' </summary>
Public Class classMP3file
    Private tFullFilename As String
    Private tFilename As String
    Private tPath As String
    Private tShortName As String
    Public Property FullFilename() As String
        Get
            Return tFullFilename
        End Get
        Set(ByVal Value As String)
            tFullFilename = Value
        End Set
    End Property
    Public Property FileName() As String
        Get
            Return tFilename
        End Get
        Set(ByVal Value As String)
            tFilename = Value
        End Set
    End Property
    Public Property Path() As String
        Get
            Return tPath
        End Get
        Set(ByVal Value As String)
            tPath = Value
        End Set
    End Property
    Public Property ShortName() As String
        Get
            Return tShortName
        End Get
        Set(ByVal Value As String)
            tShortName = Value
        End Set
    End Property

End Class
