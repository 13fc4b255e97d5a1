' Stand-in for the DirectSound effect classes of Managed DirectX, which is Windows-only. Each effect
' object keeps the parameters that are set on it, but no sound passes through it. The limits are the
' ranges that AudioPlayer names beside each of its clamps.
Public Class DSoundHelper
    Public Shared ReadOnly StandardChorusGuid As New Guid("EFE6629C-81F7-4281-BD91-C9D604A95AF6")
    Public Shared ReadOnly StandardCompressorGuid As New Guid("EF011F79-4000-406D-87AF-BFFB3FC39D57")
    Public Shared ReadOnly StandardDistortionGuid As New Guid("EF114C90-CD1D-484E-96E5-09CFAF912A21")
    Public Shared ReadOnly StandardEchoGuid As New Guid("EF3E932C-D40B-4F51-8CCF-3F98F1B29D5D")
    Public Shared ReadOnly StandardParamEqGuid As New Guid("120CED89-3BF4-4173-A132-3CB406CF3231")
    Public Shared ReadOnly StandardFlangerGuid As New Guid("EFCA3D92-DFD8-4672-A603-7420894BAD98")
    Public Shared ReadOnly StandardWavesReverbGuid As New Guid("87FC0268-9A55-4360-95AA-004A1D9DE26C")
    Public Shared ReadOnly StandardInteractive3DLevel2ReverbGuid As New Guid("EF985E71-D5C7-42D4-BA4D-2D073E2E96F4")
End Class

Public Class ChorusEffect
    Public Const DelayMin As Single = 0.0F
    Public Const DelayMax As Single = 20.0F
    Public Const DepthMin As Single = 0.0F
    Public Const DepthMax As Single = 100.0F
    Public Const FeedbackMin As Single = -99.0F
    Public Const FeedbackMax As Single = 99.0F
    Public Const FrequencyMin As Single = 0.0F
    Public Const FrequencyMax As Single = 10.0F
    Public Const WetDryMixMin As Single = 0.0F
    Public Const WetDryMixMax As Single = 100.0F
    ''' <summary>
    ''' The stub stores any parameter values as given, even outside the Min and Max constants above.
    ''' DirectSound rejects out-of-range effect parameters.
    ''' </summary>
    Public Property AllParameters As EffectsChorus
End Class

Public Structure EffectsChorus
    Public Delay As Single
    Public Depth As Single
    Public Feedback As Single
    Public Frequency As Single
    Public Phase As Integer
    Public Waveform As Integer
    Public WetDryMix As Single
End Structure

Public Class CompressorEffect
    Public Const AttackMin As Single = 0.0F
    Public Const AttackMax As Single = 500.0F
    Public Const GainMin As Single = -60.0F
    Public Const GainMax As Single = 60.0F
    Public Const PreDelayMin As Single = 0.0F
    Public Const PreDelayMax As Single = 4.0F
    Public Const RatioMin As Single = 1.0F
    Public Const RatioMax As Single = 100.0F
    Public Const ReleaseMin As Single = 0.0F
    Public Const ReleaseMax As Single = 3000.0F
    Public Const ThresholdMin As Single = -60.0F
    Public Const ThresholdMax As Single = 0.0F
    Public Property AllParameters As EffectsCompressor
End Class

Public Structure EffectsCompressor
    Public Attack As Single
    Public Gain As Single
    Public Predelay As Single
    Public Ratio As Single
    Public Release As Single
    Public Threshold As Single
End Structure

Public Class DistortionEffect
    Public Const EdgeMin As Single = 0.0F
    Public Const EdgeMax As Single = 100.0F
    Public Const GainMin As Single = -60.0F
    Public Const GainMax As Single = 0.0F
    Public Const PostEqBandwidthMin As Single = 100.0F
    Public Const PostEqBandwidthMax As Single = 8000.0F
    Public Const PostEqCenterFrequencyMin As Single = 100.0F
    Public Const PostEqCenterFrequencyMax As Single = 8000.0F
    Public Const PreLowPassCutoffMin As Single = 100.0F
    Public Const PreLowPassCutoffMax As Single = 8000.0F
    Public Property AllParameters As EffectsDistortion
End Class

Public Structure EffectsDistortion
    Public Edge As Single
    Public Gain As Single
    Public PostEqBandwidth As Single
    Public PostEqCenterFrequency As Single
    Public PreLowpassCutoff As Single
End Structure

Public Class EchoEffect
    Public Const FeedbackMin As Single = 0.0F
    Public Const FeedbackMax As Single = 100.0F
    Public Const LeftDelayMin As Single = 1.0F
    Public Const LeftDelayMax As Single = 2000.0F
    Public Const RightDelayMin As Single = 1.0F
    Public Const RightDelayMax As Single = 2000.0F
    Public Const WetDryMixMin As Single = 0.0F
    Public Const WetDryMixMax As Single = 100.0F
    Public Property AllParameters As EffectsEcho
End Class

