Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports NSysSvcApi
Imports _Native

Namespace SystemService_VB
	Partial Public Class Form1
		Inherits System.Windows.Forms.Form
		Public Sub New()
			'
			' Required for Windows Form Designer support
			'
			InitializeComponent()

			Text = title
			Me.MinimizeBox = False
			Me.MaximizeBox = False

			If Utils.IsWinCE Then
				Me.Menu = Nothing
				Me.panel1.Location = New Point(0, 0)
			End If

			sysService = New SysSvcApi()
			hwOptions = New HW_OPTIONS()

			tbxDeviceID.Text = sysService.DeviceID
			result = sysService.GetHardwareOptions(hwOptions)
			If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
				sysService.Dispose()
				sysService = Nothing
				MessageBox.Show("GetHardwareOptions : " & result.ToString())
				Return
			End If

			Dim wirelessPowerState As Integer = 0

			If hwOptions.WLAN = HW_TYPE_WLAN.NO Then
				chkWiFi.Enabled = False
			Else
				chkWiFi.Enabled = True
			End If

			If chkWiFi.Enabled Then
				result = sysService.GetWirelessDevicesPowerState(WIRELESS_DEVICE_WLAN, wirelessPowerState)
				If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
					sysService.Dispose()
					sysService = Nothing
					MessageBox.Show("GetWirelessDevicesPowerState : " & result.ToString())
					Return
				End If
				If wirelessPowerState = 1 Then
					chkWiFi.Checked = True
				Else
					chkWiFi.Checked = False
				End If
			End If

			If hwOptions.Bluetooth = HW_TYPE_BLUETOOTH.NO Then
				chkBluetooth.Enabled = False
			Else
				chkBluetooth.Enabled = True
			End If

			If chkBluetooth.Enabled Then
				result = sysService.GetWirelessDevicesPowerState(WIRELESS_DEVICE_BLUETOOTH, wirelessPowerState)
				If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
					sysService.Dispose()
					sysService = Nothing
					MessageBox.Show("GetWirelessDevicesPowerState : " & result.ToString())
					Return
				End If
				If wirelessPowerState = 1 Then
					chkBluetooth.Checked = True
				Else
					chkBluetooth.Checked = False
				End If
			End If

			cbxMode.SelectedIndex = 0

			result = sysService.GetKBDStatus(keypadStatus)
			If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
				sysService.Dispose()
				sysService = Nothing
				MessageBox.Show("GetKBDStatus : " & result.ToString())
				Return
			End If
			Select Case keypadStatus
				Case KBD_STATUS.LCASE
					cbxKeypadStatus.SelectedIndex = 0
				Case KBD_STATUS.NUMERIC
					cbxKeypadStatus.SelectedIndex = 1
				Case KBD_STATUS.UCASE
					cbxKeypadStatus.SelectedIndex = 2
			End Select
		End Sub

		Public Const title As String = "SystemService Example"

		Public sysService As SysSvcApi = Nothing
		Public result As SYSSVC_RESULT = SYSSVC_RESULT.SYSSVC_ERROR
		Public hwOptions As HW_OPTIONS
		Public keypadStatus As KBD_STATUS = KBD_STATUS.NUMERIC

		Public Const WIRELESS_DEVICE_WLAN As Integer = 0
		Public Const WIRELESS_DEVICE_BLUETOOTH As Integer = 2

		Public Shared Sub Main()
			Application.Run(My.Forms.Form1)
		End Sub

        Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
			If sysService IsNot Nothing Then
				sysService.Dispose()
				sysService = Nothing
			End If
		End Sub

		Public Sub ReadPowerAndBacklightStatus(ByVal mode As Byte)
			If sysService Is Nothing Then
				Return
			End If

			Dim value As UShort = 0
			result = sysService.SuspendReadTimeoutValue(mode, value)
			If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
				MessageBox.Show("SuspendReadTimeoutValue : " + result.ToString())
			End If
			If result = SYSSVC_RESULT.SYSSVC_NO_ERROR Then nudTurnOffDevice.Value = value
			Debug.WriteLine(String.Format("SuspendReadTimeoutValue mode:{0}, value:{1}", mode, value))

			result = sysService.BacklightReadTimeoutValue(mode, value)
			If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
				MessageBox.Show("BacklightReadTimeoutValue : " + result.ToString())
			End If
			If result = SYSSVC_RESULT.SYSSVC_NO_ERROR Then nudTurnOffBacklight.Value = value
			Debug.WriteLine(String.Format("BacklightReadTimeoutValue mode:{0}, value:{1}", mode, value))

			result = sysService.BacklightReadBrightness(mode, value)
			If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
				MessageBox.Show("BacklightReadBrightness : " + result.ToString())
			End If
			If result = SYSSVC_RESULT.SYSSVC_NO_ERROR Then nudBacklightBrightness.Value = value
			Debug.WriteLine(String.Format("BacklightReadBrightness mode:{0}, value:{1}", mode, value))
		End Sub

        Private Sub chkWiFi_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkWiFi.CheckStateChanged
			If sysService Is Nothing Then
				Return
			End If

			Dim newState As Boolean = chkWiFi.Checked
			Cursor.Current = Cursors.WaitCursor
			If newState Then
				result = sysService.SetWirelessDevicesPowerState(WIRELESS_DEVICE_WLAN, 1)
			Else
				result = sysService.SetWirelessDevicesPowerState(WIRELESS_DEVICE_WLAN, 0)
			End If
			If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
				Utils.PlaySound("\Windows\Fail.wav")
				MessageBox.Show("SetWirelessDevicesPowerState : " + result.ToString())
			Else
				Utils.PlaySound("\Windows\Success.wav")
			End If
			Cursor.Current = Cursors.Default
		End Sub

        Private Sub chkBluetooth_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBluetooth.CheckStateChanged
			If sysService Is Nothing Then
				Return
			End If

            Dim newState As Boolean = chkBluetooth.Checked
			Cursor.Current = Cursors.WaitCursor
			If newState Then
				result = sysService.SetWirelessDevicesPowerState(WIRELESS_DEVICE_BLUETOOTH, 1)
			Else
				result = sysService.SetWirelessDevicesPowerState(WIRELESS_DEVICE_BLUETOOTH, 0)
			End If
			If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
				Utils.PlaySound("\Windows\Fail.wav")
				MessageBox.Show("SetWirelessDevicesPowerState : " + result.ToString())
			Else
				Utils.PlaySound("\Windows\Success.wav")
			End If
			Cursor.Current = Cursors.Default
		End Sub

        Private Sub chkVibrator_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVibrator.CheckStateChanged
			If sysService Is Nothing Then
				Return
			End If

			Dim newState As Boolean = chkVibrator.Checked
			Cursor.Current = Cursors.WaitCursor
			result = sysService.SetVibratorEnable(newState)
			If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
				Utils.PlaySound("\Windows\Fail.wav")
				MessageBox.Show("SetVibratorEnable : " + result.ToString())
			Else
				Utils.PlaySound("\Windows\Success.wav")
			End If
			Cursor.Current = Cursors.Default
		End Sub

        Private Sub chkFlashLight_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFlashLight.CheckStateChanged
			If sysService Is Nothing Then
				Return
			End If

			Dim newState As Boolean = chkFlashLight.Checked
			Cursor.Current = Cursors.WaitCursor
			result = sysService.EnableFlashLight(newState)
			If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
				Utils.PlaySound("\Windows\Fail.wav")
				MessageBox.Show("EnableFlashLight : " + result.ToString())
			Else
				Utils.PlaySound("\Windows\Success.wav")
			End If
			Cursor.Current = Cursors.Default
		End Sub

        Private Sub cbxMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxMode.SelectedIndexChanged
			If sysService Is Nothing Then
				Return
			End If

			Dim mode As Byte
			If cbxMode.SelectedIndex = 0 Then
				mode = 0
			Else
				mode = 1
			End If

			ReadPowerAndBacklightStatus(mode)
		End Sub

        Private Sub cbxKeypadStatus_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxKeypadStatus.SelectedIndexChanged
			If sysService Is Nothing Then
				Return
			End If

			Select Case cbxKeypadStatus.SelectedIndex
				Case 0
					keypadStatus = KBD_STATUS.LCASE
				Case 1
					keypadStatus = KBD_STATUS.NUMERIC
				Case 2
					keypadStatus = KBD_STATUS.UCASE
			End Select

			result = sysService.SetKBDStatus(keypadStatus)
			If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
				Utils.PlaySound("\Windows\Fail.wav")
				MessageBox.Show("SetKBDStatus : " + result.ToString())
				Return
			End If
        End Sub

        Private Sub nudTurnOffDevice_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudTurnOffDevice.ValueChanged
			If sysService Is Nothing Then
				Return
			End If

			Dim mode As Byte
			If cbxMode.SelectedIndex = 0 Then
				mode = 0
			Else
				mode = 1
			End If

			Dim value As UShort = Convert.ToUInt16(nudTurnOffDevice.Value)
			result = sysService.SuspendWriteTimeoutValue(mode, value)
			If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
				Utils.PlaySound("\Windows\Fail.wav")
				MessageBox.Show("SuspendWriteTimeoutValue : " + result.ToString())
			End If
		End Sub

        Private Sub nudTurnOffBacklight_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudTurnOffBacklight.ValueChanged
			If sysService Is Nothing Then
				Return
			End If

			Dim mode As Byte
			If cbxMode.SelectedIndex = 0 Then
				mode = 0
			Else
				mode = 1
			End If

			Dim value As UShort = Convert.ToUInt16(nudTurnOffBacklight.Value)
			result = sysService.BacklightWriteTimeoutValue(mode, value)
			If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
				Utils.PlaySound("\Windows\Fail.wav")
				MessageBox.Show("BacklightWriteTimeoutValue : " + result.ToString())
			End If

		End Sub

        Private Sub nudBacklightBrightness_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudBacklightBrightness.ValueChanged
			If sysService Is Nothing Then
				Return
			End If

			Dim mode As Byte
			If cbxMode.SelectedIndex = 0 Then
				mode = 0
			Else
				mode = 1
			End If

			Dim value As UShort = Convert.ToUInt16(nudBacklightBrightness.Value)
			result = sysService.BacklightWriteBrightness(mode, value)
			If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
				Utils.PlaySound("\Windows\Fail.wav")
				MessageBox.Show("BacklightBrightness : " + result.ToString())
			End If
		End Sub

        Private Sub btnSoftReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSoftReset.Click
			If sysService Is Nothing Then
				Return
			End If
			sysService.SoftReset()
		End Sub

        Private Sub btnEnterSuspendState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnterSuspendState.Click
			If sysService Is Nothing Then
				Return
			End If
			sysService.EnterSuspendState()
		End Sub

        Private Sub btnHWOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHWOptions.Click
			If sysService Is Nothing Then
				Return
			End If
			result = sysService.GetHardwareOptions(hwOptions)
            If result <> SYSSVC_RESULT.SYSSVC_NO_ERROR Then
                Utils.PlaySound("\Windows\Fail.wav")
                MessageBox.Show("GetHardwareOptions : " & result.ToString())
            Else
                Utils.PlaySound("\Windows\Success.wav")
                Dim text As String = String.Empty
                If hwOptions.Barcode = HW_TYPE_BARCODE.NO Then
                    text += String.Format("Barcode : {0}{1}", "---", vbNewLine)
                Else
                    text += String.Format("Barcode : {0}{1}", "Available", vbNewLine)
                End If
                If hwOptions.Bluetooth = HW_TYPE_BLUETOOTH.NO Then
                    text += String.Format("Bluetooth : {0}{1}", "---", vbNewLine)
                Else
                    text += String.Format("Bluetooth : {0}{1}", "Available", vbNewLine)
                End If
                If hwOptions.Camera = HW_TYPE_CAM.NO Then
                    text += String.Format("Camera : {0}{1}", "---", vbNewLine)
                Else
                    text += String.Format("Camera : {0}{1}", "Available", vbNewLine)
                End If
                If hwOptions.FingerPrint = HW_TYPE_FINGERPRINT.NO Then
                    text += String.Format("FingerPrint : {0}{1}", "---", vbNewLine)
                Else
                    text += String.Format("FingerPrint : {0}{1}", "Available", vbNewLine)
                End If
                If hwOptions.GPS = HW_TYPE_GPS.NO Then
                    text += String.Format("GPS : {0}{1}", "---", vbNewLine)
                Else
                    text += String.Format("GPS : {0}{1}", "Available", vbNewLine)
                End If
                If hwOptions.HF = HW_TYPE_HF.NO Then
                    text += String.Format("RFID HF : {0}{1}", "---", vbNewLine)
                Else
                    text += String.Format("RFID HF : {0}{1}", "Available", vbNewLine)
                End If
                If hwOptions.Modem = HW_TYPE_MODEM.NO Then
                    text += String.Format("Modem : {0}{1}", "---", vbNewLine)
                Else
                    text += String.Format("Modem : {0}{1}", "Available", vbNewLine)
                End If
                If hwOptions.MSR = HW_TYPE_MSR.NO Then
                    text += String.Format("MSR : {0}{1}", "---", vbNewLine)
                Else
                    text += String.Format("MSR : {0}{1}", "Available", vbNewLine)
                End If
                If hwOptions.Printer = HW_TYPE_PRINTER.NO Then
                    text += String.Format("Printer : {0}{1}", "---", vbNewLine)
                Else
                    text += String.Format("Printer : {0}{1}", "Available", vbNewLine)
                End If
                If hwOptions.SmartCard = HW_TYPE_SMARTCARD.NO Then
                    text += String.Format("SmartCard : {0}{1}", "---", vbNewLine)
                Else
                    text += String.Format("SmartCard : {0}{1}", "Available", vbNewLine)
                End If
                If hwOptions.UHF = HW_TYPE_UHF.NO Then
                    text += String.Format("RFID UHF : {0}{1}", "---", vbNewLine)
                Else
                    text += String.Format("RFID UHF : {0}{1}", "Available", vbNewLine)
                End If
                If hwOptions.WLAN = HW_TYPE_WLAN.NO Then
                    text += String.Format("WiFi : {0}{1}", "---", vbNewLine)
                Else
                    text += String.Format("WiFi : {0}{1}", "Available", vbNewLine)
                End If

                MessageBox.Show(text)
            End If
		End Sub
	End Class
End Namespace
