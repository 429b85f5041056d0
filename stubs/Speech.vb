' Stand-in for Windows.Media.SpeechSynthesis (Windows Runtime): hands the text to espeak-ng
' (Japanese voice) and returns its WAV output.
Namespace Windows.Media.SpeechSynthesis
    Public Class SpeechSynthesisStream
        Inherits Storage.Streams.RandomAccessStream
        Public ReadOnly Property ContentType As String = "audio/wav"

        Friend Sub New(inner As Stream)
            MyBase.New(inner)
        End Sub
    End Class

    Public Class SpeechSynthesizer
        Implements IDisposable
        Public Function SynthesizeTextToStreamAsync(text As String) As Task(Of SpeechSynthesisStream)
            ' Blocks until espeak-ng exits, then returns a completed task; the real method
            ' completes asynchronously.
            Dim espeak = Process.Start(New ProcessStartInfo("espeak-ng", {"-v", "ja", "--stdout", text}) With {.RedirectStandardOutput = True})
            Dim wav As New MemoryStream()
            espeak.StandardOutput.BaseStream.CopyTo(wav)
            espeak.WaitForExit()
            wav.Position = 0
            Return Task.FromResult(New SpeechSynthesisStream(wav))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
