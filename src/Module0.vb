' Finds stored template images in a camera or sample frame and marks them on screen, with shared
' state kept in the module fields below, which carry sizes, counters and return codes such as ret
' and i2m between routines. threadtest splits g-index.txt by its second field and passes the frame
' named in a200 to kaoken0. kaoken0 scales the frame (shuku), may compare it with a stored
' background (doutai0, doutaix) and builds binary planes in yimg2. For each index record it calls
' kaoken, which loads the template (ghenkanx), scales it three ways (shuku1x), counts equal
' pixels, merges nearby hits and draws boxes. Hits are counted back into g-index.txt, and read15
' and write15 keep the settings.
Imports DShowLib

Module Module0
    ''' <summary>
    ''' kaoken0 fills these from index 1: iw9(n) is the id of the nth template that scored hits in
    ''' one split index file and w8(n) its hit count, for at most 100 entries.
    ''' </summary>
    Public w8 As Single() = New Single(150) {}
    Public iw9 As Integer() = New Integer(100) {}

    ''' <summary>
    ''' Red, green and blue of the scaled frame, indexed (x, y). shuku fills them, but ghenkanx,
    ''' doutaix and kaoken also reuse them for the template, the change mask, merge flags and hit
    ''' crops, so their contents belong to whichever routine ran last.
    ''' </summary>
    Public rimg As Integer(,) = New Integer(1200, 900) {}
    Public gimg As Integer(,) = New Integer(1200, 900) {}
    Public bimg As Integer(,) = New Integer(1200, 900) {}
    Public Computer As New System.Speech.Synthesis.SpeechSynthesizer

    ''' <summary>
    ''' Planes 0 to 2 hold the clamped red, green and blue output of senei or edge, indexed (plane,
    ''' x, y).
    ''' </summary>
    Public yimg As Integer(,,) = New Integer(2, 1200, 900) {}
    ''' <summary>
    ''' Stops and releases the DirectShow graph in mGrp when one exists, and drops the sample
    ''' grabber reference.
    ''' </summary>
    Public Sub DestroyGraph()
        If mGrp IsNot Nothing Then
            DSUtilityPlay.GraphStop(mGrp)
            DSUtility.ReleaseInstance(mGrp)
        End If

        mSmp = Nothing

    End Sub
    ''' <summary>
    ''' Shared scratch: conbolutr writes its three channel sums to w(1) to w(3), while kaoken keeps
    ''' its three scale factors in w(0) to w(2) and per-scale skip flags in w(8) to w(10), so a
    ''' convolution run between those uses overwrites the factors.
    ''' </summary>
    Public w As Single() = New Single(15) {}
    ''' <summary>
    ''' yimg1 holds the scaled templates from shuku1x, one slot per scale and plane (slot = scale +
    ''' 3 * plane), indexed (slot, x, y) up to 320 x 263. kaoken also reuses slot 0 for its draw
    ''' flags. yimg2 holds binary planes whose pixels are 0 or 255.
    ''' </summary>
    Public yimg1 As Integer(,,) = New Integer(15, 320, 263) {}
    ''' <summary>
    ''' Planes 0 to 2 come from the frame in kaoken0 and planes 4 and 5 from the template in
    ''' ghenkanx. The template scaled from plane 4 + l is matched against frame plane l.
    ''' </summary>
    Public yimg2 As Integer(,,) = New Integer(15, 640, 480) {}

    Public ipassword As Short
    Public ftt As Form4
    Public ftt2 As Form5
    Public aa, filename As String
    Public i, i1, j, k, j1, j2 As Integer
    Public ret As Integer
    Public ic1 As Integer
    Public g As System.Drawing.Graphics
    Public j20, j21, j22, j23, j24, j25 As Integer
    ''' <summary>
    ''' Hit positions and equal-pixel counts for one plane and scale in kaoken, filled from index 1.
    ''' lm holds each hit's merge label, or each hit's column when kaoken runs with ipass1 other
    ''' than 0.
    ''' </summary>
    Public x1m As Integer() = New Integer(150) {}
    Public y1m As Integer() = New Integer(100) {}
    Public km As Integer() = New Integer(100) {}
    Public lm As Integer() = New Integer(100) {}
    Public ll1, ll3 As Integer
    ''' <summary>
    ''' Merged hits in kaoken, indexed (row, hit, scale): rows 0 and 1 hold x for planes 0 and 1,
    ''' and rows 2 and 3 hold y. After merging, rows 0 and 2 hold the final hits.
    ''' </summary>
    Public yimg3 As Integer(,,) = New Integer(15, 100, 7) {}
    Public aaa1, aaa2, aaa3 As String
    Public ll4, ll5 As Integer
    ''' <summary>
    ''' wm(14) and wm(15) keep kuhan1 and kuhan2 across kaoken0, and wm(18) and wm(19) keep the
    ''' scaled frame size for kaoken.
    ''' </summary>
    Public wm As Single() = New Single(25) {}
    Public ll1x, ll3x As Integer
    Public aaa1x, aaa2x, aaa3x As String
    Public ll4x, ll5x As Integer
    Public i2m, i2mm As Integer
    Public ret1 As Integer
    Public filename8 As String
    Public l, l1, k1, k2 As Integer
    Public i3, i2 As Integer
    Public v1, v2 As Single
    Public h, v As Single
    Public pna, pn1a As Integer
    ''' <summary>
    ''' Template width and height at each scale, copied from pna and pn1a after each shuku1x call.
    ''' </summary>
    Public pnam As Integer() = New Integer(8) {}
    Public pn1am As Integer() = New Integer(8) {}

    ''' <summary>
    ''' pn and pn1 are the current frame width and height, set by shuku to the scaled size. x1 and
    ''' y1 are the pixel loop counters shared by the routines below.
    ''' </summary>
    Public pn, pn1, x1, y1 As Long
    Public rlev, glev, blev As Long
    Public flevc As System.Drawing.Color
    Public pninte, pn1inte As Integer
    ''' <summary>
    ''' Tolerance in grey levels for doutaix: a pixel counts as unchanged while the background lies
    ''' within this many levels of it.
    ''' </summary>
    Public doutai1 As Integer = 20
    ''' <summary>
    ''' k1mm(scale, plane, hit) is a merged hit's share of equal pixels, and km1(scale, plane) is
    ''' the number of merged hits. After kaoken's merging only the plane-0 entries are read.
    ''' </summary>
    Public k1mm As Single(,,) = New Single(7, 2, 100) {}
    Public km1 As Integer(,) = New Integer(7, 2) {}
    Public iopsw1 As Integer = 0
    Public i5m As Integer
    Public aa1 As String
    Public kenshutsu As Integer
    Public filename3, filename7 As String
    Public password As String
    Public userid As Integer
    Public i3m, gsik As Integer
    Public ghan As Single
    Public gcou As Integer
    Public kenshutsu1 As Integer
    Public dwm As Single
    Public j3 As Integer
    Public filename4, filename10 As String
    Public gaso1, gaso2 As Integer
    Public kenshutsu2 As Integer
    Public kuhan1, kuhan2 As Single
    Public class1 As Integer
    Public filename12 As String
    Public j5, m As Integer
    Public ohan As Single
    Public ocou As Integer
    Public odwm As Single
    Public j4 As Integer
    Public filename5, filename11 As String
    Public I4 As Integer
    Public xmax1, xmin1, ymax1, ymin1 As Single
    Public lab, lab1 As Integer
    Public ZMAX, ZMIN As Single
    Public filename1 As String
    ''' <summary>
    ''' doutaix stores the changed pixels' centroid in gimg1(1, 1) and gimg1(2, 1) and their count
    ''' in gimg1(3, 1).
    ''' </summary>
    Public gimg1 As Integer(,) = New Integer(15, 100) {}
    ''' <summary>
    ''' Stays 0 until doutai0 has stored its first background, then becomes 1.
    ''' </summary>
    Public j4x As Integer = 0
    ' The moving-object background, kept between frames, since shuku overwrites bimg each frame.
    Public haikei As Integer(,) = New Integer(1200, 900) {}
    Public yimg4 As Integer(,,) = New Integer(7, 1, 2) {}
    Public rimgx As Integer(,)
    Public gimgx As Integer(,)
    Public bimgx As Integer(,)
    Public i2x, i5x As Integer
    Public ws As Single() = New Single(150) {}
    Public token1 As String()
    Public a165, a200 As String
    Public mGrp As DSInterface.IGraphBuilder 'グラフビルダーインターフェイス
    Public mSmp As DSInterface.ISampleGrabber
    Public kei1, ido1, kei2, ido2 As Single
    Public i6, j6 As Integer
    Public singl As Single
    Public c As String
    Public t As Single
    Public filenamez As String
    Public n, rgb1 As Integer
    Public aaa5 As String() = New String(100) {}
    Public isnap As Integer = 0
    Public passa As Integer = 0
    Public passb As Integer = 0
    Public pass As Integer = 0
    Public pass1 As Integer = 0
    ''' <summary>
    ''' Runs one recognition pass. It rebuilds the split index files, picks the frame named in a200,
    ''' and skips a frame equal to the last one processed (filename4); any other frame is shown and
    ''' handed to kaoken0. Only the L0 path frees the arrays sized at the start.
    ''' </summary>
    Sub threadtest()
        Dim a As Integer = 100
        ReDim w11(10, 1)
        ReDim w0am(200, 2592) : ReDim w1am(10, 200)
        ReDim w0bm(200, 2592) : ReDim w1bm(10, 200)
        ReDim w0m(200, 2592) : ReDim w1m(10, 200)
        ReDim w2m(200, 2592) : ReDim w3m(10, 200)
        ret1 = 0
        filename3 = aa1 & "\g-index.txt"
        ' Files 6, 7 and 8 take the records whose second field is -1, 0 and 1. Output mode
        ' truncates them, so each call rebuilds all three files from g-index.txt alone.
        FileOpen(2, filename3, OpenMode.Input)
        FileOpen(6, aa1 & "\g-index0.txt", OpenMode.Output)
        FileOpen(7, aa1 & "\g-index1.txt", OpenMode.Output)
        FileOpen(8, aa1 & "\g-index2.txt", OpenMode.Output)
        Do While Not EOF(2)
            ' A record whose fourth field is a single space has only four fields, and any other
            ' fourth field is followed by three more. Every g-index read and write in this module
            ' keeps that rule.
            Input(2, ll1x) : Input(2, ll3x) : Input(2, aaa1x) : Input(2, aaa3x)
            If aaa3x <> " " Then
                Input(2, ll4x) : Input(2, aaa2x) : Input(2, ll5x)
            End If
            ' The fifth field must lie between 0 and 10. Any other value prints the error and Stop
            ' breaks into the debugger.
            If ll4x > 10 Or ll4x < 0 Then
                ftt.TextBox1.Text = ftt.TextBox1.Text & "ERR(kaoken)：" & aa1 & "\g-index.txtの５項がエラーです。" & vbCrLf
                Stop
            End If
            ' Records with id 0 go to no split file.
            If ll1x = 0 Then Continue Do
            ' The second field picks the split file: -1 goes to g-index0, 0 to g-index1 and 1 to
            ' g-index2. Any other value is dropped.
            ' It goes to file 7 + the field, with its four or seven fields, as kaoken0 writes it back.
            If ll3x >= -1 And ll3x <= 1 Then
                If aaa3x <> " " Then
                    WriteLine(7 + ll3x, ll1x, ll3x, aaa1x, aaa3x, ll4x, aaa2x, ll5x)
                Else
                    WriteLine(7 + ll3x, ll1x, ll3x, aaa1x, aaa3x)
                End If
            End If
        Loop
        FileClose(2) : FileClose(6) : FileClose(7) : FileClose(8)
        i5x = 0 : passa = 0 : passb = 0 : pass = 0 : pass1 = 0
        ' a200 has the form index/file name. For example, "0/cap.bmp" gives i6 = 0 and filename10
        ' = aa1 & "\cap.bmp" with kenshutsu 0, or aa1 & "\tmp\cap.bmp" with kenshutsu 1. With any
        ' other kenshutsu, filename10 keeps its earlier value.
        token1 = Split(a200, "/")
        If kenshutsu = 0 Then
            ' While iopsw1 is 1, a sample frame is refused: control reaches the L2 message and
            ' then leaves through L3.
            If iopsw1 = 1 Then GoTo L2
            filename10 = aa1 & "\" & token1(1)
        ElseIf kenshutsu = 1 Then
            filename10 = aa1 & "\tmp\" & token1(1)
        End If
        i6 = token1(0)
        ' Index 1 leaves silently through L3 when ipassword is 0 or 1. An index outside -1 to 1
        ' falls through to the L1 message.
        If i6 = -1 Or i6 = 0 Or i6 = 1 Then
            If ipassword = 0 And i6 = 1 Then GoTo L3
            If ipassword = 1 And i6 = 1 Then GoTo L3
            ' A frame equal to the one last processed skips recognition but still runs the L0
            ' cleanup.
            If filename4 = filename10 Then GoTo L0
            filename = filename10
            Try
                ' The earlier image is disposed only after the new one has loaded, so a failed
                ' open leaves the old image in place.
                Dim img0 As System.Drawing.Image = ftt.PictureBox1.Image
                ftt.PictureBox1.Image = System.Drawing.Image.FromFile(filename)
                If img0 IsNot Nothing Then img0.Dispose()
            Catch ex As Exception
                ' a starts at 100 on every call, so a failed open raises it to 101 and prints the
                ' waiting message at once.
                a = a + 1
                If a > 100 Then
                    ftt.TextBox1.Text = ftt.TextBox1.Text & "録画ファイル開き待ち。(開始しないときusbを抜差し)" & vbCrLf
                    a = 0
                End If
                GoTo L0
            End Try
            ' filename4 is set only after a successful open, so a frame that failed to open is
            ' tried again on the next call.
            filename4 = filename
            Call kaoken0()
            ' kaoken0 sets i2mm to 999 on its error path, and that leads to the L1 message.
            If i2mm = 999 Then GoTo L1
L0:
            timerx(1)
            ftt.TextBox1.Text = ftt.TextBox1.Text & "画像認識終了" & vbCrLf
            ' The arrays sized at the top are freed here, on the L0 path only.
            Erase w11 : Erase w0am : Erase w1am : Erase w0bm : Erase w1bm
            Erase w0m : Erase w1m : Erase w2m : Erase w3m
            Exit Sub
        End If
L1:
        MsgBox("ERR(threadtest): サンプル画像リスト(study.txt)不良かその画像がないエラーです。" & i2mm)
        Exit Sub
L2:
        MsgBox("ERR(threadtest): 録画中のためサンプル画像エラーです。")
L3:
    End Sub
    ''' <summary>
    ''' Recognises one frame. It scales the frame with shuku and may run motion detection. When j3
    ''' is 1, it binarises the sharpened frame, matches it against every template in the three split
    ''' files, and adds each template's hits back into g-index.txt. Any error jumps to L2, which
    ''' closes files 2 and 4 and sets i2mm to 999 for threadtest.
    ''' </summary>
    Sub kaoken0()
        i5m = 0 : i2mm = 0
        On Error GoTo L2
        ' An empty or one-space name stops here with a message and leaves i2mm at 0.
        If filename = "" Or filename = " " Then
            ftt.TextBox1.Text = ftt.TextBox1.Text & "ERR(kaoken0): 原画像ファイルが指定されていない。" & vbCrLf
            Exit Sub
        End If
        ' kuhan1 and kuhan2 are saved because the small-frame branch overwrites them. They are put
        ' back at L1 and on the L2 error path.
        wm(14) = kuhan1 : wm(15) = kuhan2
        Dim img0 As System.Drawing.Image = ftt.PictureBox1.Image
        ftt.PictureBox1.Image = System.Drawing.Image.FromFile(filename)
        If img0 IsNot Nothing Then img0.Dispose()
        Dim sa11 As New System.Drawing.Bitmap(filename)
        ' Frames smaller than 320 x 240 are not rescaled. kuhan1 and kuhan2 take the frame's own
        ' size, so shuku gets v1 = v2 = 1, and a 200 x 150 frame stays 200 x 150.
        If sa11.Width < 320 Or sa11.Height < 240 Then
            kuhan1 = sa11.Width : kuhan2 = sa11.Height
            Call shuku()
        Else
            Call shuku()
        End If
        sa11.Dispose()
        Call meido()
        ' ret still holds shuku's result here, since meido does not set it. ret = 1 means the
        ' frame could not be read or would exceed 640 x 480.
        If ret = 1 Then GoTo L2
        ' The frame is sharpened first because doutai0 works on the green plane of yimg.
        If kenshutsu1 = 1 Then
            ic1 = 5
            Call senei()
            Call doutai0()
        End If
        If j3 = 1 Then
            ic1 = 5
            ' After doutai0, rimg holds the change mask; yimg already holds the sharpened frame.
            If kenshutsu1 <> 1 Then senei()
            ' A pixel is bright when its brightness times 255 exceeds gsik, and in range when its
            ' hue lies strictly between 5 and 45 degrees. Plane 0 is 255 only when both hold, and
            ' planes 1 and 2 carry brightness alone. With gsik = 128, a brightness of 0.6 gives
            ' 153, so the pixel is bright.
            For y1 = 0 To pn1 - 1
                Application.DoEvents()
                For x1 = 0 To pn - 1
                    rlev = yimg(0, x1, y1) : glev = yimg(1, x1, y1)
                    blev = yimg(2, x1, y1)
                    flevc = System.Drawing.Color.FromArgb(CInt(rlev), CInt(glev), CInt(blev))
                    h = flevc.GetBrightness()
                    v = flevc.GetHue()
                    If h * 255 > gsik Then rlev = 255 Else rlev = 0
                    If v > 5 And v < 45 Then blev = 255 Else blev = 0
                    glev = Math.Min(rlev, blev)
                    yimg2(0, x1, y1) = glev : yimg2(1, x1, y1) = rlev : yimg2(2, x1, y1) = rlev
                Next x1
            Next y1
            ' Saved because kaoken reloads pn and pn1 from these two slots after ghenkanx.
            wm(18) = pn : wm(19) = pn1
            For j6 = -1 To 1 '３種類インデックス
                If j6 = -1 Then filename3 = aa1 & "\g-index0.txt"
                If j6 = 0 Then filename3 = aa1 & "\g-index1.txt"
                If j6 = 1 Then filename3 = aa1 & "\g-index2.txt"
                ohan = 0.99
                If j6 = i6 Then ohan = 0.6
                ' A missing split file is skipped, but the one-second pause after it still runs.
                If System.IO.File.Exists(filename3) Then
                    i5m = 0
                    FileOpen(2, filename3, OpenMode.Input)
L19:
                    Do While Not EOF(2)
                        Application.DoEvents()
                        Input(2, ll1x) : Input(2, ll3x) : Input(2, aaa1x) : Input(2, aaa3x)
                        If aaa3x <> " " Then
                            Input(2, ll4x) : Input(2, aaa2x) : Input(2, ll5x)
                        End If
                        ' GoTo L19 returns to the loop test, so records with id 0 or a blank
                        ' template name are skipped as Continue Do would skip them.
                        If ll1x = 0 Then GoTo L19
                        If aaa1x = "" Or aaa1x = " " Then GoTo L19
                        ' The second field picks the plane. Values of 1 or more count as 1, and
                        ' kaoken uses the absolute value, so -1 and 1 match on plane 1 and 0
                        ' matches on plane 0.
                        kenshutsu2 = ll3x
                        If kenshutsu2 >= 1 Then kenshutsu2 = 1
                        ' The template is looked up in the index file's own folder: the loop finds
                        ' the last backslash, and Left keeps the path up to and including it.
                        For j = Len(filename3) To 1 Step -1
                            If Mid(filename3, j, 1) = "\" Then Exit For
                        Next j
                        filename8 = Left(filename3, j) & aaa1x
                        ' ghan is the share of template pixels that must equal the frame. For a 40
                        ' x 30 template at scale 1 with second field 0, kaoken needs more than
                        ' 1200 * 0.65 = 780 equal pixels.
                        If kenshutsu2 < 0 Then
                            ghan = 0.91
                        ElseIf kenshutsu2 = 0 Then
                            ghan = 0.65
                        Else
                            ghan = 0.64
                        End If
                        Call kaoken(0)
                        If gcou = 0 Then
                            ftt.TextBox1.Text = ftt.TextBox1.Text & "画像認識(録画 " & filename & " テンプレート" & aaa1x & ") 認識" & i2 & "個" & vbCrLf
                        Else
                            ftt.TextBox1.Text = ftt.TextBox1.Text & "AI 画像認識(録画 " & filename & " テンプレート" & aaa1x & ") 認識" & i2 & "個" & vbCrLf
                        End If
                        ' i2m = 999 abandons the rest of this split file, and i2m = 1 means no
                        ' hit, so the template is not counted. Otherwise the record's id and
                        ' kaoken's count i2 are stored, for at most 100 templates per file.
                        If i2m = 999 Then Exit Do
                        If i2m = 1 Then GoTo L19
                        i5m = i5m + 1
                        If i5m > 100 Then ftt.TextBox1.Text = ftt.TextBox1.Text & "warning(kaoken0)：照合個数が１００個以上は無視" & vbCrLf : i5m = 100 : Exit Do
                        iw9(i5m) = ll1x : w8(i5m) = i2
                    Loop
                    FileClose(2)
                    ' With no counted template, g-index.txt is left unchanged.
                    If i5m = 0 Then GoTo L20
                    j = 0
                    For i = 1 To i5m
                        j = j + w8(i)
                    Next i
                    ' g-index.txt, which threadtest splits anew on every call, is rewritten from a
                    ' .bak copy. Every record whose id was hit in this split file gets its seventh
                    ' field raised by 1, and id-0 records are copied unchanged.
                    FileCopy(aa1 & "\g-index.txt", aa1 & "\g-index.bak")
                    FileOpen(2, aa1 & "\g-index.bak", OpenMode.Input)
                    FileOpen(4, aa1 & "\g-index.txt", OpenMode.Output)
L21:
                    Do While Not EOF(2)
                        Input(2, ll1x) : Input(2, ll3x) : Input(2, aaa1x) : Input(2, aaa3x)
                        If aaa3x <> " " Then
                            Input(2, ll4x) : Input(2, aaa2x) : Input(2, ll5x)
                        End If
                        ' A record is raised by 1 only once, however many stored entries carry its
                        ' id, because the search jumps out at the first match.
                        If ll1x <> 0 Then
                            For i = 1 To i5m
                                If iw9(i) = ll1x Then GoTo L22
                            Next i
                            GoTo L23
L22:
                            ll5x = ll5x + 1
L23:
                        End If
                        If aaa3x <> " " Then
                            WriteLine(4, ll1x, ll3x, aaa1x, aaa3x, ll4x, aaa2x, ll5x)
                        Else
                            WriteLine(4, ll1x, ll3x, aaa1x, aaa3x)
                        End If
                    Loop
                    FileClose(2) : FileClose(4) : Kill(aa1 & "\g-index.bak")
L20:
                End If
                ' Each pass of the three-file loop waits one second.
                System.Threading.Thread.Sleep(1000)
            Next j6
        End If
        If j4 = 1 Then pass = 0
L1:
        kuhan1 = wm(14) : kuhan2 = wm(15)
        Exit Sub
L2:
        ftt.TextBox1.Text = ftt.TextBox1.Text & "ERR(kaoken0)：不良のエラーです。" & vbCrLf
        FileClose(2) : FileClose(4)
        kuhan1 = wm(14) : kuhan2 = wm(15)
        i2mm = 999
    End Sub

    ''' <summary>
    ''' Averages the green channel over the pn x pn1 frame into xmax1 and stores it in value6 as a
    ''' percentage of 255, so a mean of 127.5 gives 50. pn and pn1 must be non-zero, as they are
    ''' after a successful shuku.
    ''' </summary>
    Sub meido()
        xmax1 = 0
        For y1 = 0 To pn1 - 1
            Application.DoEvents()
            For x1 = 0 To pn - 1
                xmax1 = xmax1 + gimg(x1, y1)
            Next x1
        Next y1
        xmax1 = xmax1 / (pn * pn1)
        value6 = xmax1 / 255 * 100
    End Sub

    ''' <summary>
    ''' Marks edges into yimg with the kernel that sums to 0 (ic1 = 2). A flat area gives 0 in every
    ''' channel and turns white (255), while a clamped channel response above 20 turns the pixel
    ''' black (0). It leaves ic1 at 2, so later senei callers set ic1 again.
    ''' </summary>
    Sub edge()
        On Error GoTo L1
        ic1 = 2
        For y1 = 0 To pn1 - 1
            Application.DoEvents()
            For x1 = 0 To pn - 1
                Call conbolutr()
                For k = 1 To 3
                    If w(k) > 255 Then
                        w(k) = 255
                    ElseIf w(k) < 0 Then
                        w(k) = 0
                    End If
                Next k
                If w(1) > 20 Or w(2) > 20 Or w(3) > 20 Then
                    yimg(0, x1, y1) = 0
                    yimg(1, x1, y1) = 0
                    yimg(2, x1, y1) = 0
                Else
                    yimg(0, x1, y1) = 255
                    yimg(1, x1, y1) = 255
                    yimg(2, x1, y1) = 255
                End If
            Next x1
        Next y1
        Exit Sub
L1:
        MsgBox("ERR(edge) ： エッジ検出処理不良です。")
    End Sub
    ''' <summary>
    ''' Matches the template in filename8 at three scales on the plane chosen by kenshutsu2. It
    ''' merges nearby hits and draws the hits that survive. On return, i2m is 0 if anything was
    ''' drawn, 1 if nothing was and 999 on abort. With ipass1 other than 0 nothing is drawn: i2m is 0
    ''' when hits survive, i2 counts them, lm(i) holds each one's column and ws(i) its share of
    ''' unequal pixels, so the smallest ws is the best match.
    ''' </summary>
    Sub kaoken(ipass1 As Integer)
        ReDim gimgx(5, 0)
        ' i3 = 2 gives three scales (0 to 2) and k2 = 1 gives two planes (0 and 1). km1 is cleared
        ' first because only the active plane's counts are written below.
        i2m = 0 : i3 = 2 : k2 = 1 : '縮小倍率３種類)
        For l1 = 0 To i3
            For l = 0 To k2
                km1(l1, l) = 0
            Next l
        Next l1
        ' ghenkanx loads the template into yimg2 planes 4 and 5. If it sets ret = 1, control goes
        ' to the template error and i2m is returned as 1.
        Call ghenkanx(1)
        If ret = 1 Then GoTo L1
        pn = wm(18) : pn1 = wm(19)
        w(0) = 1
        ' The three scale factors are 1, 1 + dwm and 1 - dwm. With dwm = 0.2, a 40 x 30 template
        ' is tried at 40 x 30, 48 x 36 and 32 x 24.
        w(1) = 1 + dwm : w(2) = 1 - dwm
        For l = 0 To k2
            ' Only the plane numbered Abs(kenshutsu2) is built. A scale whose template would
            ' exceed 320 x 240 is flagged in w(8 + scale), skipped in the search, and gets -2 as
            ' its count in gimgx.
            If l <> Math.Abs(kenshutsu2) Then GoTo L2
            For l1 = 0 To i3
                w(8 + l1) = 0
                k1 = l1 + l * (i3 + 1)
                v1 = w(l1) : v2 = v1
                Call shuku1x()
                If ret = 1 Then w(8 + l1) = 1
                pnam(l1) = pna : pn1am(l1) = pn1a
            Next l1
L2:
        Next l
        For l1 = 0 To i3
            If w(8 + l1) = 1 Then gimgx(l1, 0) = -2 : GoTo L8
            pna = pnam(l1) : pn1a = pn1am(l1)
            ' Positions are tested on every second row and column that keeps the template inside
            ' the frame. A 640 x 480 frame with a 40 x 30 template gives 301 x 226 positions, and
            ' a template taller than the frame makes j22 negative, so that scale is skipped.
            j20 = pna * pn1a * ghan : j21 = 0 : j22 = pn1 - pn1a : j23 = 2 : j24 = 0 : j25 = pn - pna
            If j21 < 0 Or j22 < 0 Then GoTo L8
            For l = 0 To k2
                If l <> Math.Abs(kenshutsu2) Then GoTo L3
                k1 = l1 + l * (i3 + 1)
                i2 = 0
                For y1 = j21 To j22 Step j23
                    Application.DoEvents()
                    For x1 = j24 To j25 Step j23
                        ' k counts pixels where the template and frame planes are equal, and a
                        ' position is a hit when k exceeds j20.
                        k = 0
                        For j1 = 0 To pn1a - 1
                            For i1 = 0 To pna - 1
                                If yimg1(k1, i1, j1) = yimg2(l, x1 + i1, y1 + j1) Then k = k + 1
                            Next i1
                        Next j1
                        If k > j20 Then
                            i2 = i2 + 1
                            ' Only the first 100 hits are stored. A 101st hit ends the search on
                            ' this plane; the count is still stored in gimgx, and the 100 are merged.
                            If i2 <= 100 Then
                                x1m(i2) = x1 : y1m(i2) = y1 : km(i2) = k
                            Else
                                gimgx(l1, 0) = i2 : i2 = 100 : GoTo L24
                            End If
                        End If
                    Next x1
                Next y1
                gimgx(l1, 0) = i2
L24:
                If i2 = 0 Then GoTo L3
                ' ret is reused as the merge radius, 0.4 of the scaled template width, so it is 16
                ' pixels for a 40-pixel template.
                k = 0 : ret = pna * 0.4
                For i1 = 1 To i2
                    lm(i1) = 0
                Next i1
' Greedy labelling: the first unlabelled hit opens label k, and every later hit closer than ret to
' it takes that label, even if already labelled. Hits at x = 0, 10 and 30 on one row with ret = 16
' get labels 1, 1 and 2, since 30 is compared only with the first hit.
L4:
                For i1 = 1 To i2
                    If lm(i1) = 0 Then GoTo L5
                Next i1
                GoTo L6
L5:
                k = k + 1
                lm(i1) = k
                For j1 = i1 + 1 To i2
                    I4 = Math.Sqrt((x1m(i1) - x1m(j1)) ^ 2 + (y1m(i1) - y1m(j1)) ^ 2)
                    If I4 < ret Then lm(j1) = lm(i1)
                Next j1
                GoTo L4
L6:
                ' For each label, the hit with the most equal pixels stands for the group. Its
                ' score is that count over the template area, so 900 of 1200 pixels gives 0.75.
                For i1 = 1 To k
                    I4 = 0
                    For j1 = 1 To i2
                        If lm(j1) = i1 Then
                            If km(j1) > I4 Then
                                I4 = km(j1)
                                k1mm(l1, l, i1) = I4 / (pna * pn1a)
                                yimg3(l, i1, l1) = x1m(j1)
                                yimg3(2 + l, i1, l1) = y1m(j1)
                            End If
                        End If
                    Next j1
                Next i1
                km1(l1, l) = k
L3:
            Next l
            ' The active plane's merged hits move into the plane-0 slots, at most 40 per scale.
            ' When plane 1 is active, km1(scale, 0) is still 0 from the reset, so the copy starts
            ' at index 1.
            i2 = km1(l1, 0)
            For l = 1 To k2
                If l <> Math.Abs(kenshutsu2) Then GoTo L7
                For j1 = 1 To km1(l1, l)
                    i2 = i2 + 1
                    If i2 > 40 Then i2 = 40 : Exit For
                    k1mm(l1, 0, i2) = k1mm(l1, l, j1)
                    yimg3(0, i2, l1) = yimg3(l, j1, l1)
                    yimg3(2, i2, l1) = yimg3(l + 2, j1, l1)
                Next j1
L7:
            Next l
            km1(l1, 0) = i2
            ' Row 0 of rimg serves as keep flags. Within one scale, a hit is dropped when any
            ' later hit lies closer than 0.4 of that scale's template width, so of two close hits
            ' the later one is kept.
            For j1 = 1 To km1(l1, 0)
                rimg(0, j1) = 1
            Next j1
            ret = pnam(l1) * 0.4
            For j1 = 1 To km1(l1, 0)
                For i1 = j1 + 1 To km1(l1, 0)
                    I4 = Math.Sqrt((yimg3(0, i1, l1) - yimg3(0, j1, l1)) ^ 2 + (yimg3(2, i1, l1) - yimg3(2, j1, l1)) ^ 2)
                    If I4 < ret Then rimg(0, j1) = 0
                Next i1
            Next j1
            i2 = 0
            For j1 = 1 To km1(l1, 0)
                If rimg(0, j1) = 1 Then
                    i2 = i2 + 1
                    k1mm(l1, 0, i2) = k1mm(l1, 0, j1)
                    yimg3(0, i2, l1) = yimg3(0, j1, l1)
                    yimg3(2, i2, l1) = yimg3(2, j1, l1)
                End If
            Next j1
            km1(l1, 0) = i2
L8:
        Next l1
        ftt.TextBox3.Text = filename & " " & filename8 & vbCrLf
        ' Across scales, a hit at scale k is dropped when a hit at an earlier scale lies within
        ' 0.4 of the earlier scale's template width. Scale 0 (factor 1) therefore wins over 1 +
        ' dwm, which wins over 1 - dwm, and rimg rows 0 to 2 hold the flags.
        For l1 = 0 To i3
            For j1 = 1 To km1(l1, 0)
                rimg(l1, j1) = 1
            Next j1
        Next l1
        For l1 = 0 To i3
            ret = pnam(l1) * 0.4
            For j1 = 1 To km1(l1, 0)
                For k = l1 + 1 To i3
                    For i1 = 1 To km1(k, 0)
                        I4 = Math.Sqrt((yimg3(0, i1, k) - yimg3(0, j1, l1)) ^ 2 + (yimg3(2, i1, k) - yimg3(2, j1, l1)) ^ 2)
                        If I4 < ret Then rimg(k, i1) = 0
                    Next i1
                Next k
            Next j1
        Next l1
        For l1 = 0 To i3
            i2 = 0
            For j1 = 1 To km1(l1, 0)
                If rimg(l1, j1) = 1 Then
                    i2 = i2 + 1
                    k1mm(l1, 0, i2) = k1mm(l1, 0, j1)
                    yimg3(0, i2, l1) = yimg3(0, j1, l1)
                    yimg3(2, i2, l1) = yimg3(2, j1, l1)
                End If
            Next j1
            km1(l1, 0) = i2
        Next l1
        ' Slot 0 of yimg1 now holds one draw flag per scale and hit, and with ipass1 other than 0
        ' every flag stays 0. shuku1x rebuilds the template pixels there on the next call.
        For l1 = 0 To i3
            For i1 = 1 To km1(l1, 0)
                yimg1(0, l1, i1) = 0
            Next i1
        Next l1
        If ipass1 = 0 Then
            For l1 = 0 To i3
                For i1 = 1 To km1(l1, 0)
                    yimg1(0, l1, i1) = 1
                Next i1
            Next l1
        End If
        If ipass1 <> 0 Then
            i2 = 0
            For l1 = 0 To i3
                For j22 = 1 To km1(l1, 0)
                    i2 = i2 + 1 : lm(i2) = yimg3(0, j22, l1) : ws(i2) = 1 - k1mm(l1, 0, j22)
                Next j22
            Next l1
        End If
        Erase gimgx
        ' With ipass1 other than 0 the drawing objects are never created, so garh3 is Nothing and
        ' the dispose at L20 is skipped.
        If ipass1 <> 0 Then GoTo L20
        Dim abc1 As System.Drawing.Brush
        Dim fon1 As System.Drawing.Font
        Dim pen11 As System.Drawing.Pen
        Dim garh3 As System.Drawing.Graphics
        abc1 = New System.Drawing.SolidBrush(System.Drawing.Color.Yellow)
        fon1 = New System.Drawing.Font("MS 明朝", 5)
        pen11 = New Pen(Color.Red, 2)
        garh3 = ftt.PictureBox2.CreateGraphics()
        ' With gcou = 1, each hit is cut out of the sharpened frame in yimg, saved as a bitmap in
        ' aa1\tmp and passed to nurals2r, and only crops that pass are drawn.
        If gcou = 1 Then
            ReDim gimgx(5, 30) : ReDim token(30)
            aaa5(4) = filename
            For j = Len(filename) To 1 Step -1
                If Mid(filename, j, 1) = "\" Then Exit For
            Next j
            ' aaa5(3) is the frame's file name minus its last four characters, and aaa5(2) becomes
            ' the template's. A frame cam1.bmp, a template face.bmp and i5x = 3 give
            ' cam1-face-3.bmp. i5x keeps counting across templates until threadtest resets it.
            aaa5(2) = Right(filename, Len(filename) - j)
            aaa5(3) = Mid(aaa5(2), 1, Len(aaa5(2)) - 4)
            i2 = 0
            For l1 = 0 To i3
                For j22 = 1 To km1(l1, 0)
                    If yimg1(0, l1, j22) = 1 Then
                        i2 = i2 + 1
                        i5x = i5x + 1
                        aaa5(2) = Mid(aaa1x, 1, Len(aaa1x) - 4)
                        aaa5(1) = aaa5(3) & "-" & aaa5(2) & "-" & i5x & ".bmp"
                        pninte = pnam(l1)
                        pn1inte = pn1am(l1)
                        Dim saa As New Bitmap(pninte, pn1inte)
                        j1 = -1
                        ' rimg, gimg and bimg are reused as a crop buffer. When the loops end, j
                        ' and j1 hold the crop's last column and row, which bound the SetPixel
                        ' loops.
                        For y1 = yimg3(2, j22, l1) To yimg3(2, j22, l1) + pn1am(l1) - 1
                            j1 = j1 + 1
                            j = -1
                            For x1 = yimg3(0, j22, l1) To yimg3(0, j22, l1) + pnam(l1) - 1
                                j = j + 1
                                rimg(j, j1) = yimg(0, x1, y1)
                                gimg(j, j1) = yimg(1, x1, y1)
                                bimg(j, j1) = yimg(2, x1, y1)
                            Next x1
                        Next y1
                        For y1 = 0 To j1
                            For x1 = 0 To j
                                saa.SetPixel(x1, y1, Color.FromArgb(rimg(x1, y1), gimg(x1, y1), bimg(x1, y1)))
                            Next x1
                        Next y1
                        filename5 = aa1 & "\tmp\" & aaa5(1)
                        saa.Save(filename5)
                        saa.Dispose()
                        ' More than 30 crops ends the search with i2m = 999, which stops kaoken0's
                        ' loop over the current split file.
                        If i2 > 30 Then
                            MsgBox("kaoken: err AI照合画像数が30を超えた。") : GoTo L10
                        End If
                        token(i2) = filename5
                        ' gimgx rows 1 to 5 keep each crop's x, y, width, height and scale, so it
                        ' can be drawn after the check.
                        gimgx(1, i2) = yimg3(0, j22, l1)
                        gimgx(2, i2) = yimg3(2, j22, l1)
                        gimgx(3, i2) = pninte
                        gimgx(4, i2) = pn1inte
                        gimgx(5, i2) = l1
                    End If
                Next j22
            Next l1
            If ll3x < -1 Or ll3x > 1 Then
                ftt.TextBox1.Text = ftt.TextBox1.Text & "ERR(kaoken) g-index第２項が-1,0,1でない" & vbCrLf : GoTo L10
            End If
            j22 = i2
            i2 = 0
            ' A crop is drawn and counted only when nurals2r leaves ret other than 0 and x1m(1) -
            ' 1 equals the record's fifth field ll4x, so i2 ends as the number of drawn boxes.
            For j21 = 1 To j22
                filename5 = token(j21)
                Call nurals2r() : If ret = 0 Then GoTo L21
                If ll4x <> x1m(1) - 1 Then GoTo L21
                garh3.DrawRectangle(pen11, gimgx(1, j21), gimgx(2, j21), gimgx(3, j21), gimgx(4, j21))
                i2 = i2 + 1
L21:
            Next j21
            filename = aaa5(4)
            Erase gimgx : Erase token
            GoTo L20
        End If
        ' Without the check, every hit that survived the merges is drawn in red at its scale's
        ' template size.
        i2 = 0
        For l1 = 0 To i3
            For j22 = 1 To km1(l1, 0)
                If yimg1(0, l1, j22) = 1 Then
                    i2 = i2 + 1
                    garh3.DrawRectangle(pen11, yimg3(0, j22, l1), yimg3(2, j22, l1), pnam(l1), pn1am(l1))
                End If
            Next j22
        Next l1
L20:
        If garh3 IsNot Nothing Then garh3.Dispose() : pen11.Dispose() : fon1.Dispose() : abc1.Dispose()
        ' i2m is 0 when at least one box was drawn or listed. It is 1 otherwise, including after a
        ' template error.
        If i2 <> 0 Then
            i2m = 0 : Exit Sub
        End If
        GoTo L11
L1:
        ftt.TextBox1.Text = ftt.TextBox1.Text & "ERR(kaoken)テンプレートエラー" & vbCrLf
L11:
        i2m = 1 : Exit Sub
L10:
        i2m = 999
    End Sub
    ''' <summary>
    ''' Loads the template filename8 into rimg, gimg and bimg and builds its binary planes 4 and 5
    ''' in yimg2, leaving its size in pninte and pn1inte for shuku1x. ret = 1 means the file is
    ''' missing or could not be read.
    ''' </summary>
    Sub ghenkanx(ipass As Integer)
        ret = 0
        On Error GoTo L1
        If Not System.IO.File.Exists(filename8) Then
            ftt.TextBox1.Text = ftt.TextBox1.Text & "ERR(ghenkan): 画像(" & filename8 & ")がない。インデックスから削除後再実行する。" & vbCrLf : GoTo L9
        End If
        Dim sa31 As New Bitmap(filename8)
        Dim opw1, octh1 As Long
        opw1 = sa31.Width : octh1 = sa31.Height
        ' Larger templates only produce a warning, but the arrays behind yimg1, where kaoken puts the
        ' scaled template, go only up to 320x263.
        If opw1 > 320 Or octh1 > 240 Then
            ftt.TextBox1.Text = ftt.TextBox1.Text & "warning(ghenkan): サンプル画像(" & filename8 & ")が320x240より大きいので画像検出できません。続行" & vbCrLf
        End If
        ' k counts pixels whose hue is exactly 0, as GetHue gives for every grey pixel. When all
        ' pixels qualify, planes 4 and 5 keep the plain brightness threshold set in this loop.
        k = 0
        For y1 = 0 To octh1 - 1
            Application.DoEvents()
            For x1 = 0 To opw1 - 1
                flevc = sa31.GetPixel(x1, y1)
                rimg(x1, y1) = flevc.R : gimg(x1, y1) = flevc.G
                bimg(x1, y1) = flevc.B
                h = flevc.GetBrightness()
                If h * 255 > gsik Then rlev = 255 Else rlev = 0
                yimg2(4, x1, y1) = rlev : yimg2(5, x1, y1) = rlev
                v = flevc.GetHue()
                If v = 0 Then k = k + 1
            Next x1
        Next y1
        sa31.Dispose()
        ' Otherwise the template is sharpened, and plane 4 gets the same bright-and-hue rule as
        ' frame plane 0. A grey template skips this because its hue of 0 would leave plane 4 all
        ' 0.
        If k <> opw1 * octh1 Then
            ic1 = 5 : senei()
            For y1 = 0 To octh1 - 1
                Application.DoEvents()
                For x1 = 0 To opw1 - 1
                    rlev = yimg(0, x1, y1) : glev = yimg(1, x1, y1)
                    blev = yimg(2, x1, y1)
                    flevc = System.Drawing.Color.FromArgb(CInt(rlev), CInt(glev), CInt(blev))
                    h = flevc.GetBrightness()
                    v = flevc.GetHue()
                    If h * 255 > gsik Then rlev = 255 Else rlev = 0
                    If v > 5 And v < 45 Then blev = 255 Else blev = 0
                    yimg2(4, x1, y1) = Math.Min(rlev, blev)
                    yimg2(5, x1, y1) = rlev
                Next x1
            Next y1
            dlenx = opw1 : dleny = octh1
        End If
        ' senei above reads the template's own red channel from rimg, which is only then left as
        ' an inverted mask: 1 where the template is dark and 0 where it is bright.
        For y1 = 0 To octh1 - 1
            For x1 = 0 To opw1 - 1
                If yimg2(5, x1, y1) = 0 Then rimg(x1, y1) = 1
                If yimg2(5, x1, y1) = 255 Then rimg(x1, y1) = 0
            Next x1
        Next y1
        pninte = opw1 : pn1inte = octh1
        Exit Sub
L9:
L1:
        ret = 1
    End Sub
    ''' <summary>
    ''' Scales the frame by kuhan1 / width and kuhan2 / height. PictureBox1's image is drawn through
    ''' a scale transform onto a new PictureBox2 image, and its top-left pn x pn1 pixels are copied
    ''' into rimg, gimg and bimg. A 1280 x 960 frame with kuhan1 = 640 and kuhan2 = 480 gives v1 =
    ''' v2 = 0.5 and a 640 x 480 result.
    ''' </summary>
    Sub shuku()
        ret = 0
        On Error GoTo L0
        Dim sa1 As New System.Drawing.Bitmap(filename)
        pn = sa1.Width : pn1 = sa1.Height
        v1 = kuhan1 / pn : v2 = kuhan2 / pn1
        If ftt.PictureBox2.Image IsNot Nothing Then ftt.PictureBox2.Image.Dispose()
        ' Enlarging needs a canvas larger than the source, so a blank 640 x 480 bitmap is used.
        ' When shrinking, a copy of the file serves as canvas and is cleared before drawing.
        If v1 > 1 Or v2 > 1 Then
            ftt.PictureBox2.Width = 640 : ftt.PictureBox2.Height = 480
            ftt.PictureBox2.Image = New System.Drawing.Bitmap(ftt.PictureBox2.Width, ftt.PictureBox2.Height)
        Else
            ftt.PictureBox2.Image = New System.Drawing.Bitmap(filename)
        End If
        g = System.Drawing.Graphics.FromImage(ftt.PictureBox2.Image)
        g.Clear(ftt.BackColor)
        g.ResetTransform()
        g.ScaleTransform(v1, v2)
        ' This draws PictureBox1's image, so the same frame must already be loaded there, as
        ' kaoken0 does.
        g.DrawImage(ftt.PictureBox1.Image, 0, 0)
        g.Dispose()
        Dim sa11 As New System.Drawing.Bitmap(ftt.PictureBox2.Image)
        pn = pn * v1 : pn1 = pn1 * v2
        If pn > 640 Or pn1 > 480 Then ftt.TextBox1.Text = ftt.TextBox1.Text & "ERR(shuku): 縮小拡大画像は配列640x480より大きくできません。" & vbCrLf : sa1.Dispose() : sa11.Dispose() : ret = 1 : Exit Sub
        For y1 = 0 To pn1 - 1
            Application.DoEvents()
            For x1 = 0 To pn - 1
                flevc = sa11.GetPixel(x1, y1)
                rimg(x1, y1) = flevc.R : gimg(x1, y1) = flevc.G
                bimg(x1, y1) = flevc.B
            Next x1
        Next y1
        sa1.Dispose() : sa11.Dispose()
        Exit Sub
L0:
        ftt.TextBox1.Text = ftt.TextBox1.Text & "ERR(shuku): 画像ファイルがない等のエラーです。" & vbCrLf
        sa1.Dispose() : ret = 1
    End Sub
    ''' <summary>
    ''' Applies conbolutr with the current ic1 to every pixel of the pn x pn1 frame and stores the
    ''' clamped sums in yimg planes 0 to 2. With ic1 = 5 the kernel sums to 1, so flat areas keep
    ''' their value.
    ''' </summary>
    Sub senei()
        On Error GoTo L1
        For y1 = 0 To pn1 - 1
            Application.DoEvents()
            For x1 = 0 To pn - 1
                Call conbolutr()
                For k = 1 To 3
                    If w(k) > 255 Then
                        w(k) = 255
                    ElseIf w(k) < 0 Then
                        w(k) = 0
                    End If
                Next k
                yimg(0, x1, y1) = CInt(w(1))
                yimg(1, x1, y1) = CInt(w(2))
                yimg(2, x1, y1) = CInt(w(3))
            Next x1
        Next y1
        Exit Sub
L1:
        MsgBox("ERR(senei):エラーです。")
    End Sub
    ''' <summary>
    ''' Bilinearly resizes template plane 4 + l of yimg2 by v1 and v2 into slot k1 of yimg1. It uses
    ''' the size pninte x pn1inte from ghenkanx and the plane l from kaoken's loop, and pna and pn1a
    ''' become the new size, so 40 x 1.2 gives 48. A result above 320 x 240 sets ret to 1 and is not
    ''' built.
    ''' </summary>
    Sub shuku1x()
        Dim ah, av As Single
        Dim x, y As Integer
        Dim w0 As Integer(,) = New Integer(2, 3) {}
        ret = 0
        On Error GoTo L0
        pna = pninte * v1
        pn1a = pn1inte * v2
        If pna > 320 Or pn1a > 240 Then ftt.TextBox1.Text = ftt.TextBox1.Text & "warning(shuku1x): 倍率により画像" & pna & "X" & pn1a & "が320X240越えた。続行" & vbCrLf : ret = 1 : Exit Sub
        For y = 0 To pn1a - 1
            Application.DoEvents()
            av = y / v2
            j1 = Int(av)
            av = av - j1
            ' On the last row the source row steps back by one, so row j1 + 1 stays inside the
            ' template. With 30 rows and v2 = 1.2, y = 35 maps to 29.17, so rows 28 and 29 are
            ' read.
            If y = pn1a - 1 Then j1 = j1 - 1
            For x = 0 To pna - 1
                ' At factor 1 the template pixel is copied without interpolation.
                If v1 = 1 And v2 = 1 Then
                    rlev = yimg2(4 + l, x, y)
                    GoTo L1
                End If
                ah = x / v1
                i1 = Int(ah)
                ah = ah - i1
                If x = pna - 1 Then i1 = i1 - 1
                w0(0, 0) = yimg2(4 + l, i1, j1)
                w0(0, 1) = yimg2(4 + l, i1 + 1, j1)
                w0(0, 2) = yimg2(4 + l, i1, j1 + 1)
                w0(0, 3) = yimg2(4 + l, i1 + 1, j1 + 1)
                ' The weights 1 - ah and ah mix the two columns, and 1 - av and av mix the two
                ' rows. 0.5 is added before the value is stored in the whole-number rlev.
                rlev = (w0(0, 0) * (1 - ah) + w0(0, 1) * ah) * (1 - av) + (w0(0, 2) * (1 - ah) + w0(0, 3) * ah) * av + 0.5
                If rlev > 255 Then rlev = 255
                If rlev < 0 Then rlev = 0
L1:
                yimg1(k1, x, y) = rlev
            Next x
        Next y
        Exit Sub
L0:
        ftt.TextBox1.Text = ftt.TextBox1.Text & "ERR(shuku1x): 画像ファイルがない等のエラーです。" & vbCrLf
        ret = 1
    End Sub
    ''' <summary>
    ''' Convolves rimg, gimg and bimg at (x1, y1) with the 3x3 kernel ic1 (5 sharpens, 2 finds
    ''' edges) into w(1) to w(3). Neighbours outside pn x pn1 are taken from the nearest border pixel.
    ''' </summary>
    Sub conbolutr()
        ' The sharpening kernel sums to 1 and the edge kernel to 0, and any ic1 other than 5
        ' selects the edge kernel.
        Dim kernel As Integer() = If(ic1 = 5, {0, -1, 0, -1, 5, -1, 0, -1, 0}, {-1, -1, -1, -1, 8, -1, -1, -1, -1})
        Dim xx, yy As Integer
        w(1) = 0 : w(2) = 0 : w(3) = 0
        For p As Integer = 0 To 8
            ' p walks the 3 x 3 window row by row: p Mod 3 - 1 is the column offset and p \ 3 - 1
            ' the row offset, so p = 5 reads (x1 + 1, y1).
            xx = Math.Min(Math.Max(x1 + p Mod 3 - 1, 0), pn - 1)
            yy = Math.Min(Math.Max(y1 + p \ 3 - 1, 0), pn1 - 1)
            w(1) = w(1) + kernel(p) * rimg(xx, yy)
            w(2) = w(2) + kernel(p) * gimg(xx, yy)
            w(3) = w(3) + kernel(p) * bimg(xx, yy)
        Next
    End Sub
    ''' <summary>
    ''' Fills one pixel on PictureBox2's screen surface through a new Graphics, without writing it
    ''' into PictureBox2.Image.
    ''' </summary>
    Public Sub pset(x As Integer, y As Integer, c As Color)
        ftt.PictureBox2.CreateGraphics().FillRectangle(New SolidBrush(c), x, y, 1, 1)
    End Sub

    ''' <summary>
    ''' Reads environ.f16 as 31 label-value pairs in the order write15 writes them, discarding each
    ''' label into kaku. Any read error shows a message and ends the program, so the two routines
    ''' must change together.
    ''' </summary>
    Sub read15()
        Dim kaku As String
        On Error GoTo L0
        FileOpen(15, aa1 & "\environ.f16", OpenMode.Input)
        Input(15, kaku) : Input(15, filenamez)
        Input(15, kaku) : Input(15, kenshutsu)
        Input(15, kaku) : Input(15, filename3)
        Input(15, kaku) : Input(15, filename7)
        Input(15, kaku) : Input(15, password)
        Input(15, kaku) : Input(15, userid)
        Input(15, kaku) : Input(15, i3m)
        Input(15, kaku) : Input(15, gsik)
        Input(15, kaku) : Input(15, ghan)
        Input(15, kaku) : Input(15, gcou)
        Input(15, kaku) : Input(15, dwm)
        Input(15, kaku) : Input(15, j3)
        Input(15, kaku) : Input(15, filename4)
        Input(15, kaku) : Input(15, filename10)
        Input(15, kaku) : Input(15, kenshutsu1)
        Input(15, kaku) : Input(15, gaso1)
        Input(15, kaku) : Input(15, gaso2)
        Input(15, kaku) : Input(15, kenshutsu2)
        Input(15, kaku) : Input(15, kuhan1)
        Input(15, kaku) : Input(15, kuhan2)
        Input(15, kaku) : Input(15, class1)
        Input(15, kaku) : Input(15, doutai1)
        Input(15, kaku) : Input(15, filename12)
        Input(15, kaku) : Input(15, j5)
        Input(15, kaku) : Input(15, m)
        Input(15, kaku) : Input(15, ohan)
        Input(15, kaku) : Input(15, ocou)
        Input(15, kaku) : Input(15, odwm)
        Input(15, kaku) : Input(15, j4)
        Input(15, kaku) : Input(15, filename5)
        Input(15, kaku) : Input(15, filename11)
        FileClose(15)
        Exit Sub
L0:
        MsgBox("err(read15)：環境設定ファイル(" & aa1 & "\environ.f16)不良のため終了後、削除して再実行してください。")
        End
    End Sub
    ''' <summary>
    ''' Overwrites environ.f16 with the same 31 settings, each after its fixed label.
    ''' </summary>
    Sub write15()
        FileOpen(15, aa1 & "\environ.f16", OpenMode.Output)
        WriteLine(15, "ユーザデイレクトリー", filenamez)
        WriteLine(15, "ｻﾝﾌﾟﾙ画像0,実画像1　", kenshutsu)
        WriteLine(15, "        　　　　　　", filename3)
        WriteLine(15, "　　　　　    　    ", filename7)
        WriteLine(15, "パスワード          ", password)
        WriteLine(15, "ユーザーID          ", userid)
        WriteLine(15, "テスト機能　　　　　", i3m)
        WriteLine(15, "画像２値の画素閾値　", gsik)
        WriteLine(15, "画像認識の判定値　　", ghan)
        WriteLine(15, "ニューラル画像認識on", gcou)
        WriteLine(15, "画像処理の倍率      ", dwm)
        WriteLine(15, "画像認識on          ", j3)
        WriteLine(15, "録画保存用      　  ", filename4)
        WriteLine(15, "録画用　      　　　", filename10)
        WriteLine(15, "動体抽出on　　　　　", kenshutsu1)
        WriteLine(15, "エッジ ﾗﾍﾞﾘﾝｸﾞ小　　", gaso1)
        WriteLine(15, "エッジ ﾗﾍﾞﾘﾝｸﾞ大　　", gaso2)
        WriteLine(15, "顔検出0,通常検出1   ", kenshutsu2)
        WriteLine(15, "出力画像幅　　　　　", kuhan1)
        WriteLine(15, "出力画像高　　　　　", kuhan2)
        WriteLine(15, "エッジ領域分割      ", class1)
        WriteLine(15, "動体抽出幅画素値　　", doutai1)
        WriteLine(15, "外部録画ソフト　　　", filename12)
        WriteLine(15, "録画間隔ms          ", j5)
        WriteLine(15, "音認識              ", m)
        WriteLine(15, "音認識判定値        ", ohan)
        WriteLine(15, "録画on　　          ", ocou)
        WriteLine(15, "音認識無音          ", odwm)
        WriteLine(15, "エッジ抽出on        ", j4)
        WriteLine(15, "音認識 未使用　　　 ", filename5)
        WriteLine(15, "音認識 未使用　　　 ", filename11)
        FileClose(15)
    End Sub

    ''' <summary>
    ''' On the first call the green plane of yimg is stored as the background in haikei and nothing is
    ''' detected. Later calls compare against it. The loops include pn and pn1, one column and row
    ''' past the frame.
    ''' </summary>
    Sub doutai0()
        On Error GoTo L0
        If j4x = 0 Then
            j4x = 1
            i2x = 0 '次以下は背景処理)
            i6 = pn : j6 = pn1
            For y1 = 0 To j6
                For x1 = 0 To i6
                    haikei(x1, y1) = yimg(1, x1, y1)
                Next x1
            Next y1
            Exit Sub
        End If
        i6 = pn : j6 = pn1
        For y1 = 0 To j6
            For x1 = 0 To i6
                ' Later frames put their sharpened green plane into gimg, where doutaix compares
                ' it with haikei.
                gimg(x1, y1) = yimg(1, x1, y1)
            Next x1
        Next y1
        Call doutaix()
        Exit Sub
' Any error in doutai0 ends the program.
L0:
        End
    End Sub
    ''' <summary>
    ''' Marks each gimg pixel as unchanged (rimg 255) or changed (rimg 0) against haikei and boxes
    ''' the changed pixels. With at least 100 of them, the boxed part of yimg is saved as a bitmap;
    ''' with fewer, the background is replaced by the current frame.
    ''' </summary>
    Sub doutaix()
        i2x = 0
        On Error GoTo L3
L2:
        For y1 = 0 To pn1 - 1
            Application.DoEvents()
            For x1 = 0 To pn - 1
                ' The window is clipped to 0 to 255. With doutai1 = 20 and a pixel value of 100,
                ' background values 80 to 120 count as unchanged.
                If gimg(x1, y1) < doutai1 Then j1 = 0 Else j1 = gimg(x1, y1) - doutai1
                If gimg(x1, y1) > 255 - doutai1 Then j2 = 255 Else j2 = gimg(x1, y1) + doutai1
                If haikei(x1, y1) >= j1 And haikei(x1, y1) <= j2 Then
                    rimg(x1, y1) = 255
                Else
                    rimg(x1, y1) = 0
                End If
            Next x1
        Next y1
        ' Bounding box and coordinate sums of the changed pixels, with j counting them.
        xmin1 = 9999 : ymin1 = 9999
        xmax1 = 0 : ymax1 = 0
        j1 = 0 : j2 = 0 : j = 0
        For y1 = 0 To pn1 - 1
            Application.DoEvents()
            For x1 = 0 To pn - 1
                If rimg(x1, y1) = 0 Then
                    If x1 < xmin1 Then xmin1 = x1
                    If y1 < ymin1 Then ymin1 = y1
                    If x1 > xmax1 Then xmax1 = x1
                    If y1 > ymax1 Then ymax1 = y1
                    j1 = j1 + x1 : j2 = j2 + y1 : j = j + 1
                End If
            Next x1
        Next y1
        ' With fewer than 100 changed pixels nothing is reported.
        If j >= 100 Then
            Dim gar1 As System.Drawing.Graphics = ftt.PictureBox2.CreateGraphics()
            Dim pen1 As New System.Drawing.Pen(System.Drawing.Color.Green, 2)
            pninte = xmax1 - xmin1 + 1 : pn1inte = ymax1 - ymin1 + 1
            gar1.DrawRectangle(pen1, xmin1, ymin1, pninte, pn1inte)
            System.Threading.Thread.Sleep(1000)
            ' 150 changed pixels whose x values sum to 30000 give gimg1(1, 1) = 200.
            gimg1(1, 1) = j1 / j : gimg1(2, 1) = j2 / j : gimg1(3, 1) = j
            j1 = -1
            Dim sa As New Bitmap(pninte, pn1inte)
            j = -1
            For y1 = ymin1 To ymax1
                j = j + 1
                k1 = -1
                For x1 = xmin1 To xmax1
                    k1 = k1 + 1
                    sa.SetPixel(k1, j, Color.FromArgb(yimg(0, x1, y1), yimg(1, x1, y1), yimg(2, x1, y1)))
                Next x1
            Next y1
            For j2 = Len(filename) To 1 Step -1
                If Mid(filename, j2, 1) = "\" Then Exit For
            Next j2
            ' j1 was set to -1 above, so the crop is always named with +0, and an existing file of
            ' that name is not replaced.
            j1 = j1 + 1
            filename1 = aa1 & "\tmp\" & Mid(filename, j2 + 1, Len(filename) - j2 - 4) & "+" & j1 & ".bmp"
            If System.IO.File.Exists(filename1) = False Then sa.Save(filename1)
            sa.Dispose()
            i2x = 1
        End If
        ftt.TextBox1.Text = ftt.TextBox1.Text & "動体抽出(録画 " & filename1 & ") 抽出" & i2x & "個" & vbCrLf
        ' The background is updated only when no motion was found, so a moving object does not
        ' become part of it.
        If i2x <> 0 Then Exit Sub
        gimg1(6, 1) = 0
        For y1 = 0 To pn1
            For x1 = 0 To pn
                haikei(x1, y1) = gimg(x1, y1)
            Next x1
        Next y1
        Exit Sub
L3:
        ftt.TextBox1.Text = ftt.TextBox1.Text & "エラー：動体抽出 ファイルエラー等で検出ができません。" & vbCrLf
    End Sub
    ''' <summary>
    ''' Sorts W(1) to W(N) ascending into w1 and records in NORD the original index of each sorted
    ''' value; index 0 is not used. W = 3, 1, 2 gives w1 = 1, 2, 3 and NORD = 2, 3, 1. The arrays
    ''' are passed ByVal, but as reference types their element changes reach the caller.
    ''' </summary>
    Sub SORT2r(ByVal N As Integer, ByVal W As Single(), ByVal w1 As Single(), ByVal NORD As Integer())
        Dim I, j, inth As Integer
        Dim hw As Single
        For I = 1 To N
            w1(I) = W(I)
            NORD(I) = I
        Next I
        For I = 1 To N - 1
            For j = I + 1 To N
                If w1(I) > w1(j) Then
                    hw = w1(I)
                    inth = NORD(I)
                    w1(I) = w1(j)
                    NORD(I) = NORD(j)
                    w1(j) = hw
                    NORD(j) = inth
                End If
            Next j
        Next I
    End Sub
    ''' <summary>
    ''' The same exchange sort in descending order: W = 3, 1, 2 gives w1 = 3, 2, 1 and NORD = 1, 3,
    ''' 2.
    ''' </summary>
    Sub SORT2Rs(ByVal N As Integer, ByVal W As Single(), ByVal w1 As Single(), ByVal NORD As Integer())
        Dim I, j, inth As Integer
        Dim hw As Single
        For I = 1 To N
            w1(I) = W(I)
            NORD(I) = I
        Next I
        For I = 1 To N - 1
            For j = I + 1 To N
                If w1(I) < w1(j) Then
                    hw = w1(I)
                    inth = NORD(I)
                    w1(I) = w1(j)
                    NORD(I) = NORD(j)
                    w1(j) = hw
                    NORD(j) = inth
                End If
            Next j
        Next I
    End Sub
End Module
