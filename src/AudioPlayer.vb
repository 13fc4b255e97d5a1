Partial Public Class AudioPlayer
    'DX DIRECTSOUND ONLY
    Private dxSndDevice As New Microsoft.DirectX.DirectSound.Device
    Private dxSndDeviceIsSet As Boolean = False
    Private dxOwnerHandle As IntPtr
    ''' <summary>
    ''' Highest index AudioObjectCreate may append, so the bank can hold up to dxBuffersMax + 1
    ''' slots.
    ''' </summary>
    Private dxBuffersMax As Integer = 8                          'Maximum number of buffers/objects
    ''' <summary>
    ''' When False, dxFxChainDefaultSet skips every effect and the ParamsGet helpers return
    ''' defaults. The ParamsSet helpers only check the chain index.
    ''' </summary>
    Private dxCanUseEffects As Boolean = False
    Private dxFxChain() As Microsoft.DirectX.DirectSound.EffectDescription = Nothing
    ''' <summary>
    ''' Position of each effect in dxFxChain. -1 means the effect is not in the chain, so its
    ''' ParamsSet fails and its ParamsGet returns defaults.
    ''' </summary>
    Private dxFxChainIndexChorus As Integer = -1
    Private dxFxChainIndexCompressor As Integer = -1
    Private dxFxChainIndexCruncher As Integer = -1
    Private dxFxChainIndexDelay As Integer = -1
    Private dxFxChainIndexEqualizer01 As Integer = -1
    Private dxFxChainIndexEqualizer02 As Integer = -1
    Private dxFxChainIndexEqualizer03 As Integer = -1
    Private dxFxChainIndexEqualizer04 As Integer = -1
    Private dxFxChainIndexEqualizer05 As Integer = -1
    Private dxFxChainIndexEqualizer06 As Integer = -1
    Private dxFxChainIndexEqualizer07 As Integer = -1
    Private dxFxChainIndexEqualizer08 As Integer = -1
    Private dxFxChainIndexEqualizer09 As Integer = -1
    Private dxFxChainIndexEqualizer10 As Integer = -1
    Private dxFxChainIndexFlanger As Integer = -1
    Private dxFxChainIndexReverb As Integer = -1
    Private dxFxChainIndexSuperverb As Integer = -1
    'DX DIRECTSOUND ONLY

    Private AudioObjects() As AudioPlayer.AudioObject

    ''' <summary>
    ''' Makes the shared device when it is Nothing, sets its cooperative level for MainFormHandle and
    ''' builds the effect chain that every new buffer takes, with each effect's place in it. With the
    ''' device already set and no ResetDevice, it just returns True. A bank that was never made is
    ''' left empty, so the first object appended takes slot 0.
    ''' </summary>
    Private Function dxSndDeviceInit(ByVal MainFormHandle As IntPtr, Optional ByVal ResetDevice As Boolean = False) As Boolean
        'Creates the initial DX DirectSound sound device
        On Error GoTo EndWithError
        If Me.dxSndDeviceIsSet And Not (ResetDevice) Then
            dxSndDeviceInit = True
            Exit Function
        End If
        If Me.dxSndDevice Is Nothing Then
            Me.dxSndDevice = New Microsoft.DirectX.DirectSound.Device
        End If
        Me.dxSndDevice.SetCooperativeLevel(MainFormHandle, Microsoft.DirectX.DirectSound.CooperativeLevel.Priority)
        Me.dxOwnerHandle = MainFormHandle

        'Place each supported effect processor in the chain
        Me.dxFxChainIndexChorus = 0
        Me.dxFxChainIndexCompressor = 1
        Me.dxFxChainIndexCruncher = 2
        Me.dxFxChainIndexDelay = 3
        Me.dxFxChainIndexEqualizer01 = 4
        Me.dxFxChainIndexEqualizer02 = 5
        Me.dxFxChainIndexEqualizer03 = 6
        Me.dxFxChainIndexEqualizer04 = 7
        Me.dxFxChainIndexEqualizer05 = 8
        Me.dxFxChainIndexEqualizer06 = 9
        Me.dxFxChainIndexEqualizer07 = 10
        Me.dxFxChainIndexEqualizer08 = 11
        Me.dxFxChainIndexEqualizer09 = 12
        Me.dxFxChainIndexEqualizer10 = 13
        Me.dxFxChainIndexFlanger = 14
        Me.dxFxChainIndexReverb = 15
        Me.dxFxChainIndexSuperverb = 16
        ReDim Me.dxFxChain(Me.dxFxChainIndexSuperverb)
        Me.dxFxChain(Me.dxFxChainIndexChorus).GuidEffect = Microsoft.DirectX.DirectSound.DSoundHelper.StandardChorusGuid
        Me.dxFxChain(Me.dxFxChainIndexCompressor).GuidEffect = Microsoft.DirectX.DirectSound.DSoundHelper.StandardCompressorGuid
        Me.dxFxChain(Me.dxFxChainIndexCruncher).GuidEffect = Microsoft.DirectX.DirectSound.DSoundHelper.StandardDistortionGuid
        Me.dxFxChain(Me.dxFxChainIndexDelay).GuidEffect = Microsoft.DirectX.DirectSound.DSoundHelper.StandardEchoGuid
        For CountX As Integer = Me.dxFxChainIndexEqualizer01 To Me.dxFxChainIndexEqualizer10
            'One parametric equalizer for each of the ten bands
            Me.dxFxChain(CountX).GuidEffect = Microsoft.DirectX.DirectSound.DSoundHelper.StandardParamEqGuid
        Next CountX
        Me.dxFxChain(Me.dxFxChainIndexFlanger).GuidEffect = Microsoft.DirectX.DirectSound.DSoundHelper.StandardFlangerGuid
        Me.dxFxChain(Me.dxFxChainIndexReverb).GuidEffect = Microsoft.DirectX.DirectSound.DSoundHelper.StandardWavesReverbGuid
        Me.dxFxChain(Me.dxFxChainIndexSuperverb).GuidEffect = Microsoft.DirectX.DirectSound.DSoundHelper.StandardInteractive3DLevel2ReverbGuid
        Me.dxCanUseEffects = True
        Me.dxSndDeviceIsSet = True

        If Me.AudioObjects Is Nothing Then
            'An empty bank: UBound is -1 until the first object is appended
            ReDim Me.AudioObjects(-1)
        End If

        dxSndDeviceInit = True
        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndDeviceInit = False
        Exit Function
    End Function

    ''' <summary>
    ''' Disposes the shared device and clears the flags that depend on it. AudioObjectDestroy
    ''' disposes every secondary buffer before calling this. With the device already Nothing, it
    ''' just returns True.
    ''' </summary>
    Private Function dxSndDeviceDeinit() As Boolean
        'Removes the initial DX DirectSound sound device
        On Error GoTo EndWithError
        If Not (Me.dxSndDevice Is Nothing) Then
            Me.dxSndDevice.Dispose()
            Me.dxSndDevice = Nothing
            Me.dxOwnerHandle = Nothing
            Me.dxSndDeviceIsSet = False
            Me.dxCanUseEffects = False
        End If

        dxSndDeviceDeinit = True
        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndDeviceDeinit = False
        Exit Function
    End Function

    ''' <summary>
    ''' Loads WaveFileToLoad into a slot and returns its index, or -1 on any failure, including an
    ''' empty path. The first slot whose buffer is Nothing is taken as the free slot. A preferred
    ''' index above that slot is lowered to it, while a preferred index at or below it is used as
    ''' given, and a buffer already there is destroyed first. When no slot is free, the object is
    ''' always appended at the end. A load that fails empties its slot again.
    ''' </summary>
    Public Function AudioObjectCreate( _
                                      ByVal MainFormHandle As IntPtr, _
                                      Optional ByVal WaveFileToLoad As String = "", _
                                      Optional ByVal PreferredObjectIndex As Integer = -1 _
                                      ) As Integer
        'Initializes and sets the device parameters for the desired sound driver
        Dim CountX As Integer
        Dim CountY As Integer
        Dim AudioObjectIndex As Integer

        AudioObjectIndex = -1
        On Error GoTo EndWithError

        If dxSndDeviceInit(MainFormHandle, False) Then
            'WaveFileToLoad - the full file path to the wave file. If an empty string or no file path is provided, no audio object is created.
            'If a valid file path is provided, then the AudioPlayer can be used in "attached buffer" mode to play audio from whatever wave file
            'is attached to the buffer.
            'PreferredObjectIndex - if an Integer value between 0 and Int32.MaxValue is provided, then the AudioPlayer will attempt to create a new audio object with the desired
            'index. If PreferredObjectIndex is omitted or less than 0 at the time of execution then the next available new audio object buffer index will be used automatically.

            If WaveFileToLoad = "" Then
                'Free buffer mode (playback of audio data stored in RAM) is not available
                AudioObjectCreate = -1
                Exit Function
            End If

            'Attached buffer mode uses a sound buffer that maps directly to a continuous audio data stream from (typically) a wave file stored on some form of
            'non-volatile media which is converted to audio and played by the sound objects. When the sound card is no longer required it is important to
            'unload the sound object's pointer or memory leaks will occur.
            'Default audio object buffer index
            CountX = -1
            'Find the next highest audio object number that is unused
            For CountY = 0 To UBound(Me.AudioObjects)
                ' A Nothing buffer marks a free slot. AudioObjectDestroy leaves a destroyed slot
                ' in that state, so it is reused here.
                If Me.AudioObjects(CountY).WaveBuffer.WaveSecondaryBuffer Is Nothing Then
                    'Set the AudioObjectIndex value to the countdown value only if the ObjectIndex matches a null object
                    CountX = CountY
                    Exit For
                End If
            Next CountY

            ' When no slot is free, CountX is still -1. Any preferred index then drops to -1, and
            ' the branch below appends a new slot.
            If PreferredObjectIndex > CountX Then
                'To prevent an audio object bank from being created with an index higher than the next available unused slot, set the preferred object value to the nearest available value,
                'if it is higher
                PreferredObjectIndex = CountX
            End If
            'Find the next available audio object number if PreferredObjectIndex is unspecified
            If PreferredObjectIndex < 0 Then
                'Preferred index highwater mark - the maximum number of objects/array + 1
                PreferredObjectIndex = UBound(Me.AudioObjects) + 1
                'Test if the new object index exceeds the maximum allowed audio buffers before proceeding
                If PreferredObjectIndex > Me.dxBuffersMax Then
                    ' dxBuffersMax bounds the new index, not the count. With 8, indexes 0 to 8
                    ' (nine slots) can be created, and the next append fails here.
                    GoTo EndWithError
                End If
                'Extend the width of the audio objects bank to accept the preferred object index
                ReDim Preserve Me.AudioObjects(0 To PreferredObjectIndex)
            End If

            'Return the current ordinal index for the selected audio object so we don't get confused :)
            AudioObjectIndex = PreferredObjectIndex
            'Stop and release a buffer that the preferred slot still holds
            If Not (Me.AudioObjectDestroy(AudioObjectIndex)) Then GoTo EndWithError

            CountX = 0

            'Set the indexed object's attributes
            'Attach the full wave file path to the audio object
            Me.AudioObjects(AudioObjectIndex).WaveFilepath = WaveFileToLoad
            'Set the sound buffer "configuration"
            Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveBufferDescription = New Microsoft.DirectX.DirectSound.BufferDescription
            ' Effects, frequency, pan and volume control must be requested when the buffer is
            ' created. DirectSound refuses SetEffects and the Frequency, Pan and Volume setters on
            ' a buffer created without them.
            With Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveBufferDescription
                .ControlEffects = True
                .ControlFrequency = True
                .ControlPan = True
                .ControlVolume = True
            End With
            'Create a new oscillator/waveform/generator
            Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer = _
            New Microsoft.DirectX.DirectSound.SecondaryBuffer( _
            Me.AudioObjects(AudioObjectIndex).WaveFilepath, _
            Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveBufferDescription, _
            Me.dxSndDevice)
            'Add FX effects
            Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer.SetEffects(Me.dxFxChain)
            'Initialize new sound's WaveFormat storage
            Me.AudioObjects(AudioObjectIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
            'Initialize the sound object's generator and settings
            If Me.AudioSettingsReset(AudioObjectIndex) Then
                AudioObjectCreate = AudioObjectIndex
                Exit Function
            End If
        End If

' Any runtime error above also lands here and yields -1, including a failure to create the buffer
' from the file. A slot that was being loaded is emptied, so its buffer is released.
EndWithError:
        On Error GoTo 0
        If AudioObjectIndex >= 0 Then Me.AudioObjectDestroy(AudioObjectIndex)
        AudioObjectCreate = -1
        Exit Function
    End Function

    ''' <summary>
    ''' Returns True without touching the buffer when effects are unavailable or the buffer is
    ''' Nothing. Otherwise every effect needs a chain index, because any ParamsSet whose index is -1
    ''' returns False. That failure then fails AudioSettingsReset and AudioObjectCreate as well.
    ''' </summary>
    Private Function dxFxChainDefaultSet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer) As Boolean
        'Restores all of the supported effect processors with their default values

        Dim FxSettingsChorus As New Microsoft.DirectX.DirectSound.EffectsChorus
        Dim FxSettingsCompressor As New Microsoft.DirectX.DirectSound.EffectsCompressor
        Dim FxSettingsCruncher As New Microsoft.DirectX.DirectSound.EffectsDistortion
        Dim FxSettingsDelay As New Microsoft.DirectX.DirectSound.EffectsEcho
        Dim FxSettingsEqualizer As New Microsoft.DirectX.DirectSound.EffectsParamEq
        Dim FxSettingsFlanger As New Microsoft.DirectX.DirectSound.EffectsFlanger
        Dim FxSettingsReverb As New Microsoft.DirectX.DirectSound.EffectsWavesReverb
        Dim FxSettingsSuperverb As New Microsoft.DirectX.DirectSound.EffectsInteractive3DLevel2Reverb

        On Error GoTo EndWithError
        If Not (Me.dxCanUseEffects) Then
            dxFxChainDefaultSet = True
            Exit Function
        End If

        'Sets the digital signal processing effects to their default value
        If Not (DirectSoundBuffer Is Nothing) Then
            'Reset the Chorus effects processor
            If Not (dxFxChorusParamsSet(DirectSoundBuffer, FxSettingsChorus, True)) Then GoTo EndWithError
            'Reset the Compressor effects processor
            If Not (dxFxCompressorParamsSet(DirectSoundBuffer, FxSettingsCompressor, True)) Then GoTo EndWithError
            'Reset the Cruncher effects processor
            If Not (dxFxCruncherParamsSet(DirectSoundBuffer, FxSettingsCruncher, True)) Then GoTo EndWithError
            'Reset the Delay effects processor
            If Not (dxFxDelayParamsSet(DirectSoundBuffer, FxSettingsDelay, True)) Then GoTo EndWithError
            'Reset each of the Equalizer effects processors
            If Not (dxFxEqualizerParamsSet(DirectSoundBuffer, FxSettingsEqualizer, AudioFxEqualizerBand.EqBand01, True)) Then GoTo EndWithError
            ' FxSettingsEqualizer is passed by value. With ResetParameters True, each call
            ' replaces its local copy with what dxFxEqualizerParamsGet returns for that band.
            If Not (dxFxEqualizerParamsSet(DirectSoundBuffer, FxSettingsEqualizer, AudioFxEqualizerBand.EqBand02, True)) Then GoTo EndWithError
            If Not (dxFxEqualizerParamsSet(DirectSoundBuffer, FxSettingsEqualizer, AudioFxEqualizerBand.EqBand03, True)) Then GoTo EndWithError
            If Not (dxFxEqualizerParamsSet(DirectSoundBuffer, FxSettingsEqualizer, AudioFxEqualizerBand.EqBand04, True)) Then GoTo EndWithError
            If Not (dxFxEqualizerParamsSet(DirectSoundBuffer, FxSettingsEqualizer, AudioFxEqualizerBand.EqBand05, True)) Then GoTo EndWithError
            If Not (dxFxEqualizerParamsSet(DirectSoundBuffer, FxSettingsEqualizer, AudioFxEqualizerBand.EqBand06, True)) Then GoTo EndWithError
            If Not (dxFxEqualizerParamsSet(DirectSoundBuffer, FxSettingsEqualizer, AudioFxEqualizerBand.EqBand07, True)) Then GoTo EndWithError
            If Not (dxFxEqualizerParamsSet(DirectSoundBuffer, FxSettingsEqualizer, AudioFxEqualizerBand.EqBand08, True)) Then GoTo EndWithError
            If Not (dxFxEqualizerParamsSet(DirectSoundBuffer, FxSettingsEqualizer, AudioFxEqualizerBand.EqBand09, True)) Then GoTo EndWithError
            If Not (dxFxEqualizerParamsSet(DirectSoundBuffer, FxSettingsEqualizer, AudioFxEqualizerBand.EqBand10, True)) Then GoTo EndWithError
            'Reset the Flanger effects processor
            If Not (dxFxFlangerParamsSet(DirectSoundBuffer, FxSettingsFlanger, True)) Then GoTo EndWithError
            'Reset the Reverb effects processor
            If Not (dxFxReverbParamsSet(DirectSoundBuffer, FxSettingsReverb, True)) Then GoTo EndWithError
            'Reset the Superverb effects processor
            If Not (dxFxSuperverbParamsSet(DirectSoundBuffer, FxSettingsSuperverb, True)) Then GoTo EndWithError
        End If
        'Exit if nothing
        dxFxChainDefaultSet = True
        Exit Function
EndWithError:
        On Error GoTo 0
        dxFxChainDefaultSet = False
        Exit Function
    End Function

    ''' <summary>
    ''' Rebuilds the format from the live buffer on every call, so WaveSpeed follows any frequency
    ''' change. For example, 16-bit stereo at 44100 Hz averages 176400 bytes per second, so a
    ''' 1764000-byte buffer lasts 10 s, or 441000 samples. A Nothing or zero-length buffer takes the
    ''' error path, which sets all sizes to 0 and speed 1 with limits 1 to 1.
    ''' </summary>
    Private Function dxSndFormatGet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer) As AudioPlayer.AudioFormat
        'Gets the specific currently selected audio object's format structure describing the current wave/sound file format
        Dim FxCurrentSpeed As AudioPlayer.AudioSpeed

        On Error GoTo EndWithError
        FxCurrentSpeed = dxSndSpeedGet(DirectSoundBuffer)
        If Not (DirectSoundBuffer Is Nothing) Then            'Return with the full wave specifications if there is a selected wave attached to the audio object ("dumb buffer")
            'Get the bit rate
            dxSndFormatGet.WaveBitrate = DirectSoundBuffer.Format.BitsPerSample
            'Get the number of channels
            dxSndFormatGet.WaveChannels = DirectSoundBuffer.Format.Channels
            'Get the duration in bytes
            dxSndFormatGet.WaveDuration.WaveDurationBytes = DirectSoundBuffer.Caps.BufferBytes
            ' Samples are derived from seconds times the sample rate, so they count frames per
            ' channel, not single-channel samples.
            If dxSndFormatGet.WaveDuration.WaveDurationBytes > 0 Then
                'Get the duration in seconds
                dxSndFormatGet.WaveDuration.WaveDurationSeconds = _
                dxSndFormatGet.WaveDuration.WaveDurationBytes / DirectSoundBuffer.Format.AverageBytesPerSecond
                'Get the duration in samples
                dxSndFormatGet.WaveDuration.WaveDurationSamples = _
                CInt(Math.Round(dxSndFormatGet.WaveDuration.WaveDurationSeconds * DirectSoundBuffer.Format.SamplesPerSecond))
                'Get the sample rate
                dxSndFormatGet.WaveSamplerate = DirectSoundBuffer.Format.SamplesPerSecond
                'Export the current speed limiters
                dxSndFormatGet.WaveSpeed.WaveSpeedMaximum = FxCurrentSpeed.WaveSpeedMaximum
                dxSndFormatGet.WaveSpeed.WaveSpeedMinimum = FxCurrentSpeed.WaveSpeedMinimum
                dxSndFormatGet.WaveSpeed.WaveSpeedValue = FxCurrentSpeed.WaveSpeedValue

            Else : GoTo EndWithError
            End If
        Else : GoTo EndWithError
        End If

        Exit Function
EndWithError:
        On Error GoTo 0
        With dxSndFormatGet
            .WaveBitrate = Nothing
            .WaveChannels = Nothing
            .WaveDuration.WaveDurationBytes = Nothing
            .WaveDuration.WaveDurationSamples = Nothing
            .WaveDuration.WaveDurationSeconds = Nothing
            .WaveSamplerate = Nothing
            .WaveSpeed.WaveSpeedMaximum = 1
            .WaveSpeed.WaveSpeedMinimum = 1
            .WaveSpeed.WaveSpeedValue = 1
        End With
        Exit Function
    End Function

    Public Function AudioDurationGetBytes( _
                                            Optional ByVal AudioObjectIndex As Integer = -1 _
                                            ) As Integer
        'Get the duration of the current loaded wave file in bytes
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.

        On Error GoTo EndWithError
        'Test if wave file is loaded
        If AudioObjectIndex > UBound(Me.AudioObjects) Then AudioObjectIndex = UBound(Me.AudioObjects)
        ' Both out-of-range cases resolve to the top slot, so a getter reads one object. The
        ' setters treat a negative index as every slot instead.
        If AudioObjectIndex < 0 Then AudioObjectIndex = UBound(Me.AudioObjects)

        ' Refreshes the stored format first. For an empty slot this zeroes it, and the getter
        ' returns 0.
        Me.AudioObjects(AudioObjectIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        AudioDurationGetBytes = Me.AudioObjects(AudioObjectIndex).WaveFormat.WaveDuration.WaveDurationBytes
        Exit Function

EndWithError:
        On Error GoTo 0
        AudioDurationGetBytes = Nothing
        Exit Function
    End Function

    Public Function AudioDurationGetSamples( _
                                            Optional ByVal AudioObjectIndex As Integer = -1 _
                                            ) As Integer
        'Get the duration of the current loaded wave file in samples
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.

        On Error GoTo EndWithError
        'Test if wave file is loaded
        If AudioObjectIndex > UBound(Me.AudioObjects) Then AudioObjectIndex = UBound(Me.AudioObjects)
        If AudioObjectIndex < 0 Then AudioObjectIndex = UBound(Me.AudioObjects)

        Me.AudioObjects(AudioObjectIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        AudioDurationGetSamples = Me.AudioObjects(AudioObjectIndex).WaveFormat.WaveDuration.WaveDurationSamples
        Exit Function

EndWithError:
        On Error GoTo 0
        AudioDurationGetSamples = Nothing
        Exit Function
    End Function

    Public Function AudioDurationGetSeconds( _
                                            Optional ByVal AudioObjectIndex As Integer = -1 _
                                            ) As Double
        'Get the duration of the current loaded wave file in seconds
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.

        On Error GoTo EndWithError
        'Test if wave file is loaded
        If AudioObjectIndex > UBound(Me.AudioObjects) Then AudioObjectIndex = UBound(Me.AudioObjects)
        If AudioObjectIndex < 0 Then AudioObjectIndex = UBound(Me.AudioObjects)

        Me.AudioObjects(AudioObjectIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        AudioDurationGetSeconds = Me.AudioObjects(AudioObjectIndex).WaveFormat.WaveDuration.WaveDurationSeconds
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioDurationGetSeconds = Nothing
        Exit Function
    End Function

    ''' <summary>
    ''' Applies volume 0.25 (-1200 units), centre pan, speed 1 and the effect defaults. Empty slots
    ''' pass, because each helper returns True for a Nothing buffer.
    ''' </summary>
    Public Function AudioSettingsReset( _
                                      Optional ByVal AudioObjectIndex As Integer = -1 _
                                      ) As Boolean
        'Resets all of the sound effects, pan and other PROPERTIES of the audio player to default
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.

        On Error GoTo EndWithError
        Dim CountX As Integer
        Dim CountY As Integer
        Dim CountHighIndex As Integer
        CountHighIndex = UBound(Me.AudioObjects)
        'Set the search bounds to the values specified
        CountX = 0
        CountY = CountHighIndex
        ' A negative index resets every slot; an index past the top resets only the top slot.
        If AudioObjectIndex >= 0 Then
            If AudioObjectIndex <= CountHighIndex Then
                'Search only the specified object
                CountX = AudioObjectIndex
                CountY = AudioObjectIndex
            Else
                'Search only the last object
                CountX = CountHighIndex
                CountY = CountHighIndex
            End If
        End If

        'Set all of the settings to default (I insist :) 
        For CountHighIndex = CountX To CountY
            'Sets the output volume of the attached wave/sound
            If Not (Me.AudioSettingsVolumeSet(CountHighIndex, 0.25)) Then
                GoTo EndWithError
            End If
            'Pans to the exact center of the output devices
            If Not (Me.AudioSettingsPanoramaSet(CountHighIndex, 0)) Then
                GoTo EndWithError
            End If
            'Set the pitch/speed multiplier to the attached wave/sound
            If Not (Me.AudioSettingsSpeedSet(CountHighIndex, 1, False)) Then
                GoTo EndWithError
            End If
            'Resets the output sound's effects to the defaults
            If Not (Me.dxFxChainDefaultSet(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer)) Then
                GoTo EndWithError
            End If
        Next CountHighIndex

        AudioSettingsReset = True
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioSettingsReset = False
        Exit Function
    End Function

    ''' <summary>
    ''' A negative index destroys every slot, shrinks the bank to one empty slot and releases the
    ''' device. Any other index only empties that slot, or the top slot if the index is too high.
    ''' The bank size is kept, so the indexes of the remaining objects stay valid.
    ''' </summary>
    Public Function AudioObjectDestroy( _
                                        Optional ByVal AudioObjectIndex As Integer = -1 _
                                       ) As Boolean
        'Removes the selected audio object from the bank of available output devices
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.

        On Error Resume Next
        ' Errors in this method are resumed rather than trapped, so a runtime error in one step
        ' does not end the loop. A failed stop or reset still lets the buffer and the device be
        ' released, and then leads to EndWithError.
        Dim StepFailed As Boolean
        Dim CountX As Integer
        Dim CountY As Integer
        Dim CountHighIndex As Integer
        CountHighIndex = UBound(Me.AudioObjects)
        'Default values
        CountX = 0
        CountY = CountHighIndex
        ' A negative index covers every slot; an index past the top covers only the top slot.
        If AudioObjectIndex >= 0 Then
            If AudioObjectIndex <= CountHighIndex Then
                'Unload the desired object
                CountX = AudioObjectIndex
                CountY = AudioObjectIndex
            Else
                'Unload the last object
                CountX = CountHighIndex
                CountY = CountHighIndex
            End If
        End If

        For CountHighIndex = CountX To CountY
            'Stop playing the audio sound first
            If Not (Me.AudioTransportStop(CountHighIndex)) Then StepFailed = True
            If Not (Me.AudioSettingsReset(CountHighIndex)) Then StepFailed = True
            ' The buffer is disposed before its reference is cleared, so its resources are
            ' released now rather than at collection. The slot then reads as free to
            ' AudioObjectCreate.
            If Not (Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer Is Nothing) Then
                Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer.Dispose()
                Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer = Nothing
            End If
            'Initialize the new sound's WaveFormat storage at the lasts possibly possible point before clearing the values
            Me.AudioObjects(CountHighIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer)
            'Clear the object's strings
            Me.AudioObjects(CountHighIndex).WaveFilepath = ""
        Next CountHighIndex

        'If we are removing one object and the other objects still remain, then we don't want to remove the sound device
        If AudioObjectIndex < 0 Then
            ' ReDim without Preserve replaces the array with one default slot 0 whose buffer is
            ' Nothing. Every buffer has already been disposed in the loop above before the device
            ' goes.
            ReDim Me.AudioObjects(0)
            'Removes the initial DX DirectSound sound device
            If Not (Me.dxSndDeviceDeinit()) Then
                GoTo EndWithError
            End If
        End If

        If StepFailed Then GoTo EndWithError
        AudioObjectDestroy = True
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioObjectDestroy = False
        Exit Function
    End Function

    ''' <summary>
    ''' Reads one object only; a negative or too-high index means the top slot. An empty slot
    ''' reports False.
    ''' </summary>
    Public Function AudioStatusIsPlaying( _
                                         Optional ByVal AudioObjectIndex As Integer = -1 _
                                         ) As Boolean
        'Test if the selected objects are currently playing
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.

        On Error GoTo EndWithError
        'Test if audio device is loaded
        If AudioObjectIndex > UBound(Me.AudioObjects) Then AudioObjectIndex = UBound(Me.AudioObjects)
        If AudioObjectIndex < 0 Then AudioObjectIndex = UBound(Me.AudioObjects)

        Me.AudioObjects(AudioObjectIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        'Detect whether the player is currently authorized to play sound without being previously authorized to pause or stop
        AudioStatusIsPlaying = dxSndIsPlaying(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)

        Exit Function
EndWithError:
        On Error GoTo 0
        AudioStatusIsPlaying = False
        Exit Function
    End Function

    Private Function dxSndIsPlaying(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer) As Boolean
        'Detect whether the player is currently authorized to play sound without being previously authorized to pause or stop
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            dxSndIsPlaying = DirectSoundBuffer.Status.Playing
        Else
            'If the buffer is not connected we need to halt.
            GoTo EndWithError
        End If
        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndIsPlaying = False
        Exit Function
    End Function

    ''' <summary>
    ''' Reads one object only, the top slot for a negative or too-high index. An empty slot reports
    ''' False.
    ''' </summary>
    Public Function AudioStatusIsLoopEnabled( _
                                             Optional ByVal AudioObjectIndex As Integer = -1 _
                                             ) As Boolean
        'Test if the selected objects currently have loop enabled
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.

        On Error GoTo EndWithError
        'Test if audio device is loaded
        If AudioObjectIndex > UBound(Me.AudioObjects) Then AudioObjectIndex = UBound(Me.AudioObjects)
        If AudioObjectIndex < 0 Then AudioObjectIndex = UBound(Me.AudioObjects)

        Me.AudioObjects(AudioObjectIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        'Return the current state of the sound's loop status
        AudioStatusIsLoopEnabled = dxSndIsLoopEnabled(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)

        Exit Function
EndWithError:
        On Error GoTo 0
        AudioStatusIsLoopEnabled = False
        Exit Function
    End Function

    Private Function dxSndIsLoopEnabled(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer) As Boolean
        'Repeat playback of the loaded sound after it stops
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            dxSndIsLoopEnabled = DirectSoundBuffer.Status.Looping
        Else
            GoTo EndWithError
        End If
        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndIsLoopEnabled = False
        Exit Function
    End Function

    ''' <summary>
    ''' Reads one object only, the top slot for a negative or too-high index. An empty slot reports
    ''' False.
    ''' </summary>
    Public Function AudioStatusIsPaused( _
                                        Optional ByVal AudioObjectIndex As Integer = -1 _
                                        ) As Boolean
        'Test if the selected objects are currently paused
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.

        On Error GoTo EndWithError
        'Test if audio device is loaded
        If AudioObjectIndex > UBound(Me.AudioObjects) Then AudioObjectIndex = UBound(Me.AudioObjects)
        If AudioObjectIndex < 0 Then AudioObjectIndex = UBound(Me.AudioObjects)

        Me.AudioObjects(AudioObjectIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        AudioStatusIsPaused = dxSndIsPaused(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)

        Exit Function
EndWithError:
        On Error GoTo 0
        AudioStatusIsPaused = False
        Exit Function
    End Function

    ''' <summary>
    ''' Paused means not playing with the cursor past byte 0. A pause taken exactly at byte 0
    ''' therefore reads as stopped. A Nothing buffer is not paused.
    ''' </summary>
    Private Function dxSndIsPaused(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer) As Boolean
        'Detect whether the player is currently paused
        Dim FxCurrentPosition As AudioPlayer.AudioPosition

        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            'The audio buffer is currently playing so it is not paused
            If DirectSoundBuffer.Status.Playing Then
                GoTo EndWithError
            End If
            'Get the current play position from the opened stream
            FxCurrentPosition = dxSndPositionGet(DirectSoundBuffer)
            If FxCurrentPosition.WavePositionBytes <= 0 Then
                GoTo EndWithError
            End If
        Else : GoTo EndWithError
        End If
        dxSndIsPaused = True
        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndIsPaused = False
        Exit Function
    End Function

    ''' <summary>
    ''' Reads one object only, the top slot for a negative or too-high index. An empty slot reports
    ''' False.
    ''' </summary>
    Public Function AudioStatusIsStopped( _
                                         Optional ByVal AudioObjectIndex As Integer = -1 _
                                         ) As Boolean
        'Test if the selected objects are currently stopped
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.

        On Error GoTo EndWithError
        'Test if audio device is loaded
        If AudioObjectIndex > UBound(Me.AudioObjects) Then AudioObjectIndex = UBound(Me.AudioObjects)
        If AudioObjectIndex < 0 Then AudioObjectIndex = UBound(Me.AudioObjects)

        Me.AudioObjects(AudioObjectIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        AudioStatusIsStopped = dxSndIsStopped(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)

        Exit Function
EndWithError:
        On Error GoTo 0
        AudioStatusIsStopped = False
        Exit Function
    End Function

    ''' <summary>
    ''' Idle buffer with the cursor at 0. A Nothing buffer and any runtime error both report True.
    ''' </summary>
    Private Function dxSndIsStopped(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer) As Boolean
        'Detect whether the player is currently stopped/inert
        Dim FxCurrentPosition As AudioPlayer.AudioPosition

        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            'The audio buffer is currently playing so it is not stopped
            If DirectSoundBuffer.Status.Playing Then
                dxSndIsStopped = False
                Exit Function
            End If
            'The audio buffer's play position is not at zero thus it is not inert
            FxCurrentPosition = dxSndPositionGet(DirectSoundBuffer)
            If FxCurrentPosition.WavePositionBytes > 0 Then
                dxSndIsStopped = False
                Exit Function
            End If
        End If
        dxSndIsStopped = True
        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndIsStopped = True
        Exit Function
    End Function

    ''' <summary>
    ''' Reads one object only, the top slot for a negative or too-high index; an empty slot gives 0.
    ''' </summary>
    Public Function AudioPositionGetBytes( _
                                          Optional ByVal AudioObjectIndex As Integer = -1 _
                                          ) As Integer
        'Get the current position of the loaded wave file in bytes
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.

        Dim FxCurrentPosition As AudioPlayer.AudioPosition

        On Error GoTo EndWithError
        'Test if audio device is loaded
        If AudioObjectIndex > UBound(Me.AudioObjects) Then AudioObjectIndex = UBound(Me.AudioObjects)
        If AudioObjectIndex < 0 Then AudioObjectIndex = UBound(Me.AudioObjects)

        Me.AudioObjects(AudioObjectIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        FxCurrentPosition = dxSndPositionGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        AudioPositionGetBytes = FxCurrentPosition.WavePositionBytes
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioPositionGetBytes = Nothing
        Exit Function
    End Function

    ''' <summary>
    ''' The result is a fraction from 0 to 1, not 0 to 100; an empty slot gives 0.
    ''' </summary>
    Public Function AudioPositionGetPercent( _
                                            Optional ByVal AudioObjectIndex As Integer = -1 _
                                            ) As Double
        'Get the current position of the loaded wave file as a percentage
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.

        Dim FxCurrentPosition As AudioPlayer.AudioPosition

        On Error GoTo EndWithError
        'Test if audio device is loaded
        If AudioObjectIndex > UBound(Me.AudioObjects) Then AudioObjectIndex = UBound(Me.AudioObjects)
        If AudioObjectIndex < 0 Then AudioObjectIndex = UBound(Me.AudioObjects)

        Me.AudioObjects(AudioObjectIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        FxCurrentPosition = dxSndPositionGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        AudioPositionGetPercent = FxCurrentPosition.WavePositionPercent
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioPositionGetPercent = Nothing
        Exit Function
    End Function

    Public Function AudioPositionGetSamples( _
                                            Optional ByVal AudioObjectIndex As Integer = -1 _
                                            ) As Integer
        'Get the current position of the loaded wave file in samples
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.

        Dim FxCurrentPosition As AudioPlayer.AudioPosition

        On Error GoTo EndWithError
        'Test if audio device is loaded
        If AudioObjectIndex > UBound(Me.AudioObjects) Then AudioObjectIndex = UBound(Me.AudioObjects)
        If AudioObjectIndex < 0 Then AudioObjectIndex = UBound(Me.AudioObjects)

        Me.AudioObjects(AudioObjectIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        FxCurrentPosition = dxSndPositionGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        AudioPositionGetSamples = FxCurrentPosition.WavePositionSamples
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioPositionGetSamples = Nothing
        Exit Function
    End Function

    Public Function AudioPositionGetSeconds( _
                                            Optional ByVal AudioObjectIndex As Integer = -1 _
                                            ) As Double
        'Get the current position of the loaded wave file in seconds
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.

        Dim FxCurrentPosition As AudioPlayer.AudioPosition

        On Error GoTo EndWithError
        'Test if audio device is loaded
        If AudioObjectIndex > UBound(Me.AudioObjects) Then AudioObjectIndex = UBound(Me.AudioObjects)
        If AudioObjectIndex < 0 Then AudioObjectIndex = UBound(Me.AudioObjects)

        Me.AudioObjects(AudioObjectIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        FxCurrentPosition = dxSndPositionGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        AudioPositionGetSeconds = FxCurrentPosition.WavePositionSeconds
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioPositionGetSeconds = Nothing
        Exit Function
    End Function

    ''' <summary>
    ''' Seeks each selected object through dxSndPositionSet, which clamps and aligns the cursor.
    ''' </summary>
    Public Function AudioPositionSet( _
                                    Optional ByVal AudioObjectIndex As Integer = -1, _
                                    Optional ByVal NewPositionPercent As Double = 0 _
                                    ) As Boolean
        'Set the current position of the loaded wave file
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.
        'NewPositionPercent is a value between 0 and 1 that the desired current file position should be set to.

        On Error GoTo EndWithError
        Dim CountX As Integer
        Dim CountY As Integer
        Dim CountHighIndex As Integer
        CountHighIndex = UBound(Me.AudioObjects)
        'Set the search bounds to the values specified
        CountX = 0
        CountY = CountHighIndex
        ' A negative index seeks every slot; an index past the top seeks only the top slot.
        If AudioObjectIndex >= 0 Then
            If AudioObjectIndex <= CountHighIndex Then
                'Search only the specified object
                CountX = AudioObjectIndex
                CountY = AudioObjectIndex
            Else
                'Search only the last object
                CountX = CountHighIndex
                CountY = CountHighIndex
            End If
        End If

        For CountHighIndex = CountX To CountY
            'Set the new current position in the media
            Me.AudioObjects(CountHighIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer)
            If Not (dxSndPositionSet(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer, NewPositionPercent)) Then GoTo EndWithError
            ' The requested fraction is stored as given, before clamping, so 1.5 is stored even
            ' though the cursor stops at the end.
            Me.AudioObjects(CountHighIndex).WaveSettings.WavePosition.WavePositionPercent = NewPositionPercent
        Next CountHighIndex

        AudioPositionSet = True
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioPositionSet = False
        Exit Function
    End Function

    ''' <summary>
    ''' Percent is the play cursor over the buffer length, as a fraction from 0 to 1, and samples
    ''' and seconds are scaled from it. A cursor at 882000 of 1764000 bytes gives 0.5, 220500 of
    ''' 441000 samples and 5 of 10 s. A Nothing buffer returns all zeros.
    ''' </summary>
    Private Function dxSndPositionGet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer) As AudioPlayer.AudioPosition
        'Gets a value that indicates the current position of the play cursor in the sound buffer.
        Dim FxCurrentFormat As AudioPlayer.AudioFormat

        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            FxCurrentFormat = dxSndFormatGet(DirectSoundBuffer)
            dxSndPositionGet.WavePositionBytes = DirectSoundBuffer.PlayPosition
            dxSndPositionGet.WavePositionPercent = dxSndPositionGet.WavePositionBytes / FxCurrentFormat.WaveDuration.WaveDurationBytes
            dxSndPositionGet.WavePositionSamples = CInt(Math.Round(dxSndPositionGet.WavePositionPercent * FxCurrentFormat.WaveDuration.WaveDurationSamples))
            dxSndPositionGet.WavePositionSeconds = dxSndPositionGet.WavePositionPercent * FxCurrentFormat.WaveDuration.WaveDurationSeconds
        Else
            GoTo EndWithError
        End If
        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndPositionGet.WavePositionBytes = Nothing
        dxSndPositionGet.WavePositionPercent = Nothing
        dxSndPositionGet.WavePositionSamples = Nothing
        dxSndPositionGet.WavePositionSeconds = Nothing
        Exit Function
    End Function

    ''' <summary>
    ''' Clamps the fraction to 0..1, rounds the byte offset to the nearest multiple of 96 and keeps
    ''' it below the buffer length. 96 divides evenly by frame sizes of 1, 2, 3, 4, 6 and 8 bytes.
    ''' For example, 0.5 of 1000000 bytes is 500000, which is 5208.33 blocks of 96, rounded to 5208,
    ''' giving 499968. A Nothing buffer is a no-op that returns True.
    ''' </summary>
    Private Function dxSndPositionSet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, Optional ByVal NewPositionPercent As Double = 0) As Boolean
        'Sets the play cursor to the specified value NewPositionPercent between 0 and 1
        Dim AudioBytesPosition As Integer
        Dim FxCurrentFormat As AudioPlayer.AudioFormat

        AudioBytesPosition = 0

        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            'Set the max and min bounds
            If NewPositionPercent < 0 Then NewPositionPercent = 0
            If NewPositionPercent > 1 Then NewPositionPercent = 1
            'Validate seek position against the song length/size/duration
            FxCurrentFormat = dxSndFormatGet(DirectSoundBuffer)
            ' A zero-length buffer has no position to seek to and returns False.
            If FxCurrentFormat.WaveDuration.WaveDurationBytes <= 0 Then
                GoTo EndWithError
            Else
                'Round the byte position to a multiple of 96 bytes so that it lands on a sample boundary for the common formats
                AudioBytesPosition = CInt(Math.Round(NewPositionPercent * FxCurrentFormat.WaveDuration.WaveDurationBytes / 96, 0) * 96)
                If AudioBytesPosition < 0 Then AudioBytesPosition = 0
                ' Rounding can land on or past the end. For example, 1.0 of a 1764000-byte buffer
                ' rounds to 1764000 and is set to 1763999.
                If AudioBytesPosition > (FxCurrentFormat.WaveDuration.WaveDurationBytes - 1) Then AudioBytesPosition = FxCurrentFormat.WaveDuration.WaveDurationBytes - 1
                'Set the position in the object to the desired value
                DirectSoundBuffer.SetCurrentPosition(AudioBytesPosition)
            End If
        End If
        dxSndPositionSet = True
        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndPositionSet = False
        Exit Function
    End Function

    Public Function AudioSettingsVolumeGet( _
                                           Optional ByVal AudioObjectIndex As Integer = -1 _
                                           ) As Double
        'Get the current output volume for the loaded wave file
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.

        On Error GoTo EndWithError
        'Test if audio device is loaded
        If AudioObjectIndex > UBound(Me.AudioObjects) Then AudioObjectIndex = UBound(Me.AudioObjects)
        If AudioObjectIndex < 0 Then AudioObjectIndex = UBound(Me.AudioObjects)

        Me.AudioObjects(AudioObjectIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        Me.AudioObjects(AudioObjectIndex).WaveSettings.WaveVolume = dxSndVolumeGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        AudioSettingsVolumeGet = Me.AudioObjects(AudioObjectIndex).WaveSettings.WaveVolume
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioSettingsVolumeGet = 0
        Exit Function
    End Function

    ''' <summary>
    ''' NewVolumeLevel is a 0 to 1 fraction converted by dxMathPercentToVolume; values outside it
    ''' are clamped by that conversion.
    ''' </summary>
    Public Function AudioSettingsVolumeSet( _
                                          Optional ByVal AudioObjectIndex As Integer = -1, _
                                          Optional ByVal NewVolumeLevel As Double = 0.25 _
                                           ) As Boolean
        'Set the current output volume for the loaded wave file
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.
        'NewVolumeLevel is a value between 0 and 1 that the desired current output volume should be set to.

        On Error GoTo EndWithError
        Dim CountX As Integer
        Dim CountY As Integer
        Dim CountHighIndex As Integer
        CountHighIndex = UBound(Me.AudioObjects)
        'Set the search bounds to the values specified
        CountX = 0
        CountY = CountHighIndex
        ' A negative index sets every slot; an index past the top sets only the top slot.
        If AudioObjectIndex >= 0 Then
            If AudioObjectIndex <= CountHighIndex Then
                'Search only the specified object
                CountX = AudioObjectIndex
                CountY = AudioObjectIndex
            Else
                'Search only the last object
                CountX = CountHighIndex
                CountY = CountHighIndex
            End If
        End If

        For CountHighIndex = CountX To CountY
            'Set the dB level of the device
            Me.AudioObjects(CountHighIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer)
            If Not (dxSndVolumeSet(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer, NewVolumeLevel)) Then GoTo EndWithError
            ' The stored level is read back from the buffer instead of copied from NewVolumeLevel,
            ' so it holds the value after conversion. For example, 2 is stored as 1, and an empty
            ' slot stores 0.
            Me.AudioObjects(CountHighIndex).WaveSettings.WaveVolume = dxSndVolumeGet(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer)
        Next CountHighIndex

        AudioSettingsVolumeSet = True
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioSettingsVolumeSet = False
        Exit Function
    End Function

    Private Function dxSndVolumeGet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer) As Double
        'Gets the gain/volume level of the specified channel
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            dxSndVolumeGet = dxMathVolumeToPercent(DirectSoundBuffer.Volume)
        Else
            GoTo EndWithError
        End If
        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndVolumeGet = 0
        Exit Function
    End Function

    ''' <summary>
    ''' Reads the property back and fails if it differs from what was written. A Nothing buffer is a
    ''' no-op that returns True.
    ''' </summary>
    Private Function dxSndVolumeSet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, Optional ByVal NewLevel As Double = 0.5) As Boolean
        'Sets the hardware gain/volume level of the specified channel
        Dim CalculatedVolume As Integer

        On Error GoTo EndWithError
        'Set the hardware gain/volume level of the specified channel
        If Not (DirectSoundBuffer Is Nothing) Then
            CalculatedVolume = dxMathPercentToVolume(NewLevel)
            DirectSoundBuffer.Volume = CalculatedVolume
            If DirectSoundBuffer.Volume <> CalculatedVolume Then GoTo EndWithError
        End If
        dxSndVolumeSet = True
        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndVolumeSet = False
        Exit Function
    End Function

    Public Function AudioSettingsPanoramaGet( _
                                             Optional ByVal AudioObjectIndex As Integer = -1 _
                                             ) As Double
        'Get the current output panorama for the loaded wave file
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.

        On Error GoTo EndWithError
        'Test if audio device is loaded
        If AudioObjectIndex > UBound(Me.AudioObjects) Then AudioObjectIndex = UBound(Me.AudioObjects)
        If AudioObjectIndex < 0 Then AudioObjectIndex = UBound(Me.AudioObjects)

        Me.AudioObjects(AudioObjectIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        Me.AudioObjects(AudioObjectIndex).WaveSettings.WavePanorama = dxSndPanoramaGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        AudioSettingsPanoramaGet = Me.AudioObjects(AudioObjectIndex).WaveSettings.WavePanorama
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioSettingsPanoramaGet = 0
        Exit Function
    End Function

    Public Function AudioSettingsPanoramaSet( _
                                          Optional ByVal AudioObjectIndex As Integer = -1, _
                                          Optional ByVal NewPanoramaLevel As Double = 0 _
                                           ) As Boolean
        'Set the current output panorama for the loaded wave file
        'AudioObjectIndex is an Integer value between 0 and the maximum number of active audio objects 
        'which indicates which of the available audio objects/buffers should be selected for the desired command execution. 
        'If AudioObjectIndex is not provided or specifies an AudioObject that does not exist yet, then the most recently 
        'active Audio Object will be selected.
        'NewPanoramaLevel is a value between -1 and 1 that the desired current output panorama should be set to.

        On Error GoTo EndWithError
        Dim CountX As Integer
        Dim CountY As Integer
        Dim CountHighIndex As Integer
        CountHighIndex = UBound(Me.AudioObjects)
        'Set the search bounds to the values specified
        CountX = 0
        CountY = CountHighIndex
        ' A negative index sets every slot; an index past the top sets only the top slot.
        If AudioObjectIndex >= 0 Then
            If AudioObjectIndex <= CountHighIndex Then
                'Search only the specified object
                CountX = AudioObjectIndex
                CountY = AudioObjectIndex
            Else
                'Search only the last object
                CountX = CountHighIndex
                CountY = CountHighIndex
            End If
        End If

        For CountHighIndex = CountX To CountY
            'Set the pan level of the device
            Me.AudioObjects(CountHighIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer)
            If Not (dxSndPanoramaSet(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer, NewPanoramaLevel)) Then GoTo EndWithError
            ' As with volume, the stored pan is read back from the buffer, so it holds the value
            ' after conversion and clamping.
            Me.AudioObjects(CountHighIndex).WaveSettings.WavePanorama = dxSndPanoramaGet(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer)
        Next CountHighIndex

        AudioSettingsPanoramaSet = True
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioSettingsPanoramaSet = False
        Exit Function
    End Function

    Private Function dxSndPanoramaGet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer) As Double
        'Gets the current panorama of the buffer
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            dxSndPanoramaGet = dxMathPanoramaToPercent(DirectSoundBuffer.Pan)
        Else
            GoTo EndWithError
        End If
        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndPanoramaGet = 0
        Exit Function
    End Function

    ''' <summary>
    ''' Reads the property back and fails if it differs from what was written. A Nothing buffer is a
    ''' no-op that returns True.
    ''' </summary>
    Private Function dxSndPanoramaSet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, Optional ByVal NewLevel As Double = 0) As Boolean
        'Controls how much of the input signal is output to each channel. Use this property to create effects such as sounds that pan from left to right across a listener.
        Dim CalculatedPan As Integer

        On Error GoTo EndWithError
        'Set the hardware pan level of the specified channel
        If Not (DirectSoundBuffer Is Nothing) Then
            CalculatedPan = dxMathPercentToPanorama(NewLevel)
            DirectSoundBuffer.Pan = CalculatedPan
            If DirectSoundBuffer.Pan <> CalculatedPan Then GoTo EndWithError
        End If
        dxSndPanoramaSet = True
        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndPanoramaSet = False
        Exit Function
    End Function

    ''' <summary>
    ''' Treats DirectSound volume as hundredths of a decibel, and every -6 dB halves the returned
    ''' fraction. So -600 gives 0.5, -1200 gives 0.25 and 0 gives 1. Anything at or below -9600 (-96
    ''' dB) returns 0, which matches the lower cutoff in dxMathPercentToVolume.
    ''' </summary>
    Private Function dxMathVolumeToPercent( _
                                          Optional ByVal DirectSoundUnits As Integer = -10000 _
                                           ) As Double
        'Converts direct sound/hardware volume (-10000 - 0) to percent (0.0 - 1.0)

        On Error GoTo EndWithError
        If DirectSoundUnits <= -9600 Then
            Return 0.0
        ElseIf DirectSoundUnits >= 0 Then
            Return 1.0
        Else
            ' Dividing by 100 gives decibels, and 0.5 is then raised to decibels / -6. For -900
            ' that is -9 dB and 0.5 ^ 1.5, about 0.354.
            dxMathVolumeToPercent = DirectSoundUnits / 100.0
            dxMathVolumeToPercent = 0.5 ^ (dxMathVolumeToPercent / -6.0)
        End If
        Exit Function
EndWithError:
        On Error GoTo 0
        dxMathVolumeToPercent = 0.0
        Exit Function
    End Function

    ''' <summary>
    ''' Inverse of dxMathVolumeToPercent. A fraction of 0.25 gives -6 × 2 = -12 dB, returned as
    ''' -1200. The cutoff 0.5 ^ 16 is the fraction that maps to -96 dB. Anything quieter goes
    ''' straight to the -10000 minimum instead of a value between -9600 and -10000.
    ''' </summary>
    Private Function dxMathPercentToVolume( _
                                          Optional ByVal PercentVolume As Double = 0.0 _
                                           ) As Integer
        'Converts percent (0.0 - 1.0) to direct sound/hardware volume units (-10000 - 0)

        On Error GoTo EndWithError
        If PercentVolume <= 0.5 ^ 16 Then
            Return -10000
        ElseIf PercentVolume >= 1.0 Then
            Return 0
        Else
            'Convert from amplitude to direct sound values
            PercentVolume = -6.0 * (Math.Log(PercentVolume) / Math.Log(0.5))
            ' CInt drops the fraction of a unit. For example, 0.3 gives about -10.42 dB, stored as
            ' -1042.
            dxMathPercentToVolume = CInt(Math.Round(PercentVolume * 100.0))
        End If
        Exit Function

EndWithError:
        On Error GoTo 0
        dxMathPercentToVolume = -10000
        Exit Function
    End Function

    ''' <summary>
    ''' Each side reuses the volume curve. -600 maps to 0.5 - 1 = -0.5, and +600 is negated to -600
    ''' and maps to 1 - 0.5 = +0.5. Values within 400 units of either end snap to -1 or 1, the same
    ''' ±9600 cutoff used for volume.
    ''' </summary>
    Private Function dxMathPanoramaToPercent( _
                                          Optional ByVal DirectSoundUnits As Integer = 0 _
                                           ) As Double
        'Converts direct sound/hardware pan units (-10000 [left] - 0 [center] - 10000 [right]) to percent (-1.0 [left] - 0.0 - 1.0 [right])

        Dim RightToCenter As Double

        RightToCenter = 0.0

        On Error GoTo EndWithError
        If DirectSoundUnits <= -9600 Then
            Return -1.0
        ElseIf DirectSoundUnits >= 9600 Then
            Return 1.0
        ElseIf DirectSoundUnits = 0 Then
            Return 0.0
        Else
            'Negative equals left and positive equals right
            If DirectSoundUnits < 0 Then
                'Left forward/center to right backward
                RightToCenter = dxMathVolumeToPercent(DirectSoundUnits) - 1.0
            Else
                'Left backward to right forward/center
                DirectSoundUnits = -DirectSoundUnits
                ' The curve in dxMathVolumeToPercent only covers values at or below 0, so the
                ' right-hand side is mirrored before the call and mirrored back by the
                ' subtraction.
                RightToCenter = 1.0 - dxMathVolumeToPercent(DirectSoundUnits)
            End If
            Return RightToCenter
        End If
        Exit Function
EndWithError:
        On Error GoTo 0
        dxMathPanoramaToPercent = 0.0
        Exit Function
    End Function

    ''' <summary>
    ''' Mirror of dxMathPanoramaToPercent. -0.5 gives 1 - 0.5 = 0.5, and dxMathPercentToVolume(0.5)
    ''' is -600. +0.5 gives -(-600) = 600. The result is never of the opposite sign to
    ''' PercentPanorama; values very close to 0 round to 0.
    ''' </summary>
    Private Function dxMathPercentToPanorama( _
                                             Optional ByVal PercentPanorama As Double = 0.0 _
                                              ) As Integer
        'Converts percent (-1.0 [left] - 0.0 - 1.0 [right]) to direct sound/hardware pan units (-10000 [left] - 0 [center] - 10000 [right])

        Dim RightToCenter As Double

        RightToCenter = 0.0

        On Error GoTo EndWithError
        If PercentPanorama <= -1.0 Then
            Return -10000
        ElseIf PercentPanorama >= 1.0 Then
            Return 10000
        ElseIf PercentPanorama = 0.0 Then
            Return 0
        Else
            'Negative equals left and positive equals right
            If PercentPanorama < 0.0 Then
                RightToCenter = 1.0 + PercentPanorama
                Return dxMathPercentToVolume(RightToCenter)
            Else
                RightToCenter = 1.0 - PercentPanorama
                Return -dxMathPercentToVolume(RightToCenter)
            End If
        End If
        Exit Function
EndWithError:
        On Error GoTo 0
        dxMathPercentToPanorama = 0
        Exit Function
    End Function

    ''' <summary>
    ''' Reads the speed through a fresh dxSndFormatGet; an empty slot or an error gives 1.
    ''' </summary>
    Public Function AudioSettingsSpeedGet( _
                                           Optional ByVal AudioObjectIndex As Integer = -1 _
                                           ) As Double
        'Get the current output speed for the output wave file
        On Error GoTo EndWithError
        'Test if audio device is loaded
        If AudioObjectIndex > UBound(Me.AudioObjects) Then AudioObjectIndex = UBound(Me.AudioObjects)
        If AudioObjectIndex < 0 Then AudioObjectIndex = UBound(Me.AudioObjects)

        Me.AudioObjects(AudioObjectIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(AudioObjectIndex).WaveBuffer.WaveSecondaryBuffer)
        AudioSettingsSpeedGet = Me.AudioObjects(AudioObjectIndex).WaveFormat.WaveSpeed.WaveSpeedValue
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioSettingsSpeedGet = 1
        Exit Function
    End Function

    ''' <summary>
    ''' Changing speed first pauses every selected object that is playing. It then sets the new
    ''' frequency on each one, seeks all of them to one shared position, and resumes only those that
    ''' were playing, with their earlier loop flag. The shared position is the mean of the positions
    ''' of the objects that were playing. If none was playing, it stays 0 and every selected object
    ''' is rewound to the start. AudioSettingsReset goes through here, so a reset rewinds an object
    ''' that is not playing.
    ''' </summary>
    Public Function AudioSettingsSpeedSet( _
                                           Optional ByVal AudioObjectIndex As Integer = -1, _
                                           Optional ByVal NewSpeedFactor As Double = 1, _
                                           Optional ByVal Synchronise As Boolean = False _
                                           ) As Boolean
        'Set the speed of the output wave file
        On Error GoTo EndWithError
        Dim CountX As Integer
        Dim CountY As Integer
        Dim CountHighIndex As Integer
        Dim CountLowIndex As Integer
        Dim DoubleSyncLevel As Double
        Dim DoubleSyncCount As Double
        Dim ObjectOffset As Integer
        Dim ResetObject() As Boolean
        Dim LoopObject() As Boolean

        CountHighIndex = UBound(Me.AudioObjects)

        'Set the search bounds to the values specified
        CountLowIndex = 0
        ' The range here is CountLowIndex to CountHighIndex. A negative index keeps 0 to the top slot
        ' (every slot). An index above the top keeps only the top slot.
        If AudioObjectIndex >= 0 Then
            If AudioObjectIndex <= CountHighIndex Then
                'Search only the specified object
                CountLowIndex = AudioObjectIndex
                CountHighIndex = AudioObjectIndex
            Else
                'Search only the last object
                CountLowIndex = CountHighIndex
            End If
        End If
        ' ResetObject and LoopObject are indexed from 0 for the first selected slot, not by slot
        ' number. ObjectOffset is the running offset into them.
        ReDim ResetObject(0 To (CountHighIndex - CountLowIndex))
        ReDim LoopObject(0 To UBound(ResetObject))
        DoubleSyncLevel = 0
        DoubleSyncCount = 0
        ObjectOffset = -1

        For CountX = CountLowIndex To CountHighIndex
            ObjectOffset += 1
            ResetObject(ObjectOffset) = False
            LoopObject(ObjectOffset) = False

            'Pause the player
            If Me.AudioStatusIsPlaying(CountX) Then
                If Not (Me.AudioTransportPause(CountX)) Then
                    GoTo EndWithError
                End If
                'Remember which output device was on to authorize playing after the parameters have changed
                ResetObject(ObjectOffset) = True
                ' The loop flag and the position are read after the pause, so the position added
                ' to the mean is where this object stopped.
                LoopObject(ObjectOffset) = Me.AudioStatusIsLoopEnabled(CountX)
                'Get the level and average it into the mean value for syncing
                DoubleSyncLevel += Me.AudioPositionGetPercent(CountX)
                DoubleSyncCount += 1
            End If
        Next CountX
        ' Divide only when at least one object was playing; otherwise DoubleSyncLevel stays 0 and
        ' becomes the seek target.
        If DoubleSyncCount > 0 Then
            DoubleSyncLevel /= DoubleSyncCount
        End If

        If ObjectOffset < 0 Then
            GoTo EndWithError
        End If

        ' Frequencies are changed while the objects are paused. Playback only restarts in the last
        ' loop, after every selected object has been sought.
        For CountX = CountLowIndex To CountHighIndex
            If Not (dxSndSpeedSet(Me.AudioObjects(CountX).WaveBuffer.WaveSecondaryBuffer, NewSpeedFactor)) Then GoTo EndWithError
            Me.AudioObjects(CountX).WaveFormat = dxSndFormatGet(Me.AudioObjects(CountX).WaveBuffer.WaveSecondaryBuffer)
        Next CountX

        ' Every selected object is sought, including those that were not playing, so stopped
        ' objects are also moved to the shared position.
        For CountY = CountLowIndex To CountHighIndex
            'Set the new position
            If Not (Me.AudioPositionSet(CountY, DoubleSyncLevel)) Then GoTo EndWithError
        Next CountY

        ObjectOffset = -1
        For CountX = CountLowIndex To CountHighIndex
            ObjectOffset += 1
            ' Only objects that were playing and still report paused are resumed. A seek to byte 0
            ' makes dxSndIsPaused report False, so an object sent to the very start is not
            ' restarted here.
            If (ResetObject(ObjectOffset)) Then
                'Continue playing
                If Me.AudioStatusIsPaused(CountX) Then
                    If Not (Me.AudioTransportPlay(CountX, LoopObject(ObjectOffset))) Then
                        GoTo EndWithError
                    End If
                End If
            End If
        Next
        If ObjectOffset < 0 Then
            'Entire player tried to sync but could not
            GoTo EndWithError
        End If

        AudioSettingsSpeedSet = True
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioSettingsSpeedSet = False
        Exit Function
    End Function

    ''' <summary>
    ''' Speed is the buffer's playback frequency over the file's own sample rate; 22050 Hz on a
    ''' 44100 Hz file is 0.5. The limits use 100 and 100000 samples per second as the frequency
    ''' bounds, so a 44100 Hz file gets a maximum of about 2.27 and a minimum of about 0.0023. The
    ''' clamps keep 1 inside the range for any sample rate.
    ''' </summary>
    Private Function dxSndSpeedGet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer) As AudioPlayer.AudioSpeed
        'Gets the playback speed of the buffer relative to its sample rate, with its limits
        Dim BufferFrequency As Double
        Dim BufferSampleRate As Double

        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            BufferSampleRate = DirectSoundBuffer.Format.SamplesPerSecond
            BufferFrequency = DirectSoundBuffer.Frequency
            ' A zero or negative sample rate would be a divisor below, so it takes the error path,
            ' which reports speed 1 with limits 1 to 1.
            If BufferSampleRate <= 0 Then GoTo EndWithError
            dxSndSpeedGet.WaveSpeedValue = BufferFrequency / BufferSampleRate
            dxSndSpeedGet.WaveSpeedMaximum = 100000 / BufferSampleRate
            If dxSndSpeedGet.WaveSpeedMaximum < 1 Then dxSndSpeedGet.WaveSpeedMaximum = 1
            dxSndSpeedGet.WaveSpeedMinimum = 100 / BufferSampleRate
            If dxSndSpeedGet.WaveSpeedMinimum > 1 Then dxSndSpeedGet.WaveSpeedMinimum = 1
        Else : GoTo EndWithError
        End If

        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndSpeedGet.WaveSpeedMaximum = 1
        dxSndSpeedGet.WaveSpeedMinimum = 1
        dxSndSpeedGet.WaveSpeedValue = 1
        Exit Function
    End Function

    ''' <summary>
    ''' The factor is clamped to the limits from dxSndSpeedGet and then multiplied by the file's
    ''' sample rate. For example, 1.5 on a 44100 Hz file sets Frequency to 66150, while 5 is clamped
    ''' to about 2.27, which is 100000. A Nothing buffer is a no-op that still returns True.
    ''' </summary>
    Private Function dxSndSpeedSet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, Optional ByVal NewFactor As Double = 1) As Boolean
        'Sets the frequency at which the buffer is played, in samples per second.
        Dim FxCurrentSpeed As AudioPlayer.AudioSpeed
        Dim DoubleMax As Double
        Dim DoubleMin As Double
        Dim DoubleSampleRate As Double
        Dim DoubleFactor As Double
        Dim CalculatedFrequency As Integer

        On Error GoTo EndWithError
        'Set the hardware frequency of the specified channel
        FxCurrentSpeed = dxSndSpeedGet(DirectSoundBuffer)
        If Not (DirectSoundBuffer Is Nothing) Then
            DoubleMax = FxCurrentSpeed.WaveSpeedMaximum
            DoubleMin = FxCurrentSpeed.WaveSpeedMinimum
            DoubleSampleRate = DirectSoundBuffer.Format.SamplesPerSecond
            CalculatedFrequency = 0
            'Test the extremes first
            DoubleFactor = NewFactor
            If DoubleFactor > DoubleMax Then DoubleFactor = DoubleMax
            If DoubleFactor < DoubleMin Then DoubleFactor = DoubleMin
            'Scale the buffer's sample rate by the speed factor
            CalculatedFrequency = CInt(Math.Round(DoubleFactor * DoubleSampleRate))
            DirectSoundBuffer.Frequency = CalculatedFrequency
        End If
        dxSndSpeedSet = True
        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndSpeedSet = False
        Exit Function
    End Function

    ''' <summary>
    ''' PlayLooped applies to every selected object in the range.
    ''' </summary>
    Public Function AudioTransportPlay( _
                                      Optional ByVal AudioObjectIndex As Integer = -1, _
                                      Optional ByVal PlayLooped As Boolean = False _
                                      ) As Boolean
        'Allow playing of the selected objects
        On Error GoTo EndWithError
        Dim CountX As Integer
        Dim CountY As Integer
        Dim CountHighIndex As Integer
        CountHighIndex = UBound(Me.AudioObjects)
        'Set the search bounds to the values specified
        CountX = 0
        CountY = CountHighIndex
        ' A negative index plays every slot; an index past the top plays only the top slot.
        If AudioObjectIndex >= 0 Then
            If AudioObjectIndex <= CountHighIndex Then
                'Search only the specified object
                CountX = AudioObjectIndex
                CountY = AudioObjectIndex
            Else
                'Search only the last object
                CountX = CountHighIndex
                CountY = CountHighIndex
            End If
        End If

        For CountHighIndex = CountX To CountY
            Me.AudioObjects(CountHighIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer)
            If Not (dxSndPlay(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer, PlayLooped)) Then GoTo EndWithError
        Next CountHighIndex

        AudioTransportPlay = True
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioTransportPlay = False
        Exit Function
    End Function

    ''' <summary>
    ''' Plays at priority 0 with the Looping or Default flag. Returns False for a Nothing buffer and
    ''' when Status does not show playing right after the call. For that reason, playing every slot
    ''' stops at the first empty slot and reports failure.
    ''' </summary>
    Private Function dxSndPlay(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, Optional ByVal PlayLooped As Boolean = False) As Boolean
        'Begins playing the loaded sound
        'This method can be called as often as necessary.
        'If the sound is currently playing, calling this method has no effect.
        'If the sound is already stopped, playback resumes from the cursor position.
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            DirectSoundBuffer.Play(0, CType(IIf(PlayLooped, Microsoft.DirectX.DirectSound.BufferPlayFlags.Looping, Microsoft.DirectX.DirectSound.BufferPlayFlags.Default), Microsoft.DirectX.DirectSound.BufferPlayFlags))
            If Not (DirectSoundBuffer.Status.Playing) Then GoTo EndWithError
        Else : GoTo EndWithError
        End If
        dxSndPlay = True
        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndPlay = False
        Exit Function
    End Function

    ''' <summary>
    ''' Stops without rewinding, which is what makes dxSndIsPaused report True afterwards.
    ''' </summary>
    Public Function AudioTransportPause( _
                                         Optional ByVal AudioObjectIndex As Integer = -1 _
                                        ) As Boolean
        'Pauses the selected objects
        On Error GoTo EndWithError
        Dim CountX As Integer
        Dim CountY As Integer
        Dim CountHighIndex As Integer
        CountHighIndex = UBound(Me.AudioObjects)
        'Set the search bounds to the values specified
        CountX = 0
        CountY = CountHighIndex
        ' A negative index pauses every slot; an index past the top pauses only the top slot.
        If AudioObjectIndex >= 0 Then
            If AudioObjectIndex <= CountHighIndex Then
                'Search only the specified object
                CountX = AudioObjectIndex
                CountY = AudioObjectIndex
            Else
                'Search only the last object
                CountX = CountHighIndex
                CountY = CountHighIndex
            End If
        End If

        For CountHighIndex = CountX To CountY
            Me.AudioObjects(CountHighIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer)
            If Not (dxSndStop(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer, False)) Then GoTo EndWithError
        Next CountHighIndex

        AudioTransportPause = True
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioTransportPause = False
        Exit Function
    End Function

    ''' <summary>
    ''' Rewinds only objects that are playing at the call; see dxSndStop for the paused case.
    ''' </summary>
    Public Function AudioTransportStop( _
                                      Optional ByVal AudioObjectIndex As Integer = -1 _
                                       ) As Boolean
        'Stops the selected objects
        On Error GoTo EndWithError
        Dim CountX As Integer
        Dim CountY As Integer
        Dim CountHighIndex As Integer
        CountHighIndex = UBound(Me.AudioObjects)
        'Set the search bounds to the values specified
        CountX = 0
        CountY = CountHighIndex
        ' A negative index stops every slot; an index past the top stops only the top slot.
        If AudioObjectIndex >= 0 Then
            If AudioObjectIndex <= CountHighIndex Then
                'Search only the specified object
                CountX = AudioObjectIndex
                CountY = AudioObjectIndex
            Else
                'Search only the last object
                CountX = CountHighIndex
                CountY = CountHighIndex
            End If
        End If

        For CountHighIndex = CountX To CountY
            Me.AudioObjects(CountHighIndex).WaveFormat = dxSndFormatGet(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer)
            If Not (dxSndStop(Me.AudioObjects(CountHighIndex).WaveBuffer.WaveSecondaryBuffer, True)) Then GoTo EndWithError
        Next CountHighIndex

        AudioTransportStop = True
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioTransportStop = False
        Exit Function
    End Function

    ''' <summary>
    ''' The cursor is rewound only when the buffer is playing at the call. Stopping a paused buffer
    ''' keeps its position, so it still reports as paused. A Nothing buffer returns True, and a
    ''' buffer still playing afterwards returns False.
    ''' </summary>
    Private Function dxSndStop(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, Optional ByVal ResetPosition As Boolean = True) As Boolean
        'Stops currently playing sounds and resets the position.
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            If DirectSoundBuffer.Status.Playing Then
                DirectSoundBuffer.Stop()
                If ResetPosition Then
                    'Reset the play cursor into the buffer for all playing tracks
                    DirectSoundBuffer.SetCurrentPosition(0)
                End If
            End If

            'Verify that the object stopped playing
            If DirectSoundBuffer.Status.Playing Then GoTo EndWithError
        End If
        dxSndStop = True
        Exit Function
EndWithError:
        On Error GoTo 0
        dxSndStop = False
        Exit Function
    End Function

    ''' <summary>
    ''' Brings every slot to one position. All slots are muted, and the playing ones are stopped
    ''' without rewinding. The positions of all slots are averaged and every slot is sought there.
    ''' The slots that were playing restart with their own loop flag, and finally all volumes are
    ''' put back. Muting first keeps the stop and seek from being heard.
    ''' </summary>
    Public Function AudioTransportSynch() As Boolean
        'This function ensures that all of the loaded wave files are configured to play at exactly the same time.
        Dim CountX As Integer
        Dim CountY As Integer
        Dim CountLowIndex As Integer
        Dim ResetObject() As Boolean
        Dim LoopObject() As Boolean
        Dim DoubleSyncLevel As Double
        Dim DoubleSyncSum As Double
        Dim DoubleSyncCount As Double
        Dim DoubleSyncArray() As Double
        Dim DoubleVolumeArray() As Double

        On Error GoTo EndWithError
        CountY = UBound(Me.AudioObjects)
        CountLowIndex = 0
        ' ResetObject records whether a slot was playing, and LoopObject records its loop flag.
        ' Both are handed back to dxSndPlay when playback restarts.
        ReDim ResetObject(CountY)
        ReDim LoopObject(CountY)
        ReDim DoubleSyncArray(CountY)
        ReDim DoubleVolumeArray(CountY)

        For CountX = CountLowIndex To CountY
            ResetObject(CountX) = False
            If dxSndIsLoopEnabled(Me.AudioObjects(CountX).WaveBuffer.WaveSecondaryBuffer) Then
                LoopObject(CountX) = True
            Else
                LoopObject(CountX) = False
            End If
            If (dxSndIsPlaying(Me.AudioObjects(CountX).WaveBuffer.WaveSecondaryBuffer)) Then
                ResetObject(CountX) = True
                ' The level is captured as a 0 to 1 fraction before muting, and the final loop
                ' converts it back to buffer units.
                DoubleVolumeArray(CountX) = dxSndVolumeGet(Me.AudioObjects(CountX).WaveBuffer.WaveSecondaryBuffer)
                dxSndVolumeSet(Me.AudioObjects(CountX).WaveBuffer.WaveSecondaryBuffer, 0)
                dxSndStop(Me.AudioObjects(CountX).WaveBuffer.WaveSecondaryBuffer, False)
                ' The position is read after the stop, so it cannot move between this read and the
                ' seek below.
                DoubleSyncArray(CountX) = dxSndPositionGet(Me.AudioObjects(CountX).WaveBuffer.WaveSecondaryBuffer).WavePositionPercent
            Else
                ResetObject(CountX) = False
                DoubleVolumeArray(CountX) = dxSndVolumeGet(Me.AudioObjects(CountX).WaveBuffer.WaveSecondaryBuffer)
                dxSndVolumeSet(Me.AudioObjects(CountX).WaveBuffer.WaveSecondaryBuffer, 0)
                DoubleSyncArray(CountX) = dxSndPositionGet(Me.AudioObjects(CountX).WaveBuffer.WaveSecondaryBuffer).WavePositionPercent
            End If
        Next CountX

        'Get the average of the syncable audio streams
        DoubleSyncSum = 0.0
        DoubleSyncCount = 0.0
        ' Every slot counts in the average, including stopped ones and empty slots, which report 0
        ' through the dxSndPositionGet error path.
        For CountX = CountLowIndex To CountY
            DoubleSyncSum += DoubleSyncArray(CountX)
            DoubleSyncCount += 1.0
        Next CountX
        If DoubleSyncCount > 0.0 Then
            ' The mean is rounded to four decimals of a percentage. A mean of 0.123456789 becomes
            ' 12.3457 / 100 = 0.123457.
            DoubleSyncLevel = Math.Round(100.0 * (DoubleSyncSum / DoubleSyncCount), 4) / 100.0

            'Mute all of the audio streams
            For CountX = CountLowIndex To CountY
                ' Mutes again across the whole range, so every slot is silent before any seek or
                ' restart.
                dxSndVolumeSet(Me.AudioObjects(CountX).WaveBuffer.WaveSecondaryBuffer, 0)
            Next CountX

            'Set the new seek position for all of the audio streams
            For CountX = CountLowIndex To CountY
                ' Slots that were not playing are moved too, but stay stopped.
                dxSndPositionSet(Me.AudioObjects(CountX).WaveBuffer.WaveSecondaryBuffer, DoubleSyncLevel)
            Next CountX

            'Resume playing the audio streams in reverse order
            For CountX = CountY To CountLowIndex Step -1
                If ResetObject(CountX) Then
                    dxSndPlay(Me.AudioObjects(CountX).WaveBuffer.WaveSecondaryBuffer, LoopObject(CountX))
                End If
            Next CountX

            'Restore the volume between all of the audio objects
            For CountX = CountLowIndex To CountY
                ' Volumes are restored only after every playing slot has restarted, so the
                ' restarts happen while muted.
                dxSndVolumeSet(Me.AudioObjects(CountX).WaveBuffer.WaveSecondaryBuffer, DoubleVolumeArray(CountX))
            Next CountX
        End If

        AudioTransportSynch = True
        Exit Function
EndWithError:
        On Error GoTo 0
        AudioTransportSynch = False
        Exit Function
    End Function

    ''' <summary>
    ''' Reads the live chorus parameters and clamps them, or replaces them with the defaults when
    ''' ReturnDefaultParameters is True. A Nothing buffer, disabled effects or a chain index of -1
    ''' fall through to EndWithError, which returns the defaults instead of failing.
    ''' </summary>
    Private Function dxFxChorusParamsGet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, Optional ByVal ReturnDefaultParameters As Boolean = False) As Microsoft.DirectX.DirectSound.EffectsChorus
        'Gets the current chorus FX settings. Chorus modifies FM-type sweeping modulation relative to the direct path sound.
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) _
        AndAlso Me.dxCanUseEffects _
        AndAlso Me.dxFxChainIndexChorus >= 0 Then
            dxFxChorusParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexChorus).AllParameters, Microsoft.DirectX.DirectSound.EffectsChorus)
            'Return the current FX
            dxFxChorusParamsRestrict(dxFxChorusParamsGet, ReturnDefaultParameters)
            Exit Function
        End If
EndWithError:
        'Return the default values
        dxFxChorusParamsRestrict(dxFxChorusParamsGet, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Fails when the buffer is Nothing or the chorus has no chain index. Values outside the
    ''' library limits are clamped, not rejected.
    ''' </summary>
    Private Function dxFxChorusParamsSet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, ByVal NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsChorus, Optional ByVal ResetParameters As Boolean = False) As Boolean
        'Resets the FX settings to defaults or assigns a new FX setting
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            If Me.dxFxChainIndexChorus < 0 Then
                GoTo EndWithError
            Else
                If ResetParameters Then
                    NewEffectsParameters = dxFxChorusParamsGet(DirectSoundBuffer, True)
                End If
                'Test for absolute minimum and maximum values
                dxFxChorusParamsRestrict(NewEffectsParameters, False)
                DirectSoundBuffer.GetEffects(Me.dxFxChainIndexChorus).AllParameters = NewEffectsParameters
                dxFxChorusParamsSet = True
                Exit Function
            End If
        End If
EndWithError:
        On Error GoTo 0
        dxFxChorusParamsSet = False
        Exit Function
    End Function

    ''' <summary>
    ''' With ResetToDefault, the defaults are written first and then clamped like any input.
    ''' WetDryMix 0 leaves only the dry signal after a reset.
    ''' </summary>
    Private Sub dxFxChorusParamsRestrict(ByRef NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsChorus, Optional ByVal ResetToDefault As Boolean = False)
        'Restrict the ranes of the FX settings
        On Error GoTo EndWithError
        If ResetToDefault Then
            NewEffectsParameters.Delay = 16.0F
            NewEffectsParameters.Depth = 10.0F
            NewEffectsParameters.Feedback = 25.0F
            NewEffectsParameters.Frequency = 1.1F
            NewEffectsParameters.Phase = 3
            NewEffectsParameters.Waveform = 1
            NewEffectsParameters.WetDryMix = 0.0F
        End If
        'Delay = 0.0 to 20.0
        If NewEffectsParameters.Delay < Microsoft.DirectX.DirectSound.ChorusEffect.DelayMin _
        Then NewEffectsParameters.Delay = Microsoft.DirectX.DirectSound.ChorusEffect.DelayMin
        If NewEffectsParameters.Delay > Microsoft.DirectX.DirectSound.ChorusEffect.DelayMax _
        Then NewEffectsParameters.Delay = Microsoft.DirectX.DirectSound.ChorusEffect.DelayMax
        'Depth 0.0 to 100.0
        If NewEffectsParameters.Depth < Microsoft.DirectX.DirectSound.ChorusEffect.DepthMin _
        Then NewEffectsParameters.Depth = Microsoft.DirectX.DirectSound.ChorusEffect.DepthMin
        If NewEffectsParameters.Depth > Microsoft.DirectX.DirectSound.ChorusEffect.DepthMax _
        Then NewEffectsParameters.Depth = Microsoft.DirectX.DirectSound.ChorusEffect.DepthMax
        'Feedback -99.0 to 99.0
        If NewEffectsParameters.Feedback < Microsoft.DirectX.DirectSound.ChorusEffect.FeedbackMin _
        Then NewEffectsParameters.Feedback = Microsoft.DirectX.DirectSound.ChorusEffect.FeedbackMin
        If NewEffectsParameters.Feedback > Microsoft.DirectX.DirectSound.ChorusEffect.FeedbackMax _
        Then NewEffectsParameters.Feedback = Microsoft.DirectX.DirectSound.ChorusEffect.FeedbackMax
        'Frequency 0.0 to 10.0
        If NewEffectsParameters.Frequency < Microsoft.DirectX.DirectSound.ChorusEffect.FrequencyMin _
        Then NewEffectsParameters.Frequency = Microsoft.DirectX.DirectSound.ChorusEffect.FrequencyMin
        If NewEffectsParameters.Frequency > Microsoft.DirectX.DirectSound.ChorusEffect.FrequencyMax _
        Then NewEffectsParameters.Frequency = Microsoft.DirectX.DirectSound.ChorusEffect.FrequencyMax
        'Phase 0 to 4
        If NewEffectsParameters.Phase < 0 _
        Then NewEffectsParameters.Phase = 0
        If NewEffectsParameters.Phase > 4 _
        Then NewEffectsParameters.Phase = 4
        'Waveform 0=Sine and 1=Triangle
        If NewEffectsParameters.Waveform < 0 _
        Then NewEffectsParameters.Waveform = 0
        If NewEffectsParameters.Waveform > 1 _
        Then NewEffectsParameters.Waveform = 1
        'WetDryMix 0.0 to 100.0
        If NewEffectsParameters.WetDryMix < Microsoft.DirectX.DirectSound.ChorusEffect.WetDryMixMin _
        Then NewEffectsParameters.WetDryMix = Microsoft.DirectX.DirectSound.ChorusEffect.WetDryMixMin
        If NewEffectsParameters.WetDryMix > Microsoft.DirectX.DirectSound.ChorusEffect.WetDryMixMax _
        Then NewEffectsParameters.WetDryMix = Microsoft.DirectX.DirectSound.ChorusEffect.WetDryMixMax
        Exit Sub
EndWithError:
        On Error GoTo 0
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same pattern as dxFxChorusParamsGet: any missing precondition returns the compressor
    ''' defaults.
    ''' </summary>
    Private Function dxFxCompressorParamsGet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, Optional ByVal ReturnDefaultParameters As Boolean = False) As Microsoft.DirectX.DirectSound.EffectsCompressor
        'Provides an alternative to simply turning down the overall volume of a sound. A DirectX Audio compressor reduces the volume of sound when the input level rises above a specified threshold, and increases the volume of the sound when the input level drops below the threshold. In doing so, it can reduce the dynamic range of a sound.
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) _
        AndAlso Me.dxCanUseEffects _
        AndAlso Me.dxFxChainIndexCompressor >= 0 Then
            dxFxCompressorParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexCompressor).AllParameters, Microsoft.DirectX.DirectSound.EffectsCompressor)
            'Return the current FX
            dxFxCompressorParamsRestrict(dxFxCompressorParamsGet, ReturnDefaultParameters)
            Exit Function
        End If
EndWithError:
        'Return the default values
        dxFxCompressorParamsRestrict(dxFxCompressorParamsGet, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Fails when the buffer is Nothing or the compressor has no chain index; out-of-range values
    ''' are clamped.
    ''' </summary>
    Private Function dxFxCompressorParamsSet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, ByVal NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsCompressor, Optional ByVal ResetParameters As Boolean = False) As Boolean
        'Resets the FX settings to defaults or assigns a new FX setting
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            If Me.dxFxChainIndexCompressor < 0 Then
                GoTo EndWithError
            Else
                If ResetParameters Then
                    NewEffectsParameters = dxFxCompressorParamsGet(DirectSoundBuffer, True)
                End If
                'Test for absolute minimum and maximum values
                dxFxCompressorParamsRestrict(NewEffectsParameters, False)
                DirectSoundBuffer.GetEffects(Me.dxFxChainIndexCompressor).AllParameters = NewEffectsParameters
                dxFxCompressorParamsSet = True
                Exit Function
            End If
        End If
EndWithError:
        On Error GoTo 0
        dxFxCompressorParamsSet = False
        Exit Function
    End Function

    ''' <summary>
    ''' A default Ratio of 1 means no gain reduction, so a reset compressor leaves the level
    ''' unchanged apart from Gain 0.
    ''' </summary>
    Private Sub dxFxCompressorParamsRestrict(ByRef NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsCompressor, Optional ByVal ResetToDefault As Boolean = False)
        'Restrict the ranges of the FX settings
        On Error GoTo EndWithError
        If ResetToDefault Then
            NewEffectsParameters.Attack = 10.0F
            NewEffectsParameters.Gain = 0.0F
            NewEffectsParameters.Predelay = 4.0F
            NewEffectsParameters.Ratio = 1.0F
            NewEffectsParameters.Release = 200.0F
            NewEffectsParameters.Threshold = -20.0F
        End If
        'Attack 0.0f to 500.0f
        If NewEffectsParameters.Attack < Microsoft.DirectX.DirectSound.CompressorEffect.AttackMin _
        Then NewEffectsParameters.Attack = Microsoft.DirectX.DirectSound.CompressorEffect.AttackMin
        If NewEffectsParameters.Attack > Microsoft.DirectX.DirectSound.CompressorEffect.AttackMax _
        Then NewEffectsParameters.Attack = Microsoft.DirectX.DirectSound.CompressorEffect.AttackMax
        'Gain -60.0f to 60.0f
        If NewEffectsParameters.Gain < Microsoft.DirectX.DirectSound.CompressorEffect.GainMin _
        Then NewEffectsParameters.Gain = Microsoft.DirectX.DirectSound.CompressorEffect.GainMin
        If NewEffectsParameters.Gain > Microsoft.DirectX.DirectSound.CompressorEffect.GainMax _
        Then NewEffectsParameters.Gain = Microsoft.DirectX.DirectSound.CompressorEffect.GainMax
        'Predelay 0.0f to 4.0f
        If NewEffectsParameters.Predelay < Microsoft.DirectX.DirectSound.CompressorEffect.PreDelayMin _
        Then NewEffectsParameters.Predelay = Microsoft.DirectX.DirectSound.CompressorEffect.PreDelayMin
        If NewEffectsParameters.Predelay > Microsoft.DirectX.DirectSound.CompressorEffect.PreDelayMax _
        Then NewEffectsParameters.Predelay = Microsoft.DirectX.DirectSound.CompressorEffect.PreDelayMax
        'Ratio 1.0f to 100.0f
        If NewEffectsParameters.Ratio < Microsoft.DirectX.DirectSound.CompressorEffect.RatioMin _
        Then NewEffectsParameters.Ratio = Microsoft.DirectX.DirectSound.CompressorEffect.RatioMin
        If NewEffectsParameters.Ratio > Microsoft.DirectX.DirectSound.CompressorEffect.RatioMax _
        Then NewEffectsParameters.Ratio = Microsoft.DirectX.DirectSound.CompressorEffect.RatioMax
        'Release 0.0f to 3000.0f
        If NewEffectsParameters.Release < Microsoft.DirectX.DirectSound.CompressorEffect.ReleaseMin _
        Then NewEffectsParameters.Release = Microsoft.DirectX.DirectSound.CompressorEffect.ReleaseMin
        If NewEffectsParameters.Release > Microsoft.DirectX.DirectSound.CompressorEffect.ReleaseMax _
        Then NewEffectsParameters.Release = Microsoft.DirectX.DirectSound.CompressorEffect.ReleaseMax
        'Threshold -60.0f to 0.0f
        If NewEffectsParameters.Threshold < Microsoft.DirectX.DirectSound.CompressorEffect.ThresholdMin _
        Then NewEffectsParameters.Threshold = Microsoft.DirectX.DirectSound.CompressorEffect.ThresholdMin
        If NewEffectsParameters.Threshold > Microsoft.DirectX.DirectSound.CompressorEffect.ThresholdMax _
        Then NewEffectsParameters.Threshold = Microsoft.DirectX.DirectSound.CompressorEffect.ThresholdMax
        Exit Sub
EndWithError:
        On Error GoTo 0
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same pattern as dxFxChorusParamsGet: any missing precondition returns the cruncher defaults.
    ''' </summary>
    Private Function dxFxCruncherParamsGet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, Optional ByVal ReturnDefaultParameters As Boolean = False) As Microsoft.DirectX.DirectSound.EffectsDistortion
        'Get the current cruncher FX settings
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) _
        AndAlso Me.dxCanUseEffects _
        AndAlso Me.dxFxChainIndexCruncher >= 0 Then
            dxFxCruncherParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexCruncher).AllParameters, Microsoft.DirectX.DirectSound.EffectsDistortion)
            'Return the current FX
            dxFxCruncherParamsRestrict(dxFxCruncherParamsGet, ReturnDefaultParameters)
            Exit Function
        End If
EndWithError:
        'Return the default values
        dxFxCruncherParamsRestrict(dxFxCruncherParamsGet, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Fails when the buffer is Nothing or the cruncher has no chain index; out-of-range values are
    ''' clamped.
    ''' </summary>
    Private Function dxFxCruncherParamsSet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, ByVal NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsDistortion, Optional ByVal ResetParameters As Boolean = False) As Boolean
        'Resets the FX settings to defaults or assigns a new FX setting
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            If Me.dxFxChainIndexCruncher < 0 Then
                GoTo EndWithError
            Else
                If ResetParameters Then
                    NewEffectsParameters = dxFxCruncherParamsGet(DirectSoundBuffer, True)
                End If
                'Test for absolute minimum and maximum values
                dxFxCruncherParamsRestrict(NewEffectsParameters, False)
                DirectSoundBuffer.GetEffects(Me.dxFxChainIndexCruncher).AllParameters = NewEffectsParameters
                dxFxCruncherParamsSet = True
                Exit Function
            End If
        End If
EndWithError:
        On Error GoTo 0
        dxFxCruncherParamsSet = False
        Exit Function
    End Function

    ''' <summary>
    ''' The default PreLowpassCutoff of 15 is below the library minimum, so the clamp below raises
    ''' it to PreLowPassCutoffMin.
    ''' </summary>
    Private Sub dxFxCruncherParamsRestrict(ByRef NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsDistortion, Optional ByVal ResetToDefault As Boolean = False)
        'Restrict the ranes of the FX settings
        On Error GoTo EndWithError
        If ResetToDefault Then
            NewEffectsParameters.Edge = 0.0F
            NewEffectsParameters.Gain = 0.0F
            NewEffectsParameters.PostEqBandwidth = 2400.0F
            NewEffectsParameters.PostEqCenterFrequency = 2400.0F
            NewEffectsParameters.PreLowpassCutoff = 15.0F
        End If
        'Edge 0.0f to 100.0f
        If NewEffectsParameters.Edge < Microsoft.DirectX.DirectSound.DistortionEffect.EdgeMin _
        Then NewEffectsParameters.Edge = Microsoft.DirectX.DirectSound.DistortionEffect.EdgeMin
        If NewEffectsParameters.Edge > Microsoft.DirectX.DirectSound.DistortionEffect.EdgeMax _
        Then NewEffectsParameters.Edge = Microsoft.DirectX.DirectSound.DistortionEffect.EdgeMax
        'Gain -60.0f to 0.0f
        If NewEffectsParameters.Gain < Microsoft.DirectX.DirectSound.DistortionEffect.GainMin _
        Then NewEffectsParameters.Gain = Microsoft.DirectX.DirectSound.DistortionEffect.GainMin
        If NewEffectsParameters.Gain > Microsoft.DirectX.DirectSound.DistortionEffect.GainMax _
        Then NewEffectsParameters.Gain = Microsoft.DirectX.DirectSound.DistortionEffect.GainMax
        'PostEqBandwidth 100.0f to 8000.0f
        If NewEffectsParameters.PostEqBandwidth < Microsoft.DirectX.DirectSound.DistortionEffect.PostEqBandwidthMin _
        Then NewEffectsParameters.PostEqBandwidth = Microsoft.DirectX.DirectSound.DistortionEffect.PostEqBandwidthMin
        If NewEffectsParameters.PostEqBandwidth > Microsoft.DirectX.DirectSound.DistortionEffect.PostEqBandwidthMax _
        Then NewEffectsParameters.PostEqBandwidth = Microsoft.DirectX.DirectSound.DistortionEffect.PostEqBandwidthMax
        'PostEqCenterFrequency 100.0f to 8000.0f
        If NewEffectsParameters.PostEqCenterFrequency < Microsoft.DirectX.DirectSound.DistortionEffect.PostEqCenterFrequencyMin _
        Then NewEffectsParameters.PostEqCenterFrequency = Microsoft.DirectX.DirectSound.DistortionEffect.PostEqCenterFrequencyMin
        If NewEffectsParameters.PostEqCenterFrequency > Microsoft.DirectX.DirectSound.DistortionEffect.PostEqCenterFrequencyMax _
        Then NewEffectsParameters.PostEqCenterFrequency = Microsoft.DirectX.DirectSound.DistortionEffect.PostEqCenterFrequencyMax
        'PreLowpassCutoff 100.0f to 8000.0f
        If NewEffectsParameters.PreLowpassCutoff < Microsoft.DirectX.DirectSound.DistortionEffect.PreLowPassCutoffMin _
        Then NewEffectsParameters.PreLowpassCutoff = Microsoft.DirectX.DirectSound.DistortionEffect.PreLowPassCutoffMin
        If NewEffectsParameters.PreLowpassCutoff > Microsoft.DirectX.DirectSound.DistortionEffect.PreLowPassCutoffMax _
        Then NewEffectsParameters.PreLowpassCutoff = Microsoft.DirectX.DirectSound.DistortionEffect.PreLowPassCutoffMax
        Exit Sub
EndWithError:
        On Error GoTo 0
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same pattern as dxFxChorusParamsGet: any missing precondition returns the delay defaults.
    ''' </summary>
    Private Function dxFxDelayParamsGet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, Optional ByVal ReturnDefaultParameters As Boolean = False) As Microsoft.DirectX.DirectSound.EffectsEcho
        'Get the current delay FX settings
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) _
        AndAlso Me.dxCanUseEffects _
        AndAlso Me.dxFxChainIndexDelay >= 0 Then
            dxFxDelayParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexDelay).AllParameters, Microsoft.DirectX.DirectSound.EffectsEcho)
            'Return the current FX
            dxFxDelayParamsRestrict(dxFxDelayParamsGet, ReturnDefaultParameters)
            Exit Function
        End If
EndWithError:
        'Return the default values
        dxFxDelayParamsRestrict(dxFxDelayParamsGet, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Fails when the buffer is Nothing or the delay has no chain index; out-of-range values are
    ''' clamped.
    ''' </summary>
    Private Function dxFxDelayParamsSet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, ByVal NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsEcho, Optional ByVal ResetParameters As Boolean = False) As Boolean
        'Resets the FX settings to defaults or assigns a new FX setting
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            If Me.dxFxChainIndexDelay < 0 Then
                GoTo EndWithError
            Else
                If ResetParameters Then
                    NewEffectsParameters = dxFxDelayParamsGet(DirectSoundBuffer, True)
                End If
                'Test for absolute minimum and maximum values
                dxFxDelayParamsRestrict(NewEffectsParameters, False)
                DirectSoundBuffer.GetEffects(Me.dxFxChainIndexDelay).AllParameters = NewEffectsParameters
                dxFxDelayParamsSet = True
                Exit Function
            End If
        End If
EndWithError:
        On Error GoTo 0
        dxFxDelayParamsSet = False
        Exit Function
    End Function

    ''' <summary>
    ''' The defaults use equal left and right delays and WetDryMix 0, so a reset delay passes only
    ''' the dry signal.
    ''' </summary>
    Private Sub dxFxDelayParamsRestrict(ByRef NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsEcho, Optional ByVal ResetToDefault As Boolean = False)
        'Check that the parameters match the min and max size settings
        On Error GoTo EndWithError
        If ResetToDefault Then
            NewEffectsParameters.Feedback = 50.0F
            NewEffectsParameters.LeftDelay = 500.0F
            NewEffectsParameters.PanDelay = 0
            NewEffectsParameters.RightDelay = 500.0F
            NewEffectsParameters.WetDryMix = 0.0F
        End If
        'As the feedback value approaches 100 percent, certain sound cards can create infinite-feedback scenarios.
        'Feedback min -> 0 | max -> 100
        If NewEffectsParameters.Feedback < Microsoft.DirectX.DirectSound.EchoEffect.FeedbackMin _
        Then NewEffectsParameters.Feedback = Microsoft.DirectX.DirectSound.EchoEffect.FeedbackMin
        If NewEffectsParameters.Feedback > Microsoft.DirectX.DirectSound.EchoEffect.FeedbackMax _
        Then NewEffectsParameters.Feedback = Microsoft.DirectX.DirectSound.EchoEffect.FeedbackMax
        'LeftDelay 1.0 to 2000.0
        If NewEffectsParameters.LeftDelay < Microsoft.DirectX.DirectSound.EchoEffect.LeftDelayMin _
        Then NewEffectsParameters.LeftDelay = Microsoft.DirectX.DirectSound.EchoEffect.LeftDelayMin
        If NewEffectsParameters.LeftDelay > Microsoft.DirectX.DirectSound.EchoEffect.LeftDelayMax _
        Then NewEffectsParameters.LeftDelay = Microsoft.DirectX.DirectSound.EchoEffect.LeftDelayMax
        'PanDelay 0 to 1
        If NewEffectsParameters.PanDelay < 0 _
        Then NewEffectsParameters.PanDelay = 0
        If NewEffectsParameters.PanDelay > 1 _
        Then NewEffectsParameters.PanDelay = 1
        'RightDelay 1.0 to 2000.0
        If NewEffectsParameters.RightDelay < Microsoft.DirectX.DirectSound.EchoEffect.RightDelayMin _
        Then NewEffectsParameters.RightDelay = Microsoft.DirectX.DirectSound.EchoEffect.RightDelayMin
        If NewEffectsParameters.RightDelay > Microsoft.DirectX.DirectSound.EchoEffect.RightDelayMax _
        Then NewEffectsParameters.RightDelay = Microsoft.DirectX.DirectSound.EchoEffect.RightDelayMax
        'WetDryMix 0.0 to 100.0
        If NewEffectsParameters.WetDryMix < Microsoft.DirectX.DirectSound.EchoEffect.WetDryMixMin _
        Then NewEffectsParameters.WetDryMix = Microsoft.DirectX.DirectSound.EchoEffect.WetDryMixMin
        If NewEffectsParameters.WetDryMix > Microsoft.DirectX.DirectSound.EchoEffect.WetDryMixMax _
        Then NewEffectsParameters.WetDryMix = Microsoft.DirectX.DirectSound.EchoEffect.WetDryMixMax
        Exit Sub
EndWithError:
        On Error GoTo 0
        Exit Sub
    End Sub

    ''' <summary>
    ''' Each band has its own chain index. A band whose index is -1, a Nothing buffer or disabled
    ''' effects fall through to EndWithError. That path returns an unread parameter set, only
    ''' clamped into range.
    ''' </summary>
    Private Function dxFxEqualizerParamsGet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, ByVal EqualizerBand As AudioPlayer.AudioFxEqualizerBand, Optional ByVal ReturnDefaultParameters As Boolean = False) As Microsoft.DirectX.DirectSound.EffectsParamEq
        'Get the current equalizer FX settings
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) _
        AndAlso Me.dxCanUseEffects Then
            Select Case EqualizerBand
                Case AudioFxEqualizerBand.EqBand01
                    If Me.dxFxChainIndexEqualizer01 >= 0 Then
                        dxFxEqualizerParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer01).AllParameters, Microsoft.DirectX.DirectSound.EffectsParamEq)
                        'Return the current FX
                        dxFxEqualizerParamsRestrict(dxFxEqualizerParamsGet, EqualizerBand, ReturnDefaultParameters)
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand02
                    If Me.dxFxChainIndexEqualizer02 >= 0 Then
                        dxFxEqualizerParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer02).AllParameters, Microsoft.DirectX.DirectSound.EffectsParamEq)
                        'Return the current FX
                        dxFxEqualizerParamsRestrict(dxFxEqualizerParamsGet, EqualizerBand, ReturnDefaultParameters)
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand03
                    If Me.dxFxChainIndexEqualizer03 >= 0 Then
                        dxFxEqualizerParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer03).AllParameters, Microsoft.DirectX.DirectSound.EffectsParamEq)
                        'Return the current FX
                        dxFxEqualizerParamsRestrict(dxFxEqualizerParamsGet, EqualizerBand, ReturnDefaultParameters)
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand04
                    If Me.dxFxChainIndexEqualizer04 >= 0 Then
                        dxFxEqualizerParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer04).AllParameters, Microsoft.DirectX.DirectSound.EffectsParamEq)
                        'Return the current FX
                        dxFxEqualizerParamsRestrict(dxFxEqualizerParamsGet, EqualizerBand, ReturnDefaultParameters)
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand05
                    If Me.dxFxChainIndexEqualizer05 >= 0 Then
                        dxFxEqualizerParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer05).AllParameters, Microsoft.DirectX.DirectSound.EffectsParamEq)
                        'Return the current FX
                        dxFxEqualizerParamsRestrict(dxFxEqualizerParamsGet, EqualizerBand, ReturnDefaultParameters)
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand06
                    If Me.dxFxChainIndexEqualizer06 >= 0 Then
                        dxFxEqualizerParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer06).AllParameters, Microsoft.DirectX.DirectSound.EffectsParamEq)
                        'Return the current FX
                        dxFxEqualizerParamsRestrict(dxFxEqualizerParamsGet, EqualizerBand, ReturnDefaultParameters)
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand07
                    If Me.dxFxChainIndexEqualizer07 >= 0 Then
                        dxFxEqualizerParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer07).AllParameters, Microsoft.DirectX.DirectSound.EffectsParamEq)
                        'Return the current FX
                        dxFxEqualizerParamsRestrict(dxFxEqualizerParamsGet, EqualizerBand, ReturnDefaultParameters)
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand08
                    If Me.dxFxChainIndexEqualizer08 >= 0 Then
                        dxFxEqualizerParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer08).AllParameters, Microsoft.DirectX.DirectSound.EffectsParamEq)
                        'Return the current FX
                        dxFxEqualizerParamsRestrict(dxFxEqualizerParamsGet, EqualizerBand, ReturnDefaultParameters)
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand09
                    If Me.dxFxChainIndexEqualizer09 >= 0 Then
                        dxFxEqualizerParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer09).AllParameters, Microsoft.DirectX.DirectSound.EffectsParamEq)
                        'Return the current FX
                        dxFxEqualizerParamsRestrict(dxFxEqualizerParamsGet, EqualizerBand, ReturnDefaultParameters)
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand10
                    If Me.dxFxChainIndexEqualizer10 >= 0 Then
                        dxFxEqualizerParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer10).AllParameters, Microsoft.DirectX.DirectSound.EffectsParamEq)
                        'Return the current FX
                        dxFxEqualizerParamsRestrict(dxFxEqualizerParamsGet, EqualizerBand, ReturnDefaultParameters)
                        Exit Function
                    End If
            End Select
        End If
