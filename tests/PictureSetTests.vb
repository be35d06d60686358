''' <summary>
''' Checks the menus that build picture sets: 画像リスト作成 from one folder per class, cifar変換 and cifar回転
''' for mirrored and rotated copies, and mnist変換 from idx files. Each test writes its sources under
''' the folder Start returns and queues the answers the menu asks for. It then checks list.txt, the
''' class lists and sampled pixels of the bitmaps written.
''' </summary>
Public Class PictureSetTests
    ''' <summary>
    ''' Red grows by 6 per column and green falls by 5 per row, so a pixel's colour shows its column
    ''' and row for up to 42 columns and 40 rows, enough for every picture here.
    ''' </summary>
    Private Shared ReadOnly Colour As Func(Of Integer, Integer, Color) = Function(x, y) Color.FromArgb(x * 6, 200 - y * 5, 90)

    <Fact>
    Public Sub FoldersBecomeSquareAndResizedCopiesWithLists()
        Dim folder As String = Start()
        Dim source As String = NewFolder()
        For Each name In {"cats", "dogs", "grays"}
            Directory.CreateDirectory(Path.Combine(source, name))
        Next
        Make.Picture(Path.Combine(source, "cats", "a.bmp"), 40, 30, Colour)
        Make.Picture(Path.Combine(source, "dogs", "c.bmp"), 30, 40, Colour)
        ' The grays picture has equal red, green and blue; deli.txt records it as deleted and it
        ' appears in neither list. Class numbers follow the order in names.txt, so grays is 2 and
        ' its copy is g-2.bmp.
        Make.Picture(Path.Combine(source, "grays", "g.bmp"), 30, 30, Function(x, y) Color.FromArgb(x * 8, x * 8, x * 8))
        Make.Lines(Path.Combine(source, "names.txt"), "cats", "dogs", "grays")
        Answers.Enqueue(Path.Combine(source, "names.txt"))
        ' The queued names.txt answers the file prompt, and the folder dialog is preset to the
        ' source folder.
        Run(Sub() ftt.FolderBrowserDialog1.SelectedPath = source)
        Menu("画像リスト作成")
        Dim sets As String = Path.Combine(folder, "caltech", "caltech")
        Assert.Equal({"""a-0.bmp""", "0", """c-1.bmp""", "1"}, File.ReadAllLines(Path.Combine(sets, "list.txt")))
        Assert.Equal({"""cats""", """dogs"""}, File.ReadAllLines(Path.Combine(sets, "list1.txt")))
        Using resized As New Bitmap(Path.Combine(sets, "c-1.bmp")), square As New Bitmap(Path.Combine(folder, "caltech", "caltech1", "c-1.bmp")),
              wide As New Bitmap(Path.Combine(folder, "caltech", "caltech1", "a-0.bmp"))
            ' caltech holds 32 × 32 copies, and caltech1 holds square crops at the shorter side,
            ' 30.
            Assert.Equal(New Size(32, 32), resized.Size)
            Assert.Equal(New Size(30, 30), square.Size)
            ' The middle is kept: five rows off the top of c (30 x 40), five columns off the left of a (40 x 30).
            Assert.Equal({Colour(0, 5).ToArgb(), Colour(29, 34).ToArgb()}, {square.GetPixel(0, 0).ToArgb(), square.GetPixel(29, 29).ToArgb()})
            Assert.Equal({Colour(5, 0).ToArgb(), Colour(34, 29).ToArgb()}, {wide.GetPixel(0, 0).ToArgb(), wide.GetPixel(29, 29).ToArgb()})
        End Using
        Assert.Contains("""g-2.bmp削除""", File.ReadAllLines(Path.Combine(folder, "caltech", "caltech1", "deli.txt")))
    End Sub

    <Fact>
    Public Sub CifarSetIsMirrored()
        Dim folder As String = Start()
        Dim sets As String = Path.Combine(folder, "cifar", "cifar10tr")
        Directory.CreateDirectory(sets)
        ' The training set is converted with the answer "0" into cifar10-2x, with an s added to
        ' each name.
        Make.Picture(Path.Combine(sets, "p1.png"), 32, 32, Colour)
        Make.Lines(Path.Combine(sets, "list.txt"), """p1.png""", "3")
        Answers.Enqueue("0")
        Menu("cifar変換")
        Dim result As String = Path.Combine(folder, "cifar", "cifar10-2x")
        Assert.Equal({"""p1s.bmp""", "3"}, File.ReadAllLines(Path.Combine(result, "list.txt")))
        Using mirrored As New Bitmap(Path.Combine(result, "p1s.bmp"))
            ' Mirrored left to right over 32 columns, x becomes 31 - x, so pixel (0, 5) holds the
            ' source's (31, 5).
            Assert.Equal(Colour(31, 5).ToArgb(), mirrored.GetPixel(0, 5).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub CifarSetIsRotated()
        Dim folder As String = Start()
        Dim sets As String = Path.Combine(folder, "cifar", "cifar10")
        Directory.CreateDirectory(sets)
        Make.Picture(Path.Combine(sets, "p1.png"), 32, 32, Colour)
        Make.Picture(Path.Combine(sets, "p2.png"), 32, 32, Colour)
        Make.Lines(Path.Combine(sets, "list.txt"), """p1.png""", "3", """p2.png""", "4")
        Menu("cifar回転")
        Dim result As String = Path.Combine(folder, "cifar", "cifar10-5x")
        ' Labels keep their order, and the rotated pictures stay 32 × 32.
        Assert.Equal({"""p1s.bmp""", "3", """p2s.bmp""", "4"}, File.ReadAllLines(Path.Combine(result, "list.txt")))
        Using rotated As New Bitmap(Path.Combine(result, "p2s.bmp"))
            Assert.Equal(New Size(32, 32), rotated.Size)
        End Using
        Assert.Contains("dirread2r 正常終了", Messages)
    End Sub

    <Fact>
    Public Sub MnistFilesBecomeBitmapsAndAList()
        Dim folder As String = Start()
        Dim images As String = Path.Combine(folder, "t10k-images.idx3-ubyte")
        Dim labels As String = Path.Combine(folder, "t10k-labels.idx1-ubyte")
        Using w As New BinaryWriter(File.Create(images))
            ' Image header: four magic bytes, the count &H2710 = 10000 in big-endian order, then
            ' 28 rows and 28 columns.
            w.Write({0, 0, 8, 3, 0, 0, &H27, &H10, 0, 0, 0, 28, 0, 0, 0, 28}.Select(Function(b) CByte(b)).ToArray())
            For n = 1 To 10000
                ' Pixel p of image n is (p + n) Mod 256, so each image differs and any pixel can
                ' be traced back.
                w.Write(Enumerable.Range(0, 784).Select(Function(p) CByte((p + n) Mod 256)).ToArray())
            Next
        End Using
        Using w As New BinaryWriter(File.Create(labels))
            w.Write({0, 0, 8, 1, 0, 0, &H27, &H10}.Select(Function(b) CByte(b)).ToArray())
            ' Image n has the label n Mod 10.
            w.Write(Enumerable.Range(1, 10000).Select(Function(n) CByte(n Mod 10)).ToArray())
        End Using
        Answers.Enqueue("1")
        Answers.Enqueue(images)
        Answers.Enqueue(labels)
        Menu("mnist変換")
        Dim sets As String = Path.Combine(folder, "mnist", "mnisttr")
        Dim list As String() = File.ReadAllLines(Path.Combine(sets, "list.txt"))
        ' Two lines per image give 20000 for 10000 images.
        Assert.Equal(20000, list.Length)
        ' Skipping six pairs leaves the seventh, image 7 with label 7 Mod 10 = 7, named 7-7.bmp.
        Assert.Equal({"""7-7.bmp""", "7"}, list.Skip(12).Take(2))
        Using digit As New Bitmap(Path.Combine(sets, "7-7.bmp"))
            ' Row 1, column 2 is byte 30 of image 7: (30 + 7) Mod 256, inverted.
            Assert.Equal(255 - 37, CInt(digit.GetPixel(2, 1).R))
        End Using
    End Sub
End Class
