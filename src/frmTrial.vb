''' <summary>
''' Trial notice that Execute shows modally; OK closes it.
''' </summary>
Friend Class frmTrial

	Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
		Close()
	End Sub
End Class