EndWithError:
        'Return the restricted values
        dxFxEqualizerParamsRestrict(dxFxEqualizerParamsGet, CType(-1, AudioFxEqualizerBand), False)
        Exit Function
    End Function

    ''' <summary>
    ''' Returns False for a Nothing buffer, for a band outside EqBand01 to EqBand10, and for a band
    ''' whose chain index is -1.
    ''' </summary>
    Private Function dxFxEqualizerParamsSet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, ByVal NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsParamEq, ByVal EqualizerBand As AudioPlayer.AudioFxEqualizerBand, Optional ByVal ResetParameters As Boolean = False) As Boolean
        'Resets the FX settings to defaults or assigns a new FX setting
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            Select Case EqualizerBand
                Case AudioFxEqualizerBand.EqBand01
                    If Me.dxFxChainIndexEqualizer01 >= 0 Then
                        If ResetParameters Then
                            NewEffectsParameters = dxFxEqualizerParamsGet(DirectSoundBuffer, EqualizerBand, True)
                        End If
                        'Test for absolute minimum and maximum values
                        dxFxEqualizerParamsRestrict(NewEffectsParameters, AudioFxEqualizerBand.EqBand01, False)
                        DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer01).AllParameters = NewEffectsParameters
                        dxFxEqualizerParamsSet = True
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand02
                    If Me.dxFxChainIndexEqualizer02 >= 0 Then
                        If ResetParameters Then
                            NewEffectsParameters = dxFxEqualizerParamsGet(DirectSoundBuffer, EqualizerBand, True)
                        End If
                        'Test for absolute minimum and maximum values
                        dxFxEqualizerParamsRestrict(NewEffectsParameters, AudioFxEqualizerBand.EqBand02, False)
                        DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer02).AllParameters = NewEffectsParameters
                        dxFxEqualizerParamsSet = True
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand03
                    If Me.dxFxChainIndexEqualizer03 >= 0 Then
                        If ResetParameters Then
                            NewEffectsParameters = dxFxEqualizerParamsGet(DirectSoundBuffer, EqualizerBand, True)
                        End If
                        'Test for absolute minimum and maximum values
                        dxFxEqualizerParamsRestrict(NewEffectsParameters, AudioFxEqualizerBand.EqBand03, False)
                        DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer03).AllParameters = NewEffectsParameters
                        dxFxEqualizerParamsSet = True
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand04
                    If Me.dxFxChainIndexEqualizer04 >= 0 Then
                        If ResetParameters Then
                            NewEffectsParameters = dxFxEqualizerParamsGet(DirectSoundBuffer, EqualizerBand, True)
                        End If
                        'Test for absolute minimum and maximum values
                        dxFxEqualizerParamsRestrict(NewEffectsParameters, AudioFxEqualizerBand.EqBand04, False)
                        DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer04).AllParameters = NewEffectsParameters
                        dxFxEqualizerParamsSet = True
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand05
                    If Me.dxFxChainIndexEqualizer05 >= 0 Then
                        If ResetParameters Then
                            NewEffectsParameters = dxFxEqualizerParamsGet(DirectSoundBuffer, EqualizerBand, True)
                        End If
                        'Test for absolute minimum and maximum values
                        dxFxEqualizerParamsRestrict(NewEffectsParameters, AudioFxEqualizerBand.EqBand05, False)
                        DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer05).AllParameters = NewEffectsParameters
                        dxFxEqualizerParamsSet = True
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand06
                    If Me.dxFxChainIndexEqualizer06 >= 0 Then
                        If ResetParameters Then
                            NewEffectsParameters = dxFxEqualizerParamsGet(DirectSoundBuffer, EqualizerBand, True)
                        End If
                        'Test for absolute minimum and maximum values
                        dxFxEqualizerParamsRestrict(NewEffectsParameters, AudioFxEqualizerBand.EqBand06, False)
                        DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer06).AllParameters = NewEffectsParameters
                        dxFxEqualizerParamsSet = True
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand07
                    If Me.dxFxChainIndexEqualizer07 >= 0 Then
                        If ResetParameters Then
                            NewEffectsParameters = dxFxEqualizerParamsGet(DirectSoundBuffer, EqualizerBand, True)
                        End If
                        'Test for absolute minimum and maximum values
                        dxFxEqualizerParamsRestrict(NewEffectsParameters, AudioFxEqualizerBand.EqBand07, False)
                        DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer07).AllParameters = NewEffectsParameters
                        dxFxEqualizerParamsSet = True
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand08
                    If Me.dxFxChainIndexEqualizer08 >= 0 Then
                        If ResetParameters Then
                            NewEffectsParameters = dxFxEqualizerParamsGet(DirectSoundBuffer, EqualizerBand, True)
                        End If
                        'Test for absolute minimum and maximum values
                        dxFxEqualizerParamsRestrict(NewEffectsParameters, AudioFxEqualizerBand.EqBand08, False)
                        DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer08).AllParameters = NewEffectsParameters
                        dxFxEqualizerParamsSet = True
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand09
                    If Me.dxFxChainIndexEqualizer09 >= 0 Then
                        If ResetParameters Then
                            NewEffectsParameters = dxFxEqualizerParamsGet(DirectSoundBuffer, EqualizerBand, True)
                        End If
                        'Test for absolute minimum and maximum values
                        dxFxEqualizerParamsRestrict(NewEffectsParameters, AudioFxEqualizerBand.EqBand09, False)
                        DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer09).AllParameters = NewEffectsParameters
                        dxFxEqualizerParamsSet = True
                        Exit Function
                    End If
                Case AudioFxEqualizerBand.EqBand10
                    If Me.dxFxChainIndexEqualizer10 >= 0 Then
                        If ResetParameters Then
                            NewEffectsParameters = dxFxEqualizerParamsGet(DirectSoundBuffer, EqualizerBand, True)
                        End If
                        'Test for absolute minimum and maximum values
                        dxFxEqualizerParamsRestrict(NewEffectsParameters, AudioFxEqualizerBand.EqBand10, False)
                        DirectSoundBuffer.GetEffects(Me.dxFxChainIndexEqualizer10).AllParameters = NewEffectsParameters
                        dxFxEqualizerParamsSet = True
                        Exit Function
                    End If
            End Select
        End If
