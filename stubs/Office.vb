' Stand-in for Office's Word, Excel and PowerPoint interop (Office is a host program): only the
' members that the add-in calls, and what OfficeHost shows. Documents are files on disk: opening
' reads the file, saving writes it, and a PDF export writes a minimal one-page PDF that names the
' document (no rendering).
Imports System.Text

Namespace Microsoft.Office.Interop

	''' <summary>A Word document, Excel workbook or PowerPoint presentation: a file on disk.</summary>
	Public MustInherit Class OfficeFile
		Private ReadOnly mContent As Byte()
		Public Property FullName As String

		Protected Sub New(sFileName As String)
			FullName = IO.Path.GetFullPath(sFileName)
			mContent = IO.File.ReadAllBytes(FullName)
		End Sub

		Public ReadOnly Property Name As String
			Get
				Return IO.Path.GetFileName(FullName)
			End Get
		End Property

		''' <summary>
		''' Writes back the bytes read when the file was opened, so nothing done to the document
		''' afterwards reaches the disk, unlike Office, which writes the document's current content.
		''' </summary>
		Public Sub Save()
			IO.File.WriteAllBytes(FullName, mContent)
		End Sub

		Protected Sub SaveCopy(sFileName As String)
			FullName = IO.Path.GetFullPath(sFileName)
			Save()
		End Sub

		Protected Sub WritePdf(sFileName As String)
			Dim sText = Name.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
			Dim sStream = "BT /F1 14 Tf 72 770 Td (" & sText & ") Tj ET"
			Dim aObjects = {"<</Type/Catalog/Pages 2 0 R>>", "<</Type/Pages/Kids[3 0 R]/Count 1>>",
				"<</Type/Page/Parent 2 0 R/MediaBox[0 0 595 842]/Contents 4 0 R/Resources<</Font<</F1 5 0 R>>>>>>",
				"<</Length " & Encoding.UTF8.GetByteCount(sStream) & ">>stream" & vbLf & sStream & vbLf & "endstream",
				"<</Type/Font/Subtype/Type1/BaseFont/Helvetica>>"}
			Dim oPdf As New StringBuilder("%PDF-1.4" & vbLf)
			Dim oXref As New StringBuilder("0000000000 65535 f " & vbLf)
			For i = 0 To aObjects.Length - 1
				oXref.Append(Encoding.UTF8.GetByteCount(oPdf.ToString()).ToString("D10") & " 00000 n " & vbLf)
				oPdf.Append(i + 1 & " 0 obj" & vbLf & aObjects(i) & vbLf & "endobj" & vbLf)
			Next
			Dim iXref = Encoding.UTF8.GetByteCount(oPdf.ToString())
			oPdf.Append("xref" & vbLf & "0 " & aObjects.Length + 1 & vbLf & oXref.ToString())
			oPdf.Append("trailer<</Size " & aObjects.Length + 1 & "/Root 1 0 R>>" & vbLf & "startxref" & vbLf & iXref & vbLf & "%%EOF" & vbLf)
			IO.File.WriteAllText(sFileName, oPdf.ToString())
		End Sub
	End Class

	''' <summary>Documents, Workbooks, Presentations: Open makes the file the active one.</summary>
	Public Class OfficeFiles(Of T As OfficeFile)
		Public Property Active As T

		Public Function Open(FileName As String) As T
			Try
				Active = CType(Activator.CreateInstance(GetType(T), FileName), T)
			Catch ex As System.Reflection.TargetInvocationException
				Throw ex.InnerException
			End Try
			Return Active
		End Function
	End Class
End Namespace

