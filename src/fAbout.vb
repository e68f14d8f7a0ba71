Namespace KHCaseDocs

	''' <summary>About this Addin: the product name, its version and the host application, with OK.</summary>
	Public Class fAbout
		Inherits Form

		''' <summary>
		''' oHostApplication is late bound and only its Name is read, so any host object with a Name
		''' property can be passed, such as a Word.Application.
		''' </summary>
		Public Sub New(oHostApplication As Object, sProductName As String, sVersion As String)
			Text = "About " & sProductName
			FormBorderStyle = FormBorderStyle.FixedDialog
			StartPosition = FormStartPosition.CenterScreen
			ClientSize = New Size(320, 120)
			Dim lblInfo As New Label With {.Location = New Point(12, 12), .Size = New Size(296, 60),
				.Text = sProductName & vbCrLf & "Version " & sVersion & vbCrLf & "Running in " & oHostApplication.Name}
			' Because the button sets DialogResult, clicking it closes the form when it is shown
			' modally. AcceptButton makes Enter do the same.
			Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(233, 85)}
			Controls.AddRange({lblInfo, btnOK})
			AcceptButton = btnOK
		End Sub
	End Class
End Namespace