EndWithError:
        dxFxEqualizerParamsSet = False
        Exit Function
    End Function

    ''' <summary>
    ''' The default centres run from 33 Hz to 16551 Hz and roughly double from one band to the next,
    ''' with bandwidth 9 and gain 0 on each. A band outside 1 to 10 with ResetToDefault exits before
    ''' clamping, leaving the parameters as passed.
    ''' </summary>
    Private Sub dxFxEqualizerParamsRestrict(ByRef NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsParamEq, ByVal EqualizerBand As AudioPlayer.AudioFxEqualizerBand, Optional ByVal ResetToDefault As Boolean = False)
        'Restrict the ranes of the FX settings
        On Error GoTo EndWithError
        If ResetToDefault Then
            NewEffectsParameters.Bandwidth = 9.0F
            Select Case EqualizerBand
                Case AudioFxEqualizerBand.EqBand01
                    NewEffectsParameters.Center = 33.0F
                Case AudioFxEqualizerBand.EqBand02
                    NewEffectsParameters.Center = 66.0F
                Case AudioFxEqualizerBand.EqBand03
                    NewEffectsParameters.Center = 131.0F
                Case AudioFxEqualizerBand.EqBand04
                    NewEffectsParameters.Center = 262.0F
                Case AudioFxEqualizerBand.EqBand05
                    NewEffectsParameters.Center = 523.0F
                Case AudioFxEqualizerBand.EqBand06
                    NewEffectsParameters.Center = 1044.0F
                Case AudioFxEqualizerBand.EqBand07
                    NewEffectsParameters.Center = 2048.0F
                Case AudioFxEqualizerBand.EqBand08
                    NewEffectsParameters.Center = 4157.0F
                Case AudioFxEqualizerBand.EqBand09
                    NewEffectsParameters.Center = 8295.0F
                Case AudioFxEqualizerBand.EqBand10
                    NewEffectsParameters.Center = 16551.0F
                Case Else
                    Exit Sub
            End Select
            NewEffectsParameters.Gain = 0.0F
        End If
        'Center min is on the bottom end of the frequency range and 20hz and the max on the upper limit of 20khz (20,000hz)
        If NewEffectsParameters.Center < Microsoft.DirectX.DirectSound.ParamEqEffect.CenterMin _
        Then NewEffectsParameters.Center = Microsoft.DirectX.DirectSound.ParamEqEffect.CenterMin
        If NewEffectsParameters.Center > Microsoft.DirectX.DirectSound.ParamEqEffect.CenterMax _
        Then NewEffectsParameters.Center = Microsoft.DirectX.DirectSound.ParamEqEffect.CenterMax
        'Bandwidth 1.0 to 36.0
        If NewEffectsParameters.Bandwidth < Microsoft.DirectX.DirectSound.ParamEqEffect.BandwidthMin _
        Then NewEffectsParameters.Bandwidth = Microsoft.DirectX.DirectSound.ParamEqEffect.BandwidthMin
        If NewEffectsParameters.Bandwidth > Microsoft.DirectX.DirectSound.ParamEqEffect.BandwidthMax _
        Then NewEffectsParameters.Bandwidth = Microsoft.DirectX.DirectSound.ParamEqEffect.BandwidthMax
        'Gain
        If NewEffectsParameters.Gain < Microsoft.DirectX.DirectSound.ParamEqEffect.GainMin _
        Then NewEffectsParameters.Gain = Microsoft.DirectX.DirectSound.ParamEqEffect.GainMin
        If NewEffectsParameters.Gain > Microsoft.DirectX.DirectSound.ParamEqEffect.GainMax _
        Then NewEffectsParameters.Gain = Microsoft.DirectX.DirectSound.ParamEqEffect.GainMax
        Exit Sub
EndWithError:
        On Error GoTo 0
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same pattern as dxFxChorusParamsGet: any missing precondition returns the flanger defaults.
    ''' </summary>
    Private Function dxFxFlangerParamsGet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, Optional ByVal ReturnDefaultParameters As Boolean = False) As Microsoft.DirectX.DirectSound.EffectsFlanger
        'Get the current flange FX settings
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) _
        AndAlso Me.dxCanUseEffects _
        AndAlso Me.dxFxChainIndexFlanger >= 0 Then
            dxFxFlangerParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexFlanger).AllParameters, Microsoft.DirectX.DirectSound.EffectsFlanger)
            'Return the current FX
            dxFxFlangerParamsRestrict(dxFxFlangerParamsGet, ReturnDefaultParameters)
            Exit Function
        End If
