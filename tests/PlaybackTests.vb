''' <summary>
''' The playback functions of AudioPlayer on one-second 16-bit stereo 44100 Hz waves (176400 bytes).
''' </summary>
Public Class PlaybackTests
    Private ReadOnly Player As New AudioPlayer

    ''' <summary>
    ''' Fails the test at once if no slot comes back, so later asserts never run against -1.
    ''' </summary>
    Private Function Load(Optional ByVal Seconds As Double = 1) As Integer
        Load = Player.AudioObjectCreate(IntPtr.Zero, WaveFile.Make(Seconds))
        Assert.True(Load >= 0)
    End Function

    <Fact>
    Public Sub DurationInBytesSamplesAndSecondsAndZeroForAnEmptySlot()
        Dim Slot As Integer = Load()
        Assert.Equal(176400, Player.AudioDurationGetBytes(Slot))
        ' Samples are counted per frame: 176400 bytes / 4 bytes per frame (2 channels × 2 bytes) =
        ' 44100.
        Assert.Equal(44100, Player.AudioDurationGetSamples(Slot))
        Assert.Equal(1.0, Player.AudioDurationGetSeconds(Slot), 6)
        Player.AudioObjectDestroy(Slot)
        ' After destroy, the freed slot reports 0 bytes rather than failing.
        Assert.Equal(0, Player.AudioDurationGetBytes(Slot))
    End Sub

    <Fact>
    Public Sub PlayPauseResumeAndStop()
        Dim Slot As Integer = Load()
        Assert.True(Player.AudioTransportPlay(Slot))
        Assert.True(Player.AudioStatusIsPlaying(Slot))
        ' 100 ms of play moves the cursor about 0.1 × 44100 × 4 = 17640 bytes, so the paused
        ' position is above 0.
        Threading.Thread.Sleep(100)
        Assert.True(Player.AudioTransportPause(Slot))
        Dim PausedAt As Integer = Player.AudioPositionGetBytes(Slot)
        Assert.True(Player.AudioStatusIsPaused(Slot))
        Assert.False(Player.AudioStatusIsPlaying(Slot))
        Assert.True(PausedAt > 0)
        Assert.True(Player.AudioTransportPlay(Slot))
        ' Resuming goes on from where the pause left the cursor instead of restarting, so the
        ' cursor can only be at or past that point.
        Assert.True(Player.AudioPositionGetBytes(Slot) >= PausedAt)
        Assert.True(Player.AudioTransportStop(Slot))
        Assert.True(Player.AudioStatusIsStopped(Slot))
        ' Stop, unlike pause, puts the position back at 0.
        Assert.Equal(0, Player.AudioPositionGetBytes(Slot))
    End Sub

    <Fact>
    Public Sub PlayStopsByItselfAtTheEndUnlessLooped()
        ' Each 0.1 s wave is 17640 bytes and ends well inside the 300 ms sleep. The unlooped one
        ' must stop by itself, and the looped one must wrap and keep playing.
        Dim Slot As Integer = Load(0.1)
        Dim Looped As Integer = Load(0.1)
        Player.AudioTransportPlay(Slot)
        Player.AudioTransportPlay(Looped, True)
        Assert.True(Player.AudioStatusIsLoopEnabled(Looped))
        Assert.False(Player.AudioStatusIsLoopEnabled(Slot))
        Threading.Thread.Sleep(300)
        Assert.True(Player.AudioStatusIsStopped(Slot))
        Assert.True(Player.AudioStatusIsPlaying(Looped))
    End Sub

    <Fact>
    Public Sub SeekToHalfAndClampOutsideZeroToOne()
        Dim Slot As Integer = Load()
        Assert.True(Player.AudioPositionSet(Slot, 0.5))
        '88200 rounds to the 96-byte step 88224
        Assert.Equal(88224, Player.AudioPositionGetBytes(Slot))
        ' Samples are bytes over the block align of 4: 88224 / 4 = 22056. Seconds and percent both
        ' come to 88224 / 176400 because the wave is exactly one second long.
        Assert.Equal(22056, Player.AudioPositionGetSamples(Slot))
        Assert.Equal(88224 / 176400, Player.AudioPositionGetSeconds(Slot), 6)
        Assert.Equal(88224 / 176400, Player.AudioPositionGetPercent(Slot), 6)
        Player.AudioPositionSet(Slot, 1.5)
        ' Values above 1 clamp to the last byte, 176399, one below the buffer length. Values below
        ' 0 clamp to 0.
        Assert.Equal(176399, Player.AudioPositionGetBytes(Slot))
        Player.AudioPositionSet(Slot, -0.5)
        Assert.Equal(0, Player.AudioPositionGetBytes(Slot))
    End Sub

    <Fact>
    Public Sub VolumeReadsBackAndIsClampedToOne()
        Dim Slot As Integer = Load()
        Assert.True(Player.AudioSettingsVolumeSet(Slot, 0.5))
        Assert.Equal(0.5, Player.AudioSettingsVolumeGet(Slot), 6)
        ' A volume of 2 is out of range and reads back as 1.0.
        Player.AudioSettingsVolumeSet(Slot, 2)
        Assert.Equal(1.0, Player.AudioSettingsVolumeGet(Slot), 6)
    End Sub

    <Fact>
    Public Sub PanReadsBackOnBothSides()
        Dim Slot As Integer = Load()
        Assert.True(Player.AudioSettingsPanoramaSet(Slot, -0.5))
        Assert.Equal(-0.5, Player.AudioSettingsPanoramaGet(Slot), 6)
        Player.AudioSettingsPanoramaSet(Slot, 0.5)
        Assert.Equal(0.5, Player.AudioSettingsPanoramaGet(Slot), 6)
    End Sub

    <Fact>
    Public Sub SpeedReadsBackIsClampedAndKeepsPlaying()
        Dim Slot As Integer = Load()
        Assert.True(Player.AudioSettingsSpeedSet(Slot, 1.5))
        Assert.Equal(1.5, Player.AudioSettingsSpeedGet(Slot), 6)
        Player.AudioSettingsSpeedSet(Slot, 5)
        ' Speed 5 would need 220500 Hz, but the rate is clamped to 100000 Hz. Speed therefore
        ' reads back as 100000 / 44100 ≈ 2.2676.
        Assert.Equal(100000 / 44100, Player.AudioSettingsSpeedGet(Slot), 6)
        Player.AudioTransportPlay(Slot)
        Threading.Thread.Sleep(50)
        ' Changing speed during play must not stop the buffer. The stub buffer keeps its cursor
        ' and goes on at the new rate.
        Assert.True(Player.AudioSettingsSpeedSet(Slot, 0.5))
        Assert.True(Player.AudioStatusIsPlaying(Slot))
    End Sub

    <Fact>
    Public Sub ResetGivesBackDefaultVolumePanAndSpeed()
        Dim Slot As Integer = Load()
        Player.AudioSettingsVolumeSet(Slot, 1)
        Player.AudioSettingsPanoramaSet(Slot, -0.5)
        Player.AudioSettingsSpeedSet(Slot, 2)
        Assert.True(Player.AudioSettingsReset(Slot))
        ' After reset, volume reads back as 0.25 rather than 1, with pan 0 and speed 1.
        Assert.Equal(0.25, Player.AudioSettingsVolumeGet(Slot), 6)
        Assert.Equal(0.0, Player.AudioSettingsPanoramaGet(Slot), 6)
        Assert.Equal(1.0, Player.AudioSettingsSpeedGet(Slot), 6)
    End Sub

    <Fact>
    Public Sub SynchBringsPlayingSlotsToOnePositionAndKeepsVolumes()
        Dim First As Integer = Load()
        Dim Second As Integer = Load()
        Player.AudioSettingsVolumeSet(First, 0.5)
        Player.AudioPositionSet(Second, 0.5)
        Player.AudioTransportPlay(First, True)
        Player.AudioTransportPlay(Second, True)
        ' Both slots loop. First starts near 0 and Second at 0.5, and synch must leave both
        ' playing.
        Assert.True(Player.AudioTransportSynch())
        Assert.True(Player.AudioStatusIsPlaying(First))
        Assert.True(Player.AudioStatusIsPlaying(Second))
        ' Pause with no index pauses every slot, so the two positions can be read without drifting
        ' apart.
        Player.AudioTransportPause()
        ' ±8820 bytes is 50 ms at 176400 bytes a second. The 0.24–0.49 range for First means the
        ' shared position is neither First's own start nor Second's 0.5.
        Assert.InRange(Player.AudioPositionGetBytes(First) - Player.AudioPositionGetBytes(Second), -8820, 8820)
        Assert.InRange(Player.AudioPositionGetPercent(First), 0.24, 0.49)
        ' Synch must leave each volume as it was: 0.5 set on First, and the default 0.25 on
        ' Second.
        Assert.Equal(0.5, Player.AudioSettingsVolumeGet(First), 6)
        Assert.Equal(0.25, Player.AudioSettingsVolumeGet(Second), 6)
    End Sub

    <Fact>
    Public Sub IndexPastTopMeansTopSlotAndNegativeMeansAllForSettersTopForGetters()
        Dim First As Integer = Load()
        Dim Second As Integer = Load()
        ' An index of -1 applies the setter to every slot.
        Assert.True(Player.AudioSettingsVolumeSet(-1, 0.5))
        Assert.Equal(0.5, Player.AudioSettingsVolumeGet(First), 6)
        Assert.Equal(0.5, Player.AudioSettingsVolumeGet(Second), 6)
        ' An index past the top slot acts on the top slot (Second), so First keeps 0.5.
        Player.AudioSettingsVolumeSet(Second + 5, 1)
        Assert.Equal(0.5, Player.AudioSettingsVolumeGet(First), 6)
        ' For getters, both -1 and an index past the top read the top slot.
        Assert.Equal(1.0, Player.AudioSettingsVolumeGet(-1), 6)
        Assert.Equal(1.0, Player.AudioSettingsVolumeGet(Second + 5), 6)
    End Sub
End Class
