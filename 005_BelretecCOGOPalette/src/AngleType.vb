''' <summary>
''' Angle kinds numbered 1 to 4; no member equals zero, the default.
''' </summary>
Public Enum AngleType
	eCourseAngle = 1
	eDeflectionAngle
	eBearing
	eUnknown
End Enum
