''' <summary>
''' Loading waves into the slots of an AudioPlayer and freeing them again.
''' </summary>
Public Class LoadTests
    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets its own player and
    ''' slots start again from 0.
    ''' </summary>
    Private ReadOnly Player As New AudioPlayer

    <Fact>
    Public Sub TwoWavesTakeSlotsZeroAndOneWithTheirOwnDurations()
        Assert.Equal(0, Player.AudioObjectCreate(IntPtr.Zero, WaveFile.Make(1)))
        Assert.Equal(1, Player.AudioObjectCreate(IntPtr.Zero, WaveFile.Make(0.5)))
        ' One second of 16-bit stereo at 44100 Hz is 44100 × 4 = 176400 bytes, and half a second
        ' is 88200 bytes. This shows that each slot kept its own wave.
        Assert.Equal(176400, Player.AudioDurationGetBytes(0))
        Assert.Equal(88200, Player.AudioDurationGetBytes(1))
    End Sub

    <Fact>
    Public Sub EmptyOrMissingPathGivesMinusOne()
        Assert.Equal(-1, Player.AudioObjectCreate(IntPtr.Zero, ""))
        ' A fresh GUID name in the temp folder gives a path that does not exist.
        Assert.Equal(-1, Player.AudioObjectCreate(IntPtr.Zero, IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".wav")))
    End Sub

    <Fact>
    Public Sub FreedSlotIsTakenAgainByPreferredIndexAtOrAboveIt()
        Player.AudioObjectCreate(IntPtr.Zero, WaveFile.Make(1))
        Player.AudioObjectCreate(IntPtr.Zero, WaveFile.Make(1))
        Player.AudioObjectCreate(IntPtr.Zero, WaveFile.Make(1))
        Assert.True(Player.AudioObjectDestroy(1))
        ' Slots 0 and 2 are still taken and the preferred index is 2, so the load must land in the
        ' freed slot 1. The 88200 bytes checked next show that the half-second wave is the one
        ' there.
        Assert.Equal(1, Player.AudioObjectCreate(IntPtr.Zero, WaveFile.Make(0.5), 2))
        Assert.Equal(88200, Player.AudioDurationGetBytes(1))
    End Sub

    <Fact>
    Public Sub LoadAfterDestroyingEverythingWorksAndPlays()
        Player.AudioObjectCreate(IntPtr.Zero, WaveFile.Make(1))
        ' Destroy with no index frees every slot. The next load must still get a slot and be
        ' playable.
        Assert.True(Player.AudioObjectDestroy())
        Dim Slot As Integer = Player.AudioObjectCreate(IntPtr.Zero, WaveFile.Make(1))
        Assert.True(Slot >= 0)
        Assert.True(Player.AudioTransportPlay(Slot))
        Assert.True(Player.AudioStatusIsPlaying(Slot))
    End Sub
End Class
