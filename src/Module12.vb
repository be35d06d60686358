''' <summary>
''' The neural network core: the run file's header values, the network's arrays, the forward pass
''' (trial), the picture inputs (ghenkan1), the test of a weight file (nural), the learning (nural0)
''' and kaoken's check of one crop (nurals2r). A network has ipnum inputs, jhnum hidden and kout
''' output units; input 0 and hidden unit 0 are the bias and always 1.
''' </summary>
Module Module12
    ''' <summary>
    ''' The run/data file header, in the order autostudy and nuralba read it: cnu the learning rate,
    ''' dlenz the picture set (0 mnist, 1 caltech, 2 cifar), dleny x dlenx the plane size for dlenz 1
    ''' and 2, the layer sizes, dset (-1 when gcou1 names follow), gcou1 the planes a colour channel,
    ''' omom the range of the starting weights and tsui (0 tests nothing).
    ''' </summary>
    Public cnu As Single
    Public dlenz, dleny, dlenx As Integer
    Public ipnum, jhnum, kout, dset, gcou1 As Integer
    Public omom As Single
    Public tsui As Integer
    Public rgb As Integer = 3
    Public data, pattern, hiddenvalue, pcls, out As Single()
    Public w0, w1, w11 As Single(,)
    Public w12 As Single(,,,)
    Public w0am, w1am, w0bm, w1bm, w0m, w1m, w2m, w3m As Single(,)
    ''' <summary>
    ''' Data files of the cifar networks that w11set adds up for i6 = 1; a blank second name means
    ''' one network.
    ''' </summary>
    Public oc1m As String() = {"cifar10-308.txt", " "}

    ''' <summary>
    ''' Forward pass: data(1..ipnum) through w0 to hiddenvalue(1..jhnum), then through w1 to
    ''' out(1..kout), both with the logistic function.
    ''' </summary>
    Sub trial()
        Dim s As Single
        data(0) = 1
        hiddenvalue(0) = 1
        For j As Integer = 1 To jhnum
            s = 0
            For i As Integer = 0 To ipnum
                s = s + w0(j, i) * data(i)
            Next
            hiddenvalue(j) = 1 / (1 + Math.Exp(-s))
        Next
        For k As Integer = 1 To kout
            s = 0
            For j As Integer = 0 To jhnum
                s = s + w1(k, j) * hiddenvalue(j)
            Next
            out(k) = 1 / (1 + Math.Exp(-s))
        Next
    End Sub

    ''' <summary>
    ''' Loads filename5 into rimg/gimg/bimg, pn x pn1. With l1 = 1 it also fills w12 with gcou1
    ''' planes a colour channel, each the picture reduced by block means to dlenx x dleny, and pn,
    ''' pn1 become that size. Plane p is the picture itself when p Mod 3 is 0, its edges (conbolutr
    ''' kernel 2) when 1 and the sharpened picture (kernel 5) when 2.
    ''' </summary>
    Sub ghenkan1()
        Dim kernel As Integer() = {0, 2, 5}
        Dim img As New Bitmap(filename5)
        pn = img.Width : pn1 = img.Height
        For y1 = 0 To pn1 - 1
            For x1 = 0 To pn - 1
                flevc = img.GetPixel(x1, y1)
                rimg(x1, y1) = flevc.R : gimg(x1, y1) = flevc.G : bimg(x1, y1) = flevc.B
            Next
        Next
        img.Dispose()
        If l1 <> 1 Then Exit Sub
        Dim cnt(dlenx, dleny) As Integer
        For y1 = 0 To pn1 - 1
            For x1 = 0 To pn - 1
                cnt(x1 * dlenx \ pn, y1 * dleny \ pn1) += 1
            Next
        Next
        Array.Clear(w12, 0, w12.Length)
        For p As Integer = 0 To gcou1 - 1
            ic1 = kernel(p Mod 3)
            For y1 = 0 To pn1 - 1
                For x1 = 0 To pn - 1
                    If ic1 = 0 Then
                        w(1) = rimg(x1, y1) : w(2) = gimg(x1, y1) : w(3) = bimg(x1, y1)
                    Else
                        Call conbolutr()
                    End If
                    For c As Integer = 0 To rgb - 1
                        w12(p, c, x1 * dlenx \ pn, y1 * dleny \ pn1) += Math.Min(Math.Max(w(c + 1), 0), 255) / cnt(x1 * dlenx \ pn, y1 * dleny \ pn1)
                    Next
                Next
            Next
        Next
        pn = dlenx : pn1 = dleny
    End Sub

    ''' <summary>
    ''' Reads the run file's header from the open file fn, as autostudy does.
    ''' </summary>
    Private Sub header(ByVal fn As Integer)
        Input(fn, cnu) : Input(fn, singl) : Input(fn, dlenz) : Input(fn, dleny) : Input(fn, dlenx)
        Input(fn, ipnum) : Input(fn, jhnum) : Input(fn, kout) : Input(fn, dset) : Input(fn, gcou1)
        Input(fn, I4) : Input(fn, omom) : Input(fn, tsui) : Input(fn, ido1) : Input(fn, ido2) : Input(fn, j4)
        If dset = -1 Then
            For i = 0 To gcou1 - 1
                Input(fn, y1m(i))
            Next
        End If
        ' As in nuralba, dlenz 1 and 2 take their inputs from the w12 planes.
        If dlenz = 1 Or dlenz = 2 Then
            l1 = 1
            ReDim w12(0 To gcou1 - 1, 2, 40, 40)
        Else
            l1 = 0
        End If
        ReDim data(0 To ipnum)
        ReDim w0(0 To jhnum, 0 To ipnum)
        ReDim hiddenvalue(0 To jhnum)
        ReDim w1(0 To kout, 0 To jhnum)
        ReDim pcls(0 To kout)
        ReDim out(0 To kout)
    End Sub

    ''' <summary>
    ''' Runs the network on filename5 with the inputs that nuralba gives it and returns the class of
    ''' the largest output, from 0.
    ''' </summary>
    Private Function classify() As Integer
        Dim n, best As Integer
        Call ghenkan1()
        For p As Integer = 0 To If(l1 = 1, gcou1 - 1, 0)
            For c As Integer = 0 To If(l1 = 1, rgb - 1, 0)
                For y As Integer = 0 To pn1 - 1
                    For x As Integer = 0 To pn - 1
                        n = n + 1
                        data(n) = If(l1 = 1, w12(p, c, x, y) / 255, rimg(x, y))
                    Next
                Next
            Next
        Next
        Call trial()
        best = 1
        For k = 2 To kout
            If out(k) > out(best) Then best = k
        Next
        Return best - 1
    End Function

    ''' <summary>
    ''' autostudy's test of aaa5(4)omomi.txt: the header comes from the open file #2, and every
    ''' picture of aaa5(5)list.txt is classified. j20 is left as the correct answers and l as the
    ''' pictures tested. Files #4 and #5 belong to autostudy.
    ''' </summary>
    Sub nural()
        Dim name As String = ""
        Dim cls As Integer
        Call header(2)
        FileOpen(1, aaa5(4) & "omomi.txt", OpenMode.Input)
        For i = 0 To ipnum
            For j = 0 To jhnum
                Input(1, w0(j, i))
            Next
        Next
        For j = 0 To jhnum
            For k = 1 To kout
                Input(1, w1(k, j))
            Next
        Next
        FileClose(1)
        j20 = 0
        l = 0
        FileOpen(3, aaa5(5) & "list.txt", OpenMode.Input)
        Do While Not EOF(3)
            Application.DoEvents()
            Input(3, name)
            Input(3, cls)
            l = l + 1
            ftt2.TextBox1.Text = l
            filename5 = aaa5(5) & Trim(name)
            If classify() = cls Then j20 = j20 + 1
        Loop
        FileClose(3)
    End Sub

    ''' <summary>
    ''' Learns the run file filename by back-propagation over the training folder that autostudy
    ''' uses for dlenz (aaa5(4)) and its list.txt: I4 epochs at rate cnu from weights within
    ''' plus or minus omom, saving aaa5(4)omomi-epoch.txt after each. The o-file (filename with "o"
    ''' before the extension) gets five header lines, the weight files' names, then for each epoch
    ''' fifteen log lines and a field "weight file*round*correct answers" for autostudy2.
    ''' </summary>
    Sub nural0()
        Dim name As String = ""
        Dim cls, ok As Integer
        Dim s, er As Single
        FileOpen(2, filename, OpenMode.Input)
        Call header(2)
        FileClose(2)
        aaa5(4) = aa1 & {"\mnist\mnist\", "\caltech\caltech\", "\cifar\cifar10\", "\iris\iris\", "\iris\credit\"}(dlenz)
        Dim dout(kout), dhid(jhnum) As Single
        Dim okc(Math.Max(kout, 10)), total(Math.Max(kout, 10)) As Integer
        Randomize()
        For j = 0 To jhnum
            For i = 0 To ipnum
                w0(j, i) = (Rnd() * 2 - 1) * omom
            Next
            For k = 1 To kout
                w1(k, j) = (Rnd() * 2 - 1) * omom
            Next
        Next
        j = InStrRev(filename, ".")
        FileOpen(6, Left(filename, j - 1) & "o" & Mid(filename, j), OpenMode.Output)
        WriteLine(6, "nural0 " & filename)
        WriteLine(6, "学習 " & aaa5(4) & "list.txt")
        WriteLine(6, "入力層 " & ipnum & " 隠れ層 " & jhnum & " 出力層 " & kout)
        WriteLine(6, "学習率 " & cnu & " 初期重み " & omom)
        WriteLine(6, "学習回数 " & I4)
        For ep As Integer = 1 To I4
            WriteLine(6, "omomi-" & ep & ".txt")
        Next
        For ep As Integer = 1 To I4
            ok = 0 : er = 0 : l = 0
            Array.Clear(okc, 0, okc.Length) : Array.Clear(total, 0, total.Length)
            FileOpen(3, aaa5(4) & "list.txt", OpenMode.Input)
            Do While Not EOF(3)
                Application.DoEvents()
                Input(3, name)
                Input(3, cls)
                l = l + 1
                ftt2.TextBox1.Text = l
                ftt2.TextBox2.Text = ep
                filename5 = aaa5(4) & Trim(name)
                If classify() = cls Then ok = ok + 1 : okc(cls) = okc(cls) + 1
                total(cls) = total(cls) + 1
                For k = 1 To kout
                    pcls(k) = If(k - 1 = cls, 1, 0)
                    dout(k) = (pcls(k) - out(k)) * out(k) * (1 - out(k))
                    er = er + (pcls(k) - out(k)) ^ 2
                Next
                For j = 1 To jhnum
                    s = 0
                    For k = 1 To kout
                        s = s + dout(k) * w1(k, j)
                    Next
                    dhid(j) = s * hiddenvalue(j) * (1 - hiddenvalue(j))
                Next
                For k = 1 To kout
                    For j = 0 To jhnum
                        w1(k, j) = w1(k, j) + cnu * dout(k) * hiddenvalue(j)
                    Next
                Next
                For j = 1 To jhnum
                    For i = 0 To ipnum
                        w0(j, i) = w0(j, i) + cnu * dhid(j) * data(i)
                    Next
                Next
            Loop
            FileClose(3)
            ' The layout that autostudy and nuralba read: i outer, then j outer.
            FileOpen(1, aaa5(4) & "omomi-" & ep & ".txt", OpenMode.Output)
            For i = 0 To ipnum
                For j = 0 To jhnum
                    WriteLine(1, w0(j, i))
                Next
            Next
            For j = 0 To jhnum
                For k = 1 To kout
                    WriteLine(1, w1(k, j))
                Next
            Next
            FileClose(1)
            WriteLine(6, "epoch " & ep)
            WriteLine(6, "学習画像数 " & l)
            WriteLine(6, "正解件数 " & ok)
            WriteLine(6, "二乗誤差 " & er)
            WriteLine(6, "重み omomi-" & ep & ".txt")
            For c As Integer = 0 To 9
                WriteLine(6, "図番号" & c & " " & okc(c) & "/" & total(c))
            Next
            WriteLine(6, "omomi-" & ep & ".txt*" & i2x & "*" & ok)
        Next
        FileClose(6)
    End Sub

    ''' <summary>
    ''' kaoken's check of one crop: nurala's classification of filename5 by the network i6 names,
    ''' without nurala's message boxes. ret is 1 when the best score passes ohan, and x1m(1) - 1 is
    ''' the class.
    ''' </summary>
    Sub nurals2r()
        Call nurala(True)
    End Sub
End Module