Namespace Microsoft.Office.Interop.Word

	Public Enum WdExportFormat
		wdExportFormatPDF = 17
	End Enum

	Public Enum WdFieldType
		wdFieldDocVariable = 64
	End Enum

	Public Class Application
		Public ReadOnly Property Name As String = "Microsoft Word"
		Public ReadOnly Property Documents As New OfficeFiles(Of Document)
		Public ReadOnly Property Selection As New Selection

		Public ReadOnly Property ActiveDocument As Document
			Get
				Return Documents.Active
			End Get
		End Property
	End Class

	Public Class Document
		Inherits OfficeFile
		Public ReadOnly Property Variables As New Variables
		Public ReadOnly Property Fields As New Fields

		Public Sub New(FileName As String)
			MyBase.New(FileName)
			Fields.Document = Me
		End Sub

		Public Sub SaveAs2(FileName As String)
			SaveCopy(FileName)
		End Sub

		''' <summary>
		''' ExportFormat is ignored and every value gives a PDF, unlike Word, which can also export
		''' XPS.
		''' </summary>
		Public Sub ExportAsFixedFormat(OutputFileName As String, ExportFormat As WdExportFormat)
			WritePdf(OutputFileName)
		End Sub
	End Class

	Public Class Variable
		Public Property Name As String
		Public Property Value As String
	End Class

	''' <summary>Variables("name") fails for a variable that the document doesn't have.</summary>
	Public Class Variables
		Inherits ObjectModel.KeyedCollection(Of String, Variable)

		Public Overloads Function Add(Name As String, Value As String) As Variable
			Add(New Variable With {.Name = Name, .Value = Value})
			Return Me(Name)
		End Function

		Protected Overrides Function GetKeyForItem(oVariable As Variable) As String
			Return oVariable.Name
		End Function
	End Class

	Public Class Range
		Public Property Text As String
	End Class

	Public Class Selection
		Public ReadOnly Property Range As New Range
	End Class

	Public Class Field
		Friend Document As Document
		Public ReadOnly Property Code As New Range
		Public ReadOnly Property Result As New Range

		''' <summary>Only DOCVARIABLE fields are evaluated: the result is the variable's value.</summary>
		Public Sub Update()
			Dim sName = Code.Text.Trim().Split(" "c).Last()
			Result.Text = If(Document.Variables.Contains(sName), Document.Variables(sName).Value, "Error! No document variable supplied.")
		End Sub
	End Class

	Public Class Fields
		Inherits List(Of Field)
		Friend Document As Document

		''' <summary>
		''' Range and Type are ignored. The field is always DOCVARIABLE and is not placed in the
		''' text at Range, unlike Word, which inserts a field of the given type there.
		''' </summary>
		Public Overloads Function Add(Range As Range, Type As WdFieldType, Text As String) As Field
			Dim oField As New Field With {.Document = Document}
			oField.Code.Text = " DOCVARIABLE " & Text & " "
			Add(oField)
			oField.Update()
			Return oField
		End Function

		Public Sub Update()
			ForEach(Sub(oField) oField.Update())
		End Sub
	End Class
End Namespace

Namespace Microsoft.Office.Interop.Excel

	Public Enum XlFixedFormatType
		xlTypePDF = 0
	End Enum

	Public Class Application
		Public ReadOnly Property Name As String = "Microsoft Excel"
		''' <summary>
		''' Hwnd is always 0 in this stub, unlike Excel, where it is the handle of Excel's main
		''' window.
		''' </summary>
		Public ReadOnly Property Hwnd As Integer
		Public ReadOnly Property Workbooks As New OfficeFiles(Of Workbook)

		Public ReadOnly Property ActiveWorkbook As Workbook
			Get
				Return Workbooks.Active
			End Get
		End Property
	End Class

	Public Class Workbook
		Inherits OfficeFile

		Public Sub New(FileName As String)
			MyBase.New(FileName)
		End Sub

		Public Sub SaveAs(Filename As String)
			SaveCopy(Filename)
		End Sub

		Public Sub ExportAsFixedFormat(Type As XlFixedFormatType, Filename As String)
			WritePdf(Filename)
		End Sub
	End Class
End Namespace

Namespace Microsoft.Office.Interop.PowerPoint

	Public Enum PpSaveAsFileType
		ppSaveAsDefault = 11
		ppSaveAsPDF = 32
	End Enum

	Public Class Application
		Public ReadOnly Property Name As String = "Microsoft PowerPoint"
		Public ReadOnly Property Presentations As New OfficeFiles(Of Presentation)

		Public ReadOnly Property ActivePresentation As Presentation
			Get
				Return Presentations.Active
			End Get
		End Property
	End Class

	Public Class Presentation
		Inherits OfficeFile

		Public Sub New(FileName As String)
			MyBase.New(FileName)
		End Sub

		Public Sub SaveAs(FileName As String, FileFormat As PpSaveAsFileType)
			If FileFormat = PpSaveAsFileType.ppSaveAsPDF Then WritePdf(FileName) Else SaveCopy(FileName)
		End Sub
	End Class
End Namespace
