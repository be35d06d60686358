' Stand-in for the USB-IO board's driver library (USB_IO_Family32), which is not to be had here.
' It plays one board: what is written (port latches, PWM period, duty and on mask, the property
' block) is kept in shared fields and printed on standard output, one line per call. Analog inputs
' come from the environment variables USBIO_AD1 to USBIO_AD6 (counts 0 to 1023) and the input
' ports from USBIO_IN1 to USBIO_IN4 (0 to 255); an unset variable reads 0.
Namespace Global.USB_IO_Family32
    Public Class ioCtl
        Public Structure ST_CTL_PROPERTY
            Public ADCount As Byte
            Public PullUpStop As Byte
            Public InputPort1, InputPort2, InputPort3, InputPort4 As Byte
            Public OutDefPort1, OutDefPort2, OutDefPort3, OutDefPort4 As Byte
            Public PwmEnable As Byte
            Public Cntr1, Cntr2 As Byte
        End Structure
        Public Structure ST_CTL_AD
            Public Chanel As Integer
            Public AD As Integer
        End Structure
        Public Structure ST_CTL_PWM_PERIOD
            Public Period() As Byte
        End Structure
        Public Structure ST_CTL_PWM_DUTY
            Public Duty() As Byte
        End Structure
        Public Structure ST_CTL_OUTPUT
            Public Port As Integer
            Public Data As Byte
        End Structure
        Public Structure ST_CTL_INPUT
            Public Data() As Byte
        End Structure

        Private Shared prop As ST_CTL_PROPERTY
        Private Shared ports(4) As Byte
        Private Shared period(2), duty(2) As Byte
        Private Shared pwmMask As Byte

        Private Shared Sub Report(ByVal text As String)
            Console.WriteLine("USB-IO " & text)
        End Sub

        Private Shared Function EnvValue(ByVal name As String) As Integer
            Return CInt(Val(Environment.GetEnvironmentVariable(name)))
        End Function

        Public Function openDevice() As Integer
            Return 1
        End Function

        Public Sub closeDevice()
        End Sub

        Public Function gProductID(ByVal index As Integer) As Integer
            Return 0
        End Function

        Public Sub getProperty(ByRef pt As ST_CTL_PROPERTY, ByVal index As Integer)
            pt = prop
        End Sub

        Public Sub wrtProperty(ByRef pt As ST_CTL_PROPERTY, ByVal index As Integer)
            prop = pt
            Report("property ADCount=" & pt.ADCount & " PullUpStop=" & pt.PullUpStop & " Input=" & pt.InputPort1 & "," & pt.InputPort2 & "," & pt.InputPort3 & "," & pt.InputPort4 &
                   " OutDef=" & pt.OutDefPort1 & "," & pt.OutDefPort2 & "," & pt.OutDefPort3 & "," & pt.OutDefPort4 & " PwmEnable=" & pt.PwmEnable & " Cntr1=" & pt.Cntr1 & " Cntr2=" & pt.Cntr2)
        End Sub

        Public Sub ctlPwmPreriod(ByRef pp As ST_CTL_PWM_PERIOD, ByVal index As Integer)
            Array.Copy(pp.Period, period, Math.Min(pp.Period.Length, 3))
            Report("pwm period " & String.Join(",", pp.Period))
        End Sub

        Public Sub ctlPwmDuty(ByRef pd As ST_CTL_PWM_DUTY, ByVal index As Integer)
            Array.Copy(pd.Duty, duty, Math.Min(pd.Duty.Length, 3))
            Report("pwm duty " & String.Join(",", pd.Duty))
        End Sub

        Public Sub ctlPwmOn(ByVal mask As Byte, ByVal index As Integer)
            pwmMask = mask
            Report("pwm on " & mask)
        End Sub

        Public Sub ctlADIn(ByVal an() As ST_CTL_AD, ByVal index As Integer)
            For i As Integer = 0 To UBound(an)
                If an(i).Chanel > 0 Then an(i).AD = EnvValue("USBIO_AD" & an(i).Chanel)
            Next
        End Sub

        Public Sub ctlInOut(ByRef inp As ST_CTL_INPUT, ByVal outs() As ST_CTL_OUTPUT, ByVal index As Integer)
            Dim text As String = ""
            For Each o As ST_CTL_OUTPUT In outs
                If o.Port >= 1 And o.Port <= 4 Then
                    ports(o.Port) = o.Data
                    text = text & " port" & o.Port & "=" & o.Data
                End If
            Next
            If text <> "" Then Report("out" & text)
            If inp.Data IsNot Nothing Then
                For i As Integer = 0 To Math.Min(UBound(inp.Data), 3)
                    inp.Data(i) = CByte(EnvValue("USBIO_IN" & (i + 1)))
                Next
            End If
        End Sub
    End Class
End Namespace
