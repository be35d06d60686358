''' <summary>
''' Reads and writes WAV audio, draws its waveform, spectrum and spectrogram on the form's picture
''' boxes, and matches a recording against templates listed in an index file. onread parses the RIFF
''' chunks into wavfmt and the sample arrays, which onseiinf, seimon and onsei1r then use, and
''' onwrite writes r_wave back out as mono. seimon turns 256-sample frames into dB bins with FFT0,
''' and draw3r marks the loudest level band in gimg, storing the marked sample range in wm(16) and
''' wm(17). onsei10r runs seimon on the input, then seimon and kaoken on each indexed template,
''' groups the matches and updates the index. onsei1r compares cepstral envelopes built by cepst
''' from hamm, cesrm, cewd and FFT0. State passes through shared globals such as ic1, ret,
''' filename1, wm and rimg, so the calls depend on running in this order.
''' </summary>
Module Module3
    ''' <summary>
    ''' Lays out the first 16 bytes of a fmt chunk: the 14-byte waveformat followed by the
    ''' bits-per-sample Short, so one FileGet or FilePut moves the whole block in field order.
    ''' </summary>
    Structure pcmwaveformat
        Public wf As waveformat
        Public wbitspersample As Short
    End Structure
    ''' <summary>
    ''' Fields follow the on-disk order of a WAV fmt chunk, two Shorts, two Integers and a Short,
    ''' which binary FileGet reads and FilePut writes in declaration order.
    ''' </summary>
    Structure waveformat
        Public wformattag As Short
        Public nchannels As Short
        Public nsamplespersec As Integer
        Public navgbytespersec As Integer
        Public nblockalign As Short
    End Structure
    ''' <summary>
    ''' The fixed four-character string makes each FileGet or FilePut of this structure move exactly
    ''' four bytes, the size of a RIFF chunk id.
    ''' </summary>
    Structure wav1
        <VBFixedString(4)> Public hid As String
    End Structure

    ''' <summary>
    ''' i1x and k1x keep the sample rate and bit depth of the original recording cached by onsei1r;
    ''' k1 is also the band counter in the level search of draw3 and draw3r.
    ''' </summary>
    Private k1, l1, i1x, k1x As Integer
    ''' <summary>
    ''' Sample count of the original cached in g_wave; onsei1r refuses an original span that ends
    ''' past it.
    ''' </summary>
    Private ic1m As Integer
    ''' <summary>
    ''' Format of the last file onread parsed; onseiinf, seimon and onsei1r read it, and onwrite
    ''' writes it back with the channel count forced to one.
    ''' </summary>
    Private wavfmt As pcmwaveformat
    Private g1 As wav1
    ''' <summary>
    ''' l_wave and r_wave hold the left and right samples of the last file read, zero-based; mono
    ''' files fill only l_wave, while onwrite writes from r_wave.
    ''' </summary>
    Private l_wave() As Int16
    Private r_wave() As Int16
    ''' <summary>
    ''' g_wave keeps the original recording across template comparisons; t_wave holds the template's
    ''' marked span starting at index 1.
    ''' </summary>
    Private g_wave() As Int16
    Private t_wave() As Int16
    ''' <summary>
    ''' wave1 buffers 8-bit samples one byte at a time; hdsize is the size field of the chunk being
    ''' read or written.
    ''' </summary>
    Private wave1() As Byte
    Private hdsize As Integer
    ''' <summary>
    ''' Per-match values gathered by onsei10r at indexes 1 to 100; within each group of matches the
    ''' smallest one wins.
    ''' </summary>
    Private w9(100) As Single

    ''' <summary>
    ''' Plots y2 against time on PictureBox2 at 64 px per second, with the value range mapped onto
    ''' 320 px. Both arrays are one-based, i1 is the sample rate, and x2 and y2 are overwritten with
    ''' pixel coordinates, which the caller sees because arrays are references.
    ''' </summary>
    Public Sub draw1(n As Integer, x2 As Single(), y2 As Single(), i1 As Integer, l As Integer, l1 As Integer)
        '枠だけの長方形を描く
        Dim rp As New System.Drawing.Pen(System.Drawing.Color.Red)
        Dim rp1 As New System.Drawing.Pen(System.Drawing.Color.Blue)
        Dim rp2 As New System.Drawing.Pen(System.Drawing.Color.Green)
        Dim mincho1 As New System.Drawing.Font("ＭＳ 明朝", 8)
        Dim brush1 As New SolidBrush(Color.Blue)
        Dim x1x, y1x, dx, dy, cofx, cofy, y0 As Single

        '線の太さを指定する
        rp.Width = 1
        rp1.Width = 1
        y0 = 340
        On Error GoTo ERR1
        Dim g As Graphics = ftt.PictureBox2.CreateGraphics()
        '画面を消す
        g.Clear(Color.White)

        'データ
        For i = 1 To n
            ' Sample i sits at (i - 1) / i1 seconds: 44100 samples at 44100 Hz end at 0.99998 s,
            ' which becomes dx, the duration that sizes the time axis.
            x2(i) = (i - 1) / i1
        Next
        dx = x2(n)
        For i = 1 To n
            ' 64 px per second with a 10 px left margin, matching the one-second grid lines drawn
            ' below.
            x2(i) = x2(i) * 64 + 10
        Next
        ' y1x and dy become the maximum and minimum of the values.
        y1x = y2(1)
        dy = y2(1)
        For i = 2 To n
            If y2(i) > y1x Then y1x = y2(i)
            If y2(i) < dy Then dy = y2(i)
        Next
        ' A negative minimum makes the range symmetric about zero: a maximum of 1200 and a minimum
        ' of -3000 become -3000 to 3000.
        If dy < 0 Then
            If y1x > System.Math.Abs(dy) Then
                dy = -y1x
            Else
                y1x = -dy
            End If
        End If
        cofy = 320 / (y1x - dy)
        ' The maximum is kept for the top label, since y1x is reused for the axes below.
        cofx = y1x
        For i = 1 To n
            ' (y - dy) * cofy + 10 puts the minimum at 10 px and the maximum at 330 px, the first
            ' and sixth horizontal grid lines.
            y2(i) = (y2(i) - dy) * cofy + 10
        Next

        'x軸
        For j = 1 To 20
            ' Finds the smallest multiple of five seconds above the duration: dx = 7.2 gives j = 2
            ' and grid lines labelled 0 to 10 sec. At 100 s or more the loop runs out and leaves j
            ' = 21.
            If 5 * j > dx Then Exit For
        Next
        For i = 1 To 5 * j + 1
            x1x = 10 + (i - 1) * 64
            y1x = 10
            g.DrawLine(rp1, x1x, y0 - y1x, x1x, y0 - y1x - 320)
            l = i - 1
            g.DrawString(Str(l) & "sec", mincho1, brush1, x1x - 10, y0 - 5)
        Next

        'y軸
        For i = 1 To 6
            x1x = 10
            y1x = 10 + (i - 1) * 64
            g.DrawLine(rp1, x1x, y0 - y1x, x1x + 320, y0 - y1x)
            If i = 1 Then g.DrawString(Str(dy), mincho1, brush1, 10, y0 - y1x)
            If i = 6 Then g.DrawString(Str(cofx), mincho1, brush1, 10, y0 - y1x)
        Next
        ' filename1 holds the title the caller built before the call.
        g.DrawString(filename1, mincho1, brush1, 20, y0 - 340)
        For i = 2 To n
            ' Connects consecutive points; y is subtracted from y0 = 340 because screen y grows
            ' downward.
            g.DrawLine(rp, x2(i), y0 - y2(i), x2(i - 1), y0 - y2(i - 1))
        Next
        g.Dispose()
        Exit Sub
