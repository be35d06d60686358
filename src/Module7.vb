' Drives a robot through a USB digital I/O board. Two PWM servo channels pose it for phrases,
' paired output bits on ports 2 and 3 carry motion commands, and six analog channels are turned
' into voltage, tilt, distance and temperature. Each write updates a module-level shadow byte, so
' changing one pair of bits leaves the other bits as they were. usbauto is called once per tick:
' it samples through ad, picks a command from the distance or an active mode, and logs it with
' ruiseki. ruisekiend later writes the reversed route, fukugen replays the log one command per
' call, and demo runs a scripted gesture, drive and panorama sequence.
Imports System.Threading

Module Module7
    Public io As New USB_IO_Family32.ioCtl
    Public outno3 As Integer
    ''' <summary>
    ''' Set to 1 once pwmsubr has sent a channel's period and enable. pwmoff clears it, so each
    ''' pwmsubr after a pwmoff initializes its channel again.
    ''' </summary>
    Public iopsw As Integer = 0
    ''' <summary>
    ''' Duty for PWM channel 0 and channel 1. pwminit and pwminit1 send these as the first duty, and
    ''' demo1r uses 14 on both as its rest pose.
    ''' </summary>
    Public ah1 As Integer = 14
    Public ah2 As Integer = 14
    Public pwmsw As Integer = 0
    Public short1 As String = 0
    Public short1x As Short = 0
    Public short1xr As Short = 0
    Public ilebel2 As Integer = 0
    Public ilebel1 As Integer = 0
    ''' <summary>
    ''' Stays 0 until ad assigns channel numbers 1 to 6 to an. adoff zeroes the channels and this
    ''' flag, so the next ad assigns them again.
    ''' </summary>
    Public adsw As Integer = 0
    Public cons, consr, con As Integer, intext As String, inok0, inok1, inok2, inok3, inok4 As Integer, intext1 As String

    Public an(6) As USB_IO_Family32.ioCtl.ST_CTL_AD
    ''' <summary>
    ''' Counts ad calls from 1 to 10; the call that reaches 10 converts the readings and resets it
    ''' to 0.
    ''' </summary>
    Public scount As Integer = 0
    ''' <summary>
    ''' Tick countdowns for usbauto: icount0 for the distance check, icount3 for the mode held in
    ''' ilebel3, where 0 means no mode.
    ''' </summary>
    Public icount0, ilebel3, icount3 As Integer
    Public value0, value1, value2, value3, value4, value5, value6, adsw0, adsw1, adsw2, adsw3, adsw4, adsw5 As Single
    Public consw As Integer
    Public ix1m As Integer, short1w As Short
    ''' <summary>
    ''' Per-tick command log that ruiseki fills at indices 1 to 1200; ix1 is the index used last.
    ''' </summary>
    Public outcommc14(1200), ix1, soufuku As Integer
    ''' <summary>
    ''' Index 0 is a space that clears the display; demo shows 1 to 9 in turn while demo1r plays the
    ''' gesture with the same number.
    ''' </summary>
    Public word2() As String = {" ", "こんにちは", "わかりません", "わかります", "はい", "いいえ", "ありがとう", "たすけて", "なんでやねん", "さよなら"}
    Public teishi1 As Integer = 0
    Public webteishi1 As Integer = 0

    Sub demo()
        ftt.TextBox1.Text = ftt.TextBox1.Text() + "電源は橙点灯、USB-IOは緑点灯" & vbCrLf
        demo1r(0)
        For i = 1 To 9
            ftt.TextBox2.Text = word2(i)
            Call demo1r(i)
            ' Returns to rest after each gesture. DoEvents lets the text boxes repaint, because
            ' demo1r blocks the thread with Sleep.
            Call demo1r(0)
            Application.DoEvents()
        Next
        ftt.TextBox2.Text = word2(0)
        ' demob fills aaa5 with the image paths that democ stitches, so the two must run in this
        ' order.
        Call demob()
        Call democ()

        ftt.TextBox1.Text = ftt.TextBox1.Text() + "USB-IOのdemo終了" & vbCrLf
    End Sub

    ''' <summary>
    ''' Each aaa5 slot copies whatever filename10 holds at that moment, between turns, so slots are
    ''' filled in the order 2, 1, 4, 3. Turn lengths come from ctlledt: 30 gives 7.67 seconds,
    ''' rounded to 8, and 60 gives 15.
    ''' </summary>
    Sub demob()
        Call timerx(2)

        aaa5(2) = filename10
        Call hidari()
        Call ctlledt(30.0)
        aaa5(1) = filename10
        Call teishi()
        Call ue(20)
        Call timerx(4)
        Call migi()
        Call ctlledt(60.0)
        Call teishi()
        Call mae(50)
        Call timerx(4)
        aaa5(4) = filename10
        Call hidari()
        Call ctlledt(30.0)
        aaa5(3) = filename10
        Call ue(20)
        Call timerx(4)
    End Sub

    ''' <summary>
    ''' Stitches aaa5(0) to aaa5(5) into one 1920 by 960 bitmap, saves and shows it, and then lists
    ''' the first five file names in study.txt. If any slot is empty or a single space, it returns
    ''' at once and writes nothing.
    ''' </summary>
    Sub democ()
        Dim scale As Single
        ReDim rimgx(1920, 960)
        ReDim gimgx(1920, 960)
        ReDim bimgx(1920, 960)
        ' Top-left corner of each tile in a 3 by 2 grid of 640 by 480 cells: slot 2 goes to (640,
        ' 480) and slot 4 to (1280, 0).
        Dim offsetX() As Integer = {0, 0, 640, 1280, 1280, 640}
        Dim offsetY() As Integer = {0, 480, 480, 480, 0, 0}
        ' scale is a local that is never assigned before this test, so it is always 1 and nothing
        ' is scaled.
        If scale = 0 Then
            scale = 1
        End If
        Dim srcBmp, dstBmp As Bitmap
        For i = 0 To 5
            If aaa5(i) = "" Or aaa5(i) = " " Then
                Exit Sub
            End If
            offsetX(i) = offsetX(i) * scale
            offsetY(i) = offsetY(i) * scale
            srcBmp = New Bitmap(aaa5(i))
            pn = srcBmp.Width
            pn1 = srcBmp.Height
            ' The first pass copies the source pixels into rimg, gimg and bimg; the second places
            ' them in the large arrays at the tile offset.
            For y1 = 0 To pn1 - 1
                For x1 = 0 To pn - 1
                    flevc = srcBmp.GetPixel(x1, y1)
                    rimg(x1, y1) = flevc.R
                    gimg(x1, y1) = flevc.G
                    bimg(x1, y1) = flevc.B
                Next
            Next
            For y1 = 0 To pn1 - 1
                For x1 = 0 To pn - 1
                    If x1 + offsetX(i) > 1920 Or y1 + offsetY(i) > 960 Then
                        MsgBox(i & " " & x1 + offsetX(i) & " " & y1 + offsetY(i))
                    End If
                    rimgx(x1 + offsetX(i), y1 + offsetY(i)) = rimg(x1, y1)
                    gimgx(x1 + offsetX(i), y1 + offsetY(i)) = gimg(x1, y1)
                    bimgx(x1 + offsetX(i), y1 + offsetY(i)) = bimg(x1, y1)
                Next
            Next
            srcBmp.Dispose()
        Next
        pninte = 1920 * scale
        pn1inte = 960 * scale
        dstBmp = New Bitmap(pninte, pn1inte)
        For y1 = 0 To pn1inte - 1
            For x1 = 0 To pninte - 1
                dstBmp.SetPixel(x1, y1, Color.FromArgb(rimgx(x1, y1), gimgx(x1, y1), bimgx(x1, y1)))
            Next
        Next
        filename = aa1 + "\周囲録画.bmp"
        dstBmp.Save(filename)
        dstBmp.Dispose()
        rimgx = Nothing
        gimgx = Nothing
        bimgx = Nothing
        ' kuhan1 and kuhan2 hold 320 and 160 only for the shuku call and are left at 320 and 240
        ' afterwards.
        kuhan1 = 320
        kuhan2 = 160
        ftt.PictureBox1.Image = Image.FromFile(filename)
        Call shuku()
        kuhan1 = 320
        kuhan2 = 240
        MsgBox("周囲録画.bmp作成")
        ' Writes one line per slot, 0 to 4, holding the text after the last backslash. For
        ' example, a path ending in \a.bmp in slot 1 gives "0/a.bmp/ 1", because Str puts a space
        ' before a non-negative number and WriteLine quotes the string.
        FileOpen(2, aa1 + "\tmp\study.txt", OpenMode.Output)
        For i = 0 To 4
            ' If there is no backslash, the loop ends with j2 at 0, and Mid from position 1
            ' returns the whole path.
            For j2 = Len(aaa5(i)) To 1 Step -1
                If Mid(aaa5(i), j2, 1) = "\" Then Exit For
            Next
            a200 = Mid(aaa5(i), j2 + 1, Len(aaa5(i)))
            a165 = "0/" + a200 + "/" + Str(i)
            WriteLine(2, a165)
        Next
        FileClose(2)
    End Sub

    ''' <summary>
    ''' Keeps the window responsive by pumping messages until DateDiff reports t whole seconds. t =
    ''' 0 returns at once, and because DoEvents runs pending UI events, other handlers can execute
    ''' during the wait.
    ''' </summary>
    Sub timerx(ByVal t As Short)
        Dim start As Date = Now
        Do While DateDiff(DateInterval.Second, start, Now) < t
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Turns bit 2 of port 3 on, plays gesture bangou, then turns the bit off after one second.
    ''' Each step sets channel 1 from ah2 or channel 0 from ah1, then switches PWM off again. Values
    ''' outside 0 to 8 only flash the bit. Cases 2 and 8 send the same sequence, and so do cases 3
    ''' and 4.
    ''' </summary>
    Public Sub demo1r(bangou As Integer)
        outno3 = 1
        Call ledout1()
        Select Case bangou
            Case 0
                ah1 = 14
                ' pwmoff resets pwmsw, so the next pwmsubr re-runs the init for its channel, which
                ' sends the period and enables only that channel.
                Call pwmsubr(0, ah1)
                Call pwmoff()
                Threading.Thread.Sleep(400)
                ah2 = 14
                Call pwmsubr(1, ah2)
                Call pwmoff()
                Threading.Thread.Sleep(400)

            Case 1
                ah2 = 8
                Call pwmsubr(1, ah2)
                Call pwmoff()
                ah1 = 21
                Call pwmsubr(0, ah1)
                Call pwmoff()
                Threading.Thread.Sleep(400)
                ah2 = 20
                Call pwmsubr(1, ah2)
                Call pwmoff()
                ah1 = 7
                Call pwmsubr(0, ah1)
                Call pwmoff()
                Threading.Thread.Sleep(400)

            Case 2
                For j = 1 To 2
                    ah2 = 11
                    Call pwmsubr(1, ah2)
                    Call pwmoff()
                    Threading.Thread.Sleep(400)

                    ah2 = 17
                    Call pwmsubr(1, ah2)
                    Call pwmoff()
                    Threading.Thread.Sleep(400)
                Next

            Case 3
                ah2 = 14
                Call pwmsubr(1, ah2)
                Call pwmoff()
                Threading.Thread.Sleep(400)
                ah2 = 8
                Call pwmsubr(1, ah2)
                Call pwmoff()
                Threading.Thread.Sleep(400)
            Case 4
                ah2 = 14
                Call pwmsubr(1, ah2)
                Call pwmoff()
                Threading.Thread.Sleep(400)
                ah2 = 8
                Call pwmsubr(1, ah2)
                Call pwmoff()
                Threading.Thread.Sleep(400)
            Case 5
                For j = 1 To 2
                    ah2 = 18
                    Call pwmsubr(1, ah2)
                    Call pwmoff()
                    Threading.Thread.Sleep(400)

                    ah2 = 11
                    Call pwmsubr(1, ah2)
                    Call pwmoff()
                    Threading.Thread.Sleep(400)
                Next

            Case 6
                For j = 1 To 2
                    ah1 = 14
                    Call pwmsubr(0, ah1)
                    Call pwmoff()
                    Threading.Thread.Sleep(400)

                    ah1 = 7
                    Call pwmsubr(0, ah1)
                    Call pwmoff()
                    Threading.Thread.Sleep(400)
                Next

            Case 7

                For j = 1 To 2
                    ah2 = 14
                    Call pwmsubr(1, ah2)
                    Call pwmoff()
                    ah1 = 14
                    Call pwmsubr(0, ah1)
                    Call pwmoff()

                    Threading.Thread.Sleep(400)

                    ah2 = 8
                    Call pwmsubr(1, ah2)
                    Call pwmoff()
                    ah1 = 7
                    Call pwmsubr(0, ah1)
                    Call pwmoff()
                    Threading.Thread.Sleep(400)
                Next
            Case 8

                For j = 1 To 2
                    ah2 = 11
                    Call pwmsubr(1, ah2)
                    Call pwmoff()
                    Threading.Thread.Sleep(400)

                    ah2 = 17
                    Call pwmsubr(1, ah2)
                    Call pwmoff()
                    Threading.Thread.Sleep(400)
                Next
        End Select
        Threading.Thread.Sleep(1000)
        outno3 = 0
        Call ledout1()
    End Sub

    ''' <summary>
    ''' Codes outside 1 to 7 do nothing. This numbering is what usbauto records through ruiseki and
    ''' what ruisekiend swaps.
    ''' </summary>
    Sub demo3(bangou As Integer)
        Select Case bangou
            Case 1
                Call ctlLed()
            Case 2
                Call koutai()
            Case 3
                Call teishi()
            Case 4
                Call migi()
            Case 5
                Call hidari()
            Case 6
                Call migiback()
            Case 7
                Call hidariback()
        End Select
    End Sub

    Public Sub pwmsubr(pwmno As Integer, duty1 As Integer) 'pwmno:PWM channel, duty1:duty data
        Dim pd As New USB_IO_Family32.ioCtl.ST_CTL_PWM_DUTY
        ' The array holds entries 0 to pwmno, and only entry pwmno is set; the rest stay 0.
        ReDim pd.Duty(pwmno)

        ' For a channel other than 0 or 1, this shows a message yet still sets pwmsw and writes
        ' the duty.
        If pwmsw = 0 Then
            If pwmno = 0 Then
                Call pwminit() 'Call pwminit method
            ElseIf pwmno = 1 Then
                Call pwminit1()
            Else
                MsgBox("サーボモータ用はポート３のピン0と1のみ使用")
            End If
            pwmsw = 1
        End If

        pd.Duty(pwmno) = duty1
        io.ctlPwmDuty(pd, 0) 'PWM Duty setting
    End Sub
    ''' <summary>
    ''' Channel 1 counterpart of pwminit: period entry 1 = 256 - 32 = 224, first duty from ah2, and
    ''' enable byte 00000010, which parses to 2 (bit 1).
    ''' </summary>
    Sub pwminit1()
        Dim pp As New USB_IO_Family32.ioCtl.ST_CTL_PWM_PERIOD 'New structure
        ReDim pp.Period(2)
        Dim pd As New USB_IO_Family32.ioCtl.ST_CTL_PWM_DUTY 'New structure
        ReDim pd.Duty(2)
        pp.Period(1) = 256 - 32
        io.ctlPwmPreriod(pp, 0)
        pd.Duty(1) = ah2
        io.ctlPwmDuty(pd, 0)
        io.ctlPwmOn(Convert.ToByte("00000010", 2), 0) 'pwm on
    End Sub
    Sub pwminit()
        Dim pp As New USB_IO_Family32.ioCtl.ST_CTL_PWM_PERIOD 'New structure
        ReDim pp.Period(2)
        Dim pd As New USB_IO_Family32.ioCtl.ST_CTL_PWM_DUTY 'New structure
        ReDim pd.Duty(2)
        pp.Period(0) = 256 - 32
        io.ctlPwmPreriod(pp, 0)
        pd.Duty(0) = ah1
        io.ctlPwmDuty(pd, 0)
        io.ctlPwmOn(Convert.ToByte("00000001", 2), 0) 'pwm on
    End Sub
    Sub pwmoff()
        io.ctlPwmOn(Convert.ToByte("00000000", 2), 0) 'pwm off
        pwmsw = 0
    End Sub

    ''' <summary>
    ''' ilebel3 and the distance check are independent countdowns. con keeps the last command sent,
    ''' or the earlier one if none was sent, and ruiseki logs it at the end.
    ''' </summary>
    Public Sub usbauto()

        Call ad()
        If ilebel3 <> 0 Then
            icount3 = icount3 - 1
            If icount3 <= 0 Then
                ' Mode 1 ends once the distance is 10 cm or more, else it runs demo3(7) for 20
                ' ticks. Modes 2 to 5 repeat their command every 10 ticks and never clear ilebel3
                ' here, and while one runs no forward command is sent below.
                If ilebel3 = 1 Then
                    If value4 >= 10 Then
                        icount3 = 0
                    Else
                        demo3(7)
                        con = 7
                        icount3 = 20
                    End If
                ElseIf ilebel3 = 2 Then
                    demo3(2)
                    con = 2
                    icount3 = 10
                ElseIf ilebel3 = 3 Then
                    demo3(3)
                    con = 3
                    icount3 = 10
                ElseIf ilebel3 = 4 Then
                    demo3(4)
                    con = 4
                    icount3 = 10
                ElseIf ilebel3 = 5 Then
                    demo3(5)
                    con = 5
                    icount3 = 10
                End If
                ' Reached when mode 1 sees 10 cm or more, or when ilebel3 holds an unhandled value
                ' and icount3 is exactly 0.
                If icount3 = 0 Then
                    demo3(1)
                    con = 1
                    ilebel3 = 0
                End If
            End If
        End If

        ' 10 cm or more re-arms the check at 0. Between 0 and 10 cm it sends command 7 and waits
        ' 20 ticks. At 0 or below, icount0 keeps falling below 0, which also skips command 1.
        ' value4 changes only on every tenth ad call.
        icount0 = icount0 - 1
        If icount0 <= 0 Then
            If value4 >= 10 Then
                icount0 = 0
            ElseIf value4 > 0 Then
                demo3(7)
                con = 7
                icount0 = 20
            End If
            ' Skipped while a mode is active, so the mode's command stays in con for ruiseki.
            If icount0 = 0 And ilebel3 = 0 Then
                demo3(1)
                con = 1
            End If
        End If
        Call ruiseki()

    End Sub

    ''' <summary>
    ''' Reads all six channels on every call but converts only on every tenth. adin1 is local, so
    ''' the values used are the single readings from the call that brings scount to 10, not an
    ''' average.
    ''' </summary>
    Public Sub ad()
        Dim adin1(0 To 5, 0 To 10) As Single
        If adsw = 0 Then
            an(0).Chanel = 1
            an(1).Chanel = 2
            an(2).Chanel = 3
            an(3).Chanel = 4
            an(4).Chanel = 5
            an(5).Chanel = 6
            adsw = 1
        End If
        io.ctlADIn(an, 0)
        scount = scount + 1
        For i As Integer = 0 To 5
            adin1(i, scount) = an(i).AD
        Next
        ws(11) = 0
        If scount >= 10 Then
            scount = 0
            ws(11) = 1
            ws(12) = ws(12) + 1

            ' For example, raw 512 gives about 2502 mV.
            adsw0 = adin1(0, 10) * 5000 / 1023 '5000mv(5v)//1023
            adsw1 = adin1(1, 10) * 5000 / 1023     'ad2
            adsw2 = adin1(2, 10) * 5000 / 1023
            adsw3 = adin1(3, 10) * 5000 / 1023
            adsw4 = adin1(4, 10) * 5000 / 1023
            adsw5 = adin1(5, 10) * 5000 / 1023

            value0 = adsw0

            ' Linear fit in cm: 217 mV gives 80, and about 2700 mV gives 0. Higher voltages go
            ' negative, which usbauto ignores.
            value4 = -(adsw4 - 217.0) * 0.032213529682466636 + 80
            value5 = adsw5 * 0.078

            ' Degrees from asin((mV - offset)/200): 0 at the offset (565, or 498 for channels 2
            ' and 3) and 30 at offset + 100. Beyond ±200 mV, Math.Asin returns NaN.
            singl = (adsw1 - 565.0) / 200     'ad3
            value1 = Math.Asin(singl) * 180 / Math.PI
            singl = (adsw2 - 498.0) / 200
            value2 = Math.Asin(singl) * 180 / Math.PI
            singl = (adsw3 - 498.0) / 200
            value3 = Math.Asin(singl) * 180 / Math.PI
            intext1 = "USB-IO電圧" + Format(value0, "#.##") + "mv x-acc" + Format(value1, "##.#") + "° y-acc" + Format(value2, "##.#") + "°z-acc" + Format(value3, "##.#") + "° 距離" + Format(value4, "##.#") + "cm 温度" + Format(value5, "##.#") + "℃"
            If kenshutsu1 = 1 Or j3 = 1 Then
                intext1 = intext1 + " 明度" + Format(value6, "##.#") + "%"
            End If
        End If
    End Sub
    Public Sub adoff()
        an(0).Chanel = 0
        an(1).Chanel = 0
        an(2).Chanel = 0
        an(3).Chanel = 0
        an(4).Chanel = 0
        an(5).Chanel = 0
        adsw = 0
    End Sub

    ''' <summary>
    ''' outno3 = 1 sets bit 2, 0 toggles it, and any other value leaves it alone. Resetting outno3
    ''' to -1 means a repeat call only resends the byte.
    ''' </summary>
    Sub ledout1()
        Dim outs(1) As USB_IO_Family32.ioCtl.ST_CTL_OUTPUT  'New structure
        outs(0).Port = 3
        If outno3 = 1 Then
            short1 = short1 Or 4
        ElseIf outno3 = 0 Then
            short1 = short1 Xor 4
        End If

        outno3 = -1
        outs(0).Data = CByte(short1)
        Dim inp As New USB_IO_Family32.ioCtl.ST_CTL_INPUT  'pass trough structure
        io.ctlInOut(inp, outs, 0)
    End Sub

    ''' <summary>
    ''' Copies bits 0 to 4 of Data(3) into inok0 to inok4; for example, 29 (binary 11101) gives "1 0
    ''' 1 1 1". A 0 on bit 0 or bit 1 latches ilebel1 or ilebel2 to 1, and nothing here clears them.
    ''' </summary>
    Sub in1()
        Dim outs(1) As USB_IO_Family32.ioCtl.ST_CTL_OUTPUT 'New structure
        Dim inps As New USB_IO_Family32.ioCtl.ST_CTL_INPUT
        ReDim inps.Data(4)
        outs(0).Port = 0

        io.ctlInOut(inps, outs, 0)
        inok0 = 0
        inok1 = 0
        inok2 = 0
        inok3 = 0
        inok4 = 0

        If (inps.Data(3) And 1) = 1 Then
            inok0 = 1
        End If
        If inok0 = 0 Then
            ilebel1 = 1
        End If

        If (inps.Data(3) And 2) = 2 Then
            inok1 = 1
        End If
        If inok1 = 0 Then
            ilebel2 = 1
        End If

        If (inps.Data(3) And 4) = 4 Then
            inok2 = 1
        End If
        If (inps.Data(3) And 8) = 8 Then
            inok3 = 1
        End If
        If (inps.Data(3) And 16) = 16 Then
            inok4 = 1
        End If

        intext = inok0 & " " & inok1 & " " & inok2 & " " & inok3 & " " & inok4
    End Sub
    ''' <summary>
    ''' Motion routines set cons for ctlLedr (port 3) and consr for ctlLedl (port 2). migiback sends
    ''' the same pair as hidari, and hidariback the same as migi.
    ''' </summary>
    Sub ctlLed()
        cons = 1
        Call ctlLedr()
        consr = 1
        Call ctlLedl()
    End Sub
    Sub koutai()
        cons = 2
        Call ctlLedr()
        consr = 2
        Call ctlLedl()
    End Sub
    ''' <summary>
    ''' teishi1 reads 1 only during the one-second wait, which other handlers can observe through
    ''' DoEvents.
    ''' </summary>
    Sub teishi()
        cons = 0
        Call ctlLedr()
        consr = 0
        Call ctlLedl()
        teishi1 = 1
        Call timerx(1)
        teishi1 = 0
    End Sub
    Sub migi()
        cons = 2
        Call ctlLedr()
        consr = 1
        Call ctlLedl()
    End Sub
    Sub hidari()
        cons = 1
        Call ctlLedr()
        consr = 2
        Call ctlLedl()
    End Sub
    Sub migiback()
        cons = 1
        Call ctlLedr()
        consr = 2
        Call ctlLedl()
    End Sub
    Sub hidariback()
        cons = 2
        Call ctlLedr()
        consr = 1
        Call ctlLedl()
    End Sub
    ''' <summary>
    ''' Moves for kakudo/12 seconds between start and stop writes, each of which adds one second
    ''' inside ctlweb. mae(50) gives 4.17, rounded to 4; ue(20) gives 1.67, rounded to 2.
    ''' </summary>
    Sub mae(ByVal kakudo As Single)
        consw = 2
        Call ctlweb()
        t = 1 / 12 * kakudo
        Call timerx(t)
        consw = 0
        Call ctlweb()
    End Sub
    Sub ue(ByVal kakudo As Single)
        consw = 1
        Call ctlweb()
        t = 1 / 12 * kakudo
        Call timerx(t)
        consw = 0
        Call ctlweb()
    End Sub
    ''' <summary>
    ''' Sets bits 4 and 5 first, then consw 1 clears bit 5, 2 clears bit 4, and anything else clears
    ''' both. For example, from 0, consw 1 gives 48 Xor 32 = 16.
    ''' </summary>
    Sub ctlweb()
        Dim outs(1) As USB_IO_Family32.ioCtl.ST_CTL_OUTPUT
        outs(0).Port = 2
        short1w = short1w Or 48
        If consw = 1 Then
            short1w = short1w Xor 32
            outs(0).Data = CByte(short1w)
        ElseIf consw = 2 Then
            short1w = short1w Xor 16
            outs(0).Data = CByte(short1w)
        Else
            short1w = short1w Xor 48
            outs(0).Data = CByte(short1w)
        End If
        Dim inp As New USB_IO_Family32.ioCtl.ST_CTL_INPUT
        io.ctlInOut(inp, outs, 0)
        Call timerx(1)
    End Sub
    ''' <summary>
    ''' Same pattern on bits 3 and 4: from 0, cons 1 gives 24 Xor 16 = 8, cons 2 gives 16, and other
    ''' values give 0; bits outside 24 are kept.
    ''' </summary>
    Sub ctlLedr()
        Dim outs(1) As USB_IO_Family32.ioCtl.ST_CTL_OUTPUT
        outs(0).Port = 3
        short1x = short1x Or 24
        If cons = 1 Then
            short1x = short1x Xor 16
            outs(0).Data = CByte(short1x)
        ElseIf cons = 2 Then
            short1x = short1x Xor 8
            outs(0).Data = CByte(short1x)
        Else
            short1x = short1x Xor 24
            outs(0).Data = CByte(short1x)
        End If
        Dim inp As New USB_IO_Family32.ioCtl.ST_CTL_INPUT
        io.ctlInOut(inp, outs, 0)
    End Sub
    ''' <summary>
    ''' consr 1 leaves bit 0 set, consr 2 leaves bit 1 set, and other values clear both.
    ''' </summary>
    Sub ctlLedl()
        Dim outs(1) As USB_IO_Family32.ioCtl.ST_CTL_OUTPUT
        outs(0).Port = 2
        short1xr = short1xr Or 3   'UIO-100ポート2用1は赤、2は緑で反転
        If consr = 1 Then
            short1xr = short1xr Xor 2
            outs(0).Data = CByte(short1xr)
        ElseIf consr = 2 Then
            short1xr = short1xr Xor 1
            outs(0).Data = CByte(short1xr)
        Else
            short1xr = short1xr Xor 3
            outs(0).Data = CByte(short1xr)
        End If
        Dim inp As New USB_IO_Family32.ioCtl.ST_CTL_INPUT
        io.ctlInOut(inp, outs, 0)
    End Sub
    ''' <summary>
    ''' Lets the current motion run for kakudo/90*23 seconds, so 90 gives 23 seconds, then stops it.
    ''' </summary>
    Sub ctlledt(ByVal kakudo As Single)
        t = kakudo / 90.0 * 23
        Call timerx(t)
        Call teishi()
    End Sub
    ''' <summary>
    ''' The call that would use index 1201 stores nothing and resets ix1 to 0, so later calls
    ''' overwrite the log from index 1.
    ''' </summary>
    Sub ruiseki()
        ix1 = ix1 + 1
        If ix1 > 1200 Then
            ix1 = 0
            Exit Sub
        End If
        outcommc14(ix1) = con
    End Sub
    ''' <summary>
    ''' Maps each recorded command to its opposite, from the last to the first, into rimg row 0 from
    ''' index 1: 1 and 2, 4 and 6, 5 and 7 swap, while 3 stays. It then writes the count and the
    ''' mapped list to 走行.txt, so the file lists the way back.
    ''' </summary>
    Sub ruisekiend()
        For i = 1 To ix1
            j = ix1 - i + 1
            con = outcommc14(j)
            If con = 1 Then
                con = 2
            ElseIf con = 2 Then
                con = 1
            ElseIf con = 4 Then
                con = 6
            ElseIf con = 6 Then
                con = 4
            ElseIf con = 5 Then
                con = 7
            ElseIf con = 7 Then
                con = 5
            End If
            ' Codes 0 and those above 7 pass through unchanged.
            rimg(i, 0) = con
        Next

        FileOpen(4, aa1 + "\tmp\走行.txt", OpenMode.Output)
        WriteLine(4, ix1)
        For j = 1 To ix1
            WriteLine(4, rimg(j, 0))
        Next

        FileClose(4)
    End Sub
    ''' <summary>
    ''' Replays outcommc14 forward in recorded order, not the swapped list. ix1 must hold the index
    ''' before the first one to replay, and ret1 becomes 1 when ix1 reaches ix1m.
    ''' </summary>
    Sub fukugen()
        ix1 = ix1 + 1
        If ix1 = ix1m Then ret1 = 1
        con = outcommc14(ix1)
        demo3(con)
    End Sub

End Module
