''' <summary>
''' Turns operator input on this form into calls to shared hardware routines. On load the device is
''' opened and Form2xx is shown once. Scroll bars and buttons convert a signed text value into ah1
''' or ah2 for pwmsubr. Check box groups select one mode at a time for demo3 or ctlweb. Timer1 polls
''' according to the shared soufuku flag: inputs are read in modes 0 and 1, and fukugen is stepped
''' in mode 2, which the restore menu item arms after loading a command list from file. Button2
''' stops the timer and runs the shutdown calls before the form is disposed.
''' </summary>
Public Class Form3r1

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Shutdown order matters: soufuku is reset and Timer1 is disabled before Dispose, so no
        ' further Tick runs against a disposed form.
        Call adoff()
        soufuku = 0
        Timer1.Enabled = False
        teishi()
        Call ruisekiend()
        Me.Dispose()
    End Sub

    Private Sub Form3r1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "走行"
        ' A failed open ends the program only if iopsw has never been set to 1. Once a device has
        ' been found, a later failed open is tolerated.
        If io.openDevice() <= 0 Then
            If iopsw <> 1 Then
                MsgBox("製品が見つかりません。終了")
                End
            End If
        Else
            iopsw = 1
        End If

        ' ocou is shared state, so Form2xx is shown only the first time any instance of this form
        ' loads.
        If ocou = 0 Then
            ocou = 1
            Dim sam As New Form2xx
            sam.Show()
        End If

    End Sub

    Private Sub HScrollBar1_Scroll(sender As Object, e As ScrollEventArgs) Handles HScrollBar1.Scroll
        ' The scroll value maps linearly to a signed value with one decimal place: value 20 gives
        ' 60.0, 34 gives 0.0 and 48 gives -60.0.
        TextBox1.Text = (((HScrollBar1.Value * (-30)) / 7 - 60 + (48 * 30 / 7)).ToString("00.0"))
        ' The value is read back from the rounded text. It maps 60 to 21, 0 to 14 and -60 to 7, so
        ' ah1 is about 48 minus the scroll value.
        ah1 = Val(TextBox1.Text) * 7 / 60 + 14

        Call pwmsubr(0, ah1)
        Call pwmoff()
    End Sub

    Private Sub HScrollBar2_Scroll(sender As Object, e As ScrollEventArgs) Handles HScrollBar2.Scroll
        TextBox2.Text = (((HScrollBar2.Value * (-30)) / 7 - 60 + (48 * 30 / 7)).ToString("00.0"))
        ' Uses a different scale from ah1: 60 maps to 20, 0 to 13.5 and -60 to 7.
        ah2 = Val(TextBox2.Text) * 6.5 / 60 + 13.5

        Call pwmsubr(1, ah2)
        Call pwmoff()
    End Sub

    Private Sub CheckBox1_Click(sender As Object, e As EventArgs) Handles CheckBox1.Click
        If CheckBox1.Checked = True Then
            outno3 = 1
        Else
            outno3 = 0
        End If
        Call ledout1()
    End Sub

    Private Sub CheckBox2_Click(sender As Object, e As EventArgs) Handles CheckBox2.Click
        ' CheckBox2 to CheckBox8 behave as one exclusive group: each click clears the other six,
        ' then passes its own code (1 to 7) to demo3, but only while teishi1 is 0.
        CheckBox3.Checked = False
        CheckBox4.Checked = False
        CheckBox5.Checked = False
        CheckBox6.Checked = False
        CheckBox7.Checked = False
        CheckBox8.Checked = False

        If CheckBox2.Checked = True Then
            If teishi1 = 0 Then
                Call demo3(1)
            End If
        End If
    End Sub

    Private Sub CheckBox3_Click(sender As Object, e As EventArgs) Handles CheckBox3.Click
        CheckBox2.Checked = False
        CheckBox4.Checked = False
        CheckBox5.Checked = False
        CheckBox6.Checked = False
        CheckBox7.Checked = False
        CheckBox8.Checked = False

        If CheckBox3.Checked = True Then
            If teishi1 = 0 Then
                demo3(2)
            End If
        End If

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Applies a typed value with the same conversion as the scroll bar, without moving the
        ' scroll bar. Non-numeric text gives Val 0, which yields 14.
        ah1 = Val(TextBox1.Text) * 7 / 60 + 14

        Call pwmsubr(0, ah1)
        Call pwmoff()

    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ah2 = Val(TextBox2.Text) * 6.5 / 60 + 13.5

        Call pwmsubr(1, ah2)
        Call pwmoff()

    End Sub

    Private Sub CheckBox4_Click(sender As Object, e As EventArgs) Handles CheckBox4.Click
        CheckBox2.Checked = False
        CheckBox3.Checked = False
        CheckBox5.Checked = False
        CheckBox6.Checked = False
        CheckBox7.Checked = False
        CheckBox8.Checked = False

        If CheckBox4.Checked = True Then
            If teishi1 = 0 Then
                Call demo3(3)
            End If
        End If
    End Sub

    ''' <summary>
    ''' soufuku selects the work done on each tick. Only modes 0 and 1 refresh TextBox3 and
    ''' TextBox4.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If soufuku = 0 Then
            Call ad()
            Call in1()
            TextBox4.Text = intext
            TextBox3.Text = intext1
            Exit Sub
        End If
        If soufuku = 1 Then
            Call usbauto()
            Call in1()
            TextBox4.Text = intext
            TextBox3.Text = intext1
            Exit Sub
        End If
        If soufuku = 2 Then

            Call fukugen()
            ' fukugen runs on every tick until it sets ret1 to 1. The timer is then stopped, and
            ' demo3(3) is called once.
            If ret1 = 1 Then

                Timer1.Enabled = False
                demo3(3)

            End If
        End If
    End Sub

    Private Sub CheckBox5_Click(sender As Object, e As EventArgs) Handles CheckBox5.Click
        CheckBox2.Checked = False
        CheckBox3.Checked = False
        CheckBox4.Checked = False
        CheckBox6.Checked = False
        CheckBox7.Checked = False
        CheckBox8.Checked = False

        If CheckBox5.Checked = True Then
            If teishi1 = 0 Then
                demo3(4)
            End If
        End If
    End Sub

    Private Sub CheckBox6_Click(sender As Object, e As EventArgs) Handles CheckBox6.Click
        CheckBox2.Checked = False
        CheckBox3.Checked = False
        CheckBox4.Checked = False
        CheckBox5.Checked = False
        CheckBox7.Checked = False
        CheckBox8.Checked = False

        If CheckBox6.Checked = True Then
            If teishi1 = 0 Then
                demo3(5)
            End If
        End If
    End Sub

    Private Sub CheckBox7_Click(sender As Object, e As EventArgs) Handles CheckBox7.Click
        CheckBox2.Checked = False
        CheckBox3.Checked = False
        CheckBox4.Checked = False
        CheckBox5.Checked = False
        CheckBox6.Checked = False
        CheckBox8.Checked = False

        If CheckBox7.Checked = True Then
            If teishi1 = 0 Then
                demo3(6)
            End If
        End If
    End Sub

    Private Sub CheckBox8_Click(sender As Object, e As EventArgs) Handles CheckBox8.Click
        CheckBox2.Checked = False
        CheckBox3.Checked = False
        CheckBox4.Checked = False
        CheckBox5.Checked = False
        CheckBox6.Checked = False
        CheckBox7.Checked = False

        If CheckBox8.Checked = True Then
            If teishi1 = 0 Then
                demo3(7)
            End If
        End If
    End Sub

    Private Sub MenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs)

    End Sub

    Private Sub 走行復元ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 走行復元ToolStripMenuItem.Click
        Me.Text = "自動走行復元中"
        ' The file holds a count first, then that many entries stored into outcommc14 from index
        ' 1. outcommc14 must therefore have at least count plus 1 elements. A missing file raises
        ' an error before the timer is started.
        FileOpen(4, aa1 + "\tmp\走行.txt", OpenMode.Input)
        Input(4, ix1m)
        For i = 1 To ix1m
            Input(4, outcommc14(i))
        Next
        FileClose(4)
        soufuku = 2
        Timer1.Interval = 200
        Timer1.Enabled = True
        ' ix1 and ret1 are reset here. Tick runs on the UI thread, so it cannot fire before these
        ' assignments finish.
        ix1 = 0
        ret1 = 0
    End Sub

    Private Sub コマンドと編集ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles コマンドと編集ToolStripMenuItem.Click

    End Sub

    Private Sub CheckBox9_Click(sender As Object, e As EventArgs) Handles CheckBox9.Click
        ' CheckBox9 to CheckBox11 form an exclusive group that sets consw to 1, 2 or 0 for ctlweb.
        CheckBox10.Checked = False
        CheckBox11.Checked = False
        If CheckBox9.Checked = True Then
            If webteishi1 = 0 Then
                consw = 1
                Call ctlweb()
            End If
        End If
    End Sub

    Private Sub CheckBox10_Click(sender As Object, e As EventArgs) Handles CheckBox10.Click
        CheckBox9.Checked = False
        CheckBox11.Checked = False
        If CheckBox10.Checked = True Then
            If webteishi1 = 0 Then
                consw = 2
                Call ctlweb()
            End If
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Restarts polling without changing soufuku, so the tick resumes whichever mode was last
        ' set.
        Timer1.Interval = 200
        Timer1.Enabled = True

    End Sub

    Private Sub CheckBox11_Click(sender As Object, e As EventArgs) Handles CheckBox11.Click
        CheckBox9.Checked = False
        CheckBox10.Checked = False
        If CheckBox11.Checked = True Then
            ' Unlike CheckBox9 and CheckBox10, this handler calls ctlweb regardless of webteishi1.
            ' While timerx(1) runs, webteishi1 is 1, so the other two handlers skip ctlweb during
            ' that window.
            consw = 0
            Call ctlweb()
            webteishi1 = 1
            Call timerx(1)
            webteishi1 = 0
        End If

    End Sub

    Private Sub CheckBox9_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox9.CheckedChanged

    End Sub

    Private Sub CheckBox11_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox11.CheckedChanged

    End Sub
End Class
