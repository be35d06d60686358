' Stand-in for System.Speech's SpeechSynthesizer, which Mono does not have: Speak prints the text
' it would say on standard output.
Namespace Global.System.Speech.Synthesis
    Public Class SpeechSynthesizer
        Public Sub Speak(ByVal textToSpeak As String)
            Console.WriteLine("Speak: " & textToSpeak)
        End Sub
    End Class
End Namespace
