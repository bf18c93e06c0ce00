' Stand-in for the CSCore library's WASAPI playback (Windows audio devices): plays a source in
' real time into the first stand-in playback device, where a loopback capture of that device
' hears it. NAudio converts the source to the device's sample rate and channel count.

Imports System.Threading
Imports CSCore.Codecs
Imports CSCore.CoreAudioAPI
Imports NAudio.Wave
Imports NAudio.Wave.SampleProviders

Namespace SoundOut

    Public Interface ISoundOut
        Inherits IDisposable

        Sub Initialize(source As IWaveSource)
        Sub Play()
        Sub [Stop]()
        Event Stopped As EventHandler(Of PlaybackStoppedEventArgs)

    End Interface

    Public Class WasapiOut
        Implements ISoundOut

        ' Stopped is posted here, or raised on a pool thread when there was no context.
        Private ReadOnly context As SynchronizationContext = SynchronizationContext.Current
        Private device As MMDevice

        ' Read by the device's clock thread; reads the source live, so a change of its Position is heard.
        Friend Output As ISampleProvider

        Public Event Stopped As EventHandler(Of PlaybackStoppedEventArgs) Implements ISoundOut.Stopped

        Public Shared ReadOnly Property IsSupportedOnCurrentPlatform As Boolean
            Get
                Return True
            End Get
        End Property

        ' Plays on the first playback device of the latest render enumeration.
        Public Sub Initialize(source As IWaveSource) Implements ISoundOut.Initialize
            Dim devices As MMDeviceCollection = MMDeviceEnumerator.LastRender
            If devices Is Nothing Then devices = MMDeviceEnumerator.EnumerateDevices(DataFlow.Render, DeviceState.All)
            device = devices(0)

            Output = DirectCast(source, WaveFileSource).Samples()
            If Output.WaveFormat.Channels <> device.Format.Channels Then
                Output = New MultiplexingSampleProvider({Output}, device.Format.Channels)
            End If
            If Output.WaveFormat.SampleRate <> device.Format.SampleRate Then
                Output = New WdlResamplingSampleProvider(Output, device.Format.SampleRate)
            End If
        End Sub

        Public Sub Play() Implements ISoundOut.Play
            device.AddOut(Me)
        End Sub

        Public Sub [Stop]() Implements ISoundOut.Stop
            If device.RemoveOut(Me) Then PostStopped()
        End Sub

        ' Stops without raising Stopped.
        Public Sub Dispose() Implements IDisposable.Dispose
            If device IsNot Nothing Then device.RemoveOut(Me)
        End Sub

        Friend Sub PostStopped()
            If context Is Nothing Then
                ThreadPool.QueueUserWorkItem(Sub(state) RaiseEvent Stopped(Me, New PlaybackStoppedEventArgs()))
            Else
                context.Post(Sub(state) RaiseEvent Stopped(Me, New PlaybackStoppedEventArgs()), Nothing)
            End If
        End Sub

    End Class

    Public Class PlaybackStoppedEventArgs
        Inherits EventArgs
    End Class

End Namespace
