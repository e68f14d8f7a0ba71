Namespace My

	Partial Friend Class MyApplication
		''' <summary>
		''' The add-in's own assembly information. The base reads the entry assembly, which for an
		''' add-in is the program that hosts it, when that program is managed.
		''' </summary>
		Public Shadows ReadOnly Property Info As New ApplicationServices.AssemblyInfo(GetType(MyApplication).Assembly)
	End Class
End Namespace
