Imports System.Reflection
Imports KHOfficeAddin.KHWPFMatSearch
Imports Npgsql

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Registers the add-in and starts it in a host as OfficeHost does, with a case of its own in the
''' Case database, and answers the dialogs that it opens.
''' </summary>
Public MustInherit Class AddinTest
	Implements IDisposable

	Protected moHost As Host
	Protected ReadOnly msCase As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
	Private ReadOnly msFolder As String = Path.Combine(Path.GetTempPath(), "KHTest", msCase)

	Shared Sub New()
		DocumentsFolder = Path.Combine(Path.GetTempPath(), "KHTest", "Case")
	End Sub

	Protected Sub New()
		Directory.CreateDirectory(msFolder)
		Sql("INSERT INTO cases (reference, title) VALUES (@p0, 'Test v Case')", msCase)
		Host.Register(GetType(AddinModule).Assembly.Location, True)
	End Sub

	''' <summary>A new file outside Case.</summary>
	Protected Function NewFile(sName As String) As String
		Dim sPath = Path.Combine(msFolder, sName)
		File.WriteAllText(sPath, sName)
		Return sPath
	End Function

	''' <summary>Starts the application with a new file (outside Case) open when sName is given.</summary>
	Protected Sub Start(sApplication As String, Optional sName As String = Nothing)
		moHost = New Host(sApplication, If(sName Is Nothing, Nothing, NewFile(sName)))
	End Sub

	''' <summary>Files the active document in this test's case with "Save to Case".</summary>
	Protected Sub FileInCase()
		Assert.Empty(Dialogs(Sub() moHost.Click("Save to Case"), msCase).Skip(1))
	End Sub

	Protected ReadOnly Property ActivePath As String
		Get
			Return moHost.ActiveDocument.FullName
		End Get
	End Property

	''' <summary>The first value that the SQL returns (Nothing for none), with aValues as @p0, @p1, ...</summary>
	Protected Shared Function Sql(sSql As String, ParamArray aValues() As Object) As Object
		Using oConnection As New NpgsqlConnection(ConnectionString), oCommand As New NpgsqlCommand(sSql, oConnection)
			oConnection.Open()
			For i = 0 To aValues.Length - 1
				oCommand.Parameters.AddWithValue("p" & i, aValues(i))
			Next
			Return oCommand.ExecuteScalar()
		End Using
	End Function

	Protected Function DocumentCount() As Long
		Return Sql("SELECT count(*) FROM documents d JOIN cases c ON c.id = d.case_id WHERE c.reference = @p0", msCase)
	End Function

	''' <summary>
	''' Runs the action and answers each dialog that it opens with the next reply: the text is typed
	''' into the dialog's text box or chooses the list row that shows it, then OK; with no reply left
	''' (or Nothing) the dialog is closed. Returns all the text that each dialog showed.
	''' </summary>
	Protected Shared Function Dialogs(oAction As Action, ParamArray aReplies() As String) As List(Of String)
		Dim oShown As New List(Of String)
		Dim oHandled As New HashSet(Of Form)
		Using oTimer As New Timer With {.Interval = 100}
			AddHandler oTimer.Tick,
				Sub()
					Dim oForm = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso Not oHandled.Contains(f))
					If oForm Is Nothing Then Exit Sub
					oHandled.Add(oForm)
					oShown.Add(TextOf(oForm))
					Dim sReply = aReplies.ElementAtOrDefault(oShown.Count - 1)
					If sReply Is Nothing Then
						oForm.Close()
						Exit Sub
					End If
					For Each oControl In oForm.Controls.Cast(Of Control).Where(Function(c) TypeOf c Is TextBox)
						oControl.Text = sReply
					Next
					For Each oList In oForm.Controls.OfType(Of ListView)
						oList.Items.Cast(Of ListViewItem).First(Function(i) TextOf(i).Contains(sReply)).Selected = True
					Next
					oForm.AcceptButton.PerformClick()
				End Sub
			oTimer.Start()
			oAction()
		End Using
		Return oShown
	End Function

	Private Shared Function TextOf(oItem As Object) As String
		Dim sText = oItem.Text & " " & oItem.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(oItem)
		If TypeOf oItem Is ListView Then sText &= String.Join(" ", CType(oItem, ListView).Items.Cast(Of ListViewItem).Select(AddressOf TextOf))
		If TypeOf oItem Is ListViewItem Then sText = String.Join(" ", CType(oItem, ListViewItem).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
		If TypeOf oItem Is Control Then sText &= " " & String.Join(" ", CType(oItem, Control).Controls.Cast(Of Control).Select(AddressOf TextOf))
		Return sText
	End Function

	Public Sub Dispose() Implements IDisposable.Dispose
		moHost?.Shutdown()
	End Sub
End Class
