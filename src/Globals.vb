Imports System.Configuration

Namespace KHWPFMatSearch

	''' <summary>
	''' The add-in's settings, read from its own config file (KHOfficeAddin.dll.config beside the DLL).
	''' </summary>
	Public Module Globals

		Private ReadOnly moSettings As KeyValueConfigurationCollection =
			ConfigurationManager.OpenExeConfiguration(GetType(Globals).Assembly.Location).AppSettings.Settings

		''' <summary>The word used for a case in captions and messages.</summary>
		Public CaseLabel As String = Setting("CaseLabel", "Case")
		Public ConnectionString As String = Setting("ConnectionString", "")
		''' <summary>Case documents are stored in a folder per case reference under this folder.</summary>
		Public DocumentsFolder As String = Setting("DocumentsFolder", "")

		Private Function Setting(sName As String, sDefault As String) As String
			Dim oSetting = moSettings(sName)
			Return If(oSetting Is Nothing OrElse oSetting.Value = "", sDefault, oSetting.Value)
		End Function
	End Module
End Namespace
