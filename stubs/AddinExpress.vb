' Stand-in for Add-in Express (AddinExpress.MSO), which is not served: only the members that the
' add-in uses, plus what OfficeHost needs to connect a module to a host, click its controls and
' shut it down. Registration records the add-in in the (Mono) registry as Office would read it.
Namespace AddinExpress.MSO

	<Flags> Public Enum ADXRibbons
		ExcelWorkbook = &H80000
		WordDocument = &H100000
		PowerPointPresentation = &H400000
	End Enum

	<Flags> Public Enum ADXOfficeHostApp
		Excel = 1
		Word = 2
		PowerPoint = 8
	End Enum

	Public Enum ADXRibbonXControlSize
		Regular
		Large
	End Enum

	Public Interface IRibbonControl
		ReadOnly Property Id As String
	End Interface

	''' <summary>A ribbon or Backstage component; New(container) adds it to that container.</summary>
	Public Class ADXRibbonControl
		Inherits Component
		Implements IRibbonControl

		Public Caption, IdMso, InsertAfterIdMso, Title As String
		Public Glyph As Image
		Public ImageTransparentColor As Color
		Public Ribbons As ADXRibbons
		Public Size As ADXRibbonXControlSize
		Public IsDefinitive As Boolean
		Public ReadOnly Controls As New List(Of ADXRibbonControl)
		Public Property Id As String Implements IRibbonControl.Id

		Public Sub New(container As IContainer)
			container.Add(Me)
		End Sub

		''' <summary>What a user's click does; controls without OnClick do nothing.</summary>
		Public Overridable Sub Click()
		End Sub
	End Class

	Public Class ADXRibbonTab
		Inherits ADXRibbonControl
		Public Sub New(container As IContainer)
			MyBase.New(container)
		End Sub
	End Class

	Public Class ADXRibbonGroup
		Inherits ADXRibbonControl
		Public Sub New(container As IContainer)
			MyBase.New(container)
		End Sub
	End Class

	Public Class ADXRibbonMenu
		Inherits ADXRibbonControl
		Public Sub New(container As IContainer)
			MyBase.New(container)
		End Sub
	End Class

	Public Class ADXRibbonSplitButton
		Inherits ADXRibbonControl
		Public Sub New(container As IContainer)
			MyBase.New(container)
		End Sub
	End Class

	Public Class ADXBackstageView
		Inherits ADXRibbonControl
		Public Sub New(container As IContainer)
			MyBase.New(container)
		End Sub
	End Class

	Public Class ADXRibbonButton
		Inherits ADXRibbonControl
		Public Event OnClick(sender As Object, control As IRibbonControl, pressed As Boolean)
		Public Sub New(container As IContainer)
			MyBase.New(container)
		End Sub
		Public Overrides Sub Click()
			RaiseEvent OnClick(Me, Me, False)
		End Sub
	End Class

	Public Class ADXBackstageFastCommandButton
		Inherits ADXRibbonControl
		Public Event OnClick(sender As Object, control As IRibbonControl)
		Public Sub New(container As IContainer)
			MyBase.New(container)
		End Sub
		Public Overrides Sub Click()
			RaiseEvent OnClick(Me, Me)
		End Sub
	End Class

	Public Class ADXAddinModule
		Inherits Component

		Public Shared Property CurrentInstance As ADXAddinModule
		Public Property HostApplication As Object
		Public AddinName As String
		Public SupportedApps As ADXOfficeHostApp
		Public Event AddinStartupComplete As EventHandler
		Public Event AddinBeginShutdown As EventHandler

		Public Overridable Sub UninstallControls()
		End Sub

		Public Overridable Function GetContainer() As IContainer
			Return Nothing
		End Function

		''' <summary>The key under which Office finds the add-ins of an application.</summary>
		Public Shared Function AddinsKey(app As ADXOfficeHostApp) As String
			Return "Software\Microsoft\Office\" & app.ToString() & "\Addins"
		End Function

		Public Shared Sub ADXRegister(t As Type)
			Dim oModule = CType(Activator.CreateInstance(t), ADXAddinModule)
			For Each app As ADXOfficeHostApp In [Enum].GetValues(GetType(ADXOfficeHostApp))
				If oModule.SupportedApps.HasFlag(app) Then
					Using oKey = Registry.CurrentUser.CreateSubKey(AddinsKey(app) & "\" & ProgId(t))
						oKey.SetValue("AddinName", oModule.AddinName)
						oKey.SetValue("Path", t.Assembly.Location)
					End Using
				End If
			Next
		End Sub

		Public Shared Sub ADXUnregister(t As Type)
			For Each app As ADXOfficeHostApp In [Enum].GetValues(GetType(ADXOfficeHostApp))
				Registry.CurrentUser.DeleteSubKeyTree(AddinsKey(app) & "\" & ProgId(t), False)
			Next
		End Sub

		Public Shared Function ProgId(t As Type) As String
			Return t.GetCustomAttributes(GetType(Runtime.InteropServices.ProgIdAttribute), False).Cast(Of Runtime.InteropServices.ProgIdAttribute).First().Value
		End Function

		''' <summary>The host connects the module: it becomes CurrentInstance and starts up.</summary>
		Public Sub Connect(oHostApplication As Object)
			HostApplication = oHostApplication
			CurrentInstance = Me
			RaiseEvent AddinStartupComplete(Me, EventArgs.Empty)
		End Sub

		''' <summary>The controls shown on the given ribbon.</summary>
		Public Function RibbonControls(ribbon As ADXRibbons) As IEnumerable(Of ADXRibbonControl)
			Return GetContainer().Components.OfType(Of ADXRibbonControl)().Where(Function(c) (c.Ribbons And ribbon) <> 0)
		End Function

		Public Sub Disconnect()
			RaiseEvent AddinBeginShutdown(Me, EventArgs.Empty)
			UninstallControls()
			If CurrentInstance Is Me Then CurrentInstance = Nothing
		End Sub
	End Class
End Namespace
