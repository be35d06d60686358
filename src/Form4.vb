''' <summary>
''' The main window. Every module writes its log to TextBox1 and draws into the picture boxes, and
''' its menu starts each job.
''' </summary>
Public Class Form4

    Private Sub Form4_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "ロボット制御"
        ' Set before anything else, since module code and the handlers below (see the 音声照合 log
        ' lines) reach this window's TextBox1 through ftt rather than Me.
        ftt = Me
        ' Form1x treats aa1 as the folder in use and Form2xx runs fspk.exe from aa.
        aa = CurDir()
        ' Because aa comes from CurDir, the working directory at start-up, aa1 and with it tmp,
        ' environ.f16, study.txt and the training folders all follow the directory the program was
        ' started from.
        aa1 = aa
        ' The modules write to tmp but never create it.
        If System.IO.Directory.Exists(aa1 & "\tmp") = False Then MkDir(aa1 & "\tmp")
        ' With environ.f16 in aa1 the settings come from read15; without it the fixed defaults
        ' below are assigned and then handed to write15.
        If System.IO.File.Exists(aa1 & "\environ.f16") Then
            Call read15()
        Else
            filenamez = " " : filename3 = " " : filename7 = " " : password = " "
            filename4 = " " : filename10 = " " : filename12 = " " : filename5 = " " : filename11 = " "
            gsik = 128 : ghan = 0.8 : dwm = 0.2 : j3 = 1
            kuhan1 = 320 : kuhan2 = 240 : doutai1 = 20 : m = 20 : ohan = 3
            Call write15()
        End If
        ' One Form5 is made here and reused: the long jobs below Show it before their call and
        ' Hide it after, so it must exist before any menu item can run.
        ftt2 = New Form5
    End Sub

    Private Sub Form4_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Runs however the window is closed, including 終了's Me.Close.
        Call DestroyGraph()
    End Sub

    ''' <summary>
    ''' Asks for a file with the dialog; "" when cancelled.
    ''' </summary>
    Private Function ファイル選択(ByVal title As String) As String
        OpenFileDialog1.Title = title
        ' Cancel or closing the dialog gives "", which every caller tests before going on.
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Return ""
        Return OpenFileDialog1.FileName
    End Function

    Private Sub 付属ファイルのコピーToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 付属ファイルのコピーToolStripMenuItem.Click
        Dim f As New Form1x
        f.Show()
    End Sub

    Private Sub 走行ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 走行ToolStripMenuItem.Click
        ' The same Form3r1 serves manual and automatic driving; soufuku, set before the form is
        ' made, is the only difference, 0 here.
        soufuku = 0
        Dim f As New Form3r1
        f.Show()
    End Sub

    Private Sub 自動走行ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 自動走行ToolStripMenuItem.Click
        ' Timer1_Tick's mode 1 runs usbauto, which acts on ilebel3 and records the route.
        soufuku = 1
        Dim f As New Form3r1
        f.Show()
    End Sub

    Private Sub USBIO設定ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles USBIO設定ToolStripMenuItem.Click
        Dim f As New Form3r2
        f.Show()
    End Sub

    Private Sub USBIOデモToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles USBIOデモToolStripMenuItem.Click
        Call demo()
    End Sub

    Private Sub 音声認識ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 音声認識ToolStripMenuItem.Click
        Dim f As New Form2xx
        f.Show()
    End Sub

    Private Sub 画像認識ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 画像認識ToolStripMenuItem.Click
        Dim entries As New List(Of String)
        Dim study As String = aa1 & "\study.txt"
        ' democ writes its frame list to tmp\study.txt, which kenshutsu 1 reads.
        If kenshutsu = 1 Then study = aa1 & "\tmp\study.txt"
        ' A missing study file makes FileOpen throw; an empty one gives no entries and so no
        ' threadtest call.
        FileOpen(10, study, OpenMode.Input)
        Do While Not EOF(10)
            ' Input reads one comma- or line-separated field per call, so a line holding commas
            ' yields several entries.
            Input(10, a165)
            entries.Add(a165)
        Loop
        FileClose(10)
        ' The list is read in full and file #10 closed before the first threadtest call; each
        ' entry reaches threadtest only through the shared a200.
        For Each entry As String In entries
            a200 = entry
            Call threadtest()
        Next
    End Sub

    Private Sub 音声ファイル情報ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 音声ファイル情報ToolStripMenuItem.Click
        ' Cancelling still stores "" in the shared filename, so its earlier value is lost even
        ' though nothing runs.
        filename = ファイル選択("音声ファイル(.wav)")
        If filename = "" Then Exit Sub
        Call onseiinf()
    End Sub

    Private Sub 音声ファイル認識ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 音声ファイル認識ToolStripMenuItem.Click
        filename = ファイル選択("音声ファイル(.wav)")
        If filename = "" Then Exit Sub
        Call onsei10r()
    End Sub

    Private Sub 音声照合ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 音声照合ToolStripMenuItem.Click
        filename = ファイル選択("入力音声(.wav)")
        If filename = "" Then Exit Sub
        filename8 = ファイル選択("テンプレート音声(.wav)")
        If filename8 = "" Then Exit Sub
        ' onsei1r compares the input's span wm(14)..wm(15) with the template's wm(16)..wm(17); seimon
        ' computes both spans in wm(16) and wm(17).
        filename1 = filename
        ' seimon works on filename1; ret = 1 from it ends the match with no log line.
        Call seimon(0)
        If ret = 1 Then Exit Sub
        ' Copied before the second seimon call, which writes the template's span into the same
        ' wm(16) and wm(17).
        wm(14) = wm(16) : wm(15) = wm(17)
        filename1 = filename8
        Call seimon(0)
        If ret = 1 Then Exit Sub
        i2x = 0
        Call onsei1r()
        ' i2m = 0 from onsei1r means a match; the score h is logged in both cases.
        If i2m = 0 Then
            ftt.TextBox1.Text = ftt.TextBox1.Text & "音声照合 一致 (" & filename8 & " 照合値" & h & ")" & vbCrLf
        Else
            ftt.TextBox1.Text = ftt.TextBox1.Text & "音声照合 不一致 (" & filename8 & " 照合値" & h & ")" & vbCrLf
        End If
    End Sub

    Private Sub 画像リスト作成ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 画像リスト作成ToolStripMenuItem.Click
        filename = ファイル選択("フォルダ名のリスト")
        If filename = "" Then Exit Sub
        ' The list file is already in filename, so cancelling this folder dialog still leaves it
        ' changed.
        If FolderBrowserDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        a200 = FolderBrowserDialog1.SelectedPath
        ' The resized copies go to the training folder that autostudy and nural0 read for dlenz 1, at
        ' nurala's 32 x 32.
        a165 = aa1 & "\caltech\caltech"
        aaa5(4) = aa1 & "\caltech\caltech1"
        ' CreateDirectory also makes the missing caltech parent and does nothing for a folder that
        ' already exists.
        System.IO.Directory.CreateDirectory(a165)
        System.IO.Directory.CreateDirectory(aaa5(4))
        dlenx = 32 : dleny = 32
        ftt2.Show()
        Call caltech1r()
        ftt2.Hide()
    End Sub

    Private Sub cifar変換ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles cifar変換ToolStripMenuItem.Click
        ftt2.Show()
        Call dirread2()
        ftt2.Hide()
    End Sub

    Private Sub cifar回転ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles cifar回転ToolStripMenuItem.Click
        ftt2.Show()
        Call dirread2r()
        ftt2.Hide()
    End Sub

    Private Sub mnist変換ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnist変換ToolStripMenuItem.Click
        ' Val of the reply picks the set: Cancel or a blank gives 0 (train), "1" gives 1, and "1x"
        ' also 1. It is asked before the file dialogs, so cancelling those still leaves j2
        ' changed.
        j2 = Val(InputBox("0:学習用(train) 1:試験用(test)"))
        filename5 = ファイル選択("画像ファイル(images)")
        If filename5 = "" Then Exit Sub
        filename11 = ファイル選択("ラベルファイル(labels)")
        If filename11 = "" Then Exit Sub
        ftt2.Show()
        Call mnist()
        ftt2.Hide()
    End Sub

    Private Sub 重み試験ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 重み試験ToolStripMenuItem.Click
        filename = ファイル選択("実行ファイル")
        If filename = "" Then Exit Sub
        ftt2.Show()
        Call autostudy()
        ftt2.Hide()
    End Sub

    Private Sub 連続学習ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 連続学習ToolStripMenuItem.Click
        filename = ファイル選択("実行ファイル")
        If filename = "" Then Exit Sub
        ftt2.Show()
        Call autostudy2()
        ftt2.Hide()
    End Sub

    Private Sub 画像照合ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 画像照合ToolStripMenuItem.Click
        filename = ファイル選択("画像ファイル")
        If filename = "" Then Exit Sub
        ' Unlike cifar試験, this job shows no progress window.
        Call nurals30()
    End Sub

    Private Sub cifar試験ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles cifar試験ToolStripMenuItem.Click
        ftt2.Show()
        Call nurals()
        ftt2.Hide()
    End Sub

    Private Sub 終了ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 終了ToolStripMenuItem.Click
        ' Closing this way raises FormClosed too, so DestroyGraph runs.
        Me.Close()
    End Sub
End Class
