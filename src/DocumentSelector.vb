Imports KHOfficeAddin.KHCaseDocs

Namespace KHDocumentSelector

	''' <summary>Lets the user choose a Case document of one type to open.</summary>
	Public Class DocumentSelector

		Public Enum DocumentType
			WordDocument
			ExcelWorkbook
			PowerPointPresentation
		End Enum

		''' <summary>
		''' Extensions are kept in lower case because the filter below lowers the file's extension
		''' before matching, so "Letter.DOCX" gives ".docx" and is listed under WordDocument. A path
		''' with no extension gives "" and is listed under no type.
		''' </summary>
		Private Shared ReadOnly maExtensions As New Dictionary(Of DocumentType, String()) From {
			{DocumentType.WordDocument, {".doc", ".docx", ".docm", ".dot", ".dotx", ".dotm", ".rtf"}},
			{DocumentType.ExcelWorkbook, {".xls", ".xlsx", ".xlsm", ".xlsb", ".xlt", ".xltx", ".xltm", ".csv"}},
			{DocumentType.PowerPointPresentation, {".ppt", ".pptx", ".pptm", ".pps", ".ppsx", ".pot", ".potx"}}}

		''' <summary>
		''' Shows the Case documents of that type in a modal dialog, owned by the window hOwner when
		''' it isn't zero. Returns the chosen document's file path, or "" on Cancel or no choice.
		''' </summary>
		Public Shared Function SelectDocument(hOwner As IntPtr, eType As DocumentType) As String
			Using oForm As New Form With {.Text = "Open from " & KHWPFMatSearch.CaseLabel, .Size = New Size(640, 400),
					.StartPosition = FormStartPosition.CenterScreen, .ShowInTaskbar = False},
				oList As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = False}
				oList.Columns.Add(KHWPFMatSearch.CaseLabel, 90)
				oList.Columns.Add(KHWPFMatSearch.CaseLabel & " title", 180)
				oList.Columns.Add("Document", 260)
				oList.Columns.Add("Version", 60)
				' One query reads every Case document, ordered by case reference and then title,
				' and the type filter is applied here, row by row, rather than in SQL.
				For Each oRow As DataRow In CaseDoc.Query(CaseDoc.DocumentSql & " ORDER BY c.reference, d.title").Rows
					If maExtensions(eType).Contains(Path.GetExtension(CStr(oRow("file_path"))).ToLower()) Then
						' Tag keeps the file path, so the value returned comes from the chosen row
						' rather than from its shown title.
						oList.Items.Add(New ListViewItem({CStr(oRow("reference")), CStr(oRow("case_title")), CStr(oRow("title")), CStr(oRow("version"))}) With {.Tag = oRow("file_path")})
					End If
				Next
				Dim oButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
				Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
				Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
				' With RightToLeft flow the first control added, Cancel, sits at the right edge
				' and OK sits to its left.
				oButtons.Controls.AddRange({btnCancel, btnOK})
				' The list is added before the panel because WinForms lays docked controls out
				' from the last added: the panel takes its bottom strip first and the list fills
				' what is left.
				oForm.Controls.AddRange({oList, oButtons})
				oForm.AcceptButton = btnOK
				oForm.CancelButton = btnCancel

				' ShowDialog() with no owner makes the currently active window the owner.
				Dim eResult = If(hOwner = IntPtr.Zero, oForm.ShowDialog(), oForm.ShowDialog(New OwnerWindow(hOwner)))
				' OK with nothing selected also returns "", the same as Cancel.
				If eResult <> DialogResult.OK OrElse oList.SelectedItems.Count = 0 Then Return ""
				Return CStr(oList.SelectedItems(0).Tag)
			End Using
		End Function

		''' <summary>
		''' Wraps a raw window handle as an IWin32Window, so that ShowDialog can take it as the
		''' owner.
		''' </summary>
		Private Class OwnerWindow
			Implements IWin32Window
			Public ReadOnly Property Handle As IntPtr Implements IWin32Window.Handle

			Public Sub New(hWindow As IntPtr)
				Handle = hWindow
			End Sub
		End Class
	End Class
End Namespace
