' A Windows Forms dialog that closes itself when the user clicks its OK button.
Option Strict Off
Option Explicit On
Imports WindowsUtilities.Utility
Public Class DirectoryInfo
	Inherits System.Windows.Forms.Form
	
	Private Sub BtnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnOk.Click
		Me.Close
	End Sub
End Class
