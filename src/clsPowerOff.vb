' Runs one deck's power-off slowdown on a worker thread. After SetDeck is set, PowerDeckOff lowers
' the pitch through dj_SetPitch by 80 every 15 ms. It raises ThreadComplete once, when the value
' drops below 50 or onTToff clears.
Imports mixHDJ.classDJmp3

Public Class clsPowerOff
    Public Event ThreadComplete()
    Private iDeck As Int32
    Property SetDeck As Int32
        Get
            Return iDeck
        End Get
        Set(ByVal Value As Int32)
            iDeck = Value
        End Set
    End Property
    Public Sub PowerDeckOff()
        Dim i As Int32
        Dim iTempPitch As Int32 = baseDeck(iDeck).TurnTable.CurrentPitch

        For i = iTempPitch To 1 Step -80
            If i < 50 Or baseDeck(iDeck).TurnTable.onTToff = False Then
                RaiseEvent ThreadComplete()
                Exit Sub
            End If
            Threading.Thread.Sleep(15)
            dj_SetPitch(iDeck, i)
        Next
        RaiseEvent ThreadComplete()

    End Sub


End Class
