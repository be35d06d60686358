Imports System.Drawing.Imaging

''' <summary>
''' Test data: pictures, recordings and text files written the way the program's Write does.
''' </summary>
Public Module Make
    Public Sub Picture(ByVal file As String, ByVal width As Integer, ByVal height As Integer, ByVal colour As Func(Of Integer, Integer, Color))
        Using b As New Bitmap(width, height)
            For y = 0 To height - 1
                For x = 0 To width - 1
                    b.SetPixel(x, y, colour(x, y))
                Next
            Next
            b.Save(file, ImageFormat.Bmp)
        End Using
    End Sub

    ''' <summary>
    ''' A 16-bit mono recording at 8000 Hz of tones (Hz, seconds); 0 Hz is silence.
    ''' </summary>
    Public Sub Wav(ByVal file As String, ParamArray tones As Single())
        Dim samples As New List(Of Short)
        For t = 0 To tones.Length - 1 Step 2
            For n = 0 To CInt(tones(t + 1) * 8000) - 1
                samples.Add(CShort(10000 * Math.Sin(2 * Math.PI * tones(t) * n / 8000)))
            Next
        Next
        Using w As New BinaryWriter(System.IO.File.Create(file))
            w.Write(Text.Encoding.ASCII.GetBytes("RIFF")) : w.Write(36 + samples.Count * 2)
            w.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt ")) : w.Write(16)
            w.Write(CShort(1)) : w.Write(CShort(1)) : w.Write(8000) : w.Write(16000) : w.Write(CShort(2)) : w.Write(CShort(16))
            w.Write(Text.Encoding.ASCII.GetBytes("data")) : w.Write(samples.Count * 2)
            For Each s As Short In samples
                w.Write(s)
            Next
        End Using
    End Sub

    Public Sub Lines(ByVal file As String, ParamArray text As String())
        System.IO.File.WriteAllLines(file, text)
    End Sub

    Public Function Log() As String
        Dim text As String = ""
        Run(Sub() text = ftt.TextBox1.Text)
        Return text
    End Function
End Module
