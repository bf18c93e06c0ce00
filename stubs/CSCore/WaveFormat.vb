' Stand-in for the CSCore library: the format of a stream of audio and the interface of a
' source of audio that can be played.

Public Class WaveFormat

    Friend Sub New(sampleRate As Integer, bitsPerSample As Integer, channels As Integer)
        _SampleRate = sampleRate
        _BitsPerSample = bitsPerSample
        _Channels = channels
    End Sub

    Public ReadOnly Property SampleRate As Integer
    Public ReadOnly Property BitsPerSample As Integer
    Public ReadOnly Property Channels As Integer

End Class

' Position is in bytes of the source.
Public Interface IWaveSource
    Inherits IDisposable

    Property Position As Long

End Interface
