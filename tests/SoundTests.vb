''' <summary>
''' Checks the sound menus on recordings made by Make.Wav: file information, recognition of the
''' words in a recording against o-index.txt, and comparison of two files. Recordings writes a.wav
''' with one half-second tone band and b.wav with two short ones, indexed as あ and い with counts of
''' 0. Each test queues the file names, chooses its menu and reads the log.
''' </summary>
Public Class SoundTests
    Private Shared Function Recordings() As String
        Dim folder As String = Start()
        ' a.wav lasts 0.3 + 0.5 + 0.3 = 1.1 s at 8000 Hz, which is 8800 samples, the record count
        ' expected below.
        Make.Wav(Path.Combine(folder, "a.wav"), 0, 0, 0.3, 1000, 1625, 0.5, 0, 0, 0.3)
        Make.Wav(Path.Combine(folder, "b.wav"), 0, 0, 0.3, 1000, 1625, 0.15, 0, 0, 0.2, 1000, 1625, 0.15, 0, 0, 0.3)
        Make.Lines(Path.Combine(folder, "o-index.txt"), "1,1,""a.wav/あ"",""#あ"",0,"" "",0", "2,1,""b.wav/い"",""#い"",0,"" "",0")
        Return folder
    End Function

    <Fact>
    Public Sub InformationShowsTheHeader()
        Dim folder As String = Recordings()
        ' a.wav with a LIST chunk before its fmt chunk and another after its samples.
        Dim wav As Byte() = File.ReadAllBytes(Path.Combine(folder, "a.wav"))
        ' One LIST chunk goes in after the 12-byte RIFF header, before fmt, and another at the
        ' end; the record count must still be 8800.
        wav = wav.Take(12).Concat(Info("INAM", "a sound")).Concat(wav.Skip(12)).Concat(Info("ICMT", "made today.")).ToArray()
        ' The RIFF size at offset 4 counts everything after the first 8 bytes, so it is rewritten
        ' for the longer file.
        BitConverter.GetBytes(wav.Length - 8).CopyTo(wav, 4)
        File.WriteAllBytes(Path.Combine(folder, "info.wav"), wav)
        Answers.Enqueue(Path.Combine(folder, "info.wav"))
        Menu("音声ファイル情報")
        Dim text As String = Log()
        Assert.Contains("サンプリング速度(hz)   : 8000", text)
        Assert.Contains("サンプルビット数        : 16", text)
        Assert.Contains("レコード数 　           : 8800", text)
        Assert.Contains("音声ファイル情報が終了しました。", text)
        ' Its loudest part lies past 5.3 s, beyond the voiceprint's first 350 pixels.
        Make.Wav(Path.Combine(folder, "late.wav"), 0, 0, 5.6, 1000, 1625, 0.5)
        Answers.Enqueue(Path.Combine(folder, "late.wav"))
        Menu("音声ファイル情報")
        Assert.Contains("音声ファイル情報が終了しました。", Log())
    End Sub

    ' A LIST chunk holding one INFO text of odd length, so that no pad byte follows it.
    Private Shared Function Info(ByVal id As String, ByVal words As String) As Byte()
        ' The sub-chunk is INFO, its id, the size of the text plus its terminating NUL, then the
        ' text; the LIST size counts the whole body.
        Dim body As Byte() = Text.Encoding.ASCII.GetBytes("INFO" & id).Concat(BitConverter.GetBytes(words.Length + 1)).Concat(Text.Encoding.ASCII.GetBytes(words & vbNullChar)).ToArray()
        Return Text.Encoding.ASCII.GetBytes("LIST").Concat(BitConverter.GetBytes(body.Length)).Concat(body).ToArray()
    End Function

    <Fact>
    Public Sub WordsOfARecordingAreFoundInOrderAndCounted()
        Dim folder As String = Recordings()
        ' Two short bursts come before a long one, so the words are expected as い then あ, and both
        ' index counts go from 0 to 1.
        Make.Wav(Path.Combine(folder, "rec.wav"), 0, 0, 0.3, 1000, 1625, 0.15, 0, 0, 0.2, 1000, 1625, 0.15, 0, 0, 0.3, 1000, 1625, 0.5, 0, 0, 0.3)
        ' Three 0.1 s bursts, shorter than either indexed word.
        Make.Wav(Path.Combine(folder, "none.wav"), 0, 0, 0.3, 1000, 1625, 0.1, 0, 0, 0.1, 1000, 1625, 0.1, 0, 0, 0.1, 1000, 1625, 0.1, 0, 0, 0.3)
        Answers.Enqueue(Path.Combine(folder, "rec.wav"))
        Menu("音声ファイル認識")
        Assert.Contains("音認識 (" & folder & "/rec.wav)  い あ", Log())
        Assert.Equal({"1,1,""a.wav/あ"",""#あ"",0,"" "",1", "2,1,""b.wav/い"",""#い"",0,"" "",1"}, File.ReadAllLines(Path.Combine(folder, "o-index.txt")))
        Answers.Enqueue(Path.Combine(folder, "none.wav"))
        Menu("音声ファイル認識")
        Assert.Contains("音インデックスに該当なし", Log())
        ' Over 18.75 s the voiceprint is refused, and the program goes on.
        Make.Wav(Path.Combine(folder, "long.wav"), 0, 0, 19, 1000, 1625, 0.5)
        Answers.Enqueue(Path.Combine(folder, "long.wav"))
        Menu("音声ファイル認識")
        Assert.Contains("warning(draw3r):18.7秒以上等声紋図エラー", Log())
    End Sub

    <Fact>
    Public Sub CompareMatchesTheSameRecordingOnly()
        Dim folder As String = Recordings()
        ' The judgement value (音認識判定値) set for these short recordings.
        Run(Sub() ohan = 0.5)
        ' Both recordings sound from their first sample to their last.
        Make.Wav(Path.Combine(folder, "s.wav"), 1000, 1625, 0.5)
        ' c.wav sounds at 3000–3500 Hz instead of 1000–1625 Hz, so it must not match s.wav.
        Make.Wav(Path.Combine(folder, "c.wav"), 3000, 3500, 0.5)
        Answers.Enqueue(Path.Combine(folder, "s.wav"))
        Answers.Enqueue(Path.Combine(folder, "s.wav"))
        Menu("音声照合")
        ' Comparing s.wav with itself must give the value 0.
        Assert.Contains("音声照合 一致 (" & folder & "/s.wav 照合値0)", Log())
        Answers.Enqueue(Path.Combine(folder, "s.wav"))
        Answers.Enqueue(Path.Combine(folder, "c.wav"))
        Menu("音声照合")
        Assert.Contains("音声照合 不一致 (" & folder & "/c.wav", Log())
        Assert.DoesNotContain("照合値999", Log())
    End Sub
End Class
