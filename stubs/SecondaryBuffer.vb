' Stand-in for the DirectSound SecondaryBuffer of Managed DirectX, which is Windows-only. It reads the
' real wave file and keeps real buffer state (format, length, volume, pan, frequency, effects and a
' play cursor that moves with the clock), but makes no sound.
Public Class SecondaryBuffer
    Implements IDisposable

    Private ReadOnly Clock As New Stopwatch
    Private CursorStart As Integer
    Private IsPlaying As Boolean
    Private IsLooping As Boolean
    Private FrequencyValue As Integer
    Private Effects() As Object = New Object() {}

    Public ReadOnly Property Format As WaveFormat
    Public ReadOnly Property Caps As BufferCaps
    Public Property Volume As Integer
    Public Property Pan As Integer

    Public Sub New(ByVal fileName As String, ByVal description As BufferDescription, ByVal parent As Device)
        'A missing file or one that is not a RIFF WAVE file throws here
        Using Reader As New NAudio.Wave.WaveFileReader(fileName)
            Format = New WaveFormat With {
                .SamplesPerSecond = Reader.WaveFormat.SampleRate,
                .BitsPerSample = CShort(Reader.WaveFormat.BitsPerSample),
                .Channels = CShort(Reader.WaveFormat.Channels),
                .BlockAlign = CShort(Reader.WaveFormat.BlockAlign),
                .AverageBytesPerSecond = Reader.WaveFormat.AverageBytesPerSecond}
            Caps = New BufferCaps With {.BufferBytes = CInt(Reader.Length)}
        End Using
        FrequencyValue = Format.SamplesPerSecond
    End Sub

    Public Property Frequency As Integer
        Get
            Return FrequencyValue
        End Get
        Set(ByVal value As Integer)
            'The cursor keeps its place and moves on at the new rate
            SetCurrentPosition(Advance())
            FrequencyValue = value
        End Set
    End Property

    Public ReadOnly Property PlayPosition As Integer
        Get
            Return Advance()
        End Get
    End Property

    Public ReadOnly Property Status As BufferStatus
        Get
            Advance()
            Return New BufferStatus With {.Playing = IsPlaying, .Looping = IsPlaying AndAlso IsLooping}
        End Get
    End Property

    Public Sub Play(ByVal priority As Integer, ByVal flags As BufferPlayFlags)
        SetCurrentPosition(Advance())
        IsPlaying = True
        IsLooping = (flags And BufferPlayFlags.Looping) = BufferPlayFlags.Looping
    End Sub

    Public Sub [Stop]()
        CursorStart = Advance()
        IsPlaying = False
    End Sub

    Public Sub SetCurrentPosition(ByVal newPosition As Integer)
        CursorStart = newPosition
        Clock.Restart()
    End Sub

    Public Sub SetEffects(ByVal effects() As EffectDescription)
        Me.Effects = Array.ConvertAll(effects, Function(Description) NewEffect(Description.GuidEffect))
    End Sub

    Public Function GetEffects(ByVal index As Integer) As Object
        Return Me.Effects(index)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        IsPlaying = False
    End Sub

    ''' <summary>
    ''' Where the cursor is now: it moves by BlockAlign bytes for each of Frequency frames a second.
    ''' A looping buffer wraps at its end; any other stops there with the cursor back at 0.
    ''' </summary>
    Private Function Advance() As Integer
        If Not IsPlaying Then Return CursorStart
        Dim Cursor As Long = CursorStart + CLng(Math.Floor(Clock.Elapsed.TotalSeconds * FrequencyValue)) * Format.BlockAlign
        If Cursor < Caps.BufferBytes Then Return CInt(Cursor)
        If IsLooping Then Return CInt(Cursor Mod Caps.BufferBytes)
        IsPlaying = False
        CursorStart = 0
        Return 0
    End Function

    Private Shared Function NewEffect(ByVal guidEffect As Guid) As Object
        Select Case guidEffect
            Case DSoundHelper.StandardChorusGuid : Return New ChorusEffect
            Case DSoundHelper.StandardCompressorGuid : Return New CompressorEffect
            Case DSoundHelper.StandardDistortionGuid : Return New DistortionEffect
            Case DSoundHelper.StandardEchoGuid : Return New EchoEffect
            Case DSoundHelper.StandardParamEqGuid : Return New ParamEqEffect
            Case DSoundHelper.StandardFlangerGuid : Return New FlangerEffect
            Case DSoundHelper.StandardWavesReverbGuid : Return New WavesReverbEffect
            Case DSoundHelper.StandardInteractive3DLevel2ReverbGuid : Return New Interactive3DLevel2ReverbEffect
        End Select
        Throw New ArgumentException("No such standard effect: " & guidEffect.ToString())
    End Function
End Class

Public Class BufferDescription
    Public Property ControlEffects As Boolean
    Public Property ControlFrequency As Boolean
    Public Property ControlPan As Boolean
    Public Property ControlVolume As Boolean
End Class

Public Structure WaveFormat
    Public SamplesPerSecond As Integer
    Public BitsPerSample As Short
    Public Channels As Short
    Public BlockAlign As Short
    Public AverageBytesPerSecond As Integer
End Structure

Public Structure BufferCaps
    Public BufferBytes As Integer
End Structure

Public Structure BufferStatus
    Public Playing As Boolean
    Public Looping As Boolean
End Structure

Public Enum BufferPlayFlags
    [Default] = 0
    Looping = 1
End Enum

Public Structure EffectDescription
    Public GuidEffect As Guid
End Structure
