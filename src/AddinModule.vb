' Links the Office host to a single KHCaseDocs.CaseDoc and to KHDocumentSelector, driven by ribbon
' buttons. At startup one CaseDoc is created and given typed host references, and at shutdown it
' is released. Each ribbon handler calls a public method. Every CaseDoc-backed method first checks
' CaseDoc.IsDBCompatible and then that moCaseDoc exists, and quietly returns if either fails. The
' open-from-Case handlers find a parent window handle for the host, ask the document selector for
' a file path, and open that path in the host.
Imports Microsoft.Office.Interop
Imports AddinExpress.MSO
Imports System.Runtime.InteropServices

Partial Public Class AddinModule

    ''' <summary>
    ''' Created in AddinStartupComplete and set to Nothing in AddinBeginShutdown. It stays Nothing
    ''' if the constructor throws, which is why every public method tests it before use.
    ''' </summary>
    Private moCaseDoc As KHCaseDocs.CaseDoc

	''' <summary>
	''' Runs when the assembly is registered for COM and passes the registered type to the base
	''' module's registration routine; AddinUnregister below mirrors it on unregistration.
	''' </summary>
	<ComRegisterFunction()> Public Shared Sub AddinRegister(ByVal t As System.Type)
		AddinExpress.MSO.ADXAddinModule.ADXRegister(t)
	End Sub

	<ComUnregisterFunction()> Public Shared Sub AddinUnregister(ByVal t As System.Type)
		AddinExpress.MSO.ADXAddinModule.ADXUnregister(t)
	End Sub

	Public Overrides Sub UninstallControls()
		MyBase.UninstallControls
		'Add your finalization code here
	End Sub
	''' <summary>
	''' Creates the container on first request, so callers never receive Nothing.
	''' </summary>
	Public Overrides Function GetContainer() As System.ComponentModel.IContainer
		If components Is Nothing Then components = New System.ComponentModel.Container()
		Return components
	End Function

    ''' <summary>
    ''' Shadows the base property. TryCast returns Nothing when the current instance is not this
    ''' AddinModule class, rather than throwing.
    ''' </summary>
    Public Shared Shadows ReadOnly Property CurrentInstance() As AddinModule
        Get
            Return TryCast(AddinExpress.MSO.ADXAddinModule.CurrentInstance, AddinModule)
        End Get
    End Property

    ''' <summary>
    ''' ExcelApp, WordApp and PowerPointApp each TryCast the same host object, so the ones that do
    ''' not match the running host return Nothing.
    ''' </summary>
    Public ReadOnly Property ExcelApp As Microsoft.Office.Interop.Excel.Application
        Get
            Return TryCast(Me.HostApplication, Microsoft.Office.Interop.Excel.Application)
        End Get
    End Property

    Public ReadOnly Property WordApp As Microsoft.Office.Interop.Word.Application
        Get
            Return TryCast(Me.HostApplication, Microsoft.Office.Interop.Word.Application)
        End Get
    End Property

    Public ReadOnly Property PowerPointApp As Microsoft.Office.Interop.PowerPoint.Application
        Get
            Return TryCast(Me.HostApplication, Microsoft.Office.Interop.PowerPoint.Application)
        End Get
    End Property

    ''' <summary>
    ''' Both steps swallow errors so that shutdown always reaches the end. Dropping the reference
    ''' before GC.Collect lets the CaseDoc and the host objects it holds be collected while the host
    ''' is still closing.
    ''' </summary>
    Private Sub AddinModule_AddinBeginShutdown(sender As Object, e As System.EventArgs) Handles Me.AddinBeginShutdown
        'Add your Add-in finalization code here
        Try
            moCaseDoc = Nothing
        Catch
        End Try
        Try
            GC.Collect()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Each step has its own Try, so a failure in one assignment still lets the others run. The two
    ''' host properties that do not match the running application assign Nothing.
    ''' </summary>
    Private Sub AddinModule_AddinStartupComplete(sender As Object, e As System.EventArgs) Handles Me.AddinStartupComplete
        'Put your add-in initialization code here
        Try
            moCaseDoc = New KHCaseDocs.CaseDoc
        Catch ex As Exception
            MsgBox(ex.ToString & " - " & ex.Message)
        End Try

        Try
            moCaseDoc.moWordApp = WordApp
        Catch ex As Exception
            MsgBox(ex.ToString & " - " & ex.Message)
        End Try

        Try
            moCaseDoc.moExcelApp = ExcelApp
        Catch ex As Exception
            MsgBox(ex.ToString & " - " & ex.Message)
        End Try

        Try
            moCaseDoc.moPowerPointApp = PowerPointApp
        Catch ex As Exception
            MsgBox(ex.ToString & " - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks only database compatibility, not moCaseDoc, because the dialog needs just the host
    ''' object and this assembly's product name and version.
    ''' </summary>
    Public Sub About()
        If Not (KHCaseDocs.CaseDoc.IsDBCompatible) Then Exit Sub
        Dim oAbout As KHCaseDocs.fAbout
        oAbout = New KHCaseDocs.fAbout(HostApplication,
            My.Application.Info.ProductName, My.Application.Info.Version.ToString)
        oAbout.ShowDialog()
        oAbout = Nothing

    End Sub

    ''' <summary>
    ''' Differs from InsertTrackRefAndVersion only in the flag passed to DocumentVersionInfo.
    ''' UpdateDocFields runs afterwards so the document's fields are refreshed after the insertion.
    ''' </summary>
    Public Sub InsertTrackRef()
        If Not (KHCaseDocs.CaseDoc.IsDBCompatible) Then Exit Sub
        ' Starts as True so that if the test itself throws, the method exits instead of calling
        ' into CaseDoc. The same pattern is repeated in every method below.
        Dim bNullMoCaseDoc As Boolean = True
        Try
            bNullMoCaseDoc = moCaseDoc Is Nothing
        Catch ex As Exception
        End Try
        If bNullMoCaseDoc Then Exit Sub
        moCaseDoc.DocumentVersionInfo(False)
        moCaseDoc.UpdateDocFields()
    End Sub

    Public Sub InsertTrackRefAndVersion()
        If Not (KHCaseDocs.CaseDoc.IsDBCompatible) Then Exit Sub
        Dim bNullMoCaseDoc As Boolean = True
        Try
            bNullMoCaseDoc = moCaseDoc Is Nothing
        Catch ex As Exception
        End Try
        If bNullMoCaseDoc Then Exit Sub
        moCaseDoc.DocumentVersionInfo(True)
        moCaseDoc.UpdateDocFields()

    End Sub

    ''' <summary>
    ''' Also called by btnWordSaveToCase_OnClick after a successful save, not only from its own
    ''' button.
    ''' </summary>
    Public Sub UpdateDocFields()
        If Not (KHCaseDocs.CaseDoc.IsDBCompatible) Then Exit Sub
        Dim bNullMoCaseDoc As Boolean = True
        Try
            bNullMoCaseDoc = moCaseDoc Is Nothing
        Catch ex As Exception
        End Try
        If bNullMoCaseDoc Then Exit Sub
        moCaseDoc.UpdateDocFields()
    End Sub

    Public Sub ShowDocInfo()
        If Not (KHCaseDocs.CaseDoc.IsDBCompatible) Then Exit Sub
        Dim bNullMoCaseDoc As Boolean = True
        Try
            bNullMoCaseDoc = moCaseDoc Is Nothing
        Catch ex As Exception
        End Try
        If bNullMoCaseDoc Then Exit Sub
        moCaseDoc.ShowDocInfo()
    End Sub

    ''' <summary>
    ''' Returns 0 on success and -1 when the database is not compatible or there is no CaseDoc.
    ''' Otherwise it returns the SaveToCase code, including SavedAsPDF (-3999).
    ''' </summary>
    Public Function SaveDocument() As Integer
        If Not (KHCaseDocs.CaseDoc.IsDBCompatible) Then Return -1
        Dim bNullMoCaseDoc As Boolean = True
        Try
            bNullMoCaseDoc = moCaseDoc Is Nothing
        Catch ex As Exception
        End Try
        If bNullMoCaseDoc Then Return -1
        ' Same call as SaveToCase(False), with identical message handling; any non-zero code is
        ' returned to the caller unchanged.
        Dim lRet = moCaseDoc.SaveToCase(False)
        If lRet = 0 Then
            Return 0
        Else
            If lRet = KHCaseDocs.CaseDoc.SavedAsPDF Then
                'The document was not saved in Case because it was exported as PDF
            Else
                Dim sMsgStr As String = "Error saving document to Case. Save To Result: " & lRet.ToString
                ' The error text is cleared after it is shown so that a later failure does not
                ' repeat stale text.
                If moCaseDoc.sKHDErrorString <> "" Then
                    sMsgStr = sMsgStr & vbCrLf & vbCrLf & moCaseDoc.sKHDErrorString
                    moCaseDoc.sKHDErrorString = ""
                End If
                MsgBox(sMsgStr)
            End If
            Return lRet
        End If
    End Function
    ''' <summary>
    ''' Traced: a result of 5 shows "Error saving document to Case. Save To Result: 5", plus any
    ''' sKHDErrorString, and returns 5. A result of -3999 shows nothing and returns -3999. A result
    ''' of 0 returns 0 silently.
    ''' </summary>
    Public Function SaveToCase(bAsPDF As Boolean) As Integer
        If Not (KHCaseDocs.CaseDoc.IsDBCompatible) Then Return -1
        Dim bNullMoCaseDoc As Boolean = True
        Try
            bNullMoCaseDoc = moCaseDoc Is Nothing
        Catch ex As Exception
        End Try
        If bNullMoCaseDoc Then Return -1
        Dim lRet = moCaseDoc.SaveToCase(bAsPDF)
        If lRet = 0 Then
            Return 0
        Else
            ' SavedAsPDF (-3999) means the document was exported as PDF and not stored in Case. No message is
            ' shown, but the code is still returned, so callers that test for 0 treat it as not
            ' saved.
            If lRet = KHCaseDocs.CaseDoc.SavedAsPDF Then
                'The document was not saved in Case because it was exported as PDF
            Else
                Dim sMsgStr As String = "Error saving document to Case. Save To Result: " & lRet.ToString
                If moCaseDoc.sKHDErrorString <> "" Then
                    sMsgStr = sMsgStr & vbCrLf & vbCrLf & moCaseDoc.sKHDErrorString
                    moCaseDoc.sKHDErrorString = ""
                End If
                MsgBox(sMsgStr)
            End If
            Return lRet
        End If
    End Function
    Public Sub FindInCase()
        If Not (KHCaseDocs.CaseDoc.IsDBCompatible) Then Exit Sub
        Dim bNullMoCaseDoc As Boolean = True
        Try
            bNullMoCaseDoc = moCaseDoc Is Nothing
        Catch ex As Exception
        End Try
        If bNullMoCaseDoc Then Exit Sub
        ' Success is silent. An unlisted code falls to Case Else, where ToString gives the enum
        ' member name, or the bare number if the value has no named member.
        Dim lRet As KHCaseDocs.CaseDoc.FindInCaseReturnCodes
        lRet = moCaseDoc.FindInCase()
        Select Case lRet
            Case KHCaseDocs.CaseDoc.FindInCaseReturnCodes.NotFoundInCase
                MsgBox("This document does not appear to exist in Case. You can try to find this document by Searching in Case", MsgBoxStyle.Information, "Cannot find document")
            Case KHCaseDocs.CaseDoc.FindInCaseReturnCodes.AppNotSupported
                MsgBox("This application does not support Find in Case", MsgBoxStyle.Information, "Cannot find document")
            Case KHCaseDocs.CaseDoc.FindInCaseReturnCodes.Success
            Case Else
                MsgBox("Error: " & lRet.ToString, MsgBoxStyle.Information, "Cannot find document")
        End Select
    End Sub

    Public Sub SaveAsVersion()
        If Not (KHCaseDocs.CaseDoc.IsDBCompatible) Then Exit Sub
        Dim lRet As Integer
        Dim bNullMoCaseDoc As Boolean = True
        Try
            bNullMoCaseDoc = moCaseDoc Is Nothing
        Catch ex As Exception
        End Try
        If bNullMoCaseDoc Then Exit Sub
        ' The result is compared with 0 only, and no extra error text from CaseDoc is added to the
        ' message.
        lRet = moCaseDoc.SaveAsVersion()
        ' Any non-zero result is reported. There is no special case for SavedAsPDF here.
        If lRet <> 0 Then
            MsgBox("Error saving document to Case. Save To Result: " & lRet.ToString)
        End If
    End Sub

    ''' <summary>
    ''' One handler serves the Word button and the shared Excel/PowerPoint button. The return code
    ''' is ignored because SaveDocument has already shown any message.
    ''' </summary>
    Private Sub btnWordSave_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles btnWordSave.OnClick, btnExcelPowerpointSave.OnClick
        SaveDocument()
    End Sub
    Private Sub btnWordSaveToCase_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles btnWordSaveToCase.OnClick
        Dim lRet As Integer = 0
        ' Fields are refreshed only when the result is exactly 0, so -1, SavedAsPDF and error
        ' codes skip the refresh. Exceptions from the refresh are swallowed so that a completed
        ' save is not followed by an error.
        lRet = SaveToCase(bAsPDF:=False)
        If lRet = 0 Then
            Try
                UpdateDocFields()
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub btnWordSaveAsPDF_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles btnWordSaveAsPDF.OnClick, btnExcelSaveAsPDF.OnClick
        ' The result is dropped. Any failure other than SavedAsPDF has already been shown inside
        ' SaveToCase.
        SaveToCase(True)
    End Sub
	Private Sub btnWordAbout_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles btnWordAbout.OnClick
		About
	End Sub

	Private Sub btnWordFindInCase_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles btnWordFindInCase.OnClick
		FindInCase
	End Sub

	Private Sub btnWordInsertTrackRef_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles btnWordInsertTrackRef.OnClick
		InsertTrackRef
	End Sub

	Private Sub btnWordInsertTrackRefAndVersion_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles btnWordInsertTrackRefAndVersion.OnClick
		InsertTrackRefAndVersion
	End Sub

	Private Sub btnWordUpdateDocFields_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles btnWordUpdateDocFields.OnClick
		UpdateDocFields
	End Sub

	Private Sub btnWordDocInfo_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles btnWordDocInfo.OnClick
		ShowDocInfo
	End Sub

	Private Sub btnExcelSaveToCase_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles btnExcelSaveToCase.OnClick
		' Unlike the Word save-to-Case button, no field refresh follows a successful save here.
		SaveToCase(False)
	End Sub

	Private Sub btnExcelAbout_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles btnExcelAbout.OnClick
		About
	End Sub

	Private Sub btnExcelFindInCase_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles btnExcelFindInCase.OnClick
		FindInCase
	End Sub

	Private Sub btnWordOpenFromCase_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles btnWordOpenFromCase.OnClick
		' Calls the Word routine without a host type check, unlike btnOpenFromCase_OnClick.
		OpenWordDocumentFromCase(HostApplication)
	End Sub

	Private Sub btnOpenFromCase_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl) Handles btnOpenFromCase.OnClick
		' The first branch whose TypeOf test matches runs. Errors from the selector or from
		' opening the file are shown by the Open methods.
		Select Case True
			Case TypeOf HostApplication Is Word.Application
				Try
					OpenWordDocumentFromCase(HostApplication)
				Catch ex As Exception
				End Try
			Case TypeOf HostApplication Is Excel.Application
				Try
					OpenExcelDocumentFromCase(HostApplication)
				Catch ex As Exception
				End Try
			Case TypeOf HostApplication Is PowerPoint.Application
				Try
					OpenPowerpointDocumentFromCase(HostApplication)
				Catch ex As Exception
				End Try
		End Select

	End Sub

	''' <summary>
	''' Looks for a process named winword whose Id equals this process's Id, so the handle is set
	''' only when running inside Word. Otherwise it stays IntPtr.Zero and is passed to the selector
	''' as such.
	''' </summary>
	Private Sub OpenWordDocumentFromCase(ByVal HostApplication As Object)
		' if the open link does not open in Word we could fix it by 
		' opening this form from this screen instead of through a global variable started here https://serverfault.com/questions/71045/automatically-choosing-the-window-that-popups-up-using-windows-3d-keys-aka-win

		Dim currentProcessWindow As IntPtr = IntPtr.Zero

		Dim processes As Process() = Process.GetProcessesByName("winword")

		For Each proc In processes
			If proc.SessionId = Process.GetCurrentProcess().SessionId AndAlso proc.Id = Process.GetCurrentProcess().Id Then
				currentProcessWindow = proc.MainWindowHandle
			End If
		Next

		Dim lFilePath As String = String.Empty
		Try
			lFilePath = KHDocumentSelector.DocumentSelector.SelectDocument(currentProcessWindow, KHDocumentSelector.DocumentSelector.DocumentType.WordDocument)


			' An empty or Nothing path from the selector opens nothing and shows no message.
			If Not String.IsNullOrEmpty(lFilePath) Then

				TryCast(Me.HostApplication, Word.Application).Documents.Open(FileName:=lFilePath)

			End If

		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Cannot open document")
		End Try

	End Sub

	Private Sub OpenExcelDocumentFromCase(ByVal HostApplication As Object)

		Dim processWindow As IntPtr = IntPtr.Zero

		Try
			' Excel exposes its window handle directly, so no process scan is needed. If the cast
			' or the call fails, the handle stays IntPtr.Zero.
			processWindow = CType(TryCast(HostApplication, Excel.Application).Hwnd, IntPtr)
		Catch ex As Exception
		End Try

		Dim lFilePath As String = String.Empty

		Try
			lFilePath = KHDocumentSelector.DocumentSelector.SelectDocument(processWindow, KHDocumentSelector.DocumentSelector.DocumentType.ExcelWorkbook)
			If Not String.IsNullOrEmpty(lFilePath) Then
				TryCast(Me.HostApplication, Excel.Application).Workbooks.Open(lFilePath)
			End If
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Cannot open document")
		End Try

	End Sub

	Private Sub OpenPowerpointDocumentFromCase(ByVal HostApplication As Object)

		Dim currentProcessWindow As IntPtr = IntPtr.Zero

		' Same lookup as the Word routine, using the powerpnt process name, so the handle is found
		' only inside PowerPoint.
		Dim processes As Process() = Process.GetProcessesByName("powerpnt")

		For Each proc In processes
			If proc.SessionId = Process.GetCurrentProcess().SessionId AndAlso proc.Id = Process.GetCurrentProcess().Id Then
				currentProcessWindow = proc.MainWindowHandle
			End If
		Next

		Dim lFilePath As String = String.Empty
		Try
			lFilePath = KHDocumentSelector.DocumentSelector.SelectDocument(currentProcessWindow, KHDocumentSelector.DocumentSelector.DocumentType.PowerPointPresentation)

			If Not String.IsNullOrEmpty(lFilePath) Then

				TryCast(Me.HostApplication, PowerPoint.Application).Presentations.Open(lFilePath)

			End If
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Cannot open document")
		End Try

	End Sub

	''' <summary>
	''' Serves both Excel and PowerPoint hosts and does nothing under Word. Unlike
	''' btnOpenFromCase_OnClick, exceptions raised outside the Open methods' own Try blocks are not
	''' caught here.
	''' </summary>
	Private Sub btnExcelOpenFromCase_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles btnExcelOpenFromCase.OnClick
		Select Case True
			Case TypeOf HostApplication Is Excel.Application
				OpenExcelDocumentFromCase(HostApplication)
			Case TypeOf HostApplication Is PowerPoint.Application
				OpenPowerpointDocumentFromCase(HostApplication)
		End Select
	End Sub
End Class
