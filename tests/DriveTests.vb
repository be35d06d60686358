Imports System.Reflection

Public Class DriveTests
    ''' <summary>
    ''' Invokes the protected OnClick through reflection; the MethodInfo taken from Control still
    ''' dispatches to the control's own override, so a check box's own click handling runs as for a
    ''' real click.
    ''' </summary>
    Private Shared Sub Click(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ' What the board stand-in printed while action ran.
    Private Shared Function Sent(ByVal action As Action) As String
        ' The part past the length taken before action is what action printed, as long as Output
        ' is only appended to; for example 120 characters before and 150 after returns the last
        ' 30.
        Dim before As Integer = Output.Length
        Run(action)
        Return Output.Substring(before)
    End Function

    Private Shared Function OpenDrive(ByVal caption As String) As Form3r1
        ' ocou is set to 1 before the menu item is chosen, and the opened Form3r1 is fetched
        ' through Run afterwards.
        ocou = 1
        Menu(caption)
        Dim f As Form3r1 = Nothing
        Run(Sub() f = OpenForm(Of Form3r1)())
        Return f
    End Function

    <Fact>
    Public Sub PollingShowsTheSensorsAndTheInputPort()
        Environment.SetEnvironmentVariable("USBIO_AD1", "1023")
        Environment.SetEnvironmentVariable("USBIO_AD2", "136")
        Environment.SetEnvironmentVariable("USBIO_AD5", "0")
        Environment.SetEnvironmentVariable("USBIO_AD6", "500")
        Environment.SetEnvironmentVariable("USBIO_IN4", "21")
        Start()
        Dim f As Form3r1 = OpenDrive("走行")
        ' After Button1 the wait lets Timer1 poll; the timer is switched off before the checks so
        ' that no tick changes the values while they are compared.
        Run(Sub() f.Button1.PerformClick())
        Wait(3000)
        Run(Sub()
                f.Timer1.Enabled = False
                ' The third argument of Assert.Equal is the number of decimal places compared, so
                ' value5 must round to 190.6 and value1 to exactly 30.
                Assert.Equal(5000, value0, 1)
                Assert.Equal(30, value1, 0)
                Assert.Equal(87, value4, 0)
                Assert.Equal(190.6, value5, 1)
                Assert.Equal(intext1, f.TextBox3.Text)
                Assert.Contains("距離87cm", f.TextBox3.Text)
                Assert.Equal("1 0 1 0 1", f.TextBox4.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub DriveBoxesServoBarAndStop()
        Start()
        Dim f As Form3r1 = OpenDrive("走行")
        ' Each check box is expected to print a port3 line followed by a port2 line; CheckBox4
        ' sets both to 0.
        Dim boxes As New Dictionary(Of String, String) From {
            {"CheckBox2", "out port3=8" & vbLf & "USB-IO out port2=1"}, {"CheckBox3", "out port3=16" & vbLf & "USB-IO out port2=2"},
            {"CheckBox5", "out port3=16" & vbLf & "USB-IO out port2=1"}, {"CheckBox6", "out port3=8" & vbLf & "USB-IO out port2=2"},
            {"CheckBox7", "out port3=8" & vbLf & "USB-IO out port2=2"}, {"CheckBox8", "out port3=16" & vbLf & "USB-IO out port2=1"},
            {"CheckBox4", "out port3=0" & vbLf & "USB-IO out port2=0"}}
        For Each box In boxes
            ' Carriage returns are removed so that CRLF output matches the vbLf joins in the
            ' expected text.
            Assert.Contains(box.Value, Sent(Sub() Click(Control(Of CheckBox)(f, box.Key))).Replace(vbCr, ""))
        Next
        For Each position In {20, 34, 48}
            ' Setting Value raises no Scroll event, so OnScroll is invoked by reflection with a
            ' ThumbPosition event for the new position.
            Dim duty As String = Sent(Sub()
                                          f.HScrollBar1.Value = position
                                          GetType(ScrollBar).GetMethod("OnScroll", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.HScrollBar1, {New ScrollEventArgs(ScrollEventType.ThumbPosition, position)})
                                      End Sub)
            ' (position - 20) \ 14 maps 20, 34 and 48 to 0, 1 and 2, so the expected duties are
            ' 21, 14 and 7; for example 34 gives 14 \ 14 = 1 and duty 14. The vbLf after the
            ' number stops 14 from matching a longer number such as 140.
            Assert.Contains("USB-IO pwm duty " & {21, 14, 7}((position - 20) \ 14) & vbLf, duty.Replace(vbCr, ""))
        Next
    End Sub

    <Fact>
    Public Sub AutomaticDriveRecordsARouteThatIsSavedReversedAndReplayed()
        Dim folder As String = Start()
        Environment.SetEnvironmentVariable("USBIO_AD5", "0")
        Dim f As Form3r1 = OpenDrive("自動走行")
        Run(Sub()
                ' The counters start from zero before Button1 starts the recording; halfway
                ' through, ilebel3 moves from 2 to 4 and icount3 is reset again.
                ix1 = 0 : con = 0 : icount3 = 0
                ilebel3 = 2
                f.Button1.PerformClick()
            End Sub)
        Wait(1500)
        Run(Sub()
                ilebel3 = 4 : icount3 = 0
            End Sub)
        Wait(1500)
        Dim recorded As Integer() = Nothing
        Run(Sub()
                f.Timer1.Enabled = False
                ' Only the first ix1 + 1 entries of outcommc14 belong to this run; Button2 then
                ' saves the route.
                recorded = outcommc14.Take(ix1 + 1).ToArray()
                f.Button2.PerformClick()
            End Sub)
        Assert.True(recorded.Length > 5)
        ' The way ahead is clear (87 cm), and no forward command cuts into the spoken ones.
        Assert.DoesNotContain(1, recorded)
        ' Distinct keeps first appearances in order, so the route must begin with 0 and reach 2
        ' before 4.
        Assert.Equal({0, 2, 4}, recorded.Distinct().ToArray())
        ' The file holds the step count, then the steps from last to second, each swapped by this
        ' map (1 with 2, 4 with 6, 5 with 7, 0 and 3 kept); for example recorded 0, 2, 2, 4 gives
        ' "3", "6", "2", "2". Entry 0 is not written.
        Dim inverse As New Dictionary(Of Integer, Integer) From {{0, 0}, {1, 2}, {2, 1}, {3, 3}, {4, 6}, {6, 4}, {5, 7}, {7, 5}}
        Dim expected As New List(Of String) From {CStr(recorded.Length - 1)}
        For i = recorded.Length - 1 To 1 Step -1
            expected.Add(CStr(inverse(recorded(i))))
        Next
        Assert.Equal(expected, File.ReadAllLines(Path.Combine(folder, "tmp", "走行.txt")))

        f = OpenDrive("走行")
        Run(Sub() f.走行復元ToolStripMenuItem.PerformClick())
        ' The replay gets 200 ms a step plus three seconds; by then it must have stopped its
        ' timer, set ret1 to 1 and brought ix1 to the last step.
        Wait(recorded.Length * 200 + 3000)
        Run(Sub()
                Assert.False(f.Timer1.Enabled)
                Assert.Equal(1, ret1)
                Assert.Equal(recorded.Length - 1, ix1)
            End Sub)
    End Sub

    <Fact>
    Public Sub BoardSettingsShowTheBlockAndRefuseANonBinaryPort()
        Dim block As New USB_IO_Family32.ioCtl.ST_CTL_PROPERTY With {.ADCount = 4, .InputPort2 = 5, .OutDefPort3 = 255, .Cntr1 = &H32}
        io.wrtProperty(block, 0)
        Start()
        Menu("USB-IO設定")
        Run(Sub()
                Dim f As Form3r2 = OpenForm(Of Form3r2)()
                Assert.Equal("4", f.txtADCount.Text)
                Assert.Equal("00000101", f.txtPort2.Text)
                Assert.Equal("11111111", f.txtOut3.Text)
                Assert.Equal(1, f.cmbCh1Edge.SelectedIndex)
                Assert.Equal(3, f.cmbCh1PS.SelectedIndex)
                f.txtPort1.Text = "0000002x"
                ' "0000002x" is not binary, and the FormatException comes out of the click
                ' unhandled.
                Assert.Throws(Of FormatException)(Sub() f.btnSetting.PerformClick())
            End Sub)
    End Sub

    <Fact>
    Public Sub SettingWritesTheChangedBlockBack()
        Dim text As String = Child("form3r2", NewFolder())
        Assert.Contains("USB-IO property ADCount=3 PullUpStop=0 Input=5,", text)
        Assert.Contains("PwmEnable=1", text)
    End Sub

    <Fact>
    Public Sub DemoGesturesTurnsAndPanorama()
        Dim folder As String = Start()
        Dim frame As String = Path.Combine(folder, "frame.bmp")
        ' Red is x Mod 256 and green y Mod 256, so each pixel shows where in the frame it came
        ' from.
        Make.Picture(frame, 640, 480, Function(x, y) Color.FromArgb(x Mod 256, y Mod 256, 100))
        Run(Sub()
                filename10 = frame
                aaa5(0) = frame
                aaa5(5) = frame
            End Sub)
        Dim text As String = Sent(Sub() Menu("USB-IOデモ"))
        Assert.Contains("USB-IO pwm duty 0,8", text)
        Assert.Contains("周囲録画.bmp作成", Messages)
        Using b As New Bitmap(Path.Combine(folder, "周囲録画.bmp"))
            ' The panorama is three frames wide, 3 × 640; pixel (650, 20) must be (10, 20, 100),
            ' because 650 - 640 = 10, so the second frame is placed unshifted from x 640.
            Assert.Equal(1920, b.Width)
            Assert.Equal(Color.FromArgb(10, 20, 100).ToArgb(), b.GetPixel(650, 20).ToArgb())
        End Using
        Assert.Equal("""0/" & frame & "/ 4""", File.ReadAllLines(Path.Combine(folder, "tmp", "study.txt"))(4))
        Assert.Contains("USB-IOのdemo終了", Log())
    End Sub
End Class
