' Stand-in for the DirectSound Device of Managed DirectX, which is Windows-only. No sound card is
' opened: the device only lets buffers be made, and nothing is ever heard.
Public Class Device
    Implements IDisposable

    Public Sub SetCooperativeLevel(ByVal owner As IntPtr, ByVal level As CooperativeLevel)
        'There is no sound card to share, so every level is granted
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Enum CooperativeLevel
    Priority = 2
End Enum
