Namespace My.Resources

	''' <summary>The ribbon glyphs, embedded from Resources\*.png (blank placeholders).</summary>
	Friend Module Resources

		''' <summary>
		''' Reads the manifest resource with exactly that name. For a name that is not embedded, the
		''' stream is Nothing and creating the Bitmap fails.
		''' </summary>
		Private Function Glyph(sName As String) As Bitmap
			Return New Bitmap(GetType(Resources).Assembly.GetManifestResourceStream(sName))
		End Function

		''' <summary>
		''' All nine glyphs are loaded when the module is initialised, not one by one as each is
		''' read, so one missing resource fails whichever property is read first.
		''' </summary>
		Friend ReadOnly Property Open32 As Bitmap = Glyph("Open32")
		Friend ReadOnly Property EvlavelCircle32 As Bitmap = Glyph("EvlavelCircle32")
		Friend ReadOnly Property Save40 As Bitmap = Glyph("Save40")
		Friend ReadOnly Property Search32 As Bitmap = Glyph("Search32")
		Friend ReadOnly Property QuestionMark32 As Bitmap = Glyph("QuestionMark32")
		Friend ReadOnly Property Add48 As Bitmap = Glyph("Add48")
		Friend ReadOnly Property Document_Property As Bitmap = Glyph("Document_Property")
		Friend ReadOnly Property Check48 As Bitmap = Glyph("Check48")
		Friend ReadOnly Property Info48 As Bitmap = Glyph("Info48")
	End Module
End Namespace
