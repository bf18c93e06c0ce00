' Stand-in for the CSCore library's WASAPI capture (Windows audio devices): records a stand-in
' input device, or loops back a stand-in playback device, in packets that its device's clock
' hands over about every 10 ms while the capture runs.

Imports CSCore.CoreAudioAPI

Namespace SoundIn

    Public Class WasapiCapture

        Public Event DataAvailable As EventHandler(Of DataAvailableEventArgs)
        Public Event Stopped As EventHandler(Of RecordingStoppedEventArgs)

        Public Property Device As MMDevice

        Public ReadOnly Property WaveFormat As WaveFormat

        Public Sub Initialize()
            _WaveFormat = Device.Format
        End Sub

        Public Sub Start()
            Device.AddCapture(Me)
        End Sub

        ' Stopped is raised here, on the caller's thread, and only if the capture was running.
        Public Sub [Stop]()
            If Device.RemoveCapture(Me) Then RaiseEvent Stopped(Me, New RecordingStoppedEventArgs())
        End Sub

        Public Sub Dispose()
            [Stop]()
        End Sub

        ' Called by the device's clock thread.
        Friend Sub Deliver(data As Byte())
            RaiseEvent DataAvailable(Me, New DataAvailableEventArgs(data))
        End Sub

    End Class

    ' What is recorded depends on the device: a playback device given to either class is looped back.
    Public Class WasapiLoopbackCapture
        Inherits WasapiCapture
    End Class

    Public Class DataAvailableEventArgs
        Inherits EventArgs

        Friend Sub New(data As Byte())
            _Data = data
            _ByteCount = data.Length
        End Sub

        ' Interleaved little-endian 32-bit floats in the device's format.
        Public ReadOnly Property Data As Byte()
        Public ReadOnly Property ByteCount As Integer

    End Class

    Public Class RecordingStoppedEventArgs
        Inherits EventArgs
    End Class

End Namespace
