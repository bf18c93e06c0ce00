' Stand-in for the CSCore library's codecs: opens a WAV file as a source that can be played,
' with NAudio's WaveFileReader doing the reading and NAudio turning its samples into floats.

Imports NAudio.Wave

Namespace Codecs

    Public Class CodecFactory

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Instance As New CodecFactory()

        ' Throws when the file can't be read as WAV.
        Public Function GetCodec(path As String) As IWaveSource
            Return New WaveFileSource(path)
        End Function

    End Class

    Friend Class WaveFileSource
        Implements IWaveSource

        Friend ReadOnly Reader As WaveFileReader

        Friend Sub New(path As String)
            Reader = New WaveFileReader(path)
        End Sub

        Public Property Position As Long Implements IWaveSource.Position
            Get
                Return Reader.Position
            End Get
            Set(value As Long)
                Reader.Position = value
            End Set
        End Property

        ' The samples as floats, read live from the file. NAudio converts only plain formats, so an
        ' extensible one (as sox writes for more than 16 bits) is read as the plain format its
        ' subformat names: IEEE float (tag 3) or else PCM.
        Friend Function Samples() As ISampleProvider
            Dim format As NAudio.Wave.WaveFormat = Reader.WaveFormat
            If format.Encoding <> WaveFormatEncoding.Extensible Then Return Reader.ToSampleProvider()
            Dim plain As New NAudio.Wave.WaveFormat(format.SampleRate, format.BitsPerSample, format.Channels)
            If BitConverter.ToUInt16(DirectCast(format, WaveFormatExtraData).ExtraData, 6) = 3 Then
                plain = NAudio.Wave.WaveFormat.CreateIeeeFloatWaveFormat(format.SampleRate, format.Channels)
            End If
            Return New RawSourceWaveStream(Reader, plain).ToSampleProvider()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Reader.Dispose()
        End Sub

    End Class

End Namespace