EndWithError:
        'Return the default values
        dxFxFlangerParamsRestrict(dxFxFlangerParamsGet, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Fails when the buffer is Nothing or the flanger has no chain index; out-of-range values are
    ''' clamped.
    ''' </summary>
    Private Function dxFxFlangerParamsSet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, ByVal NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsFlanger, Optional ByVal ResetParameters As Boolean = False) As Boolean
        'Reset the FX settings to defaults or assign a new FX setting
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            If Me.dxFxChainIndexFlanger < 0 Then
                GoTo EndWithError
            Else
                If ResetParameters Then
                    NewEffectsParameters = dxFxFlangerParamsGet(DirectSoundBuffer, True)
                End If
                'Test for absolute minimum and maximum values
                dxFxFlangerParamsRestrict(NewEffectsParameters, False)
                DirectSoundBuffer.GetEffects(Me.dxFxChainIndexFlanger).AllParameters = NewEffectsParameters
                dxFxFlangerParamsSet = True
                Exit Function
            End If
        End If
EndWithError:
        On Error GoTo 0
        dxFxFlangerParamsSet = False
        Exit Function
    End Function

    ''' <summary>
    ''' WetDryMix 0 in the defaults leaves only the dry signal after a reset.
    ''' </summary>
    Private Sub dxFxFlangerParamsRestrict(ByRef NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsFlanger, Optional ByVal ResetToDefault As Boolean = False)
        'Restrict the ranes of the FX settings
        On Error GoTo EndWithError
        If ResetToDefault Then
            NewEffectsParameters.Delay = 2.0F
            NewEffectsParameters.Depth = 100.0F
            NewEffectsParameters.Feedback = -50.0F
            NewEffectsParameters.Frequency = 0.0F
            NewEffectsParameters.Phase = 2
            NewEffectsParameters.Waveform = 1
            NewEffectsParameters.WetDryMix = 0.0F
        End If
        'Delay 0.0 to 4.0
        If NewEffectsParameters.Delay < Microsoft.DirectX.DirectSound.FlangerEffect.DelayMin _
        Then NewEffectsParameters.Delay = Microsoft.DirectX.DirectSound.FlangerEffect.DelayMin
        If NewEffectsParameters.Delay > Microsoft.DirectX.DirectSound.FlangerEffect.DelayMax _
        Then NewEffectsParameters.Delay = Microsoft.DirectX.DirectSound.FlangerEffect.DelayMax
        'Depth 0.0 to 100.0
        If NewEffectsParameters.Depth < Microsoft.DirectX.DirectSound.FlangerEffect.DepthMin _
        Then NewEffectsParameters.Depth = Microsoft.DirectX.DirectSound.FlangerEffect.DepthMin
        If NewEffectsParameters.Depth > Microsoft.DirectX.DirectSound.FlangerEffect.DepthMax _
        Then NewEffectsParameters.Depth = Microsoft.DirectX.DirectSound.FlangerEffect.DepthMax
        'Feedback from -99.0 to 99.0
        If NewEffectsParameters.Feedback < Microsoft.DirectX.DirectSound.FlangerEffect.FeedbackMin _
        Then NewEffectsParameters.Feedback = Microsoft.DirectX.DirectSound.FlangerEffect.FeedbackMin
        If NewEffectsParameters.Feedback > Microsoft.DirectX.DirectSound.FlangerEffect.FeedbackMax _
        Then NewEffectsParameters.Feedback = Microsoft.DirectX.DirectSound.FlangerEffect.FeedbackMax
        'Frequency 0.0 to 10.0
        If NewEffectsParameters.Frequency < Microsoft.DirectX.DirectSound.FlangerEffect.FrequencyMin _
        Then NewEffectsParameters.Frequency = Microsoft.DirectX.DirectSound.FlangerEffect.FrequencyMin
        If NewEffectsParameters.Frequency > Microsoft.DirectX.DirectSound.FlangerEffect.FrequencyMax _
        Then NewEffectsParameters.Frequency = Microsoft.DirectX.DirectSound.FlangerEffect.FrequencyMax
        'Phase 0 to 4
        If NewEffectsParameters.Phase < 0 _
        Then NewEffectsParameters.Phase = 0
        If NewEffectsParameters.Phase > 4 _
        Then NewEffectsParameters.Phase = 4
        'Waveform 0=Sine and 1=Triangle
        If NewEffectsParameters.Waveform < 0 _
        Then NewEffectsParameters.Waveform = 0
        If NewEffectsParameters.Waveform > 1 _
        Then NewEffectsParameters.Waveform = 1
        'WetDryMix 0.0 to 100.0
        If NewEffectsParameters.WetDryMix < Microsoft.DirectX.DirectSound.FlangerEffect.WetDryMixMin _
        Then NewEffectsParameters.WetDryMix = Microsoft.DirectX.DirectSound.FlangerEffect.WetDryMixMin
        If NewEffectsParameters.WetDryMix > Microsoft.DirectX.DirectSound.FlangerEffect.WetDryMixMax _
        Then NewEffectsParameters.WetDryMix = Microsoft.DirectX.DirectSound.FlangerEffect.WetDryMixMax
        Exit Sub
EndWithError:
        On Error GoTo 0
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same pattern as dxFxChorusParamsGet: any missing precondition returns the reverb defaults.
    ''' </summary>
    Private Function dxFxReverbParamsGet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, Optional ByVal ReturnDefaultParameters As Boolean = False) As Microsoft.DirectX.DirectSound.EffectsWavesReverb
        'Get the current reverb FX settings
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) _
        AndAlso Me.dxCanUseEffects _
        AndAlso Me.dxFxChainIndexReverb >= 0 Then
            dxFxReverbParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexReverb).AllParameters, Microsoft.DirectX.DirectSound.EffectsWavesReverb)
            'Return the current FX
            dxFxReverbParamsRestrict(dxFxReverbParamsGet, ReturnDefaultParameters)
            Exit Function
        End If
