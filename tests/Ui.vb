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

    Sub Run(ByVal body As Action)
        SyncLock Work
            If UiThread Is Nothing Then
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
        Global.mixHDJ.My.MyProject.Forms.frmDECKS = Nothing
        For Each f As String In Directory.GetFiles(GetAppPath(), "*.dat")
            File.Delete(f)
        Next
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\IxdeLia", False)
        Return Restart()
    End Function

    ''' <summary>Closes the deck screen and starts it again, keeping the saved settings.</summary>
    Function Restart() As frmDECKS
        Global.mixHDJ.My.MyProject.Forms.frmDECKS = Nothing
        LSmode = True : LSsplit1 = False : LSmixer1 = False
        xFader = 0 : bKeyFlag = False : Tilt = 0
        Dim decks As frmDECKS = Global.mixHDJ.My.MyProject.Forms.frmDECKS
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

    ''' <summary>Does what the user does on a form of type T once the program shows it.</summary>
    Sub WhenShown(Of T As Form)(ByVal action As Action(Of T))
        Dim poll As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler poll.Tick, Sub()
                                  For Each f As Form In Application.OpenForms
                                      If TypeOf f Is T AndAlso f.Visible Then
                                          poll.Stop()
                                          action(DirectCast(f, T))
                                          Exit For
                                      End If
                                  Next
                              End Sub
        poll.Start()
    End Sub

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
