''' <summary>
''' Values are traverse table column positions; renumbering one changes which column code reads or
''' writes.
''' </summary>
Public Enum colIndex
	eSide = 0
	eAngle = 1
	eDirection = 2
	eDistance = 3
	eLength = 4
	eLocation = 5
	eReverse = 6 'it is used to set column if side reversed or not
	eRadialAngle = 7
	eRadius = 8
	eDeltaAngle = 9
	eArcLength = 10
	eCenter = 11
	eFlip = 12
	ePoint = 13
	eHandle = 14
	eLastPoint = 15
	eLastAngle = 16
	eTurnedAngle = 17
	eControl = 18
	eObject = 19
End Enum