EndWithError:
        'Return the default values
        dxFxReverbParamsRestrict(dxFxReverbParamsGet, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Fails when the buffer is Nothing or the reverb has no chain index; out-of-range values are
    ''' clamped.
    ''' </summary>
    Private Function dxFxReverbParamsSet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, ByVal NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsWavesReverb, Optional ByVal ResetParameters As Boolean = False) As Boolean
        'Resets the FX settings to defaults or assigns a new FX setting
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            If Me.dxFxChainIndexReverb < 0 Then
                GoTo EndWithError
            Else
                If ResetParameters Then
                    NewEffectsParameters = dxFxReverbParamsGet(DirectSoundBuffer, True)
                End If
                'Test for absolute minimum and maximum values
                dxFxReverbParamsRestrict(NewEffectsParameters, False)
                DirectSoundBuffer.GetEffects(Me.dxFxChainIndexReverb).AllParameters = NewEffectsParameters
                dxFxReverbParamsSet = True
                Exit Function
            End If
        End If
EndWithError:
        On Error GoTo 0
        dxFxReverbParamsSet = False
        Exit Function
    End Function

    ''' <summary>
    ''' The default ReverbTime of 0 is below the library minimum, so the clamp below raises it to
    ''' ReverbTimeMin.
    ''' </summary>
    Private Sub dxFxReverbParamsRestrict(ByRef NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsWavesReverb, Optional ByVal ResetToDefault As Boolean = False)
        'Restrict the ranes of the FX settings
        On Error GoTo EndWithError
        If ResetToDefault Then
            NewEffectsParameters.HighFrequencyRtRatio = 0.001F
            NewEffectsParameters.InGain = 0.0F
            NewEffectsParameters.ReverbMix = 0.0F
            NewEffectsParameters.ReverbTime = 0.0F
        End If
        'HighFrequencyRtRatio 0.001 to 0.999
        If NewEffectsParameters.HighFrequencyRtRatio < Microsoft.DirectX.DirectSound.WavesReverbEffect.HighFrequencyRtRatioMin _
        Then NewEffectsParameters.HighFrequencyRtRatio = Microsoft.DirectX.DirectSound.WavesReverbEffect.HighFrequencyRtRatioMin
        If NewEffectsParameters.HighFrequencyRtRatio > Microsoft.DirectX.DirectSound.WavesReverbEffect.HighFrequencyRtRatioMax _
        Then NewEffectsParameters.HighFrequencyRtRatio = Microsoft.DirectX.DirectSound.WavesReverbEffect.HighFrequencyRtRatioMax
        'InGain -96.0 to 0.0
        If NewEffectsParameters.InGain < Microsoft.DirectX.DirectSound.WavesReverbEffect.InGainMin _
        Then NewEffectsParameters.InGain = Microsoft.DirectX.DirectSound.WavesReverbEffect.InGainMin
        If NewEffectsParameters.InGain > Microsoft.DirectX.DirectSound.WavesReverbEffect.InGainMax _
        Then NewEffectsParameters.InGain = Microsoft.DirectX.DirectSound.WavesReverbEffect.InGainMax
        'ReverbMix -96.0 to 0.0
        If NewEffectsParameters.ReverbMix < Microsoft.DirectX.DirectSound.WavesReverbEffect.ReverbMixMin _
        Then NewEffectsParameters.ReverbMix = Microsoft.DirectX.DirectSound.WavesReverbEffect.ReverbMixMin
        If NewEffectsParameters.ReverbMix > Microsoft.DirectX.DirectSound.WavesReverbEffect.ReverbMixMax _
        Then NewEffectsParameters.ReverbMix = Microsoft.DirectX.DirectSound.WavesReverbEffect.ReverbMixMax
        'ReverbTime 0.001 to 3000.0
        If NewEffectsParameters.ReverbTime < Microsoft.DirectX.DirectSound.WavesReverbEffect.ReverbTimeMin _
        Then NewEffectsParameters.ReverbTime = Microsoft.DirectX.DirectSound.WavesReverbEffect.ReverbTimeMin
        If NewEffectsParameters.ReverbTime > Microsoft.DirectX.DirectSound.WavesReverbEffect.ReverbTimeMax _
        Then NewEffectsParameters.ReverbTime = Microsoft.DirectX.DirectSound.WavesReverbEffect.ReverbTimeMax
        Exit Sub
