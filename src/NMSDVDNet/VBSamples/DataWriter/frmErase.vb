' Runs a modal dialog that erases a rewritable disc in a device supplied by the caller. ShowErase
' stores the device, resets the buttons and the erasing flag, then shows the form. Clicking Erase
' checks the loaded media, its erasability and a matching drive feature, then attaches the status
' and error callbacks and starts the erase. The callbacks move to the UI thread, update the
' progress bar and buttons, and clear the flag, while Closing refuses to close the form as long as
' the flag is set.
Option Explicit On
Imports System.ComponentModel
Imports SelviTor.NMSDVDNet

Namespace NMSDVDNet.VBSamples.DataWriter
Friend Class frmErase
	Inherits System.Windows.Forms.Form
	
	Private mobjDevice As SelviTor.NMSDVDNet.IDevice
	''' <summary>
	''' Only the ERASING status sets this flag. The COMPLETED or ERROR status, or the error
	''' callback, clears it.
	''' </summary>
	Private mblnErasing As Boolean
	
	Private Sub AssignEventHandlers()
		ReleaseEventHandlers()
		
		mobjDevice.OnEraseStatusEvent = New OnEraseStatusEventHandler(AddressOf OnEraseStatusHandler)
		mobjDevice.OnEraseErrorEvent = New OnEraseErrorEventHandler(AddressOf OnEraseErrorHandler)
	End Sub
	
	Private Sub ReleaseEventHandlers()
		mobjDevice.OnEraseStatusEvent = Nothing
		mobjDevice.OnEraseErrorEvent = Nothing
	End Sub
	
	Private Sub OnEraseErrorHandler(ByVal eventSender As Object, ByVal eventArgs As OnEraseErrorEventArgs)
		' Device callbacks can arrive on another thread. In that case the same handler is re-run
		' on the UI thread with the same arguments, and the calling thread waits.
		If InvokeRequired Then
			Dim d As New OnEraseErrorEventHandler(AddressOf OnEraseErrorHandler)
			Invoke(d, New Object() {eventSender, eventArgs})
		Else
			Dim strMsg As String
			strMsg = "Device Error: (" & eventArgs.Error.GetDeviceErrorCode & ")   " & eventArgs.Error.GetErrorContextMsg & vbCrLf & "(" & eventArgs.Error.GetSenseString & ") " & eventArgs.Error.GetSenseErrorMsg
			MsgBox(strMsg, MsgBoxStyle.Critical)
			cmdCancel.Enabled = True
			cmdErase.Enabled = True
			' The form stays open after an error. Clearing the flag lets the user close it or try
			' again.
			mblnErasing = False
		End If
	End Sub
	
	Private Sub OnEraseStatusHandler(ByVal eventSender As Object, ByVal eventArgs As OnEraseStatusEventArgs)
		If InvokeRequired Then
			Dim d As New OnEraseStatusEventHandler(AddressOf OnEraseStatusHandler)
			Invoke(d, New Object() {eventSender, eventArgs})
		Else
			Select Case eventArgs.status
				Case OnEraseStatusEventArgs.eEraseStatusCode.ERASE_STATUS_ERASING
					' The flag is set from the first ERASING status, so closing is blocked from
					' then on.
					mblnErasing = True
					lblStatus.Text = "Erasing Disc...Please Wait!!"
					cmdCancel.Enabled = False
					cmdErase.Enabled = False
					' ProgressBar.Value accepts only values between the bar's Minimum and Maximum.
					prgErase.Value = eventArgs.progress
				Case OnEraseStatusEventArgs.eEraseStatusCode.ERASE_STATUS_COMPLETED
					lblStatus.Text = "Erase operation complete!!!"
					MsgBox("Erase Completed!!!", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
					cmdCancel.Enabled = True
					cmdErase.Enabled = True
					' The flag must be cleared before Close, otherwise frmErase_Closing would
					' cancel the close.
					mblnErasing = False
					Me.Close()
				Case OnEraseStatusEventArgs.eEraseStatusCode.ERASE_STATUS_ERROR
					lblStatus.Text = "Error Erasing Disc!!!"
					cmdCancel.Enabled = True
					cmdErase.Enabled = True
					mblnErasing = False
					Me.Close()
				Case OnEraseStatusEventArgs.eEraseStatusCode.ERASE_STATUS_PROGRESS
					prgErase.Value = eventArgs.progress
			End Select
		End If
	End Sub
	
	''' <summary>
	''' Must be called before Erase is clicked, because cmdErase_Click uses mobjDevice without a
	''' check.
	''' </summary>
	Public Sub ShowErase(ByRef objDevice As SelviTor.NMSDVDNet.IDevice)
		mobjDevice = objDevice
		cmdCancel.Enabled = True
		cmdErase.Enabled = True
		mblnErasing = False
		
		Me.ShowDialog()
	End Sub
	
	Private Sub frmErase_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
		If mblnErasing Then
			' Cancelling here stops every close path while erasing, including the Cancel button
			' and the window's close box.
			e.Cancel = True
		End If
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
	Private Sub cmdErase_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdErase.Click
		' Refreshes the device so that GetDiscInfo describes the disc now loaded.
		mobjDevice.Refresh(False)
		
		Dim blnSupported As Boolean
		Dim eMedia As IDiscInfo.eMediaType
		With mobjDevice.GetDiscInfo
			eMedia = .GetMediaType
			Select Case eMedia
				Case IDiscInfo.eMediaType.MEDIA_NONE
					MsgBox("No Media Loaded.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
					Me.Close()
				Case Else
					If Not .IsErasable Then
						MsgBox("The current media is not re-writable.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
						Me.Close()
					Else
						blnSupported = False
						' Each media type is paired with one drive feature. For example, a
						' MEDIA_DVDPLUS_RW_DL disc needs FEATURE_DVDPLUS_R_DL. And evaluates both
						' operands, so IsFeatureSupported is called even when the media type does
						' not match.
						If mobjDevice.IsFeatureSupported(IDevice.eFeatures.FEATURE_RW_MODE1) And (eMedia = IDiscInfo.eMediaType.MEDIA_DVD_RAM) Then
							blnSupported = True
						ElseIf mobjDevice.IsFeatureSupported(IDevice.eFeatures.FEATURE_DVDMINUS_RW_RO) And (eMedia = IDiscInfo.eMediaType.MEDIA_DVDMINUS_RW) Then
							blnSupported = True
						ElseIf mobjDevice.IsFeatureSupported(IDevice.eFeatures.FEATURE_CD_READ_CDRW) And (eMedia = IDiscInfo.eMediaType.MEDIA_CDRW) Then
							blnSupported = True
						ElseIf mobjDevice.IsFeatureSupported(IDevice.eFeatures.FEATURE_DVDPLUS_RW_RO) And (eMedia = IDiscInfo.eMediaType.MEDIA_DVDPLUS_RW) Then
							blnSupported = True
						ElseIf mobjDevice.IsFeatureSupported(IDevice.eFeatures.FEATURE_DVDPLUS_R_DL) And (eMedia = IDiscInfo.eMediaType.MEDIA_DVDPLUS_RW_DL) Then
							blnSupported = True
						Else
							MsgBox("Selected drive does not support re-writable discs of this format.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
							Me.Close()
							' Close does not end this method, so without Exit Sub the erase would
							' still start.
							Exit Sub
						End If
						
						' The callbacks are attached before EraseDisc so that the first status
						' events are received.
						AssignEventHandlers()
						
						' The quick-erase checkbox chooses the mode, and the drive's maximum write
						' speed is used. If this returns False, the flag is still clear, so Close
						' succeeds.
						If Not mobjDevice.EraseDisc(chkQuikErase.CheckState = CheckState.Checked, mobjDevice.GetMaxWriteSpeed) Then
							MsgBox("Could not start Erase operation!!!", MsgBoxStyle.Critical, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
							Me.Close()
						End If
					End If
			End Select
		End With
	End Sub

End Class
End Namespace
