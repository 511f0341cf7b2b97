Namespace Data
	''' <summary>
	''' eUnknown is -1, so eByRadial is 0 and eByChord is 1.
	''' </summary>
	Public Enum ArcDefinitionType
		eUnknown = -1
		eByRadial
		eByChord
	End Enum
End Namespace
