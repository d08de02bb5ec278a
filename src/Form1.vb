''' <summary>
''' Drives a PCI8302 digital I/O card from a Windows form. It opens the device when the form loads,
''' reads 16 digital inputs on demand and shows each one as ON or OFF on its own button, and lets 16
''' output buttons toggle their stored states. Form1_Load stores the device handle in hDevice, and
''' every later handler uses it. The value -1 marks a failed open, and the close handler and the
''' output handlers skip the driver when they see it. Form1_FormClosed releases the handle last, so
''' Load must run before any other handler can reach the hardware.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Last-read input states, one byte per channel 0..15. Each byte is compared with 1 to decide
    ''' between the ON and OFF label. The array starts all zero, so every channel reads OFF until a
    ''' read fills it.
    ''' </summary>
    Dim bDISts(15) As Byte
    ''' <summary>
    ''' Output states, one byte per channel 0..15, toggled between 0 and 1 by the DO button
    ''' handlers. The array starts all zero, so the first click on any output button turns it ON.
    ''' </summary>
    Dim bDOSts(15) As Byte
    Dim button(15) As Button
    Dim Index As Integer
    ''' <summary>
    ''' Driver handle from PCI8302_CreateDevice. The value -1 means the open failed. It stays 0
    ''' until Form1_Load runs.
    ''' </summary>
    Dim hDevice As Integer
    ''' <summary>
    ''' Device index given to PCI8302_CreateDevice. It is set to 0 in Form1_Load, which opens the
    ''' first card.
    ''' </summary>
    Dim DeviceID As Integer

    ''' <summary>
    ''' Reads all inputs in one driver call, then relabels the sixteen DI buttons from bDISts, one
    ''' channel per If block.
    ''' </summary>
    Private Sub Button_ReadDI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ReadDI.Click
        ' The driver receives the first element of bDISts and reports failure by returning False.
        ' After the error box, the labels below are still rebuilt from whatever bDISts already
        ' holds.
        If PCI8302_GetDeviceDI(hDevice, bDISts(0)) = False Then
            MsgBox("PCI8302_GetDeviceDI Error..... ")
        End If

        ' Only a byte exactly equal to 1 shows ON, and any other value shows OFF. For example, if
        ' bDISts(0)=1 the button reads "DI0[ON]", and if it is 0 or 2 the button reads "DI0[OFF]".
        If bDISts(0) = 1 Then
            Button_DI0.Text = "DI0[ON]"
        Else
            Button_DI0.Text = "DI0[OFF]"
        End If
        If bDISts(1) = 1 Then
            Button_DI1.Text = "DI1[ON]"
        Else
            Button_DI1.Text = "DI1[OFF]"
        End If
        If bDISts(2) = 1 Then
            Button_DI2.Text = "DI2[ON]"
        Else
            Button_DI2.Text = "DI2[OFF]"
        End If
        If bDISts(3) = 1 Then
            Button_DI3.Text = "DI3[ON]"
        Else
            Button_DI3.Text = "DI3[OFF]"
        End If
        If bDISts(4) = 1 Then
            Button_DI4.Text = "DI4[ON]"
        Else
            Button_DI4.Text = "DI4[OFF]"
        End If
        If bDISts(5) = 1 Then
            Button_DI5.Text = "DI5[ON]"
        Else
            Button_DI5.Text = "DI5[OFF]"
        End If
        If bDISts(6) = 1 Then
            Button_DI6.Text = "DI6[ON]"
        Else
            Button_DI6.Text = "DI6[OFF]"
        End If
        If bDISts(7) = 1 Then
            Button_DI7.Text = "DI7[ON]"
        Else
            Button_DI7.Text = "DI7[OFF]"
        End If
        If bDISts(8) = 1 Then
            Button_DI8.Text = "DI8[ON]"
        Else
            Button_DI8.Text = "DI8[OFF]"
        End If
        If bDISts(9) = 1 Then
            Button_DI9.Text = "DI9[ON]"
        Else
            Button_DI9.Text = "DI9[OFF]"
        End If
        If bDISts(10) = 1 Then
            Button_DI10.Text = "DI10[ON]"
        Else
            Button_DI10.Text = "DI10[OFF]"
        End If
        If bDISts(11) = 1 Then
            Button_DI11.Text = "DI11[ON]"
        Else
            Button_DI11.Text = "DI11[OFF]"
        End If
        If bDISts(12) = 1 Then
            Button_DI12.Text = "DI12[ON]"
        Else
            Button_DI12.Text = "DI12[OFF]"
        End If
        If bDISts(13) = 1 Then
            Button_DI13.Text = "DI13[ON]"
        Else
            Button_DI13.Text = "DI13[OFF]"
        End If
        If bDISts(14) = 1 Then
            Button_DI14.Text = "DI14[ON]"
        Else
            Button_DI14.Text = "DI14[OFF]"
        End If
        ' The last channel, index 15, matches the array's upper bound. Arrays in Visual Basic
        ' declared with (15) hold 16 elements, 0 through 15.
        If bDISts(15) = 1 Then
            Button_DI15.Text = "DI15[ON]"
        Else
            Button_DI15.Text = "DI15[OFF]"
        End If
    End Sub

    ''' <summary>
    ''' Runs once before the user can click anything, so every other handler sees either a valid
    ''' handle or -1.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ''Create PCI8302 device
        DeviceID = 0
        ' CreateDevice returns -1 on failure, and that value is kept in hDevice so later handlers
        ' can detect it.
        hDevice = PCI8302_CreateDevice(DeviceID)
        If hDevice = -1 Then
            MsgBox("PCI8302_CreateDevice Error.... ")
            ' Leaves hDevice at -1. The output handlers then only update their labels, and the
            ' close handler skips the release.
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Releases the handle opened in Form1_Load, once, as the form closes.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' No device was opened, so there is nothing to release.
        If hDevice = -1 Then
            Exit Sub
        End If
        ' ReleaseDevice returns False on failure. Only a message is shown, because the form is
        ' already closed.
        If PCI8302_ReleaseDevice(hDevice) = False Then
            MsgBox("PCI8193_ReleaseDevice Error...")
        End If
    End Sub


    ''' <summary>
    ''' Toggles output channel 0. It flips the stored byte and the label first, then sends to the
    ''' device only if a handle exists. For example, with bDOSts(0)=0 a click sets it to 1 and shows
    ''' "DO0[ON]", and a second click sets it back to 0 and shows "DO0[OFF]".
    ''' </summary>
    Private Sub Button_DO0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO0.Click
        If bDOSts(0) = 1 Then
            Button_DO0.Text = "DO0[OFF]"
            bDOSts(0) = 0
        Else
            Button_DO0.Text = "DO0[ON]"
            bDOSts(0) = 1
        End If
        ' The label and the array were already updated above, so without a device the button still
        ' toggles on screen.
        If hDevice = -1 Then
            Exit Sub
        End If
        ' SetDeviceDO reports failure by returning False. The stored state and the label are not
        ' rolled back when it fails.
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub

    ''' <summary>
    ''' Toggles output channel 1 with the same flip-then-send sequence as channel 0.
    ''' </summary>
    Private Sub Button_DO1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO1.Click
        If bDOSts(1) = 1 Then
            Button_DO1.Text = "DO1[OFF]"
            bDOSts(1) = 0
        Else
            Button_DO1.Text = "DO1[ON]"
            bDOSts(1) = 1
        End If
        If hDevice = -1 Then
            Exit Sub
        End If
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub

    ''' <summary>
    ''' Toggles output channel 2. Each DO handler from here to channel 15 follows the same pattern
    ''' and differs only in its array index and button.
    ''' </summary>
    Private Sub Button_DO2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO2.Click
        If bDOSts(2) = 1 Then
            Button_DO2.Text = "DO2[OFF]"
            bDOSts(2) = 0
        Else
            Button_DO2.Text = "DO2[ON]"
            bDOSts(2) = 1
        End If
        If hDevice = -1 Then
            Exit Sub
        End If
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub

    Private Sub Button_DO3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO3.Click
        If bDOSts(3) = 1 Then
            Button_DO3.Text = "DO3[OFF]"
            bDOSts(3) = 0
        Else
            Button_DO3.Text = "DO3[ON]"
            bDOSts(3) = 1
        End If
        If hDevice = -1 Then
            Exit Sub
        End If
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub

    ''' <summary>
    ''' Toggles output channel 4. The value 1 in bDOSts(4) shows "DO4[ON]", and the value 0 shows
    ''' "DO4[OFF]".
    ''' </summary>
    Private Sub Button_DO4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO4.Click
        If bDOSts(4) = 1 Then
            Button_DO4.Text = "DO4[OFF]"
            bDOSts(4) = 0
        Else
            Button_DO4.Text = "DO4[ON]"
            bDOSts(4) = 1
        End If
        If hDevice = -1 Then
            Exit Sub
        End If
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub

    Private Sub Button_DO5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO5.Click
        If bDOSts(5) = 1 Then
            Button_DO5.Text = "DO5[OFF]"
            bDOSts(5) = 0
        Else
            Button_DO5.Text = "DO5[ON]"
            bDOSts(5) = 1
        End If
        If hDevice = -1 Then
            Exit Sub
        End If
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub

    Private Sub Button_DO6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO6.Click
        If bDOSts(6) = 1 Then
            Button_DO6.Text = "DO6[OFF]"
            bDOSts(6) = 0
        Else
            Button_DO6.Text = "DO6[ON]"
            bDOSts(6) = 1
        End If
        If hDevice = -1 Then
            Exit Sub
        End If
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub

    Private Sub Button_DO7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO7.Click
        If bDOSts(7) = 1 Then
            Button_DO7.Text = "DO7[OFF]"
            bDOSts(7) = 0
        Else
            Button_DO7.Text = "DO7[ON]"
            bDOSts(7) = 1
        End If
        If hDevice = -1 Then
            Exit Sub
        End If
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub

    ''' <summary>
    ''' Toggles output channel 8, flipping bDOSts(8) between 0 and 1 before any driver call.
    ''' </summary>
    Private Sub Button_DO8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO8.Click
        If bDOSts(8) = 1 Then
            Button_DO8.Text = "DO8[OFF]"
            bDOSts(8) = 0
        Else
            Button_DO8.Text = "DO8[ON]"
            bDOSts(8) = 1
        End If
        If hDevice = -1 Then
            Exit Sub
        End If
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub

    Private Sub Button_DO9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO9.Click
        If bDOSts(9) = 1 Then
            Button_DO9.Text = "DO9[OFF]"
            bDOSts(9) = 0
        Else
            Button_DO9.Text = "DO9[ON]"
            bDOSts(9) = 1
        End If
        If hDevice = -1 Then
            Exit Sub
        End If
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub

    Private Sub Button_DO10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO10.Click
        If bDOSts(10) = 1 Then
            Button_DO10.Text = "DO10[OFF]"
            bDOSts(10) = 0
        Else
            Button_DO10.Text = "DO10[ON]"
            bDOSts(10) = 1
        End If
        If hDevice = -1 Then
            Exit Sub
        End If
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub

    Private Sub Button_DO11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO11.Click
        If bDOSts(11) = 1 Then
            Button_DO11.Text = "DO11[OFF]"
            bDOSts(11) = 0
        Else
            Button_DO11.Text = "DO11[ON]"
            bDOSts(11) = 1
        End If
        If hDevice = -1 Then
            Exit Sub
        End If
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub

    ''' <summary>
    ''' Toggles output channel 12. The hDevice check below skips the driver when Form1_Load failed.
    ''' </summary>
    Private Sub Button_DO12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO12.Click
        If bDOSts(12) = 1 Then
            Button_DO12.Text = "DO12[OFF]"
            bDOSts(12) = 0
        Else
            Button_DO12.Text = "DO12[ON]"
            bDOSts(12) = 1
        End If
        If hDevice = -1 Then
            Exit Sub
        End If
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub

    Private Sub Button_DO13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO13.Click
        If bDOSts(13) = 1 Then
            Button_DO13.Text = "DO13[OFF]"
            bDOSts(13) = 0
        Else
            Button_DO13.Text = "DO13[ON]"
            bDOSts(13) = 1
        End If
        If hDevice = -1 Then
            Exit Sub
        End If
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub

    Private Sub Button_DO14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO14.Click
        If bDOSts(14) = 1 Then
            Button_DO14.Text = "DO14[OFF]"
            bDOSts(14) = 0
        Else
            Button_DO14.Text = "DO14[ON]"
            bDOSts(14) = 1
        End If
        If hDevice = -1 Then
            Exit Sub
        End If
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub

    ''' <summary>
    ''' Toggles output channel 15, which is the upper bound of bDOSts.
    ''' </summary>
    Private Sub Button_DO15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DO15.Click
        If bDOSts(15) = 1 Then
            Button_DO15.Text = "DO15[OFF]"
            bDOSts(15) = 0
        Else
            Button_DO15.Text = "DO15[ON]"
            bDOSts(15) = 1
        End If
        ' With hDevice equal to -1, only the label and the stored byte change.
        If hDevice = -1 Then
            Exit Sub
        End If
        ' Failure is reported only through a message box, and the toggled state is kept.
        If PCI8302_SetDeviceDO(hDevice, bDOSts(0)) = False Then
            MsgBox("PCI8302_SetDeviceDO Error....")
        End If
    End Sub


End Class
