''' <summary>
''' Holds a rectangle's four integer edges, ordered top, left, bottom, right.
''' </summary>
Friend Structure Rect
	Public Top As Integer
	Public Left As Integer
	Public Bottom As Integer
	Public Right As Integer
End Structure