' On any error, such as an index outside the arrays, the message is shown and End stops the whole
' program.
ERR1:
        MsgBox("ERR(draw1)：表示不良")
        End


    End Sub
    ''' <summary>
    ''' Plots a one-sided spectrum on PictureBox2: point i is bin i - 1 of a 2n-point FFT, at (i -
    ''' 1) * i1 / (2n) Hz, with i1 the sample rate. Like draw1, it rewrites x2 and y2 in place and
    ''' ends the program on error.
    ''' </summary>
    Public Sub draw2(n As Integer, x2 As Single(), y2 As Single(), i1 As Integer)
        '枠だけの長方形を描く
        Dim rp As New System.Drawing.Pen(System.Drawing.Color.Red)
        Dim rp1 As New System.Drawing.Pen(System.Drawing.Color.Blue)
        Dim rp2 As New System.Drawing.Pen(System.Drawing.Color.Green)
        Dim mincho1 As New System.Drawing.Font("ＭＳ 明朝", 8)
        Dim brush1 As New SolidBrush(Color.Blue)
        Dim cofx, x1x, x0, y0, y1x, cofy As Single

        '線の太さを指定する
        rp.Width = 1
        rp1.Width = 1
        y0 = 340
        On Error GoTo ERR1

        Dim g As Graphics = ftt.PictureBox2.CreateGraphics()
        '画面を消す
        g.Clear(Color.White)
        'データ
        For i = 1 To n
            ' At 0.032 px per Hz, 10000 Hz falls at 320 px. With i1 = 44100 and n = 16384 the bins
            ' are 1.35 Hz apart, and the last bin, near 22050 Hz, lands about 715 px from the
            ' left, past the grid.
            x2(i) = (i - 1) * i1 / (n * 2)
            x2(i) = x2(i) * 0.032 + 10
        Next
        ' x1x and x0 are the maximum and minimum values; as in draw1, they are made symmetric
        ' about zero when the minimum is negative.
        x1x = y2(1)
        x0 = y2(1)
        For i = 2 To n
            If y2(i) > x1x Then x1x = y2(i)
            If y2(i) < x0 Then x0 = y2(i)
        Next
        If x0 < 0 Then
            If x1x > System.Math.Abs(x0) Then
                x0 = -x1x
            Else
                x1x = -x0
            End If
        End If
        cofy = 320 / (x1x - x0)
        For i = 1 To n
            y2(i) = (y2(i) - x0) * cofy + 10
        Next
        'x軸
        For i = 1 To 6
            ' Vertical lines every 64 px are labelled 0 to 10000 Hz in steps of 2000, which
            ' matches 0.032 px per Hz.
            cofx = 10 + (i - 1) * 64
            y1x = 10
            g.DrawLine(rp1, cofx, y0 - y1x, cofx, y0 - y1x - 320)
            cofy = (i - 1) * 2000
            g.DrawString(Str(cofy) & "hz", mincho1, brush1, cofx - 10, y0 - 5)
        Next
        'y軸
        For i = 1 To 6
            cofx = 10
            y1x = 10 + (i - 1) * 64
            g.DrawLine(rp1, cofx, y0 - y1x, cofx + 320, y0 - y1x)
            If i = 1 Then g.DrawString(Str(x0), mincho1, brush1, 10, y0 - y1x)
            If i = 6 Then g.DrawString(Str(x1x), mincho1, brush1, 10, y0 - y1x)
        Next
        g.DrawString(filename1, mincho1, brush1, 20, y0 - 340)
        For i = 2 To n
            g.DrawLine(rp, x2(i), y0 - y2(i), x2(i - 1), y0 - y2(i - 1))
        Next
        g.Dispose()
        Exit Sub
ERR1:
        MsgBox("ERR(drwa2)：表示不良")
        End

    End Sub
    ''' <summary>
    ''' Paints the spectrogram in rimgx (frame j, bin j1) on PictureBox2, with frame times x at 64
    ''' px per second and bins up to 10000 Hz at 0.032 px per Hz, coloured by seven level bands. The
    ''' loudest band is also drawn in black on bitmap bnew, and its bounding box is tracked. When
    ''' i3m = 9 that bitmap and a cropped black-and-white copy are saved in aa1. x2 and y2 are
    ''' scratch arrays overwritten here.
    ''' </summary>
    Public Sub draw3(ic3 As Integer, n As Integer, x2 As Single(), y2 As Single(), x As Single(), ic1 As Integer, i1 As Integer)
        '枠だけの長方形を描く
        Dim rp As New System.Drawing.Pen(System.Drawing.Color.Red)
        Dim rp1 As New System.Drawing.Pen(System.Drawing.Color.Black)
        Dim mincho1 As New System.Drawing.Font("ＭＳ 明朝", 8)
        Dim brush1 As New SolidBrush(Color.Black)

        Dim cofx, dx, dy, cofy, x1x, y1x, y0 As Single

        Dim j1 As Integer
        Dim bnew As Bitmap
        Dim bnew1 As Bitmap

        '線の太さを指定する
        rp1.Width = 1
        y0 = 260
        On Error GoTo p3err

        ' Duration in seconds from sample count ic1 and rate i1, used later to size the time grid.
        x1x = (ic1 - 1) / i1
        'データ
        For i = 1 To ic3
            ' Frame times x are already in seconds; each gets the 10 px left margin.
            x2(i) = x(i) * 64 + 10
        Next
        ' The frequency axis is fixed at 0 to 10000 Hz. Bin i of n is at (i - 1) * i1 / (2n) Hz,
        ' so with i1 = 44100 and n = 128, bin 20 is about 3273 Hz and y2 about 104.7 px, with no
        ' margin added.
        dy = 10000
        dx = 0
        cofy = 320 / (dy - dx)
        For i = 1 To n
            y2(i) = (i1 / (2 * n) * (i - 1) - dx) * cofy
        Next
        ' The first pass finds the largest cell and sets it to 0, so when cells are positive ZMAX
        ' ends as the second-largest value. The zeroed cell stays 0 in rimgx, and ZMAX never drops
        ' below its starting 0.
        For i2 = 1 To 2
            ZMAX = 0
            For j = 1 To ic3
                For j1 = 1 To n
                    If rimgx(j, j1) > ZMAX Then ZMAX = rimgx(j, j1) : pn = j : pn1 = j1
                Next
            Next
            If i2 <> 2 Then rimgx(pn, pn1) = 0
        Next
        ' ZMIN is taken after the zeroing, so it is at most 0 whenever a cell was zeroed.
        ZMIN = 999999
        For j = 1 To ic3
            For j1 = 1 To n

                If ZMIN > rimgx(j, j1) Then ZMIN = rimgx(j, j1)
            Next
        Next
        ' 350 px, or wider when the last frame lies further right (64 px a second).
        pn = System.Math.Max(350, x2(ic3) + 2)
        ' Rows reach at most y0 + 1 = 261, inside the 263-pixel height.
        pn1 = 263
        pninte = CInt(pn)
        pn1inte = CInt(pn1)
        bnew = New Bitmap(pninte, pn1inte)

        g = ftt.PictureBox2.CreateGraphics()
        '画面を消す
        g.Clear(Color.White)
        ' A new Bitmap starts fully transparent, so every pixel is set to white first; the crop
        ' below treats white as background.
        For x1 = 0 To pninte - 1
            For y1 = 0 To pn1inte - 1
                bnew.SetPixel(x1, y1, Color.White)
            Next
        Next

        Call g.DrawString(filename1, mincho1, brush1, 20, 10)
        ' Level colours in yimg4(k, 0, RGB): k = 1 black, 2 (0,0,255), 3 (0,128,255), 4 (0,255,0),
        ' 5 (255,255,0), 6 (128,255,0), 7 (255,0,0). Band 1 is never drawn on screen and supplies
        ' the black for the bitmap.
        For k = 1 To 7
            For j = 0 To 2
                yimg4(k, 0, j) = 0
            Next
            If k = 7 Then
                yimg4(k, 0, 0) = 255
            ElseIf k = 6 Then
                yimg4(k, 0, 0) = 128
                yimg4(k, 0, 1) = 255
            ElseIf k = 5 Then
                For j = 0 To 1
                    yimg4(k, 0, j) = 255
                Next
            ElseIf k = 4 Then
                yimg4(k, 0, 1) = 255
            ElseIf k = 3 Then
                yimg4(k, 0, 1) = 128
                yimg4(k, 0, 2) = 255
            ElseIf k = 2 Then
                yimg4(k, 0, 2) = 255
            End If
        Next
        ' Eight thresholds split ZMIN to ZMAX into seven equal bands: ZMIN = -60 and ZMAX = 10
        ' give -60, -50, ..., 10, and a cell at -25 falls in band 4. A cell at or above ZMAX
        ' matches no band and is skipped.
        i = (ZMAX - ZMIN) / 7
        For k = 1 To 8
            y1m(k) = (k - 1) * i + ZMIN
        Next
        xmax1 = 0
        xmin1 = 9999
        ymax1 = 0
        ymin1 = 9999
        For j = 1 To ic3
            For j1 = 1 To n
                ' Only bins more than 20 px below the top are plotted, that is frequencies under
                ' 7500 Hz; the caption sits above them.
                If (y0 - y2(j1)) > 20 Then
                    ' GoTo v3 leaves the loop with k1 on the cell's band; falling out of the loop
                    ' means no band matched.
                    For k1 = 1 To 7
                        If rimgx(j, j1) >= y1m(k1) And rimgx(j, j1) < y1m(k1 + 1) Then GoTo v3
                    Next
                    GoTo u3
v3:
                    ' Bands 2 to 7 are drawn as a 3x3 block of screen pixels around the cell,
                    ' trimmed at the first and last frame and the first and last bin.
                    If k1 <> 1 Then
                        flevc = Color.FromArgb(yimg4(k1, 0, 0), yimg4(k1, 0, 1), yimg4(k1, 0, 2))
                        psetx(x2(j), y0 - y2(j1), flevc)
                        If j <> 1 Then
                            psetx(x2(j) - 1, y0 - y2(j1), flevc)
                        End If
                        If j <> ic3 Then
                            psetx(x2(j) + 1, y0 - y2(j1), flevc)
                        End If
                        If j1 <> n Then
                            psetx(x2(j), y0 - y2(j1) - 1, flevc)
                            If j <> 1 Then
                                psetx(x2(j) - 1, y0 - y2(j1) - 1, flevc)
                            End If
                            If j <> ic3 Then
                                psetx(x2(j) + 1, y0 - y2(j1) - 1, flevc)
                            End If
                        End If
                        If j1 <> 1 Then
                            psetx(x2(j), y0 - y2(j1) + 1, flevc)
                            If j <> 1 Then
                                psetx(x2(j) - 1, y0 - y2(j1) + 1, flevc)
                            End If
                            If j <> ic3 Then
                                psetx(x2(j) + 1, y0 - y2(j1) + 1, flevc)
                            End If
                        End If

                        ' The loudest band is repeated on the bitmap in black (k1 switches to the
                        ' black entry, which changes the module-level k1), and its cells extend
                        ' the bounding box xmin1 to ymax1 that the crop below uses.
                        If k1 = 7 Then
                            k1 = 1
                            flevc = Color.FromArgb(yimg4(k1, 0, 0), yimg4(k1, 0, 1), yimg4(k1, 0, 2))
                            bnew.SetPixel(x2(j), y0 - y2(j1), flevc)
                            If j <> 1 Then
                                bnew.SetPixel(x2(j) - 1, y0 - y2(j1), flevc)
                            End If
                            If j <> ic3 Then
                                bnew.SetPixel(x2(j) + 1, y0 - y2(j1), flevc)
                            End If
                            If j1 <> n Then
                                bnew.SetPixel(x2(j), y0 - y2(j1) - 1, flevc)
                                If j <> 1 Then
                                    bnew.SetPixel(x2(j) - 1, y0 - y2(j1) - 1, flevc)
                                End If
                                If j <> ic3 Then
                                    bnew.SetPixel(x2(j) + 1, y0 - y2(j1) - 1, flevc)
                                End If
                            End If
                            If j1 <> 1 Then
                                bnew.SetPixel(x2(j), y0 - y2(j1) + 1, flevc)
                                If j <> 1 Then
                                    bnew.SetPixel(x2(j) - 1, y0 - y2(j1) + 1, flevc)
                                End If
                                If j <> ic3 Then
                                    bnew.SetPixel(x2(j) + 1, y0 - y2(j1) + 1, flevc)
                                End If
                            End If
                            If xmax1 < x2(j) Then xmax1 = x2(j)
                            If xmin1 > x2(j) Then xmin1 = x2(j)
                            If ymax1 < (y0 - y2(j1)) Then ymax1 = (y0 - y2(j1))
                            If ymin1 > (y0 - y2(j1)) Then ymin1 = (y0 - y2(j1))
                        End If
                    End If
                End If
u3:
            Next
        Next
        'x軸（座標軸に合わせる）
        For j = 1 To CInt(i1 / 2)
            ' The time grid uses the smallest multiple of five seconds above the duration, as in
            ' draw1, with the search capped at i1 / 2.
            If (5 * j > x1x) Then Exit For
        Next
        For i = 1 To 5 * j + 1
            x1x = 10 + (i - 1) * 320 / 5
            y1x = 0
            g.DrawLine(rp1, x1x, y0 - y1x, x1x, y0 - y1x - 240)
            cofy = i - 1
            g.DrawString(Str(cofy) & "sec", mincho1, brush1, x1x - 10, y0 + 5)
        Next

        'y軸
        j1 = CInt(dy / 1000)
        ' dy = 10000 gives j1 = 10, so odd i draw lines every 64 px labelled 0, 2000, 4000 and
        ' 6000 Hz; the 8000 Hz line would sit 4 px from the top and fails the 20 px test.
        For i = 1 To j1 + 1 Step 2
            cofx = 10
            y1x = (i - 1) * 320 / j1
            If (y0 - y1x) > 20 Then
                g.DrawLine(rp1, cofx, y0 - y1x, cofx + 320, y0 - y1x)
                cofy = (i - 1) * (dy - dx) / j1
                g.DrawString(Str(cofy) & "hz", mincho1, brush1, 10, y0 - y1x)
            End If
        Next
        ' Top border at y = 20; cofx still holds 10 from the loop above.
        g.DrawLine(rp1, cofx, 20, cofx + 320, 20)
        ' With i3m = 9 the full bitmap is saved; then the bounding box of the black cells, plus a
        ' one-pixel margin, is copied into bnew1 with every non-white pixel turned black.
        If i3m = 9 Then
            filename1 = aa1 & "\new.bmp"
            bnew.Save(filename1)
            ftt.TextBox1.Text = ftt.TextBox1.Text + "画像保存しました。(" & filename1 & ")" & vbCrLf
            xmin1 = xmin1 - 1
            xmax1 = xmax1 + 1
            ymin1 = ymin1 - 1
            ymax1 = ymax1 + 1
            ' Width and height count the box inclusively: xmin1 = 61 and xmax1 = 80 after the
            ' margin give 20 px.
            pninte = CInt(xmax1 - xmin1 + 1)
            pn1inte = CInt(ymax1 - ymin1 + 1)
            bnew1 = New Bitmap(pninte, pn1inte)
            j = -1
            ' j and i count rows and columns inside the box, giving the destination pixel in
            ' bnew1.
            For y1 = 0 To pn1 - 1
                If y1 >= ymin1 And y1 <= ymax1 Then
                    j = j + 1
                    i = -1
                    For x1 = 0 To xmax1
                        If x1 >= xmin1 And x1 <= xmax1 Then
                            i = i + 1
                            flevc = bnew.GetPixel(x1, y1)
                            If flevc.R = 255 And flevc.G = 255 And flevc.B = 255 Then
                                bnew1.SetPixel(i, j, flevc)
                            Else
                                bnew1.SetPixel(i, j, Color.Black)
                            End If
                        End If
                    Next
                End If
            Next
            filename1 = aa1 & "\new1.bmp"
            bnew1.Save(filename1)
            bnew1.Dispose()
        End If
        bnew.Dispose()
        g.Dispose()
        Exit Sub
p3err:
        ' After the message, both bitmaps are freed and End stops the program.
        MsgBox("ERR(draw3)：表示不良")
        If bnew IsNot Nothing Then bnew.Dispose()
        If bnew1 IsNot Nothing Then bnew1.Dispose()
        End

    End Sub
    ''' <summary>
    ''' Fills one pixel on PictureBox2, creating and freeing its own Graphics and brush on each
    ''' call. Single coordinates from draw3 are rounded to Integer when passed.
    ''' </summary>
    Private Sub psetx(x As Integer, y As Integer, c As System.Drawing.Color)
        Dim g As Graphics = ftt.PictureBox2.CreateGraphics()
        Dim b As New SolidBrush(c)
        g.FillRectangle(b, x, y, 1, 1)
        b.Dispose()
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Parses the WAV file at filename1 into wavfmt and the sample arrays, leaving the per-channel
    ''' frame count in ic1, or -1 on a failure or an unsupported format. It uses file number 1 and
    ''' closes it on every exit.
    ''' </summary>
    Public Sub onread()
        ic1 = 0
        On Error GoTo ERR1
        FileOpen(1, filename1, OpenMode.Binary)
        ' No format is known until this file's fmt chunk is read.
        wavfmt = New pcmwaveformat
        ' Each read of g1 moves exactly four bytes: the RIFF id, the RIFF size, then the WAVE id.
        FileGet(1, g1)
        ' hdsize first receives the RIFF size, which is read only to move past it.
        FileGet(1, hdsize)
        FileGet(1, g1)
        Do While Not EOF(1)
            ' Walks the chunks: a four-byte id, a four-byte length, then the body, padded to an even
            ' length. fmt is read, data is loaded and ends the walk, and any other chunk is skipped.
            FileGet(1, g1)
            FileGet(1, hdsize)
            If g1.hid = "fmt " Then
                FileGet(1, wavfmt)
                ' Skips any fmt bytes beyond the 16 already read, plus the pad byte for an odd
                ' size: hdsize = 18 advances 2 more bytes.
                Seek(1, Seek(1) + hdsize - 16 + (hdsize And 1))
            ElseIf g1.hid = "data" Then
                ' A negative size, or a data chunk before any fmt chunk (block align still 0),
                ' goes to the error path, which reports the problem and sets ic1 = -1.
                If hdsize < 0 Or wavfmt.wf.nblockalign <= 0 Then GoTo ERR1
                ' Seek is 1-based, so LOF - Seek + 1 is the number of bytes left; a data size
                ' larger than the file is cut to what remains.
                If hdsize > LOF(1) - Seek(1) + 1 Then hdsize = CInt(LOF(1) - Seek(1) + 1)
                ' Frames, not bytes: 88200 bytes at block align 4 (16-bit stereo) give ic1 =
                ' 22050. CInt rounds a fractional count to the nearest integer, taking the even
                ' one at .5.
                ic1 = CInt(hdsize / wavfmt.wf.nblockalign)
                ReDim l_wave(ic1 - 1)
                ReDim r_wave(ic1 - 1)
                ReDim wave1(ic1 - 1)
                ' Only 16-bit mono, 16-bit stereo and 8-bit mono are read; stereo frames
                ' interleave left then right.
                If wavfmt.wbitspersample = 16 And wavfmt.wf.nchannels = 1 Then
                    For i = 0 To ic1 - 1
                        FileGet(1, l_wave(i))
                    Next
                ElseIf wavfmt.wbitspersample = 16 And wavfmt.wf.nchannels = 2 Then
                    For i = 0 To ic1 - 1
                        FileGet(1, l_wave(i))
                        FileGet(1, r_wave(i))
                    Next
                ElseIf wavfmt.wbitspersample = 8 And wavfmt.wf.nchannels = 1 Then
                    For i = 0 To ic1 - 1
                        FileGet(1, wave1(i))
                        ' 8-bit samples are stored as read, 0 to 255, not centred on zero.
                        l_wave(i) = wave1(i)
                    Next
                Else
                    ftt.TextBox1.Text = ftt.TextBox1.Text + "wraning(onread):音声が８ビットか１６ビットでない。" & vbCrLf
                    GoTo ucl1
                End If
                Exit Do
            Else
                Seek(1, Seek(1) + hdsize + (hdsize And 1))
            End If
        Loop
        ' ic1 = 0 here means no data chunk was found or it held no whole frame, and that is
        ' reported as an error too.
        If ic1 <> 0 Then
            FileClose(1)
            Exit Sub
        End If
ERR1:
        ftt.TextBox1.Text = ftt.TextBox1.Text + "warning(onread):音声ファイル（" & filename1 & "）がない等のエラーです。" & vbCrLf
' File 1 is closed on every failure path; callers test for ic1 = -1.
ucl1:
        FileClose(1)
        ic1 = -1
        Exit Sub

    End Sub



    ''' <summary>
    ''' Writes r_wave to filename1 as a mono WAV with the bit depth of the last file read. Each path
    ''' that returns closes file 1 and resets ic1 to 0, including the error path.
    ''' </summary>
    Public Sub onwrite()
        ' The bit depth of the last file read.
        Dim ibity As Int32 = wavfmt.wbitspersample
        On Error GoTo R1
        FileOpen(1, filename1, OpenMode.Binary)
        wavfmt.wf.nchannels = 1
        wavfmt.wbitspersample = ibity
        ' Block align is channels times bytes per sample: 1 * 16 / 8 = 2.
        wavfmt.wf.nblockalign = CInt(wavfmt.wf.nchannels * ibity / 8)
        g1.hid = "RIFF"
        FilePut(1, g1)
        ' The RIFF size counts everything after its own field: 4 bytes of WAVE id, 8 of fmt
        ' header, 16 of format and 8 of data header make 36, plus the sample bytes.
        hdsize = 36 + ic1 * wavfmt.wf.nblockalign
        FilePut(1, hdsize)
        g1.hid = "WAVE"
        FilePut(1, g1)
        ' The four-character field pads this id out to four bytes.
        g1.hid = "fmt"
        FilePut(1, g1)
        hdsize = 16
        FilePut(1, hdsize)
        FilePut(1, wavfmt)
        g1.hid = "data"
        FilePut(1, g1)
        hdsize = ic1 * wavfmt.wf.nblockalign
        FilePut(1, hdsize)
        ' 16-bit samples are written as two-byte Shorts straight from r_wave.
        If ibity = 16 Then
            If wavfmt.wf.nchannels = 1 Then
                For i = 0 To ic1 - 1
                    FilePut(1, r_wave(i))
                Next
            ElseIf wavfmt.wf.nchannels = 2 Then
                For i = 0 To ic1 - 1
                    FilePut(1, r_wave(i))
                    FilePut(1, r_wave(i))
                Next
            End If
        ElseIf ibity = 8 Then
            For i = 0 To ic1 - 1
                ' CByte accepts only 0 to 255; a value outside that range raises an error, which
                ' goes to R1.
                wave1(i) = CByte(r_wave(i))
                FilePut(1, wave1(i))
            Next
            FileClose(1)
        Else
            MsgBox("warning(owrite)：８ビット、１６ビットでない")
            End
        End If
R1:
        FileClose(1)
        ic1 = 0
    End Sub
    ''' <summary>
    ''' Shows the format of the WAV file named by filename in TextBox1, then draws its waveform and
    ''' its power spectrum over the largest power-of-two prefix. When ipassword = 0 it also draws a
    ''' spectrogram of 256-sample frames stepping by 236 samples into rimgx, which is cleared at
    ''' 1600 by 129 first and erased at the end together with the sample arrays.
    ''' </summary>
    Public Sub onseiinf()
        Dim n, n1, n8, ic3, i2 As Integer
        Dim x1, y1 As Single
        Dim x1x(), y21(), x2() As Single

        ReDim rimgx(1600, 129)
        On Error GoTo ons
        filename1 = filename
        Call onread()
        If ic1 <> -1 Then
            ftt.TextBox1.Text = "録音方式               : "
            Select Case wavfmt.wf.wformattag
                Case 1
                    ftt.TextBox1.Text = ftt.TextBox1.Text + "pcm" & vbCrLf
                Case 2
                    ftt.TextBox1.Text = ftt.TextBox1.Text + "adpcm" & vbCrLf
                Case 50
                    ftt.TextBox1.Text = ftt.TextBox1.Text + "mpeg" & vbCrLf
                Case Else
                    ftt.TextBox1.Text = ftt.TextBox1.Text + "その他" & vbCrLf
            End Select
            ftt.TextBox1.Text = ftt.TextBox1.Text + "チャンネル数　　　　    : " & wavfmt.wf.nchannels & vbCrLf
            ftt.TextBox1.Text = ftt.TextBox1.Text + "サンプリング速度(hz)   : " & wavfmt.wf.nsamplespersec & vbCrLf
            ftt.TextBox1.Text = ftt.TextBox1.Text + "転送速度(hz)　　　　  : " & wavfmt.wf.navgbytespersec & vbCrLf
            ftt.TextBox1.Text = ftt.TextBox1.Text + "データのブロック境界   : " & wavfmt.wf.nblockalign & vbCrLf
            ftt.TextBox1.Text = ftt.TextBox1.Text + "サンプルビット数        : " & wavfmt.wbitspersample & vbCrLf
            ftt.TextBox1.Text = ftt.TextBox1.Text + "レコード数 　           : " & ic1 & vbCrLf
            k1 = wavfmt.wbitspersample
            ' Duration is frames over rate: 22050 frames at 11025 Hz show 2.
            ftt.TextBox1.Text = ftt.TextBox1.Text + "全長(s)                 :" & (ic1 / (wavfmt.wf.nsamplespersec)) & vbCrLf
            ReDim x1x(ic1), y21(ic1), x2(ic1)
            ' The arrays are one-based with ic1 + 1 slots, so l_wave(i - 1) maps to y21(i).
            For i = 1 To ic1
                y21(i) = l_wave(i - 1)
            Next
            filename1 = filename & "音声波形"
            Call draw1(ic1, x1x, y21, wavfmt.wf.nsamplespersec, l, l1)

            ' The full count is kept in n8 because ic1 is cut to a power of two for the FFT: 44100
            ' samples give i = 16 and ic1 = 32768.
            n8 = ic1
            For i = 1 To 100
                If 2 ^ i > ic1 Then Exit For
            Next
            ic1 = 2 ^ (i - 1)
            For i = 1 To ic1
                y21(i) = 0 : x1x(i) = l_wave(i - 1)
            Next
            filename1 = filename & "音声スペクトラム(db)"
            Call FFT0(x1x, y21, ic1, -1)
            n1 = ic1 / 2

            For i = 1 To n1
                ' Each bin is scaled by 1/ic1 and turned into 20·log10 of its squared magnitude; a
                ' zero bin gives negative infinity here, unlike the spectrogram below.
                x1x(i) = x1x(i) / ic1 : y21(i) = y21(i) / ic1
                x1 = x1x(i) * x1x(i) + y21(i) * y21(i)
                y21(i) = 20 * System.Math.Log10(x1) 'ゲイン計算
            Next
            ' Only the first half of the bins, up to the Nyquist frequency, is plotted.
            Call draw2(n1, x1x, y21, wavfmt.wf.nsamplespersec)
            If ipassword = 0 Then
                ic1 = n8
                n = 256
                y1 = 20
                ' Frames of n = 256 samples overlap by 20, so frame i2 starts at sample 236 * (i2
                ' - 1) + 1. 44100 samples give ic3 = floor(44080 / 236) = 186 frames, the last
                ' reading zero-based samples 43660 to 43915.
                x1 = (ic1 - y1) / (n - y1)
                ic3 = System.Math.Floor(x1)
                If ic3 > 1600 Then ftt.TextBox1.Text = ftt.TextBox1.Text + "warning(onseiinf): 声紋分割1600越えた。無視する。" & vbCrLf
                If ic3 > 1600 Then ic3 = 1600
                For i2 = 1 To ic3
                    ret = (n - y1) * (i2 - 1) + 1
                    For i = 1 To n
                        y21(i) = 0
                        x1x(i) = l_wave(ret + i - 2)
                    Next
                    Call FFT0(x1x, y21, n, -1)
                    n1 = n / 2
                    For i = 1 To n1
                        x1x(i) = x1x(i) / n : y21(i) = y21(i) / n
                        x1 = x1x(i) * x1x(i) + y21(i) * y21(i)
                        ' Silent bins are stored as 0 instead of taking the logarithm of zero.
                        If x1 <> 0 Then
                            rimgx(i2, i) = 20 * System.Math.Log10(x1) 'ゲイン計算
                        Else
                            rimgx(i2, i) = 0 'ゲイン計算
                        End If
                    Next
                    ' The frame time is its centre sample: a frame starting at 1 gives sample 119,
                    ' which is 0.0027 s at 44100 Hz.
                    i = CInt(ret + (n - y1) / 2)
                    x2(i2) = (i - 1) / wavfmt.wf.nsamplespersec
                Next
                filename1 = filename & " 声紋"
                ' draw3 does not set ret, so clearing it here selects the normal closing message;
                ' when ipassword is not 0, ret keeps whatever value it held before.
                ret = 0
                Call draw3(ic3, n1, x1x, y21, x2, ic1, wavfmt.wf.nsamplespersec)
            End If
            If ret = 0 Then
                ftt.TextBox1.Text = ftt.TextBox1.Text + "音声ファイル情報が終了しました。" & vbCrLf
            Else
                ftt.TextBox1.Text = ftt.TextBox1.Text + "音声ファイル情報が終了しました。音の大きさは弱く音声照合に使用できません。" & vbCrLf
            End If
        Else
            GoTo ons0
        End If
        GoTo ons1
ons:
ons0:
        MsgBox("ERR(onseiinf)：ファイルエラー等で音声ファイル情報はありません。")
ons1:
        ' Every exit path releases the sample arrays and the spectrogram grid.
        Erase l_wave, r_wave, wave1, x1x, y21, x2
        Erase rimgx

    End Sub

    ''' <summary>
    ''' In-place radix-2 FFT of n complex points held one-based in X (real) and Y (imaginary); since
    ''' arrays are references, the caller's data is replaced. The stages split the data with
    ''' twiddles whose angle step doubles each stage, then a bit-reversal pass restores natural
    ''' order. iflg sets the sign of the twiddles' imaginary part, so -1 and 1 run in opposite
    ''' directions; neither divides by n, which is left to the callers.
    ''' </summary>
    Public Sub FFT0(ByVal X() As Single, ByVal Y() As Single, ByVal n As Integer, ByVal iflg As Integer)
        Dim nh, r, L1, L2, ip, j1, LE, LE1 As Integer
        Dim ur, ui, s, wr, wi, tr, ti As Single

        'FFTデータ数(2の累乗)のチェック
        r = CInt(System.Math.Log10(n) / System.Math.Log10(2))
        ' n is rounded to a power of two through the nearest log2: 256 gives r = 8, and 300 also
        ' becomes 256, so only the first 256 entries are transformed.
        n = CInt(2 ^ r)
        nh = n
        ur = 2 * 3.1415926 / n
        'バタフライ演算
        For L1 = 1 To r
            ' Each stage halves the span LE: with n = 8 the spans are 8, 4 and 2 and the angle
            ' steps are 2π/8, 2π/4 and 2π/2.
            LE = nh
            nh = CInt(nh / 2)
            ui = 0
            For L2 = 1 To nh
                wr = System.Math.Cos(ui)
                wi = System.Math.Sin(iflg * ui)
                ui = ui + ur
                For ip = LE To n Step LE
                    j1 = ip - LE + L2
                    LE1 = j1 + nh
                    ' Butterfly: the sum replaces the upper point, and the difference, rotated by
                    ' (wr, wi), replaces the point nh further on.
                    tr = X(j1) - X(LE1)
                    ti = Y(j1) - Y(LE1)
                    X(j1) = X(j1) + X(LE1)
                    Y(j1) = Y(j1) + Y(LE1)
                    X(LE1) = wr * tr + wi * ti
                    Y(LE1) = wr * ti - wi * tr
                Next
            Next
            ur = 2 * ur
        Next

        'ビット逆順の実行
        j = 1
        ' j tracks the bit-reversed partner of i, and swapping only when i < j exchanges each pair
        ' once. With n = 8, i = 2 pairs with j = 5 (zero-based 1 and 4, binary 001 and 100).
        L1 = CInt(n / 2)
        For i = 1 To n - 1
            If (i < j) Then
                tr = X(j) : ti = Y(j)
                X(j) = X(i) : Y(j) = Y(i)
                X(i) = tr : Y(i) = ti
            End If
            k = L1
            Do While k < j
                j = j - k
                k = CInt(k / 2)
            Loop
            j = j + k
        Next

    End Sub

    ''' <summary>
    ''' Identifies the sound in filename by comparing its voiceprint with each .wav file listed in
    ''' o-index.txt in folder aa1. It writes the recognised labels to TextBox1 and increments the
    ''' last field of each winning index record. The input's voiceprint (gimg from seimon(0)) is
    ''' first copied into rimg and bimg, and yimg is thresholded into yimg2 after senei. i2mm = 999
    ''' marks the end on every path except the early size exit.
    ''' </summary>
    Public Sub onsei10r()
        Dim wvoice1 As String
        Dim dic As New Dictionary(Of String, String)

        ' i5m counts the recorded matches, and i2x = 0 makes the next onsei1r call reload the
        ' original.
        i5m = 0
        i2mm = 0
        i2x = 0
        kenshutsu2 = 1
        kuhan2 = 263
        On Error GoTo av0
        If filename = "" Or filename = " " Then
            ftt.TextBox1.Text = ftt.TextBox1.Text + "err(kaoken): 原画像ファイルが指定されていない。" & vbCrLf
            GoTo maz0
        End If
        filename5 = filename
        filename1 = filename
        Call seimon(0)
        If ret = 1 Then GoTo maz0
        ' seimon(1) for each template overwrites wm(10), wm(11), wm(22) and wm(23), so the input's
        ' values are kept in wm(12), wm(13), wm(24) and wm(25).
        wm(12) = wm(10)
        wm(13) = wm(11)
        wm(24) = wm(22)
        wm(25) = wm(23)
        pn = kuhan1
        pn1 = kuhan2
        For y1 = 0 To pn1 - 1
            Application.DoEvents()
            For x1 = 0 To pn - 1
                If i3m = 9 Then
                    flevc = Color.FromArgb(gimg(x1, y1), gimg(x1, y1), gimg(x1, y1))
                    pset(x1, y1, flevc)
                End If
                rimg(x1, y1) = gimg(x1, y1)
                bimg(x1, y1) = gimg(x1, y1)
            Next
        Next
        ' This exit skips the index scan and leaves i2mm unchanged.
        If pn < 320 Or pn1 < 240 Then
            ftt.TextBox1.Text = ftt.TextBox1.Text + "warning(kaoken): 画像が320x240より小さいので画像認識できません。" & vbCrLf
            Exit Sub
        End If
        ic1 = 5
        Call senei()
        For y1 = 0 To pn1 - 1
            Application.DoEvents()
            For x1 = 0 To pn - 1
                ' Pixels are classed by brightness above gsik (on a 0 to 255 scale) and by hue
                ' strictly between 5 and 45 degrees; plane 0 of yimg2 is 255 only where both hold,
                ' plane 1 where brightness alone does.
                rlev = yimg(0, x1, y1) : glev = yimg(1, x1, y1) : blev = yimg(2, x1, y1)
                flevc = Color.FromArgb(rlev, glev, blev)
                h = flevc.GetBrightness : v = flevc.GetHue
                If h * 255 > gsik Then
                    rlev = 255
                Else
                    rlev = 0
                End If
                If v > 5 And v < 45 Then
                    blev = 255
                Else
                    blev = 0
                End If
                glev = System.Math.Min(rlev, blev)
                yimg2(0, x1, y1) = CInt(glev)
                yimg2(1, x1, y1) = CInt(rlev)
            Next
        Next
        wm(18) = pn : wm(19) = pn1
        ' Each index record has four fields, plus three more when the fourth is not a single
        ' space; the rewrite below follows the same rule.
        If System.IO.File.Exists(aa1 & "\o-index.txt") Then
            FileOpen(2, aa1 & "\o-index.txt", OpenMode.Input)
            Do While Not EOF(2)
                Input(2, ll1)
                Input(2, ll3)
                Input(2, aaa1)
                Input(2, aaa3)
                If aaa3 <> " " Then
                    Input(2, ll4)
                    Input(2, aaa2)
                    Input(2, ll5)
                End If
                If ll1 <> 0 Then
                    Dim token1() As String

                    ' A name field of the form file/label is split: the file is opened from aa1
                    ' and the label is stored in dic. A field without "/", or a file already
                    ' added, raises an error that is handled at av0.
                    token1 = Split(aaa1, "/")
                    aaa1 = token1(0)
                    If InStr(aaa1, ".wav") Then
                        dic.Add(token1(0), token1(1))
                        ' kaoken matches the template's voiceprint, which seimon(1) saves as
                        ' temporary4.bmp. A silent template is skipped.
                        filename1 = aa1 & "\" & aaa1
                        Call seimon(1)
                        If ret = 1 Then Continue Do
                        filename8 = aa1 & "\temporary4.bmp"
                        Call kaoken(1)
                        ' i2m = 999 ends the scan and i2m = 1 skips this template; otherwise
                        ' entries 1 to i2 of lm and ws are recorded with the record id and its
                        ' label.
                        If i2m = 999 Then GoTo iv1
                        If i2m <> 1 Then
                            For i = 1 To i2
                                i5m += 1
                                ' At most 100 matches are kept, the size of w9; the 101st ends the
                                ' scan.
                                If i5m > 100 Then
                                    ftt.TextBox1.Text = ftt.TextBox1.Text + "warning(onsei10r)：照合個数が１００個以上は無視" & vbCrLf
                                    i5m = 100
                                    GoTo iv1
                                End If
                                iw9(i5m) = ll1
                                w8(i5m) = lm(i)
                                w9(i5m) = ws(i)
                                aaa5(i5m) = dic(aaa1)
                            Next
                        End If
                    End If
                End If
            Loop
iv1:        FileClose(2)
            If i5m > 1 Then
                ' x1m gives the order in which the matches are processed below.
                Call SORT2r(i5m, w8, ws, x1m)
                For i = 1 To i5m
                    y1m(i) = 0
                Next
                i1 = 0
                ' Groups matches by w8: each ungrouped match, taken in x1m order, opens a group
                ' and pulls in later ungrouped matches within 10 of it. With w8 = 100, 105, 130 in
                ' that order, the groups are {100, 105} and {130}, and each group's winner km(j)
                ' is its member with the smallest w9.
                For i = 1 To i5m
                    If y1m(x1m(i)) = 0 Then
                        i1 += 1
                        y1m(x1m(i)) = i1
                        For j = i + 1 To i5m
                            If Math.Abs(w8(x1m(i)) - w8(x1m(j))) < 10 And y1m(x1m(j)) = 0 Then
                                y1m(x1m(j)) = i1
                            End If
                        Next
                    End If
                Next
                For j = 1 To i1
                    h = 9999
                    For i = 1 To i5m
                        If ((y1m(x1m(i)) = j) AndAlso (h > w9(x1m(i)))) Then h = w9(x1m(i)) : km(j) = x1m(i)
                    Next
                Next
            ElseIf i5m = 1 Then
                ' A single match needs no grouping and wins alone.
                i1 = 1
                km(1) = 1
            Else
                i1 = 0
                ftt.TextBox1.Text = ftt.TextBox1.Text + "音インデックスに該当なし" & vbCrLf
            End If
            ' The group winners' labels, in group order, form the recognition result.
            wvoice1 = ""
            For i = 1 To i1
                wvoice1 = wvoice1 + " " + aaa5(km(i))
            Next
            ftt.TextBox1.Text = ftt.TextBox1.Text + "音認識 (" & filename5 & ") " & wvoice1 & vbCrLf
            Erase g_wave
            If i1 = 0 Then GoTo maz1
            ' For each winner the index is copied to o-index.bak and rewritten from that copy,
            ' adding 1 to the last field of the record whose id matches; records without the extra
            ' fields are copied unchanged.
            For i = 1 To i1
                FileCopy(aa1 & "\o-index.txt", aa1 & "\o-index.bak")
                FileOpen(2, aa1 & "\o-index.bak", OpenMode.Input)
                FileOpen(4, aa1 & "\o-index.txt", OpenMode.Output)
                Do While Not EOF(2)
                    Input(2, ll1)
                    Input(2, ll3)
                    Input(2, aaa1)
                    Input(2, aaa3)
                    If aaa3 <> " " Then
                        Input(2, ll4)
                        Input(2, aaa2)
                        Input(2, ll5)
                    End If
                    If ll1 <> 0 And iw9(km(i)) = ll1 Then ll5 += 1
                    If aaa3 <> " " Then
                        WriteLine(4, ll1, ll3, aaa1, aaa3, ll4, aaa2, ll5)
                    Else
                        WriteLine(4, ll1, ll3, aaa1, aaa3)
                    End If
                Loop
                FileClose(2)
                FileClose(4)
                ' The backup is deleted after each rewrite, so each pass reads the result of the
                ' previous one.
                Kill(aa1 & "\o-index.bak")
            Next
            GoTo maz1
        End If
        GoTo maz0
' Errors are logged, file 2 is closed and i2mm still becomes 999.
av0:
        ftt.TextBox1.Text = ftt.TextBox1.Text + "自動音認識(onsei10r)：インデックス(" & aa1 & "\o-index.txt)不良等のエラーです。" & vbCrLf
maz0:   FileClose(2)
maz1:   i2mm = 999
    End Sub

    ''' <summary>
    ''' Builds the voiceprint of filename1: rejects near-silent audio, stores the 128 dB bins of
    ''' each 256-sample frame (stepping 236) in rimg(frame, bin), and has draw3r mark the loudest
    ''' band in gimg. ret = 1 reports silence, a read failure or an error; ipass = 1 also saves the
    ''' cropped image.
    ''' </summary>
    Public Sub seimon(ipass As Integer)
        Dim n, n1, ic3, i2, i3, i4 As Integer
        Dim x1, y1 As Single
        Dim x1x(), y21(), x2() As Single
        ret = 0
        On Error GoTo onsr
        Call onread()
        If ic1 <> -1 Then
            y1 = l_wave(0) : x1 = l_wave(0)
            For i = 2 To ic1
                If l_wave(i - 1) > x1 Then x1 = l_wave(i - 1)
                If l_wave(i - 1) < y1 Then y1 = l_wave(i - 1)
            Next
            ' The audio counts as silent when every sample lies strictly inside ±odwm: with odwm =
            ' 500, peaks of 420 and -380 are rejected.
            If x1 < odwm And y1 > -odwm Then
                ftt.TextBox1.Text = ftt.TextBox1.Text + "warning(SEIMON):" & filename1 & " 無音のため無視する。" & vbCrLf
                GoTo onst
            End If
            ReDim x1x(ic1), y21(ic1), x2(ic1)
            n = 256
            x1 = 20
            y1 = (ic1 - x1) / (n - x1)
            ic3 = System.Math.Floor(y1)
            ' The frame count is capped at 1200; draw3r also refuses frames placed beyond 1200 px.
            If ic3 > 1200 Then ftt.TextBox1.Text = ftt.TextBox1.Text + "warning(SEIMON): 声紋分割1200越えた。無視する。" & vbCrLf
            If ic3 > 1200 Then ic3 = 1200
            n1 = n / 2

            For i2 = 1 To ic3
                i3 = (n - x1) * (i2 - 1) + 1
                For i = 1 To n
                    y21(i) = 0
                    x1x(i) = l_wave(i3 + i - 2)
                Next
                Call FFT0(x1x, y21, n, -1)
                For i = 1 To n1
                    x1x(i) = x1x(i) / n : y21(i) = y21(i) / n
                    y1 = x1x(i) * x1x(i) + y21(i) * y21(i)
                    If y1 <> 0 Then
                        rimg(i2, i) = 20 * System.Math.Log10(y1) 'ゲイン計算
                    Else
                        rimg(i2, i) = 0 'ゲイン計算
                    End If
                Next
                ' The frame's centre sample, converted to seconds for draw3r.
                i4 = CInt(i3 + (n - x1) / 2)
                x2(i2) = (i4 - 1) / wavfmt.wf.nsamplespersec
            Next
            Call draw3r(ic3, n1, x1x, y21, x2, ic1, wavfmt.wf.nsamplespersec, ipass)
        Else
            GoTo onst
        End If
        GoTo onse
onsr:   ftt.TextBox1.Text = ftt.TextBox1.Text + "warning(SEIMON):" & filename1 & " 声紋不良" & vbCrLf
onst:
        ret = 1
onse:
        Erase l_wave, r_wave, wave1, x1x, y21, x2
    End Sub

    ''' <summary>
    ''' Turns the spectrogram in rimg into the grey map gimg, 1201 columns by kuhan2 rows of 255,
    ''' with black 3x3 blocks on cells in the top of seven level bands. Cells are placed at 64 px
    ''' per second and 0.032 px per Hz, with no screen margins. It records the marked region's pixel
    ''' span in wm(22) and wm(23) and its sample range in wm(16) and wm(17), with wm(10) and wm(11)
    ''' as the sample offset and samples per pixel; ipass = 1 saves the cropped region.
    ''' </summary>
    Public Sub draw3r(ic3 As Integer, n As Integer, x2 As Single(), y2 As Single(), x As Single(), ic1 As Integer, i1 As Integer, ipass As Integer)
        Dim ymy As Single
        Dim cofx, dx, dy, cofy, x1x, y1x, y0 As Single
        ret = 0
        y0 = 260
        On Error GoTo p3errr

        'データ
        For i = 1 To ic3
            x2(i) = x(i) * 64
        Next
        ' 1200 px is 18.75 s at 64 px per second; longer recordings go to the error path.
        If x2(ic3) > 1200 Then GoTo p3errr
        wm(10) = 0
        ' Samples per pixel: 44100 / 64 = 689.0625.
        wm(11) = i1 / 64
        dy = 10000
        dx = 0
        cofy = 320 / (dy - dx)
        For i = 1 To n
            y2(i) = (i1 / (2 * n) * (i - 1) - dx) * cofy
        Next
        ' The same two-pass search as draw3: cofx ends as the second-largest cell when any is
        ' positive, and the largest cell is left zeroed in rimg.
        For i2 = 1 To 2
            cofx = 0
            For j = 1 To ic3
                For j1 = 1 To n
                    If rimg(j, j1) > cofx Then cofx = rimg(j, j1) : pn = j : pn1 = j1
                Next
            Next
            If i2 <> 2 Then rimg(pn, pn1) = 0
        Next
        dy = 999999
        For j = 1 To ic3
            For j1 = 1 To n

                If dy > rimg(j, j1) Then dy = rimg(j, j1)
            Next
        Next
        pn1 = kuhan2
        For i = 0 To 1200
            ' i1 is reused as the row counter, so the sample rate it held is no longer available
            ' after this loop.
            For i1 = 0 To pn1 - 1
                gimg(i, i1) = 255
            Next
        Next

        For k = 1 To 7
            For j = 0 To 2
                yimg4(k, 0, j) = 0
            Next
            If k = 7 Then
                yimg4(k, 0, 0) = 255
            ElseIf k = 6 Then
                yimg4(k, 0, 0) = 128
                yimg4(k, 0, 1) = 255
            ElseIf k = 5 Then
                For j = 0 To 1
                    yimg4(k, 0, j) = 255
                Next
            ElseIf k = 4 Then
                yimg4(k, 0, 1) = 255
            ElseIf k = 3 Then
                yimg4(k, 0, 1) = 128
                yimg4(k, 0, 2) = 255
            ElseIf k = 2 Then
                yimg4(k, 0, 2) = 255
            End If
        Next
        ' Band thresholds run from the minimum dy to cofx in seven equal steps, as in draw3; only
        ' band 7, the top seventh below cofx, is marked.
        i = (cofx - dy) / 7
        For k = 1 To 8
            y1m(k) = (k - 1) * i + dy
        Next
        xmax1 = 0
        xmin1 = 9999
        ymax1 = 0
        ymin1 = 9999
        For j = 1 To ic3
            For j1 = 1 To n
                ymy = y0 - y2(j1)
                If ymy > 20 Then
                    For k1 = 1 To 7
                        If rimg(j, j1) >= y1m(k1) And rimg(j, j1) < y1m(k1 + 1) Then GoTo v3
                    Next
                    GoTo u3
v3:
                    If k1 = 7 Then
                        k1 = 1
                        ' Single coordinates used as indexes are rounded to Integer; the block is
                        ' trimmed at the first and last frame and bin, as in draw3.
                        gimg(x2(j), ymy) = yimg4(k1, 0, 0)
                        If j <> 1 Then
                            gimg(x2(j) - 1, ymy) = yimg4(k1, 0, 0)
                        End If
                        If j <> ic3 Then
                            gimg(x2(j) + 1, ymy) = yimg4(k1, 0, 0)
                        End If
                        If j1 <> n Then
                            ' dy is free to hold the neighbouring row now that the thresholds are
                            ' set.
                            dy = ymy - 1
                            gimg(x2(j), dy) = yimg4(k1, 0, 0)
                            If j <> 1 Then
                                gimg(x2(j) - 1, dy) = yimg4(k1, 0, 0)
                            End If
                            If j <> ic3 Then
                                gimg(x2(j) + 1, dy) = yimg4(k1, 0, 0)
                            End If
                        End If
                        If j1 <> 1 Then
                            dy = ymy + 1
                            gimg(x2(j), dy) = yimg4(k1, 0, 0)
                            If j <> 1 Then
                                gimg(x2(j) - 1, dy) = yimg4(k1, 0, 0)
                            End If
                            If j <> ic3 Then
                                gimg(x2(j) + 1, dy) = yimg4(k1, 0, 0)
                            End If
                        End If
                        If xmax1 < x2(j) Then xmax1 = x2(j)
                        If xmin1 > x2(j) Then xmin1 = x2(j)
                        If ymax1 < ymy Then ymax1 = ymy
                        If ymin1 > ymy Then ymin1 = ymy
                    End If
                End If
u3:
            Next
        Next

        ' Pixel span before the margin: the left edge shrinks toward 0 by 30% (xmin1 = 100 gives
        ' 70) and the right edge grows by 1%.
        wm(22) = xmin1 * 0.7
        wm(23) = xmax1 * 1.01
        xmin1 = xmin1 - 1
        xmax1 = xmax1 + 1
        ymin1 = ymin1 - 1
        ymax1 = ymax1 + 1
        ' Sample range of the marked region after a one-pixel margin. At 44100 Hz, xmin1 = 62 puts
        ' the start at sample 42722. The margin only widens the span within the recording's samples.
        wm(16) = System.Math.Max(xmin1 * wm(11) + wm(10), 0)
        wm(17) = System.Math.Min(xmax1 * wm(11) + wm(10), ic1 - 1)
        ' Any ipass other than 1 stops here, with the bounds and sample range already set.
        If ipass <> 1 Then GoTo p33
        ' Inclusive box size, as in draw3; white cells of gimg (255) stay white and every other
        ' cell becomes black.
        pninte = CInt(xmax1 - xmin1 + 1)
        pn1inte = CInt(ymax1 - ymin1 + 1)
        Dim bnew1 As New Bitmap(pninte, pn1inte)
        j = -1
        For y1 = 0 To pn1 - 1
            If y1 >= ymin1 And y1 <= ymax1 Then
                j = j + 1
                i = -1
                For x1 = 0 To xmax1
                    If x1 >= xmin1 And x1 <= xmax1 Then
                        i = i + 1
                        If gimg(x1, y1) = 255 Then
                            bnew1.SetPixel(i, j, Color.White)
                        Else
                            bnew1.SetPixel(i, j, Color.Black)
                        End If
                    End If
                Next
            End If
        Next
        bnew1.Save(aa1 & "\temporary4.bmp")
        bnew1.Dispose()
p33:    Exit Sub
p3errr:
        ' seimon hands ret = 1 on to its caller.
        ftt.TextBox1.Text = ftt.TextBox1.Text + "warning(draw3r):18.7秒以上等声紋図エラー"
        ret = 1
        Exit Sub
    End Sub
    ''' <summary>
    ''' Compares template filename8 with original filename by the mean absolute difference of their
    ''' cepstral envelopes. The original is read only while i2x = 0 and is kept in g_wave with its
    ''' rate and bit depth. Each call reads the template, takes its samples wm(16) to wm(17) and the
    ''' original's wm(14) to wm(15) - 1, cuts each to a power of two and runs cepst with order m.
    ''' i2m ends 0 when h ≤ ohan, 999 when the original cannot be read or an error occurs, and 1
    ''' otherwise.
    ''' </summary>
    Public Sub onsei1r()
        Dim m1, m2 As Integer
        Dim x(), y(), s(), t() As Single
        On Error GoTo cer
        i2m = 0
        h = 999
        ' i2x = 1 after the first load, so later templates reuse g_wave until onsei10r resets it.
        If i2x = 0 Then
            i2x = 1
            filename1 = filename
            Call onread()
            If ic1 = -1 Then GoTo cer
            i1 = wavfmt.wf.nsamplespersec
            k1 = wavfmt.wbitspersample
            i1x = wavfmt.wf.nsamplespersec
            k1x = k1
            ReDim g_wave(ic1 - 1)
            For i = 0 To ic1 - 1
                g_wave(i) = l_wave(i)
            Next
            ic1m = ic1
        End If
        ReDim x(ic1m), y(ic1m), s(ic1m), t(ic1m)
        filename1 = filename8
        Call onread()
        If ic1 = -1 Then GoTo ce1
        If i1x <> wavfmt.wf.nsamplespersec Then
            ftt.TextBox1.Text = ftt.TextBox1.Text + "warning(onsei1r):原音声とテンプ音声のサンプリング速度が異なる。" & i1x & " " & wavfmt.wf.nsamplespersec & vbCrLf
            GoTo ce1
        End If
        If k1x <> wavfmt.wbitspersample Then
            ftt.TextBox1.Text = ftt.TextBox1.Text + "warning(onsei1r):原音声とテンプ音声のサンプルビット数が異なる。" & k1x & " " & wavfmt.wbitspersample & vbCrLf
            GoTo ce1
        End If
        ReDim t_wave(ic1)
        m1 = 0
        ' wm(16) and wm(17) are the template's sample range, set by draw3r during seimon(1);
        ' t_wave fills from index 1.
        For i = CInt(wm(16)) To CInt(wm(17))
            m1 += 1
            t_wave(m1) = l_wave(i)
        Next
        ' m1 becomes the largest power of two not above the count: 5000 samples give 4096.
        For i = 1 To 100
            If 2 ^ i > m1 Then Exit For
        Next
        m1 = 2 ^ (i - 1)
        For i = 1 To m1
            x(i) = t_wave(i)
            y(i) = 0
        Next

        Call cepst(m1, m, x, y, t)
        If i3m = 9 Then
            filename1 = "ケプストラムのスペクトル包絡特性(" & filename8 & ")"
            Call draw(m1 / 2, x, y, t, wavfmt.wf.nsamplespersec, 1)
        End If
        If wm(15) > ic1m Then
            ftt.TextBox1.Text = ftt.TextBox1.Text + "warning(onsei1r):信号数オーバー" & vbCrLf
            GoTo ce1
        End If
        ReDim r_wave(ic1m)
        m2 = 0
        ' The original's span stops one sample before wm(15), unlike the inclusive template span.
        For i = CInt(wm(14)) To CInt(wm(15) - 1)
            m2 += 1
            r_wave(m2) = g_wave(i)
        Next
        For i = 1 To 100
            If 2 ^ i > m2 Then Exit For
        Next
        m2 = 2 ^ (i - 1)
        For i = 1 To m2
            x(i) = r_wave(i)
            y(i) = 0
        Next
        Call cepst(m2, m, x, y, s)
        If i3m = 9 Then
            filename1 = "ケプストラムのスペクトル包絡特性(" & filename & ")"
            Call draw(m2 / 2, x, y, s, i1x, 0)
        End If
        pninte = m2
        ' Both envelopes must have the same frequency spacing per entry. With m2 = 8192 and m1 =
        ' 2048, every fourth value of s is kept (s(1), s(5), ...), leaving m1 / 2 entries aligned
        ' with t; pninte is the smaller size.
        If m2 > m1 Then
            pninte = m1
            j1 = m2 / m1
            j = 0
            For i = 1 To m2 / 2 Step j1
                j = j + 1
                s(j) = s(i)
            Next
        ElseIf m1 > m2 Then
            pninte = m2
            j1 = m1 / m2
            j = 0
            For i = 1 To m1 / 2 Step j1
                j = j + 1
                t(j) = t(i)
            Next
        End If
        wm(20) = 0
        ' Mean absolute difference over pninte / 2 entries: a sum of 512 with pninte = 2048 gives
        ' h = 0.5.
        For i = 1 To pninte / 2
            wm(20) = System.Math.Abs(s(i) - t(i)) + wm(20)
        Next
        h = 2 * wm(20) / pninte
        If h <= ohan Then GoTo ce5 Else GoTo ce1
cer:
        ftt.TextBox1.Text = ftt.TextBox1.Text + "warning(onsei1r):ファイルエラー等で音声認識ができません。" & vbCrLf
        i2m = 999
        GoTo ce5
ce1:    i2m = 1
ce5:
        Erase l_wave, r_wave, t_wave, wave1, x, y, s, t

    End Sub
    ''' <summary>
    ''' Smoothed log spectrum of pn1 samples: Hamming window, then real cepstrum, then only
    ''' quefrencies up to m are kept and transformed back, and the first pn1 / 2 dB values are
    ''' copied into x. x2 and y2 are working arrays changed in place.
    ''' </summary>
    Public Sub cepst(ByVal pn1 As Integer, ByVal m As Integer, ByVal x2() As Single, ByVal y2() As Single, ByVal x() As Single)
        Dim i As Integer
        'ﾊﾝﾐﾝｸﾞ
        Call hamm(x2, pn1)
        'スペクトル実数部
        Call cesrm(x2, y2, pn1)
        'ケプストラム ウィンドウ nｺ以外次数ｺ0
        Call cewd(x2, y2, pn1, m)
        For i = 1 To pn1 / 2
            x(i) = x2(i)
        Next i
    End Sub

    ''' <summary>
    ''' Weights sample i by 0.54 - 0.46·cos(2π(i - 1)/n): 0.08 at i = 1 and 1.0 at i = n/2 + 1.
    ''' </summary>
    Public Sub hamm(ByVal g() As Single, ByVal n As Integer)
        Dim d, z As Single
        d = 2 * 3.14159265 / n
        For i = 1 To n
            z = d * (i - 1)
            g(i) = g(i) * (0.54 - 0.46 * System.Math.Cos(z))
        Next i
    End Sub

    ''' <summary>
    ''' Real cepstrum: a forward FFT, the dB of each power bin up to the Nyquist bin, the mirror
    ''' below, then an inverse FFT (iflg = 1) with the first m values scaled by 1/n. A zero bin
    ''' gives negative infinity from Log10.
    ''' </summary>
    Public Sub cesrm(ByVal x() As Single, ByVal y() As Single, ByVal n As Integer)
        Dim r, m, j As Integer, t As Single
        r = CInt(System.Math.Log10(n) / System.Math.Log10(2))
        n = 2 ^ r
        m = CInt(n / 2)
        FFT0(x, y, n, -1)
        For i = 1 To m + 1
            t = x(i) * x(i) + y(i) * y(i)
            x(i) = 20 * System.Math.Log10(t)
            ' Mirrors the first half onto the second so the inverse transform works on a symmetric
            ' spectrum: bin i (frequency i - 1) goes to bin n + 2 - i, while DC (i = 1) and the
            ' Nyquist bin (i = m + 1) stay where they are.
            j = (n + 1 - i) Mod n + 1
            x(j) = x(i)
        Next
        For i = 1 To n
            y(i) = 0
        Next
        FFT0(x, y, n, 1)
        For i = 1 To m
            x(i) = x(i) / n : y(i) = y(i) / n
        Next i
    End Sub

    ''' <summary>
    ''' Zeroes entries m + 1 to n, so with m = 30 only the first 30 cepstral values survive; a
    ''' forward FFT then gives the smoothed spectrum, stored as dB in the first n / 2 entries. The
    ''' shared l is overwritten with log2 n.
    ''' </summary>
    Public Sub cewd(ByVal x() As Single, ByVal y() As Single, ByVal n As Integer, ByVal m As Integer)
        Dim t As Single
        Dim i, nh As Integer
        l = CInt(System.Math.Log10(n) / System.Math.Log10(2))
        n = 2 ^ l
        nh = CInt(n / 2)
        For i = m + 1 To n
            x(i) = 0.0# : y(i) = 0.0#
        Next
        FFT0(x, y, n, -1)
        For i = 1 To nh
            t = x(i) * x(i) + y(i) * y(i)
            x(i) = 20 * System.Math.Log10(t)
        Next
    End Sub
    ''' <summary>
    ''' Plots the envelope x on PictureBox1 when ix = 0, otherwise on PictureBox2. Point i sits at i
    ''' · i1 / n Hz at 0.032 px per Hz, only the first n / 2 points are drawn, and x2 and y2 are
    ''' overwritten.
    ''' </summary>
    Public Sub draw(n As Integer, x2 As Single(), y2 As Single(), x As Single(), i1 As Integer, ix As Integer)
        '枠だけの長方形を描く
        Dim rp As New System.Drawing.Pen(System.Drawing.Color.Red)
        Dim rp1 As New System.Drawing.Pen(System.Drawing.Color.Blue)
        Dim mincho1 As New System.Drawing.Font("ＭＳ 明朝", 8)
        Dim brush1 As New SolidBrush(Color.Blue)
        Dim dx, dy, cofx, cofy, x1x, y1x, y0 As Single
        '線の太さを指定する
        rp.Width = 1
        rp1.Width = 1
        y0 = 350

        'データ
        On Error GoTo err1
        If ix = 0 Then
            g = ftt.PictureBox1.CreateGraphics
        Else
            g = ftt.PictureBox2.CreateGraphics
        End If
        '画面を消す
        g.Clear(Color.White)
        For i = 1 To n
            x2(i) = CSng(i * i1) / CSng(n)
            x2(i) = x2(i) * 0.032 + 10
        Next
        x1x = x(1)
        dx = x(1)
        y2(1) = x(1)
        For i = 2 To n / 2
            y2(i) = x(i)
            If y2(i) > x1x Then x1x = y2(i)
            If y2(i) < dx Then dx = y2(i)
        Next
        ' No symmetric range is forced here: the lowest value maps to 10 px and the highest to 330
        ' px.
        cofy = 320 / (x1x - dx)
        For i = 1 To n
            y2(i) = (y2(i) - dx) * cofy + 10
        Next

        'x軸
        For i = 1 To 6
            cofx = 10 + (i - 1) * 64
            y1x = 10
            g.DrawLine(rp1, cofx, y0 - y1x, cofx, y0 - y1x - 320)
            cofy = (i - 1) * 2000
            ' Only the 0 and 10000 Hz ends are labelled, and the last label is moved 25 px left to
            ' fit.
            If i = 1 Then g.DrawString(Str(cofy) & "Hz", mincho1, brush1, cofx - 10, y0 - 5)
            If i = 6 Then g.DrawString(Str(cofy) & "Hz", mincho1, brush1, cofx - 25, y0 - 5)
        Next
        'y軸
        For i = 1 To 6
            cofx = 10
            y1x = 10 + (i - 1) * 64
            g.DrawLine(rp1, cofx, y0 - y1x, cofx + 320, y0 - y1x)
            If i = 1 Then g.DrawString(Str(dx), mincho1, brush1, 10, y0 - y1x)
            If i = 6 Then g.DrawString(Str(x1x), mincho1, brush1, 10, y0 - y1x)
        Next
        g.DrawString(filename1, mincho1, brush1, 20, y0 - 340)
        For i = 2 To n / 2
            g.DrawLine(rp, x2(i), y0 - y2(i), x2(i - 1), y0 - y2(i - 1))
        Next
        g.Dispose()
        Exit Sub
' Errors show a message, and End stops the program.
err1:   MsgBox("ERR(draw) :表示不良")
        End

    End Sub
End Module
