''' <summary>
''' Checks the Word field commands on a document filed in the test's case. TrackRef builds the
''' expected track reference from the case reference, a slash and the document's row id. Results
''' lists the result text of each field in the document, in the order Word returns them.
''' </summary>
Public Class WordFieldTests
	Inherits AddinTest

	Private Function TrackRef() As String
		Return msCase & "/" & Sql("SELECT id FROM documents WHERE file_path = @p0", ActivePath)
	End Function

	Private Function Results() As String()
		Return CType(moHost.ActiveDocument.Fields, IEnumerable(Of Object)).Select(Function(f) CStr(f.Result.Text)).ToArray()
	End Function

	<Fact>
	Public Sub TrackReferenceInsertsAFieldShowingIt()
		Start("word", "Letter.docx")
		FileInCase()
		Assert.Empty(Dialogs(Sub() moHost.Click("Track Reference")))
		Assert.Equal({TrackRef()}, Results())
	End Sub

	<Fact>
	Public Sub TrackReferenceAndVersionNumberShowsTheVersion()
		Start("word", "Letter.docx")
		FileInCase()
		Assert.Empty(Dialogs(Sub() moHost.Click("Track Reference and Version Number")))
		Assert.Equal({TrackRef(), "1"}, Results())
	End Sub

	<Fact>
	Public Sub UpdateFieldsShowsANewVersion()
		Start("word", "Letter.docx")
		FileInCase()
		moHost.Click("Track Reference and Version Number")
		moHost.Click("SaveAsVersion")
		' SaveAsVersion alone leaves the version field showing 1; only Update Fields brings it to
		' 2.
		Assert.Equal({TrackRef(), "1"}, Results())
		moHost.Click("Update Fields")
		Assert.Equal({TrackRef(), "2"}, Results())
	End Sub

	<Fact>
	Public Sub DocumentInformationShowsTheRecord()
		Start("word", "Letter.docx")
		FileInCase()
		Dim sInfo = Assert.Single(Dialogs(Sub() moHost.Click("Document Information")))
		For Each sPart In {msCase & " - Test v Case", "Letter", "Version: 1", "Track reference: " & TrackRef(), "Saved by: " & Environment.UserName, ActivePath}
			Assert.Contains(sPart, sInfo)
		Next
	End Sub

	<Fact>
	Public Sub FindInCaseTellsWhereTheDocumentIsFiled()
		Start("excel", "Budget.xlsx")
		FileInCase()
		Dim sFound = Assert.Single(Dialogs(Sub() moHost.Click("Find in Case")))
		Assert.Contains(msCase & " - Test v Case", sFound)
		' Find in Case lists the document by its row id and title, so the id is taken from the
		' track reference.
		Assert.Contains(TrackRef().Split("/"c)(1) & " - Budget", sFound)
	End Sub

	<Fact>
	Public Sub ADocumentNotInCaseIsNeitherMarkedNorFound()
		Start("word", "Loose.docx")
		' A document outside Case gets a prompt to save it there instead of a field, and Find in
		' Case reports it as missing.
		Assert.Contains("Save this document to Case", Assert.Single(Dialogs(Sub() moHost.Click("Track Reference"))))
		Assert.Empty(Results())
		Assert.Contains("does not appear to exist", Assert.Single(Dialogs(Sub() moHost.Click("Find in Case"))))
	End Sub
End Class
