' Reads the USB I/O device's property block into a settings form, lets the user edit it, and
' writes it back. Load opens the device, fills the shared pt structure with getProperty, and
' copies each field into a control. Controls are disabled for some product IDs. The Setting button
' rebuilds pt from the controls, calls wrtProperty, and ends the program. The PWM, oscilloscope
' and counter-1 checkboxes are kept mutually exclusive.
Imports USB_IO_Family32

Public Class Form3r2
    Private io As New ioCtl
    ''' <summary>
    ''' Holds the block read at load; the Setting button writes this same structure back, so fields
    ''' the form never edits keep their device values.
    ''' </summary>
    Private pt As ioCtl.ST_CTL_PROPERTY

    Private Sub Form3r2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim rt As Long
        rt = io.openDevice()
        ' A non-positive result means no device opened; End stops the process at once, so no
        ' handler below runs without a device.
        If (rt <= 0) Then
            MsgBox("製品が見つかりません。終了")
            End
        End If
        io.getProperty(pt, 0)
        txtADCount.Text = CStr(pt.ADCount)
        chkPullUpStop2.Checked = False
        ' Only bit 0 and bit 3 are shown; the Setting button rebuilds PullUpStop from zero, so
        ' other bits are cleared on write.
        If (pt.PullUpStop And &H1) <> 0 Then chkPullUpStop2.Checked = True
        chkPullUpStop4.Checked = False
        If (pt.PullUpStop And &H8) <> 0 Then chkPullUpStop4.Checked = True
        ' Pads to eight binary digits, e.g. 5 gives "101", then "00000000101", then "00000101".
        txtPort1.Text = "00000000" + Convert.ToString(pt.InputPort1, 2)
        txtPort1.Text = txtPort1.Text.Substring(txtPort1.Text.Length - 8)
        txtPort2.Text = "00000000" + Convert.ToString(pt.InputPort2, 2)
        txtPort2.Text = txtPort2.Text.Substring(txtPort2.Text.Length - 8)
        txtPort3.Text = "00000000" + Convert.ToString(pt.InputPort3, 2)
        txtPort3.Text = txtPort3.Text.Substring(txtPort3.Text.Length - 8)
        txtPort4.Text = "00000000" + Convert.ToString(pt.InputPort4, 2)
        txtPort4.Text = txtPort4.Text.Substring(txtPort4.Text.Length - 8)
        txtOut1.Text = "00000000" + Convert.ToString(pt.OutDefPort1, 2)
        txtOut1.Text = txtOut1.Text.Substring(txtOut1.Text.Length - 8)
        txtOut2.Text = "00000000" + Convert.ToString(pt.OutDefPort2, 2)
        txtOut2.Text = txtOut2.Text.Substring(txtOut2.Text.Length - 8)
        txtOut3.Text = "00000000" + Convert.ToString(pt.OutDefPort3, 2)
        txtOut3.Text = txtOut3.Text.Substring(txtOut3.Text.Length - 8)
        txtOut4.Text = "00000000" + Convert.ToString(pt.OutDefPort4, 2)
        txtOut4.Text = txtOut4.Text.Substring(txtOut4.Text.Length - 8)
        chkPwm.Checked = False
        ' Values other than 1 or 2 leave both boxes unchecked, so saving writes 0.
        If pt.PwmEnable = 1 Then chkPwm.Checked = True
        chkOscillo.Checked = False
        If pt.PwmEnable = 2 Then chkOscillo.Checked = True
        chkCntr1.Checked = False
        ' Cntr1 packs enable in bit 0, edge index in bit 1 and prescaler index from bit 4 up; &H23
        ' gives enabled, edge 1, prescaler 2.
        If (pt.Cntr1 And &H1) Then chkCntr1.Checked = True
        cmbCh1Edge.SelectedIndex = (pt.Cntr1 And &H2) >> 1
        cmbCh1PS.SelectedIndex = pt.Cntr1 >> 4
        chkCntr2.Checked = False
        If (pt.Cntr2 And &H1) = 1 Then chkCntr2.Checked = True
        ' Cntr2 has no edge bit, only the enable bit and the prescaler index from bit 4.
        cmbCh2PS.SelectedIndex = pt.Cntr2 >> 4
        'ＰＩＣ１６F1459
        If (io.gProductID(0) = &H110) Then
            chkPullUpStop4.Enabled = False
            txtPort4.Enabled = False
            txtOut4.Enabled = False
        End If
        'ＰＩＣ１６LF1939はPWM機能無し、A/D機能も2チャネルのみ
        If (io.gProductID(0) = &H120) Then
            txtADCount.Enabled = False
            chkPullUpStop4.Enabled = False
            txtPort3.Enabled = False
            txtPort4.Enabled = False
            txtOut3.Enabled = False
            txtOut4.Enabled = False
            chkPwm.Enabled = False
            chkOscillo.Enabled = False
            chkCntr1.Enabled = False
            cmbCh1Edge.Enabled = False
            cmbCh1PS.Enabled = False
            chkCntr2.Enabled = False
            cmbCh2PS.Enabled = False
        End If
        'ＰＩＣ１６F1455はPWM機能無し、A/D機能も2チャネルのみ
        If (io.gProductID(0) = &H121) Then
            txtADCount.Enabled = False
            chkPullUpStop4.Enabled = False
            txtPort3.Enabled = False
            txtPort4.Enabled = False
            txtOut1.Enabled = False
            txtOut2.Enabled = False
            txtOut3.Enabled = False
            txtOut4.Enabled = False
            chkPwm.Enabled = False
            chkOscillo.Enabled = False
            chkCntr1.Enabled = False
            cmbCh1Edge.Enabled = False
            cmbCh1PS.Enabled = False
            chkCntr2.Enabled = False
            cmbCh2PS.Enabled = False
        End If
    End Sub

    Private Sub btnSetting_Click(sender As Object, e As EventArgs) Handles btnSetting.Click
        ' CByte and base-2 Convert.ToByte throw on bad text or values over 255, before wrtProperty
        ' runs, so nothing is written.
        pt.ADCount = CByte(txtADCount.Text)
        pt.PullUpStop = 0
        If (chkPullUpStop2.Checked) Then pt.PullUpStop = (pt.PullUpStop Or &H1)
        If (chkPullUpStop4.Checked) Then pt.PullUpStop = (pt.PullUpStop Or &H8)
        pt.InputPort1 = Convert.ToByte(txtPort1.Text, 2)
        pt.InputPort2 = Convert.ToByte(txtPort2.Text, 2)
        pt.InputPort3 = Convert.ToByte(txtPort3.Text, 2)
        pt.InputPort4 = Convert.ToByte(txtPort4.Text, 2)
        pt.OutDefPort1 = Convert.ToByte(txtOut1.Text, 2)
        pt.OutDefPort2 = Convert.ToByte(txtOut2.Text, 2)
        pt.OutDefPort3 = Convert.ToByte(txtOut3.Text, 2)
        pt.OutDefPort4 = Convert.ToByte(txtOut4.Text, 2)
        pt.PwmEnable = 0
        If (chkPwm.Checked = True) Then pt.PwmEnable = 1
        ' If both were checked, 2 would win.
        If (chkOscillo.Checked = True) Then pt.PwmEnable = 2
        pt.Cntr1 = 0
        If (chkCntr1.Checked = True) Then pt.Cntr1 += &H1
        If (cmbCh1Edge.SelectedIndex = 1) Then pt.Cntr1 += &H2
        ' The parts don't overlap while the index stays below 16; enable, edge 1 and prescaler 3
        ' give 1 + 2 + &H30 = &H33.
        pt.Cntr1 += (cmbCh1PS.SelectedIndex << 4)
        pt.Cntr2 = 0
        If (chkCntr2.Checked = True) Then pt.Cntr2 = 1
        pt.Cntr2 += (cmbCh2PS.SelectedIndex << 4)
        io.wrtProperty(pt, 0)
        ' The user is asked to unplug and reconnect the device, then the program ends.
        MsgBox("設定完了! デバイスを抜挿してください。")
        End
    End Sub

    Private Sub Form3r2_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        ' Runs on a normal close; the End statements stop the process without raising Disposed.
        io.closeDevice()
    End Sub

    Private Sub chkPwm_CheckedChanged(sender As Object, e As EventArgs) Handles chkPwm.CheckedChanged
        ' Only checking acts. The Checked = False assignments fire the other handlers, but those
        ' do nothing on uncheck, so there is no loop.
        If chkPwm.Checked = True Then
            chkCntr1.Checked = False
            chkOscillo.Checked = False
        End If
    End Sub

    Private Sub chkOscillo_CheckedChanged(sender As Object, e As EventArgs) Handles chkOscillo.CheckedChanged
        If chkOscillo.Checked = True Then
            chkPwm.Checked = False
            chkCntr1.Checked = False
        End If
    End Sub

    Private Sub chkCntr1_CheckedChanged(sender As Object, e As EventArgs) Handles chkCntr1.CheckedChanged
        If chkCntr1.Checked = True Then
            chkPwm.Checked = False
            chkOscillo.Checked = False
        End If
    End Sub
End Class
