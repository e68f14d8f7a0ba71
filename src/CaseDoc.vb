Imports Microsoft.Office.Interop
Imports KHOfficeAddin.KHWPFMatSearch
Imports Npgsql

Namespace KHCaseDocs

	''' <summary>
	''' The active document of the host application (Word, Excel or PowerPoint) and its record in
	''' the Case database.
	''' </summary>
	Public Class CaseDoc

		''' <summary>The schema version of the Case database that this code is written for.</summary>
		Public Const DBSchemaVersion As Integer = 1

		' SaveToCase and SaveAsVersion return 0, SavedAsPDF or one of these; sKHDErrorString tells why.
		Public Const NoDocument As Integer = -2
		Public Const Cancelled As Integer = -3
		Public Const UnknownCase As Integer = -4
		Public Const SaveFailed As Integer = -5
		Public Const NotInCase As Integer = -6
		Public Const SavedAsPDF As Integer = -3999

		Public Enum FindInCaseReturnCodes
			Success
			NotFoundInCase
			AppNotSupported
			NoActiveDocument
		End Enum

		Private Const TrackRefVariable As String = "KHTrackRef"
		Private Const VersionVariable As String = "KHVersion"

		''' <summary>A document with its case: the rows that FindDocument and the document selector read.</summary>
		Friend Const DocumentSql As String = "SELECT d.id, d.title, d.file_path, d.version, d.saved_by, d.saved_on, " &
			"c.id AS case_id, c.reference, c.title AS case_title FROM documents d JOIN cases c ON c.id = d.case_id"

		Public moWordApp As Word.Application
		Public moExcelApp As Excel.Application
		Public moPowerPointApp As PowerPoint.Application
		Public sKHDErrorString As String = ""

		''' <summary>
		''' True when the Case database answers and its schema version is DBSchemaVersion; otherwise
		''' it tells the user why and returns False.
		''' </summary>
		Public Shared Function IsDBCompatible() As Boolean
			Dim iVersion As Integer
			Try
				iVersion = CInt(Query("SELECT version FROM schema_version").Rows(0)(0))
			Catch ex As Exception
				MsgBox("The " & CaseLabel & " database cannot be reached: " & ex.Message, MsgBoxStyle.Exclamation, "KHOfficeAddin")
				Return False
			End Try
			If iVersion = DBSchemaVersion Then Return True
			MsgBox("The " & CaseLabel & " database is at version " & iVersion & ", but this add-in needs version " &
				DBSchemaVersion & ".", MsgBoxStyle.Exclamation, "KHOfficeAddin")
			Return False
		End Function

		''' <summary>Runs SQL against the Case database, with aValues as @p0, @p1, ...</summary>
		Friend Shared Function Query(sSql As String, ParamArray aValues() As Object) As DataTable
			Using oConnection As New NpgsqlConnection(ConnectionString)
				oConnection.Open()
				Using oCommand As New NpgsqlCommand(sSql, oConnection)
					For i = 0 To aValues.Length - 1
						oCommand.Parameters.AddWithValue("p" & i, aValues(i))
					Next
					Dim oTable As New DataTable
					Using oReader = oCommand.ExecuteReader()
						oTable.Load(oReader)
					End Using
					Return oTable
				End Using
			End Using
		End Function

		''' <summary>The record of the file with its case; Nothing when the file is not in Case.</summary>
		Private Shared Function FindDocument(sFullName As String) As DataRow
			Dim oTable = Query(DocumentSql & " WHERE d.file_path = @p0", sFullName)
			Return If(oTable.Rows.Count = 0, Nothing, oTable.Rows(0))
		End Function

		''' <summary>The active document, workbook or presentation; Nothing when none is open.</summary>
		Private Function ActiveDocument() As Object
			Try
				If moWordApp IsNot Nothing Then Return moWordApp.ActiveDocument
				If moExcelApp IsNot Nothing Then Return moExcelApp.ActiveWorkbook
				If moPowerPointApp IsNot Nothing Then Return moPowerPointApp.ActivePresentation
			Catch ex As Exception
			End Try
			Return Nothing
		End Function

		Private Function Fail(iCode As Integer, sReason As String) As Integer
			sKHDErrorString = sReason
			Return iCode
		End Function

		''' <summary>
		''' Saves the active document into Case: in place when it is a Case document, else filed under
		''' a unique name in the folder of the case that the user names. With bAsPDF it exports the
		''' document as PDF into its case's folder instead, records the PDF and returns SavedAsPDF,
		''' since the document itself was not stored.
		''' </summary>
		Public Function SaveToCase(bAsPDF As Boolean) As Integer
			Dim oDocument = ActiveDocument()
			If oDocument Is Nothing Then Return Fail(NoDocument, "There is no open document to save.")
			Dim sFullName As String = oDocument.FullName
			Dim oRow = FindDocument(sFullName)
			Dim iRet As Integer
			Dim oCase = If(oRow, AskForCase(iRet))
			If oCase Is Nothing Then Return iRet
			Dim sFolder = Path.Combine(DocumentsFolder, CStr(oCase("reference")))
			Dim sTitle = Path.GetFileNameWithoutExtension(sFullName)

			If bAsPDF Then
				Dim sPdf = UniquePath(sFolder, sTitle, ".pdf")
				If Not HostSave(oDocument, sPdf, True) Then Return SaveFailed
				AddDocument(oCase("case_id"), sPdf)
				Return SavedAsPDF
			ElseIf oRow IsNot Nothing Then
				If Not HostSave(oDocument, Nothing, False) Then Return SaveFailed
				Query("UPDATE documents SET saved_by = @p0, saved_on = now() WHERE id = @p1", Environment.UserName, oRow("id"))
				Return 0
			End If
			Dim sPath = UniquePath(sFolder, sTitle, Path.GetExtension(sFullName))
			If Not HostSave(oDocument, sPath, False) Then Return SaveFailed
			AddDocument(oCase("case_id"), sPath)
			Return 0
		End Function

		''' <summary>
		''' Saves the active Case document as its next version, under that version's file name in the
		''' same folder; the earlier file stays and the record points at the new one.
		''' </summary>
		Public Function SaveAsVersion() As Integer
			Dim oDocument = ActiveDocument()
			If oDocument Is Nothing Then Return Fail(NoDocument, "There is no open document to save.")
			Dim oRow = FindDocument(oDocument.FullName)
			If oRow Is Nothing Then Return Fail(NotInCase, "This document is not in " & CaseLabel & ". Save it to " & CaseLabel & " first.")
			Dim iVersion = CInt(oRow("version")) + 1
			Dim sFile = CStr(oRow("file_path"))
			Dim sPath = UniquePath(Path.GetDirectoryName(sFile), oRow("title") & " v" & iVersion, Path.GetExtension(sFile))
			If Not HostSave(oDocument, sPath, False) Then Return SaveFailed
			Query("UPDATE documents SET version = @p0, file_path = @p1, saved_by = @p2, saved_on = now() WHERE id = @p3",
				iVersion, sPath, Environment.UserName, oRow("id"))
			Return 0
		End Function

		''' <summary>Asks for the reference of the case to file under; Nothing, with the code in iRet, when cancelled or unknown.</summary>
		Private Function AskForCase(ByRef iRet As Integer) As DataRow
			Dim sReference = InputBox("Enter the " & CaseLabel & " reference to file this document under:", "Save to " & CaseLabel).Trim()
			If sReference = "" Then
				iRet = Fail(Cancelled, "Save to " & CaseLabel & " was cancelled.")
				Return Nothing
			End If
			Dim oCases = Query("SELECT id AS case_id, reference FROM cases WHERE reference = @p0", sReference)
			If oCases.Rows.Count > 0 Then Return oCases.Rows(0)
			iRet = Fail(UnknownCase, "There is no " & CaseLabel & " with the reference '" & sReference & "'.")
			Return Nothing
		End Function

		Private Shared Sub AddDocument(iCaseId As Integer, sPath As String)
			Query("INSERT INTO documents (case_id, title, file_path, saved_by, saved_on) VALUES (@p0, @p1, @p2, @p3, now())",
				iCaseId, Path.GetFileNameWithoutExtension(sPath), sPath, Environment.UserName)
		End Sub

		''' <summary>sFolder/sName + sExtension, numbered " (2)", " (3)", ... while that file exists.</summary>
		Private Shared Function UniquePath(sFolder As String, sName As String, sExtension As String) As String
			Dim sPath = Path.Combine(sFolder, sName & sExtension)
			Dim i = 1
			Do While File.Exists(sPath)
				i += 1
				sPath = Path.Combine(sFolder, sName & " (" & i & ")" & sExtension)
			Loop
			Return sPath
		End Function

		''' <summary>The host saves the document: in place when sPath is Nothing, else as sPath (as PDF with bAsPDF).</summary>
		Private Function HostSave(oDocument As Object, sPath As String, bAsPDF As Boolean) As Boolean
			Try
				If sPath Is Nothing Then
					oDocument.Save()
					Return True
				End If
				Directory.CreateDirectory(Path.GetDirectoryName(sPath))
				If TypeOf oDocument Is Word.Document AndAlso bAsPDF Then
					oDocument.ExportAsFixedFormat(sPath, Word.WdExportFormat.wdExportFormatPDF)
				ElseIf TypeOf oDocument Is Word.Document Then
					oDocument.SaveAs2(sPath)
				ElseIf TypeOf oDocument Is Excel.Workbook AndAlso bAsPDF Then
					oDocument.ExportAsFixedFormat(Excel.XlFixedFormatType.xlTypePDF, sPath)
				ElseIf TypeOf oDocument Is Excel.Workbook Then
					oDocument.SaveAs(sPath)
				Else
					oDocument.SaveAs(sPath, If(bAsPDF, PowerPoint.PpSaveAsFileType.ppSaveAsPDF, PowerPoint.PpSaveAsFileType.ppSaveAsDefault))
				End If
				Return True
			Catch ex As Exception
				sKHDErrorString = "The document could not be saved: " & ex.Message
				Return False
			End Try
		End Function

		''' <summary>
		''' Sets the track reference variable of the active Case document in Word (and with
		''' bWithVersion its version) and inserts DOCVARIABLE fields that show them at the cursor.
		''' </summary>
		Public Sub DocumentVersionInfo(bWithVersion As Boolean)
			Dim oDocument = TryCast(ActiveDocument(), Word.Document)
			If oDocument Is Nothing Then Exit Sub
			Dim oRow = FindDocument(oDocument.FullName)
			If oRow Is Nothing Then
				MsgBox("Save this document to " & CaseLabel & " before inserting its track reference.", MsgBoxStyle.Information, "Track Reference")
				Exit Sub
			End If
			SetVariables(oDocument, oRow, True, bWithVersion)
			oDocument.Fields.Add(moWordApp.Selection.Range, Word.WdFieldType.wdFieldDocVariable, TrackRefVariable)
			If bWithVersion Then oDocument.Fields.Add(moWordApp.Selection.Range, Word.WdFieldType.wdFieldDocVariable, VersionVariable)
		End Sub

		''' <summary>Refreshes the Case variables of the active Word document from the database and updates its fields.</summary>
		Public Sub UpdateDocFields()
			Dim oDocument = TryCast(ActiveDocument(), Word.Document)
			If oDocument Is Nothing Then Exit Sub
			Dim oRow = FindDocument(oDocument.FullName)
			If oRow IsNot Nothing Then SetVariables(oDocument, oRow, False, False)
			oDocument.Fields.Update()
		End Sub

		''' <summary>Updates the Case variables that the document has; adds the ones asked for.</summary>
		Private Shared Sub SetVariables(oDocument As Word.Document, oRow As DataRow, bAddTrackRef As Boolean, bAddVersion As Boolean)
			SetVariable(oDocument, TrackRefVariable, TrackRef(oRow), bAddTrackRef)
			SetVariable(oDocument, VersionVariable, CStr(oRow("version")), bAddVersion)
		End Sub

		''' <summary>The track reference of a Case document: its case reference and document number.</summary>
		Private Shared Function TrackRef(oRow As DataRow) As String
			Return oRow("reference") & "/" & oRow("id")
		End Function

		Private Shared Sub SetVariable(oDocument As Word.Document, sName As String, sValue As String, bAdd As Boolean)
			Try
				oDocument.Variables(sName).Value = sValue
			Catch ex As Exception
				If bAdd Then oDocument.Variables.Add(sName, sValue)
			End Try
		End Sub

		''' <summary>Where a Case document is filed: its case, number, title and version.</summary>
		Private Shared Function Describe(oRow As DataRow) As String
			Return CaseLabel & ": " & oRow("reference") & " - " & oRow("case_title") & vbCrLf &
				"Document: " & oRow("id") & " - " & oRow("title") & vbCrLf & "Version: " & oRow("version")
		End Function

		''' <summary>Shows the Case record of the active document, or that it is not in Case.</summary>
		Public Sub ShowDocInfo()
			Dim oDocument = ActiveDocument()
			Dim oRow As DataRow = If(oDocument Is Nothing, Nothing, FindDocument(oDocument.FullName))
			If oRow Is Nothing Then
				MsgBox("This document is not in " & CaseLabel & ".", MsgBoxStyle.Information, "Document Information")
				Exit Sub
			End If
			MsgBox(Describe(oRow) & vbCrLf & "Track reference: " & TrackRef(oRow) & vbCrLf &
				"Saved by: " & oRow("saved_by") & " on " & oRow("saved_on") & vbCrLf & "File: " & oRow("file_path"),
				MsgBoxStyle.Information, "Document Information")
		End Sub

		''' <summary>Looks the active document up in Case by its full path and tells where it is filed.</summary>
		Public Function FindInCase() As FindInCaseReturnCodes
			If moWordApp Is Nothing AndAlso moExcelApp Is Nothing AndAlso moPowerPointApp Is Nothing Then Return FindInCaseReturnCodes.AppNotSupported
			Dim oDocument = ActiveDocument()
			If oDocument Is Nothing Then Return FindInCaseReturnCodes.NoActiveDocument
			Dim oRow = FindDocument(oDocument.FullName)
			If oRow Is Nothing Then Return FindInCaseReturnCodes.NotFoundInCase
			MsgBox("This document is filed in " & CaseLabel & "." & vbCrLf & vbCrLf & Describe(oRow), MsgBoxStyle.Information, "Find in " & CaseLabel)
			Return FindInCaseReturnCodes.Success
		End Function
	End Class
End Namespace
