Imports KHOfficeAddin.KHCaseDocs
Imports KHOfficeAddin.KHWPFMatSearch

''' <summary>
''' Checks each filing command by the file it leaves on disk and the rows it leaves in documents.
''' Each test opens a fresh file outside Case, files it in the test's own case, clicks a command,
''' then reads the outcome back through Sql. CaseOf gives the case reference of the row for a path.
''' </summary>
Public Class FilingTests
	Inherits AddinTest

	Private Function CaseOf(sPath As String) As Object
		Return Sql("SELECT c.reference FROM documents d JOIN cases c ON c.id = d.case_id WHERE d.file_path = @p0", sPath)
	End Function

	<Fact>
	Public Sub SaveToCaseFilesTheDocumentInItsCaseFolder()
		Start("word", "Letter.docx")
		FileInCase()
		Assert.Equal(Path.Combine(DocumentsFolder, msCase, "Letter.docx"), ActivePath)
		Assert.True(File.Exists(ActivePath))
		Assert.Equal(msCase, CaseOf(ActivePath))
		Assert.Equal("Letter", Sql("SELECT title FROM documents WHERE file_path = @p0", ActivePath))
	End Sub

	<Fact>
	Public Sub SaveSavesACaseDocumentInPlace()
		Start("excel", "Budget.xlsx")
		FileInCase()
		' Clearing saved_by and deleting the file first means both assertions below can only pass
		' if Save wrote them again.
		Sql("UPDATE documents SET saved_by = NULL WHERE file_path = @p0", ActivePath)
		File.Delete(ActivePath)
		Assert.Empty(Dialogs(Sub() moHost.Click("Save")))
		Assert.True(File.Exists(ActivePath))
		Assert.Equal(Environment.UserName, Sql("SELECT saved_by FROM documents WHERE file_path = @p0", ActivePath))
		' Saving in place updates the existing row instead of adding one.
		Assert.Equal(1L, DocumentCount())
	End Sub

	<Fact>
	Public Sub SaveAsPDFExportsIntoTheCaseAndRecordsThePdf()
		Start("powerpoint", "Slides.pptx")
		FileInCase()
		Assert.Empty(Dialogs(Sub() moHost.Click("Save As PDF")))
		Dim sPdf = Path.Combine(DocumentsFolder, msCase, "Slides.pdf")
		Assert.StartsWith("%PDF", File.ReadAllText(sPdf))
		Assert.Equal(msCase, CaseOf(sPdf))
		Dim iRet As Integer
		' A second export under the same name gets a numbered file, Slides (2).pdf, so the three
		' rows are the presentation and two PDFs.
		Assert.Empty(Dialogs(Sub() iRet = AddinModule.CurrentInstance.SaveToCase(True)))
		Assert.Equal(-3999, iRet)
		Assert.Equal(msCase, CaseOf(Path.Combine(DocumentsFolder, msCase, "Slides (2).pdf")))
		Assert.Equal(3L, DocumentCount())
	End Sub

	<Fact>
	Public Sub SaveAsVersionSavesVersionTwoAndKeepsTheEarlierFile()
		Start("word", "Memo.docx")
		FileInCase()
		Dim sFirst = ActivePath
		Assert.Empty(Dialogs(Sub() moHost.Click("SaveAsVersion")))
		Assert.Equal(Path.Combine(DocumentsFolder, msCase, "Memo v2.docx"), ActivePath)
		Assert.True(File.Exists(sFirst) AndAlso File.Exists(ActivePath))
		Assert.Equal(2, Sql("SELECT version FROM documents WHERE file_path = @p0", ActivePath))
		' The one row now carries the v2 path and version 2, while the earlier file stays on disk.
		Assert.Equal(1L, DocumentCount())
	End Sub

	<Fact>
	Public Sub ACancelledPromptOrUnknownCaseFilesNothing()
		Start("word", "Note.docx")
		Dim sLoose = ActivePath
		Dim iRet As Integer
		Dim aShown = Dialogs(Sub() iRet = AddinModule.CurrentInstance.SaveToCase(False))
		Assert.Equal(CaseDoc.Cancelled, iRet)
		' With no reply, the first dialog (the prompt) is closed, so the second one shown is the
		' outcome message.
		Assert.Contains("was cancelled", aShown(1))
		aShown = Dialogs(Sub() iRet = AddinModule.CurrentInstance.SaveToCase(False), "NO-SUCH-CASE")
		Assert.Equal(CaseDoc.UnknownCase, iRet)
		Assert.Contains("no Case with the reference 'NO-SUCH-CASE'", aShown(1))
		Assert.Equal(sLoose, ActivePath)
		Assert.Null(Sql("SELECT id FROM documents WHERE title = 'Note'"))
	End Sub
End Class