Public Structure EffectsEcho
    Public Feedback As Single
    Public LeftDelay As Single
    Public PanDelay As Integer
    Public RightDelay As Single
    Public WetDryMix As Single
End Structure

Public Class ParamEqEffect
    Public Const CenterMin As Single = 20.0F
    Public Const CenterMax As Single = 20000.0F
    Public Const BandwidthMin As Single = 1.0F
    Public Const BandwidthMax As Single = 36.0F
    Public Const GainMin As Single = -15.0F
    Public Const GainMax As Single = 15.0F
    Public Property AllParameters As EffectsParamEq
End Class

Public Structure EffectsParamEq
    Public Center As Single
    Public Bandwidth As Single
    Public Gain As Single
End Structure

Public Class FlangerEffect
    Public Const DelayMin As Single = 0.0F
    Public Const DelayMax As Single = 4.0F
    Public Const DepthMin As Single = 0.0F
    Public Const DepthMax As Single = 100.0F
    Public Const FeedbackMin As Single = -99.0F
    Public Const FeedbackMax As Single = 99.0F
    Public Const FrequencyMin As Single = 0.0F
    Public Const FrequencyMax As Single = 10.0F
    Public Const WetDryMixMin As Single = 0.0F
    Public Const WetDryMixMax As Single = 100.0F
    Public Property AllParameters As EffectsFlanger
End Class

Public Structure EffectsFlanger
    Public Delay As Single
    Public Depth As Single
    Public Feedback As Single
    Public Frequency As Single
    Public Phase As Integer
    Public Waveform As Integer
    Public WetDryMix As Single
End Structure

Public Class WavesReverbEffect
    Public Const HighFrequencyRtRatioMin As Single = 0.001F
    Public Const HighFrequencyRtRatioMax As Single = 0.999F
    Public Const InGainMin As Single = -96.0F
    Public Const InGainMax As Single = 0.0F
    Public Const ReverbMixMin As Single = -96.0F
    Public Const ReverbMixMax As Single = 0.0F
    Public Const ReverbTimeMin As Single = 0.001F
    Public Const ReverbTimeMax As Single = 3000.0F
    Public Property AllParameters As EffectsWavesReverb
End Class

Public Structure EffectsWavesReverb
    Public HighFrequencyRtRatio As Single
    Public InGain As Single
    Public ReverbMix As Single
    Public ReverbTime As Single
End Structure

Public Class Interactive3DLevel2ReverbEffect
    Public Const DecayHfRatioMin As Single = 0.1F
    Public Const DecayHfRatioMax As Single = 2.0F
    Public Const DecayTimeMin As Single = 0.1F
    Public Const DecayTimeMax As Single = 20.0F
    Public Const DensityMin As Single = 0.0F
    Public Const DensityMax As Single = 100.0F
    Public Const DiffusionMin As Single = 0.0F
    Public Const DiffusionMax As Single = 100.0F
    Public Const HfReferenceMin As Single = 20.0F
    Public Const HfReferenceMax As Single = 20000.0F
    Public Const ReflectionsDelayMin As Single = 0.0F
    Public Const ReflectionsDelayMax As Single = 300.0F
    Public Const ReverbDelayMin As Single = 0.0F
    Public Const ReverbDelayMax As Single = 100.0F
    Public Const RoomRollOffFactorMin As Single = 0.0F
    Public Const RoomRollOffFactorMax As Single = 10.0F
    Public Property AllParameters As EffectsInteractive3DLevel2Reverb

    Public WriteOnly Property Preset As EffectsEnvironmentPreset
        Set(ByVal value As EffectsEnvironmentPreset)
            ' Only CarpetedHallway fills in parameters here. Any other value matches no Case and
            ' leaves AllParameters as it was. DirectSound sets the full parameter set for each of
            ' its environment presets.
            Select Case value
                Case EffectsEnvironmentPreset.CarpetedHallway
                    AllParameters = New EffectsInteractive3DLevel2Reverb With {
                        .Room = -1000, .RoomHf = -4000, .RoomRolloffFactor = 0.0F,
                        .DecayTime = 0.3F, .DecayHfRatio = 0.1F,
                        .Reflections = -1831, .ReflectionsDelay = 0.002F,
                        .Reverb = -1630, .ReverbDelay = 0.03F,
                        .Diffusion = 100.0F, .Density = 100.0F, .HfReference = 5000.0F}
            End Select
        End Set
    End Property
End Class

Public Structure EffectsInteractive3DLevel2Reverb
    Public Room As Integer
    Public RoomHf As Integer
    Public RoomRolloffFactor As Single
    Public DecayTime As Single
    Public DecayHfRatio As Single
    Public Reflections As Integer
    Public ReflectionsDelay As Single
    Public Reverb As Integer
    Public ReverbDelay As Single
    Public Diffusion As Single
    Public Density As Single
    Public HfReference As Single
End Structure

''' <summary>
''' The stub defines one preset, where DirectSound defines a whole list of environment presets.
''' </summary>
Public Enum EffectsEnvironmentPreset
    CarpetedHallway = 12
End Enum