EndWithError:
        On Error GoTo 0
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same pattern as dxFxChorusParamsGet: any missing precondition returns the superverb
    ''' defaults.
    ''' </summary>
    Private Function dxFxSuperverbParamsGet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, Optional ByVal ReturnDefaultParameters As Boolean = False) As Microsoft.DirectX.DirectSound.EffectsInteractive3DLevel2Reverb
        'Get the current superverb FX settings
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) _
        AndAlso Me.dxCanUseEffects _
        AndAlso Me.dxFxChainIndexSuperverb >= 0 Then
            dxFxSuperverbParamsGet = CType(DirectSoundBuffer.GetEffects(Me.dxFxChainIndexSuperverb).AllParameters, Microsoft.DirectX.DirectSound.EffectsInteractive3DLevel2Reverb)
            'Return the current FX
            dxFxSuperverbParamsRestrict(dxFxSuperverbParamsGet, ReturnDefaultParameters)
            Exit Function
        End If
EndWithError:
        'Return the default values
        dxFxSuperverbParamsRestrict(dxFxSuperverbParamsGet, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Fails when the buffer is Nothing or the superverb has no chain index; out-of-range values
    ''' are clamped.
    ''' </summary>
    Private Function dxFxSuperverbParamsSet(ByRef DirectSoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer, ByVal NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsInteractive3DLevel2Reverb, Optional ByVal ResetParameters As Boolean = False) As Boolean
        'Resets the FX settings to defaults or assigns a new FX setting
        On Error GoTo EndWithError
        If Not (DirectSoundBuffer Is Nothing) Then
            If Me.dxFxChainIndexSuperverb < 0 Then
                GoTo EndWithError
            Else
                If ResetParameters Then
                    NewEffectsParameters = dxFxSuperverbParamsGet(DirectSoundBuffer, True)
                End If
                'Test for absolute minimum and maximum values
                dxFxSuperverbParamsRestrict(NewEffectsParameters, False)
                DirectSoundBuffer.GetEffects(Me.dxFxChainIndexSuperverb).AllParameters = NewEffectsParameters
                dxFxSuperverbParamsSet = True
                Exit Function
            End If
        End If
EndWithError:
        On Error GoTo 0
        dxFxSuperverbParamsSet = False
        Exit Function
    End Function

    ''' <summary>
    ''' With ResetToDefault, the whole parameter set is replaced by the CarpetedHallway preset
    ''' values and then clamped like any input.
    ''' </summary>
    Private Sub dxFxSuperverbParamsRestrict(ByRef NewEffectsParameters As Microsoft.DirectX.DirectSound.EffectsInteractive3DLevel2Reverb, Optional ByVal ResetToDefault As Boolean = False)
        'Restrict the ranes of the FX settings
        On Error GoTo EndWithError
        If ResetToDefault Then
            Dim FxSuperverb As New Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect
            FxSuperverb.Preset = Microsoft.DirectX.DirectSound.EffectsEnvironmentPreset.CarpetedHallway
            NewEffectsParameters = FxSuperverb.AllParameters
        End If

        'DecayHfRatio 0.100 to 2.000
        If NewEffectsParameters.DecayHfRatio < Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DecayHfRatioMin _
        Then NewEffectsParameters.DecayHfRatio = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DecayHfRatioMin
        If NewEffectsParameters.DecayHfRatio > Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DecayHfRatioMax _
        Then NewEffectsParameters.DecayHfRatio = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DecayHfRatioMax
        'DecayTime 0.100 to 20.000
        If NewEffectsParameters.DecayTime < Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DecayTimeMin _
        Then NewEffectsParameters.DecayTime = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DecayTimeMin
        If NewEffectsParameters.DecayTime > Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DecayTimeMax _
        Then NewEffectsParameters.DecayTime = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DecayTimeMax
        'Density 0.0 to 100.0
        If NewEffectsParameters.Density < Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DensityMin _
        Then NewEffectsParameters.Density = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DensityMin
        If NewEffectsParameters.Density > Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DensityMax _
        Then NewEffectsParameters.Density = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DensityMax
        'Diffusion 0.0 to 100.0
        If NewEffectsParameters.Diffusion < Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DiffusionMin _
        Then NewEffectsParameters.Diffusion = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DiffusionMin
        If NewEffectsParameters.Diffusion > Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DiffusionMax _
        Then NewEffectsParameters.Diffusion = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.DiffusionMax
        'HfReference 20.0 to 20000.0
        If NewEffectsParameters.HfReference < Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.HfReferenceMin _
        Then NewEffectsParameters.HfReference = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.HfReferenceMin
        If NewEffectsParameters.HfReference > Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.HfReferenceMax _
        Then NewEffectsParameters.HfReference = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.HfReferenceMax
        'Reflections -10000 to 1000
        If NewEffectsParameters.Reflections < -10000 _
        Then NewEffectsParameters.Reflections = -10000
        If NewEffectsParameters.Reflections > 1000 _
        Then NewEffectsParameters.Reflections = 1000
        'ReflectionsDelay 0.0 to 300.0
        If NewEffectsParameters.ReflectionsDelay < Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.ReflectionsDelayMin _
        Then NewEffectsParameters.ReflectionsDelay = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.ReflectionsDelayMin
        If NewEffectsParameters.ReflectionsDelay > Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.ReflectionsDelayMax _
        Then NewEffectsParameters.ReflectionsDelay = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.ReflectionsDelayMax
        'Reverb -10000 to 2000
        If NewEffectsParameters.Reverb < -10000 _
        Then NewEffectsParameters.Reverb = -10000
        If NewEffectsParameters.Reverb > 2000 _
        Then NewEffectsParameters.Reverb = 2000
        'ReverbDelay 0.0 to 100.0
        If NewEffectsParameters.ReverbDelay < Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.ReverbDelayMin _
        Then NewEffectsParameters.ReverbDelay = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.ReverbDelayMin
        If NewEffectsParameters.ReverbDelay > Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.ReverbDelayMax _
        Then NewEffectsParameters.ReverbDelay = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.ReverbDelayMax
        'Room -10000 to 0
        If NewEffectsParameters.Room < -10000 _
        Then NewEffectsParameters.Room = -10000
        If NewEffectsParameters.Room > 0 _
        Then NewEffectsParameters.Room = 0
        'RoomHf -10000 to 0
        If NewEffectsParameters.RoomHf < -10000 _
        Then NewEffectsParameters.RoomHf = -10000
        If NewEffectsParameters.RoomHf > 0 _
        Then NewEffectsParameters.RoomHf = 0
        'RoomRolloffFactor min is 0.0 and the max is 10.0
        If NewEffectsParameters.RoomRolloffFactor < Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.RoomRollOffFactorMin _
        Then NewEffectsParameters.RoomRolloffFactor = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.RoomRollOffFactorMin
        If NewEffectsParameters.RoomRolloffFactor > Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.RoomRollOffFactorMax _
        Then NewEffectsParameters.RoomRolloffFactor = Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect.RoomRollOffFactorMax
        Exit Sub
EndWithError:
        On Error GoTo 0
        Exit Sub
    End Sub

    ''' <summary>
    ''' WaveSecondaryBuffer being Nothing is what marks a slot as free, both for AudioObjectCreate
    ''' and for every helper that returns early on Nothing.
    ''' </summary>
    Private Structure AudioBuffer
        Public WaveSecondaryBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer
        Public WaveBufferDescription As Microsoft.DirectX.DirectSound.BufferDescription
    End Structure

    ''' <summary>
    ''' Three views of one length. Samples counts frames per channel and is derived from Seconds.
    ''' </summary>
    Private Structure AudioDuration
        Public WaveDurationBytes As Integer
        Public WaveDurationSamples As Integer
        Public WaveDurationSeconds As Double
    End Structure

    Private Structure AudioEffects
        Public WaveFxChorus As AudioPlayer.AudioFxChorus
        Public WaveFxCompressor As AudioPlayer.AudioFxCompressor
        Public WaveFxCruncher As AudioPlayer.AudioFxCruncher
        Public WaveFxDelay As AudioPlayer.AudioFxDelay
        Public WaveFxEqualizer As AudioPlayer.AudioFxEqualizer
        Public WaveFxFlanger As AudioPlayer.AudioFxFlanger
        Public WaveFxReverb As AudioPlayer.AudioFxReverb
        Public WaveFxSuperverb As AudioPlayer.AudioFxSuperverb
    End Structure

    ''' <summary>
    ''' Snapshot rebuilt by dxSndFormatGet at the start of most public calls. WaveBitrate holds
    ''' BitsPerSample as read from the buffer format.
    ''' </summary>
    Private Structure AudioFormat
        Public WaveChannels As Integer
        Public WaveBitrate As Integer
        Public WaveSamplerate As Integer
        Public WaveDuration As AudioPlayer.AudioDuration
        Public WaveSpeed As AudioPlayer.AudioSpeed
    End Structure

    Private Structure AudioFxChorus
        Public FxChorus As Microsoft.DirectX.DirectSound.ChorusEffect
        Public FxChorusParameters As Microsoft.DirectX.DirectSound.EffectsChorus
        Public FxChorusEnabled As Boolean
    End Structure

    Private Structure AudioFxCompressor
        Public FxCompressor As Microsoft.DirectX.DirectSound.CompressorEffect
        Public FxCompressorParameters As Microsoft.DirectX.DirectSound.EffectsCompressor
        Public FxCompressorEnabled As Boolean
    End Structure

    Private Structure AudioFxCruncher
        Public FxCruncher As Microsoft.DirectX.DirectSound.DistortionEffect
        Public FxCruncherParameters As Microsoft.DirectX.DirectSound.EffectsDistortion
        Public FxCruncherEnabled As Boolean
    End Structure

    Private Structure AudioFxDelay
        Public FxDelay As Microsoft.DirectX.DirectSound.EchoEffect
        Public FxDelayParameters As Microsoft.DirectX.DirectSound.EffectsEcho
        Public FxDelayEnabled As Boolean
    End Structure

    Private Structure AudioFxEqualizer
        Public FxEqualizer As Microsoft.DirectX.DirectSound.ParamEqEffect
        Public FxEqualizerParameters01 As Microsoft.DirectX.DirectSound.EffectsParamEq
        Public FxEqualizerParameters02 As Microsoft.DirectX.DirectSound.EffectsParamEq
        Public FxEqualizerParameters03 As Microsoft.DirectX.DirectSound.EffectsParamEq
        Public FxEqualizerParameters04 As Microsoft.DirectX.DirectSound.EffectsParamEq
        Public FxEqualizerParameters05 As Microsoft.DirectX.DirectSound.EffectsParamEq
        Public FxEqualizerParameters06 As Microsoft.DirectX.DirectSound.EffectsParamEq
        Public FxEqualizerParameters07 As Microsoft.DirectX.DirectSound.EffectsParamEq
        Public FxEqualizerParameters08 As Microsoft.DirectX.DirectSound.EffectsParamEq
        Public FxEqualizerParameters09 As Microsoft.DirectX.DirectSound.EffectsParamEq
        Public FxEqualizerParameters10 As Microsoft.DirectX.DirectSound.EffectsParamEq
        Public FxEqualizerEnabled As Boolean
        Public FxEqualizerPreset As AudioPlayer.AudioFxEqualizerPreset
    End Structure

    ''' <summary>
    ''' Starts at 1. 0 and -1 match no band, which dxFxEqualizerParamsRestrict treats as having no
    ''' default centre.
    ''' </summary>
    Private Enum AudioFxEqualizerBand As Integer
        EqBand01 = 1
        EqBand02 = 2
        EqBand03 = 3
        EqBand04 = 4
        EqBand05 = 5
        EqBand06 = 6
        EqBand07 = 7
        EqBand08 = 8
        EqBand09 = 9
        EqBand10 = 10
    End Enum

    Private Enum AudioFxEqualizerPreset As Integer
        PresetGenreClassical = 0
        PresetGenreDance = 1
        PresetGenreJazz = 2
        PresetGenrePop = 3
        PresetGenreRock = 4
        PresetEqBassBoost = 5
        PresetEqBassCut = 6
        PresetEqMidBoost = 7
        PresetEqMidCut = 8
        PresetEqHighBoost = 9
        PresetEqHighCut = 10
        PresetEqLoudness = 11
        PresetVisualFrown = 12
        PresetVisualFlat = 13
        PresetVisualSmile = 14
    End Enum

    Private Structure AudioFxFlanger
        Public FxFlanger As Microsoft.DirectX.DirectSound.FlangerEffect
        Public FxFlangerParameters As Microsoft.DirectX.DirectSound.EffectsFlanger
        Public FxFlangerEnabled As Boolean
    End Structure

    Private Structure AudioFxReverb
        Public FxReverb As Microsoft.DirectX.DirectSound.WavesReverbEffect
        Public FxReverbParameters As Microsoft.DirectX.DirectSound.EffectsWavesReverb
        Public FxReverbEnabled As Boolean
    End Structure

    Private Structure AudioFxSuperverb
        Public FxSuperverb As Microsoft.DirectX.DirectSound.Interactive3DLevel2ReverbEffect
        Public FxSuperverbParameters As Microsoft.DirectX.DirectSound.EffectsInteractive3DLevel2Reverb
        Public FxSuperverbEnabled As Boolean
        Public FxSuperverbPreset As AudioPlayer.AudioFxSuperverbPreset
    End Structure

    Private Enum AudioFxSuperverbPreset As Integer
        PresetAlley = 0
        PresetArena = 1
        PresetAuditorium = 2
        PresetBathroom = 3
        PresetCarpetedHallway = 4
        PresetCave = 5
        PresetCity = 6
        PresetConcertHall = 7
        PresetDefault = 8
        PresetForest = 9
        PresetGeneric = 10
        PresetHallway = 11
        PresetHangar = 12
        PresetLargeHall = 13
        PresetLargeRoom = 14
        PresetLivingRoom = 15
        PresetMediumHall = 16
        PresetMediumRoom = 17
        PresetMountains = 18
        PresetPaddedCell = 19
        PresetParkingLot = 20
        PresetPlain = 21
        PresetPlate = 22
        PresetQuarry = 23
        PresetRoom = 24
        PresetSewerPipe = 25
        PresetSmallRoom = 26
        PresetStoneCorridor = 27
        PresetStoneRoom = 28
        PresetUnderWater = 29
    End Enum

    ''' <summary>
    ''' One playback slot. It is a value type held in an array, so fields are assigned in place
    ''' through Me.AudioObjects(i). Changing a local copy of an element would not update the slot.
    ''' </summary>
    Private Structure AudioObject
        Public WaveFilepath As String
        Public WaveFormat As AudioPlayer.AudioFormat
        Public WaveSettings As AudioPlayer.AudioSettings
        Public WaveBuffer As AudioPlayer.AudioBuffer
    End Structure

    ''' <summary>
    ''' WavePositionPercent is a fraction from 0 to 1, not 0 to 100.
    ''' </summary>
    Private Structure AudioPosition
        Public WavePositionBytes As Integer
        Public WavePositionSamples As Integer
        Public WavePositionSeconds As Double
        Public WavePositionPercent As Double
    End Structure

    ''' <summary>
    ''' Volume is a 0 to 1 fraction and pan is -1 to 1. Both are read back from the buffer after
    ''' each set, so they hold the applied value.
    ''' </summary>
    Private Structure AudioSettings
        Public WaveVolume As Double
        Public WavePanorama As Double
        Public WavePosition As AudioPlayer.AudioPosition
        Public WaveEffects As AudioPlayer.AudioEffects
    End Structure

    ''' <summary>
    ''' Multipliers of the file's own sample rate, where 1 is normal speed. After dxSndSpeedGet,
    ''' Minimum ≤ 1 ≤ Maximum always holds.
    ''' </summary>
    Private Structure AudioSpeed
        Public WaveSpeedMinimum As Double
        Public WaveSpeedValue As Double
        Public WaveSpeedMaximum As Double
    End Structure

End Class
