<System.Runtime.InteropServices.ProgId("KHOfficeAddin.AddinModule"), System.Runtime.InteropServices.Guid("091DBB8B-54FB-458D-A6CF-34D5B57863E3")> _
Partial Public Class AddinModule
	Inherits AddinExpress.MSO.ADXAddinModule

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()
		System.Windows.Forms.Application.EnableVisualStyles
		'This call is required by the Component Designer
		InitializeComponent()

		btnWordSaveToCase.Caption = btnWordSaveToCase.Caption.Replace("Case", KHWPFMatSearch.Globals.CaseLabel)
		btnWordFindInCase.Caption = btnWordFindInCase.Caption.Replace("Case", KHWPFMatSearch.Globals.CaseLabel)
		btnWordOpenFromCase.Caption = btnWordOpenFromCase.Caption.Replace("Case", KHWPFMatSearch.Globals.CaseLabel)

		btnExcelSaveToCase.Caption = btnExcelSaveToCase.Caption.Replace("Case", KHWPFMatSearch.Globals.CaseLabel)
		btnExcelFindInCase.Caption = btnExcelFindInCase.Caption.Replace("Case", KHWPFMatSearch.Globals.CaseLabel)
		btnExcelOpenFromCase.Caption = btnExcelOpenFromCase.Caption.Replace("Case", KHWPFMatSearch.Globals.CaseLabel)
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Overloads Sub Dispose(disposing As Boolean)
		Try
			If disposing AndAlso Not components Is Nothing Then
				components.Dispose
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Component Designer
	'It can be modified using the Component Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		components = New System.ComponentModel.Container()
		Me.KHWordRibbon = New AddinExpress.MSO.ADXRibbonTab(components)
		Me.rgCaseWord = New AddinExpress.MSO.ADXRibbonGroup(components)
		Me.btnWordOpenFromCase = New AddinExpress.MSO.ADXRibbonButton(components)
		Me.btnWordSaveToCase = New AddinExpress.MSO.ADXRibbonButton(components)
		Me.btnWordSaveAsPDF = New AddinExpress.MSO.ADXRibbonButton(components)
		Me.btnWordSave = New AddinExpress.MSO.ADXRibbonButton(components)
		Me.btnWordFindInCase = New AddinExpress.MSO.ADXRibbonButton(components)
		Me.btnWordAbout = New AddinExpress.MSO.ADXRibbonButton(components)
		Me.mnuWordInsert = New AddinExpress.MSO.ADXRibbonSplitButton(components)
		Me.mnuInsertMenu = New AddinExpress.MSO.ADXRibbonMenu(components)
		Me.btnWordInsertTrackRef = New AddinExpress.MSO.ADXRibbonButton(components)
		Me.btnWordInsertTrackRefAndVersion = New AddinExpress.MSO.ADXRibbonButton(components)
		Me.btnWordUpdateDocFields = New AddinExpress.MSO.ADXRibbonButton(components)
		Me.btnWordDocInfo = New AddinExpress.MSO.ADXRibbonButton(components)
		Me.KHExcelPowerpointRibbon = New AddinExpress.MSO.ADXRibbonTab(components)
		Me.rgCaseExcel = New AddinExpress.MSO.ADXRibbonGroup(components)
		Me.btnExcelOpenFromCase = New AddinExpress.MSO.ADXRibbonButton(components)
		Me.btnExcelSaveToCase = New AddinExpress.MSO.ADXRibbonButton(components)
		Me.btnExcelPowerpointSave = New AddinExpress.MSO.ADXRibbonButton(components)
		Me.btnExcelFindInCase = New AddinExpress.MSO.ADXRibbonButton(components)
		Me.btnExcelAbout = New AddinExpress.MSO.ADXRibbonButton(components)
		Me.AdxBackstageView1 = New AddinExpress.MSO.ADXBackstageView(components)
		Me.btnOpenFromCase = New AddinExpress.MSO.ADXBackstageFastCommandButton(components)
		Me.btnExcelSaveAsPDF = New AddinExpress.MSO.ADXRibbonButton(components)

		'KHWordRibbon
		Me.KHWordRibbon.Caption = "HOME"
		Me.KHWordRibbon.Controls.Add(Me.rgCaseWord)
		Me.KHWordRibbon.Id = "adxRibbonTab_e448db0947d54300b7df0c557cde0c35"
		Me.KHWordRibbon.IdMso = "TabHome"
		Me.KHWordRibbon.Ribbons = CType((65536 * 16),AddinExpress.MSO.ADXRibbons)
		'rgCaseWord
		Me.rgCaseWord.Caption = "Case"
		Me.rgCaseWord.Controls.Add(Me.btnWordOpenFromCase)
		Me.rgCaseWord.Controls.Add(Me.btnWordSaveToCase)
		Me.rgCaseWord.Controls.Add(Me.btnWordSaveAsPDF)
		Me.rgCaseWord.Controls.Add(Me.btnWordSave)
		Me.rgCaseWord.Controls.Add(Me.btnWordFindInCase)
		Me.rgCaseWord.Controls.Add(Me.btnWordAbout)
		Me.rgCaseWord.Controls.Add(Me.mnuWordInsert)
		Me.rgCaseWord.Controls.Add(Me.btnWordUpdateDocFields)
		Me.rgCaseWord.Controls.Add(Me.btnWordDocInfo)
		Me.rgCaseWord.Id = "adxRibbonGroup_359cb5b5829f4c5ea93ee926a02c008d"
		Me.rgCaseWord.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.rgCaseWord.InsertAfterIdMso = "GroupClipboard"
		Me.rgCaseWord.Ribbons = CType((65536 * 16),AddinExpress.MSO.ADXRibbons)
		'btnWordOpenFromCase
		Me.btnWordOpenFromCase.Caption = "Open from Case"
		Me.btnWordOpenFromCase.Glyph = My.Resources.Resources.Open32
		Me.btnWordOpenFromCase.Id = "adxRibbonButton_f5d0a9f0a4be47e79e185e30f9e861f8"
		Me.btnWordOpenFromCase.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnWordOpenFromCase.Ribbons = CType((65536 * 16),AddinExpress.MSO.ADXRibbons)
		Me.btnWordOpenFromCase.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
		'btnWordSaveToCase
		Me.btnWordSaveToCase.Caption = "Save to Case"
		Me.btnWordSaveToCase.Glyph = My.Resources.Resources.EvlavelCircle32
		Me.btnWordSaveToCase.Id = "adxRibbonButton_ac5c9e4902b84b2aad7e203b4765f37a"
		Me.btnWordSaveToCase.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnWordSaveToCase.Ribbons = CType((65536 * 16),AddinExpress.MSO.ADXRibbons)
		Me.btnWordSaveToCase.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
		'btnWordSaveAsPDF
		Me.btnWordSaveAsPDF.Caption = "Save as PDF"
		Me.btnWordSaveAsPDF.Glyph = My.Resources.Resources.EvlavelCircle32
		Me.btnWordSaveAsPDF.Id = "adxRibbonButton_0f4c74a8bfff41dd9ea3858a41ae1186"
		Me.btnWordSaveAsPDF.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnWordSaveAsPDF.Ribbons = CType((65536*16), AddinExpress.MSO.ADXRibbons)
		Me.btnWordSaveAsPDF.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
		'btnWordSave
		Me.btnWordSave.Caption = "Save"
		Me.btnWordSave.Glyph = My.Resources.Resources.Save40
		Me.btnWordSave.Id = "adxRibbonButton_47a9dd30fb714bb7a0bf0823d0fb9e8c"
		Me.btnWordSave.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnWordSave.Ribbons = CType((65536*16), AddinExpress.MSO.ADXRibbons)
		Me.btnWordSave.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
		'btnWordFindInCase
		Me.btnWordFindInCase.Caption = "Find in Case"
		Me.btnWordFindInCase.Glyph = My.Resources.Resources.Search32
		Me.btnWordFindInCase.Id = "adxRibbonButton_df6374d232a94eafa131849d393a72c2"
		Me.btnWordFindInCase.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnWordFindInCase.Ribbons = CType((65536 * 16),AddinExpress.MSO.ADXRibbons)
		Me.btnWordFindInCase.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
		'btnWordAbout
		Me.btnWordAbout.Caption = "About this Addin"
		Me.btnWordAbout.Glyph = My.Resources.Resources.QuestionMark32
		Me.btnWordAbout.Id = "adxRibbonButton_65a81b3597564e1b8f18a15e27dd3d03"
		Me.btnWordAbout.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnWordAbout.Ribbons = CType((65536 * 16),AddinExpress.MSO.ADXRibbons)
		Me.btnWordAbout.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
		'mnuWordInsert
		Me.mnuWordInsert.Caption = "Insert"
		Me.mnuWordInsert.Controls.Add(Me.mnuInsertMenu)
		Me.mnuWordInsert.Glyph = My.Resources.Resources.Add48
		Me.mnuWordInsert.Id = "adxRibbonSplitButton_8f52af667f914e90b3162fd80bf00ac5"
		Me.mnuWordInsert.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.mnuWordInsert.Ribbons = CType((65536 * 16),AddinExpress.MSO.ADXRibbons)
		'mnuInsertMenu
		Me.mnuInsertMenu.Caption = "Insert"
		Me.mnuInsertMenu.Controls.Add(Me.btnWordInsertTrackRef)
		Me.mnuInsertMenu.Controls.Add(Me.btnWordInsertTrackRefAndVersion)
		Me.mnuInsertMenu.Id = "adxRibbonMenu_ae17e895f24a469381088815a16e04c4"
		Me.mnuInsertMenu.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.mnuInsertMenu.Ribbons = CType((65536 * 16),AddinExpress.MSO.ADXRibbons)
		Me.mnuInsertMenu.Title = "Track Reference"
		'btnWordInsertTrackRef
		Me.btnWordInsertTrackRef.Caption = "Track Reference"
		Me.btnWordInsertTrackRef.Glyph = My.Resources.Resources.Document_Property
		Me.btnWordInsertTrackRef.Id = "adxRibbonButton_1d6dbffed28b4720b4b9e966e44705b3"
		Me.btnWordInsertTrackRef.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnWordInsertTrackRef.Ribbons = CType((65536 * 16),AddinExpress.MSO.ADXRibbons)
		'btnWordInsertTrackRefAndVersion
		Me.btnWordInsertTrackRefAndVersion.Caption = "Track Reference and Version Number"
		Me.btnWordInsertTrackRefAndVersion.Glyph = My.Resources.Resources.Document_Property
		Me.btnWordInsertTrackRefAndVersion.Id = "adxRibbonButton_96608dfa4e0d43a297dbcad01c12b4dd"
		Me.btnWordInsertTrackRefAndVersion.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnWordInsertTrackRefAndVersion.Ribbons = CType((65536 * 16),AddinExpress.MSO.ADXRibbons)
		'btnWordUpdateDocFields
		Me.btnWordUpdateDocFields.Caption = "Update Fields"
		Me.btnWordUpdateDocFields.Glyph = My.Resources.Resources.Check48
		Me.btnWordUpdateDocFields.Id = "adxRibbonButton_71d6cc3661d1444e9977c755e5545deb"
		Me.btnWordUpdateDocFields.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnWordUpdateDocFields.Ribbons = CType((65536 * 16),AddinExpress.MSO.ADXRibbons)
		'btnWordDocInfo
		Me.btnWordDocInfo.Caption = "Document Information"
		Me.btnWordDocInfo.Glyph = My.Resources.Resources.Info48
		Me.btnWordDocInfo.Id = "adxRibbonButton_7e7ff98ccc684c259942ee1d68554ba3"
		Me.btnWordDocInfo.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnWordDocInfo.Ribbons = CType((65536 * 16),AddinExpress.MSO.ADXRibbons)
		'KHExcelPowerpointRibbon
		Me.KHExcelPowerpointRibbon.Caption = "HOME"
		Me.KHExcelPowerpointRibbon.Controls.Add(Me.rgCaseExcel)
		Me.KHExcelPowerpointRibbon.Id = "adxRibbonTab_5692de34343945ff859e5e2b0c2f302e"
		Me.KHExcelPowerpointRibbon.IdMso = "TabHome"
		Me.KHExcelPowerpointRibbon.Ribbons = CType((262144 * 18),AddinExpress.MSO.ADXRibbons)
		'rgCaseExcel
		Me.rgCaseExcel.Caption = "Case"
		Me.rgCaseExcel.Controls.Add(Me.btnExcelOpenFromCase)
		Me.rgCaseExcel.Controls.Add(Me.btnExcelSaveToCase)
		Me.rgCaseExcel.Controls.Add(Me.btnExcelSaveAsPDF)
		Me.rgCaseExcel.Controls.Add(Me.btnExcelPowerpointSave)
		Me.rgCaseExcel.Controls.Add(Me.btnExcelFindInCase)
		Me.rgCaseExcel.Controls.Add(Me.btnExcelAbout)
		Me.rgCaseExcel.Id = "adxRibbonGroup_d1b1f744d5b84579b6831ad873cc684b"
		Me.rgCaseExcel.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.rgCaseExcel.InsertAfterIdMso = "GroupClipboard"
		Me.rgCaseExcel.Ribbons = CType((262144 * 18),AddinExpress.MSO.ADXRibbons)
		'btnExcelOpenFromCase
		Me.btnExcelOpenFromCase.Caption = "Open From Case"
		Me.btnExcelOpenFromCase.Glyph = My.Resources.Resources.Open32
		Me.btnExcelOpenFromCase.Id = "adxRibbonButton_b4369462356048c6be466c36af9a1923"
		Me.btnExcelOpenFromCase.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnExcelOpenFromCase.Ribbons = CType((262144 * 18),AddinExpress.MSO.ADXRibbons)
		Me.btnExcelOpenFromCase.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
		'btnExcelSaveToCase
		Me.btnExcelSaveToCase.Caption = "Save to Case"
		Me.btnExcelSaveToCase.Glyph = My.Resources.Resources.EvlavelCircle32
		Me.btnExcelSaveToCase.Id = "adxRibbonButton_b669670023ed490fbdc5404b6294883e"
		Me.btnExcelSaveToCase.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnExcelSaveToCase.Ribbons = CType((262144 * 18),AddinExpress.MSO.ADXRibbons)
		Me.btnExcelSaveToCase.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
		'btnExcelPowerpointSave
		Me.btnExcelPowerpointSave.Caption = "Save"
		Me.btnExcelPowerpointSave.Glyph = My.Resources.Resources.Save40
		Me.btnExcelPowerpointSave.Id = "adxRibbonButton_d61769615d804efe9d8fc825c6c1880e"
		Me.btnExcelPowerpointSave.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnExcelPowerpointSave.Ribbons = CType((262144*18), AddinExpress.MSO.ADXRibbons)
		Me.btnExcelPowerpointSave.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
		'btnExcelFindInCase
		Me.btnExcelFindInCase.Caption = "Find in Case"
		Me.btnExcelFindInCase.Glyph = My.Resources.Resources.Search32
		Me.btnExcelFindInCase.Id = "adxRibbonButton_20fc9d32d99e4588959bff282fddb182"
		Me.btnExcelFindInCase.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnExcelFindInCase.Ribbons = CType((262144*18), AddinExpress.MSO.ADXRibbons)
		Me.btnExcelFindInCase.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
		'btnExcelAbout
		Me.btnExcelAbout.Caption = "About this Addin"
		Me.btnExcelAbout.Glyph = My.Resources.Resources.QuestionMark32
		Me.btnExcelAbout.Id = "adxRibbonButton_2a42173f6b7c40acbaf10f47bee1d6ae"
		Me.btnExcelAbout.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnExcelAbout.Ribbons = CType((262144 * 18),AddinExpress.MSO.ADXRibbons)
		Me.btnExcelAbout.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
		'AdxBackstageView1
		Me.AdxBackstageView1.Controls.Add(Me.btnOpenFromCase)
		Me.AdxBackstageView1.Id = "adxBackstageView_9850154e9da84d15908a25fc93627542"
		Me.AdxBackstageView1.Ribbons = CType(5767168, AddinExpress.MSO.ADXRibbons)
		'btnOpenFromCase
		Me.btnOpenFromCase.Caption = "Open from Case"
		Me.btnOpenFromCase.Glyph = My.Resources.Resources.Open32
		Me.btnOpenFromCase.Id = "adxBackstageFastCommandButton_2ef1a43f9e3e4eedab3a5415d3623872"
		Me.btnOpenFromCase.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnOpenFromCase.IsDefinitive = True
		Me.btnOpenFromCase.Ribbons = CType(5767168, AddinExpress.MSO.ADXRibbons)
		'btnExcelSaveAsPDF
		Me.btnExcelSaveAsPDF.Caption = "Save As PDF"
		Me.btnExcelSaveAsPDF.Glyph = My.Resources.Resources.EvlavelCircle32
		Me.btnExcelSaveAsPDF.Id = "adxRibbonButton_a925e66347994deebc73457e9b6232f3"
		Me.btnExcelSaveAsPDF.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.btnExcelSaveAsPDF.Ribbons = CType((262144 * 18),AddinExpress.MSO.ADXRibbons)
		Me.btnExcelSaveAsPDF.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
		'AddinModule
		Me.AddinName = "KHOfficeAddin"
		Me.SupportedApps = CType(11,AddinExpress.MSO.ADXOfficeHostApp)

	End Sub

	Friend WithEvents btnWordSaveToCase As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents btnWordFindInCase As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents btnWordAbout As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents rgCaseWord As AddinExpress.MSO.ADXRibbonGroup
	Friend WithEvents mnuWordInsert As AddinExpress.MSO.ADXRibbonSplitButton
	Friend WithEvents mnuInsertMenu As AddinExpress.MSO.ADXRibbonMenu
	Friend WithEvents btnWordInsertTrackRef As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents btnWordInsertTrackRefAndVersion As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents btnWordUpdateDocFields As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents btnWordDocInfo As AddinExpress.MSO.ADXRibbonButton
	Private WithEvents KHWordRibbon As AddinExpress.MSO.ADXRibbonTab
	Private WithEvents KHExcelPowerpointRibbon As AddinExpress.MSO.ADXRibbonTab
	Friend WithEvents rgCaseExcel As AddinExpress.MSO.ADXRibbonGroup
	Friend WithEvents btnExcelSaveToCase As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents btnExcelFindInCase As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents btnExcelAbout As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents btnWordSave As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents btnExcelPowerpointSave As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents btnWordOpenFromCase As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents btnExcelOpenFromCase As AddinExpress.MSO.ADXRibbonButton
	Private WithEvents AdxBackstageView1 As AddinExpress.MSO.ADXBackstageView
	Friend WithEvents btnOpenFromCase As AddinExpress.MSO.ADXBackstageFastCommandButton
	Friend WithEvents btnWordSaveAsPDF As AddinExpress.MSO.ADXRibbonButton
	Friend WithEvents btnExcelSaveAsPDF As AddinExpress.MSO.ADXRibbonButton
End Class
