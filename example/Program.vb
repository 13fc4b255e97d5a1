' Loads a .wav file into an AudioPlayer, plays it for a moment and prints what the player reports.
Module Program
    ''' <summary>
    ''' Exits with 2 on a usage error, 1 when the wave cannot be loaded and 0 after a full run.
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        If args.Length <> 1 Then
            Console.WriteLine("usage: mono QuaveLin.Example.exe <file.wav>")
            Return 2
        End If
        Dim Player As New AudioPlayer
        ' A negative result means the file could not be loaded. Otherwise the result is the slot
        ' index that every later call on the player takes.
        Dim Slot As Integer = Player.AudioObjectCreate(IntPtr.Zero, args(0))
        If Slot < 0 Then
            Console.WriteLine("could not load " & args(0))
            Return 1
        End If
        Console.WriteLine("slot {0}: {1} s, {2} bytes, {3} samples", Slot, Player.AudioDurationGetSeconds(Slot), Player.AudioDurationGetBytes(Slot), Player.AudioDurationGetSamples(Slot))
        Player.AudioTransportPlay(Slot)
        ' The quarter-second sleep lets the play cursor move, so the position printed next is past
        ' zero.
        Threading.Thread.Sleep(250)
        Console.WriteLine("playing: {0}, at {1:0.000} s", Player.AudioStatusIsPlaying(Slot), Player.AudioPositionGetSeconds(Slot))
        Player.AudioTransportPause(Slot)
        Console.WriteLine("paused: {0}, at {1:0.000} s", Player.AudioStatusIsPaused(Slot), Player.AudioPositionGetSeconds(Slot))
        Player.AudioTransportStop(Slot)
        Console.WriteLine("after stop: stopped {0}, paused {1}, at {2:0.000} s", Player.AudioStatusIsStopped(Slot), Player.AudioStatusIsPaused(Slot), Player.AudioPositionGetSeconds(Slot))
        ' Destroy is called without an index here. As LoadTests relies on, that frees every slot.
        Console.WriteLine("destroyed: {0}", Player.AudioObjectDestroy())
        Return 0
    End Function
End Module
