Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs each test on one Windows Forms thread, as the program runs on one, and raises the
''' program's control and timer events the way a user's clicks and the clock raise them.
''' </summary>
Friend Module Ui
    Private ReadOnly Work As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private UiThread As Thread
    ''' <summary>An exception that one of the program's event handlers let out.</summary>
    Private HandlerFailure As Exception

    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Waits, ten seconds at most, until the X server takes a connection, and keeps that one open:
    ''' Windows Forms fails for good if its first connection is refused.
    ''' </summary>
    Private Sub WaitForDisplay()
        Dim until As Date = Now.AddSeconds(10)
        Do While XOpenDisplay(IntPtr.Zero) = IntPtr.Zero AndAlso Now < until
            Thread.Sleep(100)
        Loop
    End Sub

    Sub Run(ByVal body As Action)
        SyncLock Work
            If UiThread Is Nothing Then
                WaitForDisplay()
                UiThread = New Thread(Sub()
                                          AddHandler Application.ThreadException, Sub(sender, e) HandlerFailure = e.Exception
                                          For Each job As Action In Work.GetConsumingEnumerable()
                                              job()
                                          Next
                                      End Sub)
                UiThread.IsBackground = True
                UiThread.SetApartmentState(ApartmentState.STA)
                UiThread.Start()
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim
            Work.Add(Sub()
                         Try
                             HandlerFailure = Nothing
                             body()
                             If HandlerFailure IsNot Nothing Then Throw HandlerFailure
                         Catch ex As Exception
                             failure = ex
                         End Try
                         done.Set()
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>Starts the program's deck screen anew, with no saved settings.</summary>
    Function StartDecks() As frmDECKS
        For Each f As String In Directory.GetFiles(GetAppPath(), "*.dat")
            File.Delete(f)
        Next
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\IxdeLia", False)
        Return Restart()
    End Function

    ''' <summary>Closes the deck screen and starts it again, keeping the saved settings.</summary>
    Function Restart(Optional ByVal beforeLoad As Action(Of frmDECKS) = Nothing) As frmDECKS
        Dim previous As frmDECKS = Global.mixHDJ.My.MyProject.Forms.m_frmDECKS
        If previous IsNot Nothing Then
            ' The designer puts the timers in no container, so they would go on ticking.
            For Each field As FieldInfo In GetType(frmDECKS).GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
                If field.FieldType Is GetType(System.Windows.Forms.Timer) Then DirectCast(field.GetValue(previous), System.Windows.Forms.Timer).Enabled = False
            Next
        End If
        Global.mixHDJ.My.MyProject.Forms.frmDECKS = Nothing
        If baseDeck IsNot Nothing Then
            dj_StreamClose(1)
            dj_StreamClose(2)
        End If
        LSmode = True : LSsplit1 = False : LSmixer1 = False
        xFader = 0 : bKeyFlag = False : Tilt = 0
        Dim decks As frmDECKS = Global.mixHDJ.My.MyProject.Forms.frmDECKS
        If beforeLoad IsNot Nothing Then beforeLoad(decks)
        ' The screen's pointer is kept off the form: the knobs follow any mouse move over them.
        Cursor.Position = New Drawing.Point(0, 0)
        decks.Show()
        Application.DoEvents()
        Return decks
    End Function

    ''' <summary>Raises a control's event (Click, MouseDown, ...) or a timer's Tick.</summary>
    Sub Fire(ByVal target As Object, ByVal name As String, Optional ByVal x As Integer = 10, Optional ByVal y As Integer = 10)
        Dim args As EventArgs = EventArgs.Empty
        If name.StartsWith("Mouse") Then args = New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
        target.GetType().GetMethod("On" & name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
    End Sub

    ''' <summary>Lets the program run for a while, its timers and threads included.</summary>
    Sub Wait(ByVal ms As Integer)
        Dim until As Date = Now.AddMilliseconds(ms)
        Do While Now < until
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
    End Sub

    ''' <summary>Lets the program run until the condition holds, five seconds at most.</summary>
    Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(5)
        Do Until condition() OrElse Now > until
            Wait(20)
        Loop
    End Sub

    ''' <summary>Acts once on the first visible form that matches, when the program shows it.</summary>
    Private Function WhenOpen(ByVal match As Func(Of Form, Boolean), ByVal action As Action(Of Form)) As System.Windows.Forms.Timer
        Dim poll As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler poll.Tick, Sub()
                                  For Each f As Form In Application.OpenForms
                                      If f.Visible AndAlso match(f) Then
                                          poll.Stop()
                                          action(f)
                                          Exit For
                                      End If
                                  Next
                              End Sub
        poll.Start()
        Return poll
    End Function

    ''' <summary>Does what the user does on a form of type T once the program shows it.</summary>
    Function WhenShown(Of T As Form)(ByVal action As Action(Of T)) As System.Windows.Forms.Timer
        Return WhenOpen(Function(f) TypeOf f Is T, Sub(f) action(DirectCast(f, T)))
    End Function

    ''' <summary>Does something once, while the program waits in a loop of its own.</summary>
    Sub Later(ByVal ms As Integer, ByVal action As Action)
        Dim once As New System.Windows.Forms.Timer With {.Interval = ms}
        AddHandler once.Tick, Sub()
                                  once.Stop()
                                  action()
                              End Sub
        once.Start()
    End Sub

    ''' <summary>
    ''' Holds the autofade button for a second, presses a pitch button a number of times, then saves
    ''' with the platter-right button or cancels with the platter-left one.
    ''' </summary>
    Sub SetFadeTime(ByVal decks As frmDECKS, ByVal button As Control, ByVal presses As Integer, Optional ByVal cancel As Boolean = False)
        Fire(decks.cmdAutofade, "MouseDown")
        Fire(decks.tmrFadeMode, "Tick")
        For press As Integer = 1 To presses
            Later(50 * press, Sub() Fire(button, "MouseDown"))
        Next
        If cancel Then
            Later(50 * presses + 50, Sub() Fire(decks.pTpd1, "MouseDown"))
        Else
            Later(50 * presses + 50, Sub() Fire(decks.pTpu1, "MouseDown"))
            Later(50 * presses + 100, Sub() Fire(decks.pTpu1, "MouseUp"))
        End If
        Fire(decks.cmdAutofade, "MouseUp")
    End Sub

    ''' <summary>Opens the track browser from a deck's display and lets the user act in it.</summary>
    Sub Browse(ByVal display As LinkLabel, ByVal action As Action(Of frmDialog))
        ' The browser's scan lets timers run before its list is filled, so it waits for the list.
        WhenOpen(Function(f) TypeOf f Is frmDialog AndAlso DirectCast(f, frmDialog).ListBox1.Items.Contains(".. GO BACK"),
                 Sub(f) action(DirectCast(f, frmDialog)))
        Fire(display, "Click")
    End Sub

    Sub Pick(ByVal browser As frmDialog, ByVal item As String)
        browser.ListBox1.SelectedIndex = browser.ListBox1.Items.IndexOf(item)
    End Sub

    ''' <summary>Loads a new track of the given length into deck A (1) or B (2) through the browser.</summary>
    Sub LoadTrack(ByVal decks As frmDECKS, ByVal deck As Integer, ByVal seconds As Integer)
        Dim folder As String = NewFolder("deck" & deck)
        WriteMp3(Path.Combine(folder, "track.mp3"), seconds)
        mSettings.LastDir = folder
        Browse(If(deck = 1, decks.lblDisplay1, decks.lblDisplay2), Sub(browser) Pick(browser, "track"))
    End Sub

    ''' <summary>Reads and closes the next message box that the program shows.</summary>
    Function WhenMessage(ByVal action As Action(Of String)) As System.Windows.Forms.Timer
        Return WhenOpen(Function(f) f.GetType().Name = "MessageBoxForm",
                        Sub(f)
                            Dim text As Object = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)
                            f.Close()
                            action(CStr(text))
                        End Sub)
    End Function

    ''' <summary>A new empty folder for a test's files.</summary>
    Function NewFolder(ByVal name As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "mixHDJ-tests", name)
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>Writes an MP3 file of MPEG-1 layer III frames, 128 kbit/s at 44100 Hz.</summary>
    Sub WriteMp3(ByVal path As String, ByVal seconds As Integer)
        Dim frame(416) As Byte
        frame(0) = &HFF : frame(1) = &HFB : frame(2) = &H90
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        Using f As FileStream = File.Create(path)
            For i As Integer = 1 To CInt(seconds * 44100 / 1152)
                f.Write(frame, 0, frame.Length)
            Next
        End Using
    End Sub
End Module
