' Lets the user pick an MP3 file by browsing folders, with two list boxes kept in step: ListBox1
' holds the text shown and ListBox2 holds the real path at the same index. Picking a folder runs
' the modDialog routines ListSubDirectory and GetFileList for that path, then rebuilds both lists
' from ListFolderCurrent and ListMP3. Picking an MP3 stores its path in sSelectedFile and closes
' the form. Menu items switch the exclusive output mode on classDJmp3 and mSettings, and toggle
' the listing buffer. A timer keeps the form maximized and in front until it closes.
Option Strict Off
Option Explicit On

Partial Public Class frmDialog

    Dim dblClickValue As Integer = 0
    ''' <summary>
    ''' Re-entrancy guard for ListBox1_SelectedIndexChanged, so the list rebuild there cannot start
    ''' another folder load.
    ''' </summary>
    Public bBusy As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmDialog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Stops the timer so it no longer reactivates a form that is closing.
        tmrBringToFront.Enabled = False
    End Sub
    Private Sub frmDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'initialize value..
        If tDefaultDir = "" Then
            ' An empty default directory falls back to the root.
            tDefaultDir = "\"
        End If

        If mSettings.UseBuffer Then
            mnuUseBuffer.Checked = True
            modDialog.UseBuffer = True
        Else
            mnuUseBuffer.Checked = False
            modDialog.UseBuffer = False
        End If

        'set "Use buffer" state..

        modDialog.InitArrays()
        ' Both lists start with the same single entry. Setting SelectedIndex to 0 below raises
        ' SelectedIndexChanged, which loads that folder.
        ListBox1.Items.Add(tDefaultDir)
        ListBox2.Items.Add(tDefaultDir)
        ' Empty means nothing was chosen, which is what the caller sees if the dialog closes
        ' without a pick.
        sSelectedFile = ""
        ListBox1.SelectedIndex = 0

        If classDJmp3.LSmode = True Then mnuHandsetMode.Checked = True Else mnuHandsetMode.Checked = False
        If classDJmp3.LSsplit1 = True Then mnuSplit1Mode.Checked = True Else mnuSplit1Mode.Checked = False
        If classDJmp3.LSmixer1 = True Then mnuMixerMode.Checked = True Else mnuMixerMode.Checked = False

        ' Starts the timer that keeps raising the form while it is open.
        tmrBringToFront.Enabled = True
    End Sub


    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

        'locate this item in 2nd listbox to retrieve actual path
        Dim tPath As String

        If bBusy = True Then Exit Sub
        bBusy = True


        ' ListBox2 holds the real path at the same index as the displayed text.
        tPath = ListBox2.Items(ListBox1.SelectedIndex)

        'CHANGE FOLDERS
        If tPath = ".. GO BACK" And (ListFolderCurrent(0) = "\" Or ListFolderCurrent(0) = "\Storage Card") Then
            ' At "\" or "\Storage Card" there is no parent to go back to, so the pick is ignored.
            ' The guard must be released before leaving.
            bBusy = False
            Exit Sub
        End If


        If tPath = ".. GO BACK" Then
            tPath = ReturnParent(ListFolderCurrent(0))
        End If

        ' Any path whose upper-cased text contains ".MP3" anywhere is treated as a file.
        ' Everything else is browsed as a folder.
        If InStr(UCase(tPath), ".MP3") = 0 Then


            ' DoEvents lets the wait label paint before the scan blocks the UI thread.
            lblWait.Visible = True : Application.DoEvents()


            ListSubDirectory(tPath)
            GetFileList(tPath)
            ' ListFolderCurrent(0) is the folder now shown. Saving it lets Rescan drop the cached
            ' listing for that folder.
            If ListFolderCurrent(0) <> "" Then
                mSettings.LastDir = ListFolderCurrent(0)
            End If


            lblWait.Visible = False : Application.DoEvents()
        Else

            ' The listing may be buffered, so the file is checked before it is returned.
            If System.IO.File.Exists(tPath) = False Then
                MsgBox("The file no longer exists, suggest a rescan!")
                bBusy = False
                Exit Sub
            End If

            ' The caller reads sSelectedFile after the dialog closes.
            sSelectedFile = tPath
            Me.Close()
            bBusy = False
            Exit Sub
        End If

        modDialog.SortClass_byFolder()

        ' Both lists are rebuilt in lockstep so their indexes keep matching.
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        ListBox1.Items.Add(".. GO BACK")
        ListBox2.Items.Add(".. GO BACK")
        For i As Integer = 1 To UBound(ListFolderCurrent)
            ' The shown name is the child path with the current folder removed. For example,
            ' "\Music\Rock" under "\Music" shows as "[\Rock]".
            ListBox1.Items.Add("[" & Replace(ListFolderCurrent(i), ListFolderCurrent(0), "") & "]")
            ListBox2.Items.Add(ListFolderCurrent(i))
        Next i


        ' ListMP3 is read from index 1, like ListFolderCurrent. The short name is shown and the
        ' full path is kept for loading.
        For i As Integer = 1 To UBound(ListMP3)
            ListBox1.Items.Add(ListMP3(i).ShortName)
            ListBox2.Items.Add(ListMP3(i).FullFilename)
        Next i

        bBusy = False
    End Sub

    Private Sub mnuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCancel.Click
        ' An empty selection tells the caller the dialog was cancelled.
        sSelectedFile = ""
        Me.Close()
    End Sub

    Private Sub mnuLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoad.Click
        If sSelectedFile = "" Then
            Me.Close()
        Else

            Me.Close()

        End If
        If classDJmp3.LSmode = True Then mnuHandsetMode.Checked = True Else mnuHandsetMode.Checked = False
        If classDJmp3.LSsplit1 = True Then mnuSplit1Mode.Checked = True Else mnuSplit1Mode.Checked = False
        If classDJmp3.LSmixer1 = True Then mnuMixerMode.Checked = True Else mnuMixerMode.Checked = False
    End Sub

    Private Sub mnuHandsetMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHandsetMode.Click
        ' Exactly one of the three mode flags is left true. OutputType records the mode as 0, 1 or
        ' 2.
        classDJmp3.LSsplit1 = False : classDJmp3.LSmode = True : classDJmp3.LSmixer1 = False
        mnuHandsetMode.Checked = True
        mnuMixerMode.Checked = False
        mnuSplit1Mode.Checked = False
        My.Forms.frmDECKS.MoveXfader(1, False)
        mSettings.OutputType = 0
    End Sub

    Private Sub mnuSplit1Mode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSplit1Mode.Click
        classDJmp3.LSmode = False : classDJmp3.LSsplit1 = True : classDJmp3.LSmixer1 = False
        mnuHandsetMode.Checked = False
        mnuMixerMode.Checked = False
        mnuSplit1Mode.Checked = True
        My.Forms.frmDECKS.MoveXfader(1, False)
        mSettings.OutputType = 1
    End Sub

    Private Sub mnuMixerMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMixerMode.Click
        classDJmp3.LSmode = False : classDJmp3.LSmixer1 = True : classDJmp3.LSsplit1 = False
        mnuHandsetMode.Checked = False
        mnuMixerMode.Checked = True
        mnuSplit1Mode.Checked = False
        My.Forms.frmDECKS.MoveXfader(1, False)
        mSettings.OutputType = 2
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        mSettings.FastDialog = bMP3search
    End Sub

    Private Sub mnuUseBuffer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUseBuffer.Click

        ' Flips the buffer flag and keeps the setting, modDialog and the menu check in agreement.
        If Not mSettings.UseBuffer Then
            modDialog.UseBuffer = True
            mSettings.UseBuffer = True
            mnuUseBuffer.Checked = True
        Else
            modDialog.UseBuffer = False
            mSettings.UseBuffer = False
            mnuUseBuffer.Checked = False
        End If
    End Sub

    Private Sub mnuRescan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRescan.Click

        ' This drops the cached list for mSettings.LastDir, which is updated on each folder opened.
        RemoveBuffer(mSettings.LastDir)

        MsgBox("Next time you load this folder the files will be re-scanned")

    End Sub

    Private Sub MenuItem2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)


        'Get search entry
        SEARCH = InputBox("Search for:", "Search", "", -1, 25)

        Dim tPath As String

        'search entire DB..
        tPath = "\"

        InitArrays()

        lblWait.Visible = True : Application.DoEvents()


        ListSubDirectory(tPath)
        GetFileList(tPath)


        ' Releases the guard and hides the wait label once the scan ends.
        bBusy = False
        lblWait.Visible = False : Application.DoEvents()

    End Sub

    Private Sub tmrBringToFront_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrBringToFront.Tick
        ' Runs on every tick, so the form is reactivated and maximized for as long as the timer
        ' runs.
        Activate()
        WindowState = System.Windows.Forms.FormWindowState.Maximized
        BringToFront()
    End Sub
End Class
