' OfficeHost: the start of the add-in, a stand-in that does Office's and regasm's part and no more.
'   OfficeHost register|unregister <KHOfficeAddin.dll>
'   OfficeHost word|excel|powerpoint [file] [control or public method ...]
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports AddinExpress.MSO
Imports Microsoft.Office.Interop

''' <summary>An Office application with the add-ins registered for it loaded and connected.</summary>
Public Class Host
	Public ReadOnly Application As Object
	Public ReadOnly Addins As New List(Of ADXAddinModule)
	Private ReadOnly mFiles As Object
	Private ReadOnly mRibbon As ADXRibbons

	Public Sub New(sApplication As String, Optional sFile As String = Nothing)
		Dim eApp As ADXOfficeHostApp
		Select Case sApplication.ToLower()
			Case "word"
				Application = New Word.Application : eApp = ADXOfficeHostApp.Word : mRibbon = ADXRibbons.WordDocument
				mFiles = Application.Documents
			Case "excel"
				Application = New Excel.Application : eApp = ADXOfficeHostApp.Excel : mRibbon = ADXRibbons.ExcelWorkbook
				mFiles = Application.Workbooks
			Case "powerpoint"
				Application = New PowerPoint.Application : eApp = ADXOfficeHostApp.PowerPoint : mRibbon = ADXRibbons.PowerPointPresentation
				mFiles = Application.Presentations
			Case Else
				Throw New ArgumentException("Not an Office application: " & sApplication)
		End Select
		If sFile IsNot Nothing Then mFiles.Open(sFile)

		' Only the current user's key is read and every subkey is loaded whatever its
		' LoadBehavior, unlike Office, which also reads the machine-wide key and honours
		' LoadBehavior. The module is found by its Path value, not through COM.
		Using oAddins = Registry.CurrentUser.OpenSubKey(ADXAddinModule.AddinsKey(eApp))
			For Each sProgId In If(oAddins?.GetSubKeyNames(), {})
				Dim sPath = CStr(oAddins.OpenSubKey(sProgId).GetValue("Path"))
				Dim oType = Assembly.LoadFrom(sPath).GetTypes().First(
					Function(t) t.IsDefined(GetType(ProgIdAttribute), False) AndAlso String.Equals(ADXAddinModule.ProgId(t), sProgId, StringComparison.OrdinalIgnoreCase))
				Dim oModule = CType(Activator.CreateInstance(oType), ADXAddinModule)
				oModule.Connect(Application)
				Addins.Add(oModule)
			Next
		End Using
	End Sub

	''' <summary>The active document, workbook or presentation.</summary>
	Public ReadOnly Property ActiveDocument As Object
		Get
			Return mFiles.Active
		End Get
	End Property

	''' <summary>
	''' Clicks the control shown on this application's ribbon whose caption or Id is sName; a name
	''' that is no control calls that public method of the running add-in module.
	''' </summary>
	Public Sub Click(sName As String)
		For Each oModule In Addins
			Dim oControl = oModule.RibbonControls(mRibbon).FirstOrDefault(Function(c) c.Caption = sName OrElse c.Id = sName)
			If oControl IsNot Nothing Then
				oControl.Click()
				Return
			End If
		Next
		Dim oMethod = ADXAddinModule.CurrentInstance?.GetType().GetMethod(sName, Type.EmptyTypes)
		If oMethod Is Nothing Then Throw New ArgumentException("No control or public method named " & sName)
		oMethod.Invoke(ADXAddinModule.CurrentInstance, Nothing)
	End Sub

	Public Sub Shutdown()
		For Each oModule In Addins
			oModule.Disconnect()
		Next
	End Sub

	''' <summary>As regasm does: calls the assembly's ComRegisterFunction (or ComUnregisterFunction) methods.</summary>
	Public Shared Sub Register(sAssembly As String, bRegister As Boolean)
		' Only the marked methods are run, unlike regasm, which also writes the COM registration
		' of the assembly's visible classes.
		Dim oAttribute = If(bRegister, GetType(ComRegisterFunctionAttribute), GetType(ComUnregisterFunctionAttribute))
		For Each oType In Assembly.LoadFrom(sAssembly).GetTypes()
			For Each oMethod In oType.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
				If oMethod.IsDefined(oAttribute, False) Then oMethod.Invoke(Nothing, {oType})
			Next
		Next
	End Sub
End Class

Module Program
	<STAThread>
	Function Main(args As String()) As Integer
		If args.Length = 0 Then
			Console.Error.WriteLine("OfficeHost register|unregister <KHOfficeAddin.dll>" & vbLf &
				"OfficeHost word|excel|powerpoint [file] [control or public method ...]")
			Return 2
		End If
		If args(0) = "register" OrElse args(0) = "unregister" Then
			Host.Register(Path.GetFullPath(args(1)), args(0) = "register")
			Console.WriteLine(args(0) & "ed " & args(1))
			Return 0
		End If
		Dim iFirst = If(args.Length > 1 AndAlso File.Exists(args(1)), 2, 1)
		Dim oHost As New Host(args(0), If(iFirst = 2, args(1), Nothing))
		Console.WriteLine(oHost.Addins.Count & " add-in(s) loaded in " & oHost.Application.Name)
		For Each sName In args.Skip(iFirst)
			Console.WriteLine("Click: " & sName)
			oHost.Click(sName)
		Next
		Dim oDocument = oHost.ActiveDocument
		Console.WriteLine("Active document: " & If(oDocument Is Nothing, "(none)", oDocument.FullName))
		If TypeOf oDocument Is Word.Document Then
			For Each oVariable As Word.Variable In oDocument.Variables
				Console.WriteLine("Variable " & oVariable.Name & " = " & oVariable.Value)
			Next
			For Each oField As Word.Field In oDocument.Fields
				Console.WriteLine("Field {" & oField.Code.Text.Trim() & "} = " & oField.Result.Text)
			Next
		End If
		oHost.Shutdown()
		Return 0
	End Function
End Module
