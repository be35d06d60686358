''' <summary>
''' Starts the program via Ui.Start in a temporary working folder and checks what it writes. One
''' test edits the settings file from a first start and restarts in that folder to read the edit
''' back. The other fills a source folder with stub files and drives the copy menu through Form1x.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartWritesTheSettingsAndASecondStartReadsThemBack()
        Dim folder As String = Start()
        Run(Sub() Assert.True(ftt.Visible))
        Assert.True(File.Exists(Path.Combine(folder, "environ.f16")))
        Assert.True(Directory.Exists(Path.Combine(folder, "tmp")))
        Dim settings As String = File.ReadAllText(Path.Combine(folder, "environ.f16"))
        ' The first start wrote this threshold as 128, so changing it to 77 lets the second start
        ' prove that it reads environ.f16 rather than a default.
        File.WriteAllText(Path.Combine(folder, "environ.f16"), settings.Replace("""画像２値の画素閾値　"",128", """画像２値の画素閾値　"",77"))
        Start(folder)
        Run(Sub() Assert.Equal(77, gsik))
        Assert.Equal(320, kuhan1)
    End Sub

    <Fact>
    Public Sub CopyCreatesTheNetworkFoldersInANewDestination()
        Dim source As String = NewFolder()
        For Each name In {"environ.f16", "gazou.chm", "o-index.txt", "o-index.xml", "お読みください.txt", "neural1.txt", "study.txt", "mnistr.bmp", "fm010.jpg", "sample.bmp", "dog.jpg", "dog1.jpg", "g-index.txt", "2-0.bmp", "6-1.bmp", "templatea.bmp", "japanese_chin_7x.bmp", "mnist-c13.txt", "omomi-c13.txt", "caltech.txt", "omomi.txt", "list1_ch.txt", "cifar10-308.txt", "omomi-308.txt", "list1_ci.txt"}
            File.WriteAllText(Path.Combine(source, name), name)
        Next
        Dim folder As String = Start()
        Menu("付属ファイルのコピー")
        Run(Sub()
                Dim f As Form1x = OpenForm(Of Form1x)()
                f.TextBox1.Text = source
                f.Button1.PerformClick()
            End Sub)
        Assert.Contains("付属ファイルのコピー完了　一旦終了して再開下さい。", Messages)
        Assert.Equal("omomi-c13.txt", File.ReadAllText(Path.Combine(folder, "mnistdatar", "omomi-c13.txt")))
        Assert.Equal("list1_ch.txt", File.ReadAllText(Path.Combine(folder, "caltechdatar", "list1.txt")))
        Assert.Equal("list1_ci.txt", File.ReadAllText(Path.Combine(folder, "cifardatar", "list1.txt")))
    End Sub
End Class
