' Stand-in for the CSCore library's CoreAudioAPI (Windows audio devices). The environment
' variables STANDIN_RENDER (playback devices) and STANDIN_CAPTURE (input devices) each list WAV
' files separated by ';', one device per file: the file is what other programs play on that
' playback device, or what arrives at that input. Unset gives one device fed nothing; set but
' empty, or to ';' alone, gives none. A device's format is 32-bit float at its file's sample rate and channel
' count (48000 Hz stereo when fed nothing). While a device is active (a capture of it running,
' or a WasapiOut playing on it) a clock thread advances its feed in real time and, about every
' 10 ms, hands each running capture of it the frames due since the last tick: always on an
' input device (silence once the feed has ended), and on a playback device only while its feed
' or a WasapiOut plays, mixed.

Imports System.Threading
Imports CSCore.Codecs
Imports CSCore.SoundIn
Imports CSCore.SoundOut
Imports NAudio.Wave

Namespace CoreAudioAPI

    Public Enum DataFlow
        Render
        Capture
    End Enum

    Public Enum DeviceState
        All
    End Enum

    Public Class MMDeviceEnumerator

        ' The latest render enumeration; WasapiOut plays on its first device.
        Friend Shared LastRender As MMDeviceCollection

        Public Shared Function EnumerateDevices(flow As DataFlow, state As DeviceState) As MMDeviceCollection
            Dim list As String = Environment.GetEnvironmentVariable(If(flow = DataFlow.Render, "STANDIN_RENDER", "STANDIN_CAPTURE"))
            ' Unset: one device, whose empty path means it is fed nothing.
            Dim paths As String() = {""}
            If list IsNot Nothing Then paths = list.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)

            Dim devices As New List(Of MMDevice)
            For i As Integer = 0 To paths.Length - 1
                devices.Add(New MMDevice(flow, i + 1, paths(i)))
            Next
            Dim result As New MMDeviceCollection(devices)
            If flow = DataFlow.Render Then LastRender = result
            Return result
        End Function

    End Class

    Public Class MMDeviceCollection

        Private ReadOnly devices As List(Of MMDevice)

        Friend Sub New(devices As List(Of MMDevice))
            Me.devices = devices
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return devices.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As MMDevice
            Get
                Return devices(index)
            End Get
        End Property

    End Class

    Public Class MMDevice

        Friend ReadOnly Flow As DataFlow
        Friend ReadOnly Format As WaveFormat

        ' Nothing when fed nothing or once the feed has ended.
        Private feed As ISampleProvider
        Private ReadOnly captures As New List(Of WasapiCapture)
        Private ReadOnly outs As New List(Of WasapiOut)
        Private ticking As Boolean

        Friend Sub New(flow As DataFlow, number As Integer, path As String)
            Me.Flow = flow
            Dim name As String = "Stand-in " & If(flow = DataFlow.Render, "playback ", "input ") & number
            If path = "" Then
                Format = New WaveFormat(48000, 32, 2)
                _FriendlyName = name & " (nothing fed)"
            Else
                feed = New WaveFileSource(path).Samples()
                Format = New WaveFormat(feed.WaveFormat.SampleRate, 32, feed.WaveFormat.Channels)
                _FriendlyName = name & " (" & IO.Path.GetFileName(path) & ")"
            End If
        End Sub

        Public ReadOnly Property FriendlyName As String

        Public Sub Dispose()
        End Sub

        Friend Sub AddCapture(capture As WasapiCapture)
            SyncLock Me
                If Not captures.Contains(capture) Then captures.Add(capture)
                StartTicking()
            End SyncLock
        End Sub

        ' Returns whether the capture was running.
        Friend Function RemoveCapture(capture As WasapiCapture) As Boolean
            SyncLock Me
                Return captures.Remove(capture)
            End SyncLock
        End Function

        Friend Sub AddOut(out As WasapiOut)
            SyncLock Me
                If Not outs.Contains(out) Then outs.Add(out)
                StartTicking()
            End SyncLock
        End Sub

        ' Returns whether the WasapiOut was playing.
        Friend Function RemoveOut(out As WasapiOut) As Boolean
            SyncLock Me
                Return outs.Remove(out)
            End SyncLock
        End Function

        ' Called holding the lock.
        Private Sub StartTicking()
            If ticking Then Return
            ticking = True
            Dim clock As New Thread(AddressOf Tick)
            clock.IsBackground = True
            clock.Start()
        End Sub

        ' Runs while the device is active. The frames due are counted from a Stopwatch, so the
        ' frames handed over keep to real time without drift.
        Private Sub Tick()
            Dim watch As Stopwatch = Stopwatch.StartNew()
            Dim done As Long = 0
            Do
                Thread.Sleep(10)
                Dim ended As New List(Of WasapiOut)
                SyncLock Me
                    If captures.Count = 0 AndAlso outs.Count = 0 Then
                        ticking = False
                        Return
                    End If

                    Dim frames As Long = CLng(Math.Floor(watch.Elapsed.TotalSeconds * Format.SampleRate)) - done
                    done = done + frames
                    Dim samples(CInt(frames) * Format.Channels - 1) As Single
                    Dim part(samples.Length - 1) As Single
                    ' An input device always delivers; a playback device only while something plays.
                    Dim heard As Boolean = (Flow = DataFlow.Capture)

                    If feed IsNot Nothing Then
                        Dim n As Integer = ReadAll(feed, samples)
                        If n > 0 Then heard = True
                        If n < samples.Length Then feed = Nothing
                    End If
                    For Each out As WasapiOut In outs.ToArray()
                        Dim n As Integer = ReadAll(out.Output, part)
                        For i As Integer = 0 To n - 1
                            samples(i) = samples(i) + part(i)
                        Next
                        If n > 0 Then heard = True
                        If n < part.Length Then
                            outs.Remove(out)
                            ended.Add(out)
                        End If
                    Next

                    If heard AndAlso samples.Length > 0 Then
                        Dim data(samples.Length * 4 - 1) As Byte
                        Buffer.BlockCopy(samples, 0, data, 0, data.Length)
                        For Each capture As WasapiCapture In captures.ToArray()
                            capture.Deliver(data)
                        Next
                    End If
                End SyncLock
                For Each out As WasapiOut In ended
                    out.PostStopped()
                Next
            Loop
        End Sub

        Private Shared Function ReadAll(source As ISampleProvider, buffer As Single()) As Integer
            Dim got As Integer = 0
            Do While got < buffer.Length
                Dim n As Integer = source.Read(buffer, got, buffer.Length - got)
                If n = 0 Then Exit Do
                got = got + n
            Loop
            Return got
        End Function

    End Class

End Namespace
