''' <summary>
''' Copies bundled data files from the folder in TextBox1 into the working folder in TextBox2. Some
''' files are placed in the mnistdatar, caltechdatar and cifardatar subfolders, which are created
''' first if missing. Label2 picks the source folder through a folder browser. The destination path
''' is shared through aa1: Load reads it into TextBox2, and a copy run writes TextBox2 back into it.
''' </summary>
Public Class Form1x
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Indexes 0–16 go to the destination root, 17–18 to mnistdatar, 19–21 to caltechdatar and
        ' 22–24 to cifardatar; entries 21 and 24 are renamed list1.txt.
        Dim pb3a(24) As String
        pb3a(0) = "environ.f16"
        pb3a(1) = "gazou.chm"
        pb3a(2) = "o-index.txt"
        pb3a(3) = "o-index.xml"
        pb3a(4) = "お読みください.txt"
        pb3a(5) = "neural1.txt"
        pb3a(6) = "study.txt"
        pb3a(7) = "mnistr.bmp"
        pb3a(8) = "fm010.jpg"
        pb3a(9) = "sample.bmp"
        pb3a(10) = "dog.jpg"
        pb3a(11) = "dog1.jpg"
        pb3a(12) = "g-index.txt"
        pb3a(13) = "2-0.bmp"
        pb3a(14) = "6-1.bmp"
        pb3a(15) = "templatea.bmp"
        pb3a(16) = "japanese_chin_7x.bmp"
        pb3a(17) = "mnist-c13.txt"
        pb3a(18) = "omomi-c13.txt"

        pb3a(19) = "caltech.txt"
        pb3a(20) = "omomi.txt"
        pb3a(21) = "list1_ch.txt"

        pb3a(22) = "cifar10-308.txt"
        pb3a(23) = "omomi-308.txt"
        pb3a(24) = "list1_ci.txt"
        Dim ii As Integer

        ' Any failure jumps to err00, leaving files already copied in place.
        On Error GoTo err00
        ' Only an empty or single-space source is rejected; the destination is not checked.
        If TextBox1.Text = " " Or TextBox1.Text = "" Then
            MsgBox("コピー元デイレクトリーが空白のエラーです。")
            Exit Sub
        End If
        ' Saved before copying, so the path is kept even if a copy fails.
        aa1 = TextBox2.Text
        For ii = 0 To 16
            FileCopy(TextBox1.Text + "\" + pb3a(ii), TextBox2.Text + "\" + pb3a(ii))
        Next ii
        ' Each subfolder is made only when absent, so a second run does not fail here.
        For Each sub1 As String In {"\mnistdatar", "\caltechdatar", "\cifardatar"}
            If System.IO.Directory.Exists(TextBox2.Text + sub1) = False Then MkDir(TextBox2.Text + sub1)
        Next
        For ii = 17 To 18
            ' The subfolders were created above.
            FileCopy(TextBox1.Text + "\" + pb3a(ii), TextBox2.Text + "\mnistdatar\" + pb3a(ii))
        Next ii

        For ii = 19 To 20
            FileCopy(TextBox1.Text + "\" + pb3a(ii), TextBox2.Text + "\caltechdatar\" + pb3a(ii))
        Next ii
        FileCopy(TextBox1.Text + "\" + pb3a(21), TextBox2.Text + "\caltechdatar\list1.txt")

        For ii = 22 To 23
            FileCopy(TextBox1.Text + "\" + pb3a(ii), TextBox2.Text + "\cifardatar\" + pb3a(ii))
        Next ii
        FileCopy(TextBox1.Text + "\" + pb3a(24), TextBox2.Text + "\cifardatar\list1.txt")


        MsgBox("付属ファイルのコピー完了　一旦終了して再開下さい。")
        Exit Sub
err00:

        ' ii shows where copying stopped: a finished loop leaves ii one past its end, so a MkDir
        ' failure shows 17 and the list1.txt copies show 21 and 24.
        MsgBox("コピーのエラーです。" & ii)
    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextBox1.Text = FolderBrowserDialog1.SelectedPath

        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Dispose()
    End Sub

    Private Sub Form1x_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "付属ファイルコピー"
        Label1.Text = "コピー元ディレクトリー（解凍先ディレクトリー）"
        Label3.Text = "コピー先ディレクトリー（使用ディレクトリー） "

        TextBox2.Text = aa1
        Button1.Text = "コピー実行"
        Button2.Text = "戻る"

        Label4.Visible = False
    End Sub

    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click

    End Sub
End Class
