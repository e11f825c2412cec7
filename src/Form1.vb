Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class Form1
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Holds Nothing until a file is first picked; after that, both file dialogs open in this
	''' folder.
	''' </summary>
	Private gstrCurrentFolder As String
	
	Private Sub cmdCrypto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCrypto.Click
		'###################################################################
		'-              FILE ENCRYPTION OR DECRYPTION CALL ROUTINE         -
		'###################################################################
		'Control routine
		
		Dim strUltra As Object
		'Lock the keys to be sure the use will not push the keys
		LockKeys()
		'-+-+-+-+-+-+-+-+- SELECT THE CRYPTO APPLICATION +-+-+-+-+-+-+-+-+
		strUltra = ULTRA.UltraFile(txtSource.Text, txtTarget.Text, txtKey.Text, txtPCC.Text)
		'+ No error detected
		If (ULTRA.UltraReturnValue = 0) Then
			'+ Check for overwrite function
			If (txtSource.Text = txtTarget.Text) Then
				' When source and target name the same file, both boxes take the returned value so
				' they stay equal for the next run.
				txtSource.Text = strUltra
				txtTarget.Text = strUltra
			Else
				txtTarget.Text = strUltra
			End If
			'Work not done correctly or aborted
		Else
			' On error the target box is left as it was.
			MsgBox(ULTRA.UltraReturnString, MsgBoxStyle.Critical)
		End If
		'+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+
		'Unlock the keys
		FreeKeys()
		'###################################################################
	End Sub
	
	''' <summary>
	''' This button is only enabled between LockKeys and FreeKeys, so the flag can only be set while
	''' a job is running.
	''' </summary>
	Private Sub cmdCancelFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancelFile.Click
		'Set a global variable to cut the file encryption
		ULTRA.AbortUltraRun = True
	End Sub
	
	Private Sub cmdText_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdText.Click
		'###################################################################
		'-              TEXT ENCRYPTION OR DECRYPTION CALL ROUTINE         -
		'###################################################################
		'Lock the keys to be sure the user will not push the keys
		LockKeys()
		'-+-+-+-+-+-+-+-+- SELECT THE CRYPTO APPLICATION +-+-+-+-+-+-+-+-+
		txtBox.Text = ULTRA.UltraText(txtBox.Text, txtKey.Text, txtPCC.Text)
		' The box already holds the returned text here, even when an error is about to be
		' reported.
		If (ULTRA.UltraReturnValue <> 0) Then
			MsgBox(ULTRA.UltraReturnString, MsgBoxStyle.Critical)
		End If
		'+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+
		'Unlock the keys
		FreeKeys()
		'###################################################################
	End Sub
	
	Private Sub cmdCancelText_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancelText.Click
		'Set a global variable to cut the text encryption
		ULTRA.AbortUltraRun = True
	End Sub
	
	Private Sub txtKey_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtKey.TextChanged
		' This runs on every keystroke. Str puts a space before a number that is not negative, so
		' 75 shows as "Key Quality:  75%".
		lblKeyQuality.Text = "Key Quality: " & Str(ULTRA.KeyQuality(txtKey.Text)) & "%"
	End Sub
	
	Private Sub Frame_MouseMove(ByRef Index As Short, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
		'+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
		'-    TO ENSURE FULL RANDOMIZATION OF THE LOWER LAYER PSEUDO CODE  - 
		'-    WE MUST APPLY MOUSEMOVE FUNCTION TO THE FILE MANAGEMENT NOT  - 
		'-    THE LINE OF PROGRAM TEXT                                     -
		'+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
		
		ULTRA.RandomFeed(X, Y)
	End Sub
	
	Private Sub Frame_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Frame.MouseMove
		' Maps the event as txtBox_MouseMove does, for the frame that raised it.
		Dim Index As Short = Frame.GetIndex(eventSender)
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
		
		Frame_MouseMove(Index, Button, Shift, X, Y)
	End Sub
	
	Private Sub txtBox_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtBox.MouseMove
		'+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
		'- TO ENSURE FULL RANDOMIZATION OF THE LOWER LAYER PSEUDO CODE     - 
		'- WE MUST APPLY MOUSEMOVE FUNCTION TO THE FILE MANAGEMENT NOT     - 
		'- THE TEXT BOX ROUTINE. SO WE USE A META FRAME WITH THE NEW       - 
		'- SUBROUTINE                                                     - 
		'+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
		
		Dim Button As Short = eventArgs.Button \ &H100000
		' Integer division maps the key flags to VB6 values. Shift &H10000 gives 1, Ctrl &H20000
		' gives 2, Alt &H40000 gives 4, and Shift+Ctrl &H30000 gives 3. The same division on the
		' line above maps Left &H100000 to 1 and Right &H200000 to 2.
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		' RandomFeed gets twips as in VB6, not pixels. At 96 DPI one pixel is 15 twips, so 10 px
		' becomes 150.
		Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
		
		ULTRA.RandomFeed(X, Y)
	End Sub
	
	
	''' <summary>
	''' Stops a second job or a file change from starting mid-run. Every call must be followed by
	''' FreeKeys.
	''' </summary>
	Private Sub LockKeys()
		'###################################################################
		'-              CONTROL BUTTONS BEHAVIOUR                          -
		'###################################################################
		'Set state of the buttons
		cmdCrypto.Enabled = False
		cmdSource.Enabled = False
		cmdTarget.Enabled = False
		cmdText.Enabled = False
		cmdCancelFile.Enabled = True
		cmdCancelText.Enabled = True
		'###################################################################
	End Sub
	
	''' <summary>
	''' Puts the buttons back to their designer state, with both Cancel buttons disabled.
	''' </summary>
	Private Sub FreeKeys()
		'###################################################################
		'-              CONTROL BUTTONS BEHAVIOUR                          -
		'###################################################################
		'Set state of the buttons
		cmdCrypto.Enabled = True
		cmdSource.Enabled = True
		cmdTarget.Enabled = True
		cmdText.Enabled = True
		cmdCancelFile.Enabled = False
		cmdCancelText.Enabled = False
		'###################################################################
	End Sub
	
	Private Sub cmdSource_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSource.Click
		'###################################################################
		'-                 SOURCE FILE CONTROL ROUTINE                     -
		'###################################################################
		
		On Error Resume Next
		With CommonDialog1
			.FileName = ""
			.Title = " Select source name"
			.Filter = "All Files (*.*)|*.*"
			.InitialDirectory = gstrCurrentFolder
			.FilterIndex = 1
			.FileName = ""
			' Cancel leaves the boxes and the saved folder unchanged.
			If .ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
			If Err.Number = 32755 Then Exit Sub
			txtSource.Text = .FileName
			' The target defaults to the source, so a run right after this writes over the source
			' file.
			txtTarget.Text = .FileName
			' The folder comes from the process's current directory, not from the chosen file
			' name.
			gstrCurrentFolder = CurDir()
		End With
		'###################################################################
	End Sub
	
	Private Sub cmdTarget_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTarget.Click
		'###################################################################
		'-                 TARGET FILE CONTROL ROUTINE                     -
		'###################################################################
		
		On Error Resume Next
		With CommonDialog1
			.FileName = ""
			.Title = " Select output name"
			.Filter = "All Files (*.*)|*.*"
			.InitialDirectory = gstrCurrentFolder
			.FilterIndex = 1
			.FileName = ""
			If .ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
			If Err.Number = 32755 Then Exit Sub
			' Only the target changes, so source and target now differ unless the same file was
			' chosen.
			txtTarget.Text = .FileName
			gstrCurrentFolder = CurDir()
		End With
		'###################################################################
	End Sub
End Class
