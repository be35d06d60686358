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
    ''' A 16-bit mono recording at 8000 Hz over noise, of parts (from Hz, to Hz, seconds): a band
    ''' of tones 31.25 Hz apart, each 1 dB below the one before, or silence where both are 0.
    ''' </summary>
    Public Sub Wav(ByVal file As String, ParamArray parts As Single())
        Dim samples As New List(Of Short)
        Dim noise As New Random(1)
        For p = 0 To parts.Length - 1 Step 3
            Dim length As Integer = CInt(parts(p + 2) * 8000)
            For n = 0 To length - 1
                Dim wave As Double = 0
                For f As Single = parts(p) To parts(p + 1) Step 31.25
                    wave += Math.Sin(2 * Math.PI * f * n / 8000) * 0.891 ^ ((f - parts(p)) / 31.25) / 8
                Next
                samples.Add(CShort(10000 * Math.Min(1, Math.Min(n, length - n) / 80) * wave + noise.Next(-200, 201)))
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
