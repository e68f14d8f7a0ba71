Imports AddinExpress.MSO
Imports KHOfficeAddin.KHWPFMatSearch

''' <summary>
''' Checks how the add-in starts in a host. It tests that registration decides whether the host
''' loads the module, that ribbon captions follow CaseLabel, what About shows, and that schema
''' version 2 stops entry points before anything is filed.
''' </summary>
Public Class StartTests
	Inherits AddinTest

	<Fact>
	Public Sub RegistrationLetsTheHostLoadTheModuleAndUnregistrationStopsIt()
		Start("powerpoint")
		Assert.IsType(Of AddinModule)(Assert.Single(moHost.Addins))
		Assert.Same(moHost.Addins(0), AddinModule.CurrentInstance)
		' The host is shut down before unregistering so the next Start loads against the new
		' registration. Finally registers again for the later tests, which run one at a time.
		moHost.Shutdown()
		Host.Register(GetType(AddinModule).Assembly.Location, False)
		Try
			Start("word")
			Assert.Empty(moHost.Addins)
		Finally
			Host.Register(GetType(AddinModule).Assembly.Location, True)
		End Try
	End Sub

	<Fact>
	Public Sub CaptionsCarryTheCaseLabel()
		' CaseLabel is shared state, so Finally sets it back for the other tests.
		CaseLabel = "Matter"
		Try
			Start("excel")
			Dim aCaptions = moHost.Addins(0).RibbonControls(ADXRibbons.ExcelWorkbook).Select(Function(c) c.Caption).ToList()
			Assert.Contains("Save to Matter", aCaptions)
			Assert.Contains("Find in Matter", aCaptions)
			Assert.Contains("Open From Matter", aCaptions)
			Assert.DoesNotContain("Save to Case", aCaptions)
		Finally
			CaseLabel = "Case"
		End Try
	End Sub

	<Fact>
	Public Sub AboutShowsTheProductNameVersionAndHost()
		Start("excel")
		Dim sAbout = Assert.Single(Dialogs(Sub() moHost.Click("About this Addin")))
		Assert.Contains("KHOfficeAddin", sAbout)
		Assert.Contains("Version " & GetType(AddinModule).Assembly.GetName().Version.ToString(), sAbout)
		Assert.Contains("Microsoft Excel", sAbout)
	End Sub

	<Fact>
	Public Sub AnotherSchemaVersionMakesEntryPointsExit()
		Start("word", "Draft.docx")
		Sql("UPDATE schema_version SET version = 2")
		Try
			Dim iRet As Integer
			' Only one dialog appears, the version message, so the case prompt is never reached
			' and SaveToCase returns -1.
			Dim sShown = Assert.Single(Dialogs(Sub() iRet = AddinModule.CurrentInstance.SaveToCase(False), msCase))
			Assert.Contains("version 2", sShown)
			Assert.Equal(-1, iRet)
			Assert.Contains("version 2", Assert.Single(Dialogs(Sub() moHost.Click("Save"), msCase)))
		Finally
			Sql("UPDATE schema_version SET version = 1")
		End Try
		Assert.Equal(0L, DocumentCount())
	End Sub
End Class
