''' <summary>
''' Drives the speech window Form2xx, which OpenVoice opens from the main menu. Its grammar menu
''' items turn o-index.txt entries into o-index.xml, and phrases typed with Say reach the program
''' through Console input, so the tests check the grammar file, the messages and the answer shown in
''' the main window.
''' </summary>
Public Class VoiceTests
    Private Shared Function OpenVoice() As Form2xx
        Menu("音声認識")
        Dim f As Form2xx = Nothing
        Run(Sub() f = OpenForm(Of Form2xx)())
        Return f
    End Function

    <Fact>
    Public Sub TypedPhrasesReachTheAnswersThroughTheGrammar()
        ' fspk.exe is handed the working folder, here one with a space in its name.
        Dim folder As String = Start(Directory.CreateDirectory(Path.Combine(NewFolder(), "voice folder")).FullName)
        ' Three entries: one with a #-answer, one with a \-command and one naming a wav file; the
        ' asserts below expect the first two in the grammar and no trace of a.wav.
        Make.Lines(Path.Combine(folder, "o-index.txt"),
                   "1,0,""学校/がっこう"",""#学校です"",0,"" "",0",
                   "2,0,""右/みぎ"",""\右"",0,"" "",0",
                   "3,0,""a.wav/あ"",""#あ"",0,"" "",0")
        Make.Lines(Path.Combine(folder, "o-index.xml"), "<GRAMMAR LANGID=""411"">", "</GRAMMAR>")
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(Ui).Assembly.Location), "fspk.exe"), Path.Combine(folder, "fspk.exe"))
        Run(Sub() odwm = 0)
        Dim f As Form2xx = OpenVoice()
        Run(Sub() f.XmlToolStripMenuItem1.PerformClick())
        Run(Sub() f.Xml1ToolStripMenuItem.PerformClick())
        Dim grammar As String = Path.Combine(folder, "o-index.xml")
        ' Polls up to 100 times at 100 ms, about ten seconds, until the grammar shows a closing
        ' tag followed by CRLF or a P VAL element.
        For i = 1 To 100
            If File.ReadAllText(grammar).Contains("</GRAMMAR>" & vbCrLf) Or File.ReadAllText(grammar).Contains("<P VAL") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' The converted grammar is read as UTF-16, and each reading gains its katakana form, so
        ' がっこう gives ガッコウ.
        Dim lines As String() = File.ReadAllLines(grammar, Text.Encoding.Unicode)
        Assert.Contains("<P VAL=""1"">/学校/がっこう/ガッコウ;</P>", lines)
        Assert.Contains("<L PROPNAME=""MOVECMD"">", lines)
        Assert.DoesNotContain(lines, Function(line) line.Contains("a.wav"))
        Run(Sub() f.終了ToolStripMenuItem.PerformClick())
        OpenVoice()
        Assert.Contains("音声認識停止", Log())
        f = OpenVoice()
        Run(Sub() ilebel3 = 0)
        ' A phrase outside the grammar must leave TextBox3 empty and ilebel3 at 0.
        Say("ありえない")
        Wait(500)
        Run(Sub()
                Assert.Equal("", ftt.TextBox3.Text)
                Assert.Equal(0, ilebel3)
            End Sub)
        Say("がっこう")
        Wait(500)
        Say("みぎ")
        Wait(500)
        Run(Sub()
                Assert.Equal(" 音声応答：学校です", ftt.TextBox3.Text)
                Assert.Equal(4, ilebel3)
                Assert.Equal("学校右", f.TextBox1.Text)
            End Sub)
        Assert.Contains("Speak: 学校です", Output)
        Run(Sub() f.終了ToolStripMenuItem.PerformClick())
    End Sub

    <Fact>
    Public Sub GrammarEntryWithoutReadingIsRefused()
        Dim folder As String = Start()
        ' ストップ has no reading after a slash, so the conversion reports toxml エラーです。 through a
        ' message box.
        Make.Lines(Path.Combine(folder, "o-index.txt"), "1,0,""ストップ"",""\停止"",0,"" "",0")
        Make.Lines(Path.Combine(folder, "o-index.xml"), "<GRAMMAR LANGID=""411"">", "</GRAMMAR>")
        Run(Sub() odwm = 0)
        Dim f As Form2xx = OpenVoice()
        Run(Sub() f.XmlToolStripMenuItem1.PerformClick())
        Assert.Contains("toxml エラーです。", Messages)
        ' With its reading added, the entry is converted on the next try.
        Make.Lines(Path.Combine(folder, "o-index.txt"), "1,0,""ストップ/すとっぷ"",""\停止"",0,"" "",0")
        Run(Sub() f.XmlToolStripMenuItem1.PerformClick())
        Assert.Contains("/ストップ/すとっぷ/ストップ;</P>", File.ReadAllText(Path.Combine(folder, "o-index.tmp")))
        Run(Sub() f.終了ToolStripMenuItem.PerformClick())
    End Sub
End Class
