''' <summary>
''' Passes the form's Shown event down to every nested UCAvecShownEtClose control by walking the
''' control tree recursively, and on Closing notifies UcuPnPDisplay1 only.
''' </summary>
Public Class MyDisplayUPnP
	Private Sub MyDisplayUPnP_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
		For Each ctrl As Control In Controls
			' Each control is checked before its own children, so a UCAvecShownEtClose container
			' gets Shown before any nested one.
			If TypeOf ctrl Is UCAvecShownEtClose Then DirectCast(ctrl, UCAvecShownEtClose).Shown()
			AppelShownDansLesControles(ctrl)
		Next
	End Sub

	''' <summary>
	''' Depth-first walk of a control's children; a control with no children ends the recursion.
	''' </summary>
	Private Sub AppelShownDansLesControles(vCtrl As Control)
		For Each ctrl As Control In vCtrl.Controls
			If TypeOf ctrl Is UCAvecShownEtClose Then DirectCast(ctrl, UCAvecShownEtClose).Shown()
			AppelShownDansLesControles(ctrl)
		Next
	End Sub

	Private Sub MyDisplayUPnP_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles MyBase.Closing
		UcuPnPDisplay1.Closing()
	End Sub

	Private Sub AppelClosingDansLesControles(ctrls As Form.ControlCollection)
		For Each ctrl As Control In ctrls
			If TypeOf ctrl Is UCAvecShownEtClose Then DirectCast(ctrl, UCAvecShownEtClose).Closing()
			AppelClosingDansLesControles(ctrl.Controls)
		Next
	End Sub

	Private Sub ConnecterÀUnVPNToolStripMenuItem_Click(sender As Object, e As EventArgs)
	End Sub
End Class
