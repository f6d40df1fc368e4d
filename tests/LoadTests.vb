Imports System.IO

Public Class LoadTests
    <Fact>
    Sub TrackLoadsFromTheLastFolderAndTheFolderIsKept()
        Ui.Run(Sub()
                   ' The two tracks go into a Set subfolder, so picking one needs a step into that
                   ' folder first.
                   Dim music As String = NewFolder("load")
                   Dim setDir As String = Path.Combine(music, "Set")
                   WriteMp3(Path.Combine(setDir, "01-deep_groove.mp3"), 40)
                   WriteMp3(Path.Combine(setDir, "b-sunset.mp3"), 20)
                   Dim decks As frmDECKS = StartDecks()
                   ' LastDir is where the browser opens; it is set after StartDecks, which cleared
                   ' the saved settings.
                   mSettings.LastDir = music

                   Dim listed As New List(Of String)
                   Browse(decks.lblDisplay1, Sub(browser)
                                     ' Picking the folder entry enters Set and refills the list,
                                     ' which is copied before the track is picked.
                                     Pick(browser, "[/Set]")
                                     listed.AddRange(browser.ListBox1.Items.Cast(Of String))
                                     Pick(browser, "deep groove")
                                 End Sub)

                   ' The names shown are formatted: the 01- and b- prefixes, the underscore and
                   ' the extension are gone, and the GO BACK entry comes first.
                   Assert.Equal({".. GO BACK", "deep groove", "sunset"}, listed)
                   Fire(decks.tmr100, "Tick")
                   ' The display takes up the loaded name, in capitals, on a tmr100 tick.
                   Assert.Equal("DEEP GROOVE", decks.lblDisplay1.Text)
                   Dim size As Long = New FileInfo(Path.Combine(setDir, "01-deep_groove.mp3")).Length
                   ' TrackLength holds the file's byte count, the progress bar's maximum is that
                   ' count divided by 1000, and the 40-second file shows 00:00:40 remaining.
                   Assert.Equal(size, baseDeck(1).Track.TrackLength)
                   Assert.Equal(CInt(size / 1000), decks.PB1.Maximum)
                   Assert.Equal("00:00:40", dj_GetTimeRemaining(1))

                   Restart()
                   ' The folder that was entered, not the one the browser opened in, is what the
                   ' restart brings back.
                   Assert.Equal(setDir, mSettings.LastDir)
               End Sub)
    End Sub

    <Fact>
    Sub CancelLeavesTheDeckAndAPlayingDeckIsNotReloaded()
        Ui.Run(Sub()
                   Dim music As String = NewFolder("cancel")
                   WriteMp3(Path.Combine(music, "first.mp3"), 30)
                   Dim decks As frmDECKS = StartDecks()
                   mSettings.LastDir = music
                   Browse(decks.lblDisplay1, Sub(browser) Pick(browser, "first"))
                   ' Cancelling a second browse leaves the track already loaded.
                   Browse(decks.lblDisplay1, Sub(browser) browser.mnuCancel.PerformClick())
                   Fire(decks.tmr100, "Tick")
                   Assert.Equal("FIRST", decks.lblDisplay1.Text)

                   Fire(decks.cmdPlay, "MouseDown")
                   ' cmdLoad1 is non-public, so it is reached by reflection; with deck A playing
                   ' it refuses and shows the warning instead.
                   GetType(frmDECKS).GetMethod("cmdLoad1", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(decks, Nothing)
                   Assert.Equal("Stop Deck First", decks.lblDisplay1.Text)
               End Sub)
    End Sub

    <Fact>
    Sub SpeakerSetupSetsTheCrossfaderModeAndIsRestored()
        Ui.Run(Sub()
                   Dim decks As frmDECKS = StartDecks()
                   mSettings.LastDir = NewFolder("speakers")
                   Browse(decks.lblDisplay1, Sub(browser)
                                     ' Choosing split mode from the browser's menu sets LSsplit1
                                     ' at once; with xFader at 0 from the restart, deck B's fade
                                     ' reads 255.
                                     browser.mnuSplit1Mode.PerformClick()
                                     browser.mnuCancel.PerformClick()
                                 End Sub)
                   Assert.True(LSsplit1)
                   Assert.Equal(255 - xFader, dj_GetFade(2))

                   ' Restart resets the speaker flags to LSmode on, so the values seen after it
                   ' come from the saved settings.
                   decks = Restart()
                   Assert.False(LSmode)
                   Assert.True(LSsplit1)

                   Dim checkedOnOpen As Boolean
                   Browse(decks.lblDisplay1, Sub(browser)
                                     checkedOnOpen = browser.mnuSplit1Mode.Checked
                                     ' Of two choices made in one visit the last one stays: mixer
                                     ' is chosen, then split, and LSmixer1 ends False.
                                     browser.mnuMixerMode.PerformClick()
                                     browser.mnuSplit1Mode.PerformClick()
                                     browser.mnuCancel.PerformClick()
                                 End Sub)
                   Assert.True(checkedOnOpen)
                   Assert.False(LSmixer1)
                   Browse(decks.lblDisplay1, Sub(browser)
                                     browser.mnuHandsetMode.PerformClick()
                                     browser.mnuCancel.PerformClick()
                                 End Sub)
                   LSmode = False
                   ' Handset mode is saved too: after the restart LSmode is on and split is off.
                   Restart()
                   Assert.True(LSmode)
                   Assert.False(LSsplit1)
               End Sub)
    End Sub

    <Fact>
    Sub BufferListsTheSavedFolderListUntilARescan()
        Ui.Run(Sub()
                   Dim music As String = NewFolder("buffer")
                   WriteMp3(Path.Combine(music, "one.mp3"), 10)
                   WriteMp3(Path.Combine(music, "two.mp3"), 10)
                   Dim decks As frmDECKS = StartDecks()
                   mSettings.LastDir = music
                   Browse(decks.lblDisplay1, Sub(browser)
                                     ' The buffer option saves the folder's list; files added or
                                     ' deleted afterwards do not show until a rescan.
                                     browser.mnuUseBuffer.PerformClick()
                                     browser.mnuCancel.PerformClick()
                                 End Sub)
                   WriteMp3(Path.Combine(music, "three.mp3"), 10)
                   File.Delete(Path.Combine(music, "two.mp3"))

                   decks = Restart()
                   Dim listed As New List(Of String)
                   Dim message As String = ""
                   Browse(decks.lblDisplay1, Sub(browser)
                                     listed.AddRange(browser.ListBox1.Items.Cast(Of String))

                                     ' Picking the deleted file shows a warning, caught here, and
                                     ' leaves the browser open.
                                     WhenMessage(Sub(text) message = text)
                                     Pick(browser, "two")
                                     Assert.True(browser.Visible)
                                     ' Re-armed to close the next message box without keeping its
                                     ' text.
                                     WhenMessage(Sub(text) Return)
                                     browser.mnuRescan.PerformClick()
                                     browser.mnuCancel.PerformClick()
                                 End Sub)
                   Assert.Equal({".. GO BACK", "one", "two"}, listed)
                   Assert.Equal("The file no longer exists, suggest a rescan!", message)

                   listed.Clear()
                   Browse(decks.lblDisplay1, Sub(browser)
                                     listed.AddRange(browser.ListBox1.Items.Cast(Of String))
                                     browser.mnuCancel.PerformClick()
                                 End Sub)
                   ' After the rescan the list matches the folder: two is gone and three appears.
                   Assert.Equal({".. GO BACK", "one", "three"}, listed)
               End Sub)
    End Sub

    <Fact>
    Sub TimeDisplayToggleIsSavedAndRestored()
        Ui.Run(Sub()
                   Dim decks As frmDECKS = StartDecks()
                   ' A click on deck A's time label switches its TimeMode and the choice is saved,
                   ' while deck B keeps 0.
                   Fire(decks.lblTime1, "Click")
                   decks = Restart()
                   Assert.Equal(1, baseDeck(1).TimeMode)
                   Assert.Equal(0, baseDeck(2).TimeMode)
                   Fire(decks.tmr100, "Tick")
                   ' With no track loaded, mode 1 shows the time with a leading minus and mode 0
                   ' without.
                   Assert.Equal("-00:00:00", decks.lblTime1.Text)
                   Assert.Equal("00:00:00", decks.lblTime2.Text)

                   Fire(decks.lblTime1, "Click")
                   Restart()
                   Assert.Equal(0, baseDeck(1).TimeMode)
               End Sub)
    End Sub

    <Fact>
    Sub BrowserRules()
        ' FormatNames drops the prefix up to the dash, turns underscores into spaces and removes a
        ' lowercase .mp3; an uppercase .MP3 stays, and passing True keeps the extension.
        Assert.Equal("my song", FormatNames("01-my_song.mp3"))
        Assert.Equal("Track.MP3", FormatNames("a-Track.MP3"))
        Assert.Equal("deep groove.mp3", FormatNames("05-deep_groove.mp3", True))

        ' A folder where the list file cannot be written, as on read-only media, still lists its tracks.
        Dim readOnlyMedia As String = NewFolder("readonly")
        WriteMp3(Path.Combine(readOnlyMedia, "a.mp3"), 1)
        ' A folder named hdj.dat takes the list file's place so it cannot be written, yet the
        ' count of tracks found is still 1.
        Directory.CreateDirectory(Path.Combine(readOnlyMedia, "hdj.dat"))
        Assert.Equal(1, GetFileList(readOnlyMedia))

        ' ReturnParent cuts at the last backslash or slash, gives the root for a top-level folder
        ' and returns a name with no separator unchanged.
        Assert.Equal("\Music", ReturnParent("\Music\House"))
        Assert.Equal("\", ReturnParent("\Music"))
        Assert.Equal("/tmp/set", ReturnParent("/tmp/set/a.mp3"))
        Assert.Equal("Music", ReturnParent("Music"))

        ListMP3 = {Nothing, New classMP3file With {.ShortName = "beta"}, New classMP3file With {.ShortName = "Alpha"}, New classMP3file With {.ShortName = "al"}}
        ' Slot 0 of ListMP3 is left out of the sort, and the order ignores case, so al comes
        ' before Alpha and beta; the folder sort likewise puts \house between \Dub and \Techno.
        SortClass_byShortname()
        Assert.Equal({"al", "Alpha", "beta"}, ListMP3.Skip(1).Select(Function(m) m.ShortName))
        ListFolderCurrent = {"\", "\Techno", "\house", "\Dub"}
        SortClass_byFolder()
        Assert.Equal({"\", "\Dub", "\house", "\Techno"}, ListFolderCurrent)
    End Sub

    <Fact>
    Sub SettingsOfAMissingKeyKeepTheirDefaults()
        ' The .dat files hold the saved settings; deleting them first means no key exists yet.
        For Each f As String In Directory.GetFiles(GetAppPath(), "*.dat")
            File.Delete(f)
        Next
        Dim value As String = "unchanged"
        ' A missing key returns False and leaves the passed value as it was.
        Assert.False(CEGetSetting("", "mixHDJ", "Settings", "Nokey", value))
        Assert.Equal("unchanged", value)
        Dim settings As New tSettings
        ' A new tSettings starts from these defaults, which apply when nothing is saved.
        Assert.Equal("\", settings.LastDir)
        Assert.Equal(0, settings.OutputType)
        Assert.False(settings.UseBuffer)
        Assert.Equal("0", settings.RegCode)

        Assert.True(CESaveSetting("", "mixHDJ", "Settings", "Other", "x"))
        ' Saving one key does not make a different missing key readable, while the saved one reads
        ' back.
        Assert.False(CEGetSetting("", "mixHDJ", "Settings", "Nokey", value))
        Assert.True(CEGetSetting("", "mixHDJ", "Settings", "Other", value))
        Assert.Equal("x", value)
    End Sub
End Class
