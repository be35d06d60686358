Public Class SoundTests
    Private Shared Function Recordings() As String
        Dim folder As String = Start()
        Make.Wav(Path.Combine(folder, "a.wav"), 0, 0, 0.3, 1000, 1625, 0.5, 0, 0, 0.3)
        Make.Wav(Path.Combine(folder, "b.wav"), 0, 0, 0.3, 1000, 1625, 0.15, 0, 0, 0.2, 1000, 1625, 0.15, 0, 0, 0.3)
        Make.Lines(Path.Combine(folder, "o-index.txt"), "1,1,""a.wav/あ"",""#あ"",0,"" "",0", "2,1,""b.wav/い"",""#い"",0,"" "",0")
        Return folder
    End Function

    <Fact>
    Public Sub InformationShowsTheHeader()
        Dim folder As String = Recordings()
        Answers.Enqueue(Path.Combine(folder, "a.wav"))
        Menu("音声ファイル情報")
        Dim text As String = Log()
        Assert.Contains("サンプリング速度(hz)   : 8000", text)
        Assert.Contains("サンプルビット数        : 16", text)
        Assert.Contains("レコード数 　           : 8800", text)
        Assert.Contains("音声ファイル情報が終了しました。", text)
    End Sub

    <Fact>
    Public Sub WordsOfARecordingAreFoundInOrderAndCounted()
        Dim folder As String = Recordings()
        Make.Wav(Path.Combine(folder, "rec.wav"), 0, 0, 0.3, 1000, 1625, 0.15, 0, 0, 0.2, 1000, 1625, 0.15, 0, 0, 0.3, 1000, 1625, 0.5, 0, 0, 0.3)
        Make.Wav(Path.Combine(folder, "none.wav"), 0, 0, 0.3, 1000, 1625, 0.1, 0, 0, 0.1, 1000, 1625, 0.1, 0, 0, 0.1, 1000, 1625, 0.1, 0, 0, 0.3)
        Answers.Enqueue(Path.Combine(folder, "rec.wav"))
        Menu("音声ファイル認識")
        Assert.Contains("音認識 (" & folder & "/rec.wav)  い あ", Log())
        Assert.Equal({"1,1,""a.wav/あ"",""#あ"",0,"" "",1", "2,1,""b.wav/い"",""#い"",0,"" "",1"}, File.ReadAllLines(Path.Combine(folder, "o-index.txt")))
        Answers.Enqueue(Path.Combine(folder, "none.wav"))
        Menu("音声ファイル認識")
        Assert.Contains("音インデックスに該当なし", Log())
    End Sub

    <Fact>
    Public Sub CompareMatchesTheSameRecordingOnly()
        Dim folder As String = Recordings()
        ' The judgement value (音認識判定値) set for these short recordings.
        Run(Sub() ohan = 0.5)
        ' Both recordings sound from their first sample to their last.
        Make.Wav(Path.Combine(folder, "s.wav"), 1000, 1625, 0.5)
        Make.Wav(Path.Combine(folder, "c.wav"), 3000, 3500, 0.5)
        Answers.Enqueue(Path.Combine(folder, "s.wav"))
        Answers.Enqueue(Path.Combine(folder, "s.wav"))
        Menu("音声照合")
        Assert.Contains("音声照合 一致 (" & folder & "/s.wav 照合値0)", Log())
        Answers.Enqueue(Path.Combine(folder, "s.wav"))
        Answers.Enqueue(Path.Combine(folder, "c.wav"))
        Menu("音声照合")
        Assert.Contains("音声照合 不一致 (" & folder & "/c.wav", Log())
        Assert.DoesNotContain("照合値999", Log())
    End Sub
End Class
