''' <summary>
''' Trains and tests the neural network routines on tiny two-class picture sets: bars in two
''' directions, or in two background colours. PictureSet writes six pictures and list.txt for a set,
''' and RunFile writes the one-line run header. Each test either calls nural0 directly through Run
''' or chooses a menu item, with Answers queued in the order its prompts ask. Results are read from
''' the runo, runoo and runoon files, the weight files and Messages. Some tests copy a run file and
''' its weights into mnistdatar or cifardatar under the c13 or 308 names that the matching menus
''' read.
''' </summary>
Public Class NeuralTests
    ' Two classes of gray pictures, a bar (one sixth of the side) of level 1 on black: 0 vertical,
    ' 1 horizontal. dlenz 0 takes the raw levels as inputs, so these are 0 and 1.
    Private Shared Function Bar(ByVal size As Integer, ByVal horizontal As Boolean, ByVal at As Integer) As Func(Of Integer, Integer, Color)
        ' For size 12 and at 3, x * 6 \ 12 = 3 holds for x 6 and 7, so the bar is two pixels wide
        ' at columns 6–7; a horizontal bar uses y instead.
        Return Function(x, y) If(If(horizontal, y, x) * 6 \ size = at, Color.FromArgb(1, 1, 1), Color.Black)
    End Function

    ''' <summary>
    ''' Writes a picture set (name, class pairs in list.txt) of both classes into folder.
    ''' </summary>
    Private Shared Sub PictureSet(ByVal folder As String, ByVal size As Integer, Optional ByVal colour As Boolean = False)
        Directory.CreateDirectory(folder)
        Dim list As New List(Of String)
        ' Three positions times two classes give six pictures, and list.txt alternates the quoted
        ' name with its class, twelve lines in all.
        For Each at In {1, 3, 5}
            For cls = 0 To 1
                Dim name As String = "p" & at & "c" & cls & ".bmp"
                If colour Then
                    Dim c As Color = If(cls = 0, Color.FromArgb(220, 40, 30), Color.FromArgb(30, 40, 220))
                    ' In the colour set every picture has the same white vertical bar, and only
                    ' the background, red for class 0 and blue for class 1, tells the classes
                    ' apart.
                    Make.Picture(Path.Combine(folder, name), size, size, Function(x, y) If(x * 6 \ size = at, Color.White, c))
                Else
                    Make.Picture(Path.Combine(folder, name), size, size, Bar(size, cls = 1, at))
                End If
                list.Add("""" & name & """") : list.Add(CStr(cls))
            Next
        Next
        File.WriteAllLines(Path.Combine(folder, "list.txt"), list)
    End Sub

    ' A run file: the header that nural0, autostudy and nuralba read.
    Private Shared Function RunFile(ByVal file As String, ByVal dlenz As Integer, ByVal side As Integer, ByVal inputs As Integer, ByVal epochs As Integer, Optional ByVal rate As String = "0.5") As String
        ' Only the rate, dlenz, the side (written twice), the input count and the epoch count
        ' vary; the other fields are the same in every run file.
        Make.Lines(file, rate & ",0," & dlenz & "," & side & "," & side & "," & inputs & ",20,2,0,1," & epochs & ",0.3,1,0,0,0")
        Return file
    End Function

    <Fact>
    Public Sub LearningThenWeightTestFindsTheClasses()
        Dim folder As String = Start()
        PictureSet(Path.Combine(folder, "mnist", "mnist"), 12)
        PictureSet(Path.Combine(folder, "mnist", "mnisttr"), 12)
        ' The 144 inputs are the 12 × 12 pixels; 36 and 784 in the other tests are 6 × 6 and 28 ×
        ' 28 in the same way.
        Dim runName As String = RunFile(Path.Combine(folder, "run.txt"), 0, 12, 144, 20)
        Run(Sub()
                filename = runName : i2x = 1
                nural0()
            End Sub)
        Dim o As String() = File.ReadAllLines(Path.Combine(folder, "runo.txt"))
        ' With 20 epochs the file has 5 + 20 + 320 lines, and the one at index 24 names the last
        ' weight file, omomi-20.txt.
        Assert.Equal(5 + 20 + 20 * 16, o.Length)
        Assert.Equal("""omomi-20.txt""", o(24))
        Assert.Matches("^""omomi-20\.txt\*1\*\d+""$", o(o.Length - 1))
        Answers.Enqueue(runName)
        Menu("重み試験")
        ' Of the six test pictures, the best weight file must classify five or six correctly.
        Dim best As String = Messages.Last(Function(m) m.StartsWith("連続連続trial 正常終了"))
        Assert.InRange(CInt(best.Substring(best.LastIndexOf("正解件数") + 4)), 5, 6)
        Assert.Contains("""trial 正常終了 omomiファイルomomi-1.txtの正解件数", File.ReadAllText(Path.Combine(folder, "runoo.txt")))
    End Sub

    <Fact>
    Public Sub RepeatedLearningKeepsTheBestRound()
        Dim folder As String = Start()
        PictureSet(Path.Combine(folder, "mnist", "mnist"), 6)
        PictureSet(Path.Combine(folder, "mnist", "mnisttr"), 6)
        ' The oon file as an earlier run left it, with a count no round of this one reaches.
        Make.Lines(Path.Combine(folder, "runoon.txt"), """omomi-3.txt*77*99""", """終了   計算回数77 最大の正解件数99""")
        Answers.Enqueue(RunFile(Path.Combine(folder, "run.txt"), 0, 6, 36, 10))
        Menu("連続学習")
        Dim rounds As String() = File.ReadAllLines(Path.Combine(folder, "runoon.txt"))
        ' The file ends with the earlier run's 終了 line unchanged, since no round here reaches 99
        ' correct answers.
        Assert.Equal(1003, rounds.Length)
        Assert.Equal("""終了   計算回数77 最大の正解件数99""", rounds(1002))
        Assert.Equal("終了" & Path.Combine(folder, "runoon.txt") & "から参照下さい。", Messages.Last())
    End Sub

    <Fact>
    Public Sub LearnedDigitIsNamed()
        Dim folder As String = Start()
        Dim sets As String = Path.Combine(folder, "mnist", "mnist")
        PictureSet(sets, 28)
        Dim runName As String = RunFile(Path.Combine(folder, "run.txt"), 0, 28, 784, 30)
        Run(Sub()
                filename = runName
                nural0()
            End Sub)
        Directory.CreateDirectory(Path.Combine(folder, "mnistdatar"))
        ' The run file and the weights after 30 epochs are copied under the c13 names that 画像照合
        ' reads from mnistdatar.
        File.Copy(runName, Path.Combine(folder, "mnistdatar", "mnist-c13.txt"))
        File.Copy(Path.Combine(sets, "omomi-30.txt"), Path.Combine(folder, "mnistdatar", "omomi-c13.txt"))
        For Each cls In {0, 1}
            Answers.Enqueue(Path.Combine(sets, "p3c" & cls & ".bmp"))
            ' The picture path answers the first prompt and "-1" answers the second.
            Answers.Enqueue("-1")
            Menu("画像照合")
            ' Class 0 must be named 0 and class 1 named 1, each with a figure number that begins
            ' with its class.
            Assert.StartsWith("照合結果 " & cls & "  (図番号" & cls, Messages.Last())
        Next
    End Sub

    <Fact>
    Public Sub CifarTestSetIsCountedThroughThePlanes()
        Dim folder As String = Start()
        PictureSet(Path.Combine(folder, "cifar", "cifar10"), 32, True)
        PictureSet(Path.Combine(folder, "cifar", "cifar10tr"), 32, True)
        ' The 192 inputs are 3 × 8 × 8 for the 8-pixel side; the weights after 5 epochs go to
        ' cifardatar as omomi-308.txt.
        Dim runName As String = RunFile(Path.Combine(folder, "run-308.txt"), 2, 8, 192, 5)
        Run(Sub()
                filename = runName
                nural0()
            End Sub)
        Directory.CreateDirectory(Path.Combine(folder, "cifardatar"))
        File.Copy(runName, Path.Combine(folder, "cifardatar", "cifar10-308.txt"))
        File.Copy(Path.Combine(folder, "cifar", "cifar10", "omomi-5.txt"), Path.Combine(folder, "cifardatar", "omomi-308.txt"))
        Menu("cifar試験")
        ' All six pictures must be counted as correct, both in Messages and in tmp\out.txt.
        Assert.Contains("nurals 正常終了 回数6 正解件数6", Messages)
        Assert.Equal("""nurals 正常終了 回数6 正解件数6""", File.ReadAllText(Path.Combine(folder, "tmp", "out.txt")).Trim())
    End Sub

    <Fact>
    Public Sub NetworkErrorsAreReported()
        Dim folder As String = Start()
        Dim picture As String = Path.Combine(folder, "p.bmp")
        Make.Picture(picture, 28, 28, Bar(28, False, 2))
        Directory.CreateDirectory(Path.Combine(folder, "mnistdatar"))
        ' No weight file.
        RunFile(Path.Combine(folder, "mnistdatar", "mnist-c13.txt"), 0, 28, 784, 20)
        Answers.Enqueue(picture) : Answers.Enqueue("-1")
        Menu("画像照合")
        Assert.Contains(Messages, Function(m) m.StartsWith("nuralbaエラー") And m.EndsWith("omomi-c13.txtがない"))
        ' More inputs than the network routines take.
        Messages.Clear()
        RunFile(Path.Combine(folder, "mnistdatar", "mnist-c13.txt"), 0, 28, 3000, 5)
        ' The weight file holds only "0"; the expected error names the 3000 inputs together with
        ' the 20 and 2 that follow them in the header.
        File.WriteAllText(Path.Combine(folder, "mnistdatar", "omomi-c13.txt"), "0")
        Answers.Enqueue(picture) : Answers.Enqueue("-1")
        Menu("画像照合")
        Assert.Contains(Messages, Function(m) m.StartsWith("nuralbaエラー") And m.Contains(" 3000,20,2 "))
    End Sub
End Class
