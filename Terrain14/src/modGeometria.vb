' Builds colour palettes and does 3D geometry on points, segments, planes and triangles.
' Triangle–triangle intersection is the main chain. Each triangle's vertices become implicit plane
' coefficients. Each triangle is then cut by the other's plane into 0 to 3 points, held in 1-based
' arrays. Finally the two cut segments are overlapped along their common line. Plane side tests
' compare unnormalized values with exact zero, while the collinearity test on segments uses Eps
' relative to segment length.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility
Module modGeometria
	'elementi geometrici
	
	Private Const Eps As Double = 0.0000000001
	
	'calcola una tabella di colori
	Public Function TabellaColori(ByVal NCol As Integer) As Integer()
		Dim iR, iC, iB As Integer
		Dim rR, rG, rB As Integer
		Dim nC() As Integer
		' Values are OLE colours, since RGB packs red in the low byte. Only NCol of 2, 16, 256 or
		' 1280 fills the table. Any other size comes back all zero (black), and NCol = 0 gives an
		' empty array.
		ReDim nC(NCol - 1)
		
		Select Case NCol
			Case 2
				nC(0) = ColorTranslator.ToOle(Color.White)
				nC(1) = RGB(128, 128, 128)
			Case 16
				For iC = 0 To 15
					' Red rises and blue falls with the square root of the index, while green
					' peaks mid-table. Index 0 is (0,0,255), 15 is (255,0,0), and 7 is about
					' (174,255,81), because Doubles are rounded when stored in the Integer
					' components.
					rR = 255 * (Sqrt(iC) / Sqrt(15))
					If iC < 8 Then
						rG = 255 * (Sqrt(iC) / Sqrt(7))
					Else
						rG = 255 * (Sqrt(15 - iC) / Sqrt(7))
					End If
					rB = 255 * (1 - Sqrt(iC) / Sqrt(15))
					nC(iC) = RGB(rR, rG, rB)
				Next 
			Case 256
				For iC = 0 To 255
					' Same ramp stretched to 256 entries: green reaches 255 at 127 and 128 and
					' falls back to 0 at 255.
					rR = 255 * (Sqrt(iC) / Sqrt(255))
					If iC < 128 Then
						rG = 255 * (Sqrt(iC) / Sqrt(127))
					Else
						rG = 255 * (Sqrt(255 - iC) / Sqrt(127))
					End If
					rB = 255 * (1 - Sqrt(iC) / Sqrt(255))
					nC(iC) = RGB(rR, rG, rB)
				Next iC
			Case 1280
				' Five bands of 256 shades, with iC running 0 to 1279 across them: magenta to
				' blue, blue to cyan, cyan to green, green to yellow, yellow to red. Switch picks
				' each component for band iR, and iB is the step inside the band.
				iC = 0
				For iR = 0 To 4
					For iB = 0 To 255
						rR = Switch(iR = 0, 255 - iB, iR = 1, 0, iR = 2, 0, iR = 3, iB, iR = 4, 255)
						rG = Switch(iR = 0, 0, iR = 1, iB, iR = 2, 255, iR = 3, 255, iR = 4, 255 - iB)
						rB = Switch(iR = 0, 255, iR = 1, 255, iR = 2, 255 - iB, iR = 3, 0, iR = 4, 0)
						nC(iC) = RGB(rR, rG, rB)
						iC = iC + 1
					Next iB
				Next iR
		End Select
		TabellaColori = VB6.CopyArray(nC)
	End Function
	
	
	Function Int_Triangle_Triangle(ByRef t1x1 As Double, ByRef t1y1 As Double, ByRef t1z1 As Double, ByRef t1x2 As Double, ByRef t1y2 As Double, ByRef t1z2 As Double, ByRef t1x3 As Double, ByRef t1y3 As Double, ByRef t1z3 As Double, ByRef t2x1 As Double, ByRef t2y1 As Double, ByRef t2z1 As Double, ByRef t2x2 As Double, ByRef t2y2 As Double, ByRef t2z2 As Double, ByRef t2x3 As Double, ByRef t2y3 As Double, ByRef t2z3 As Double, ByRef xInt1 As Double, ByRef yInt1 As Double, ByRef zInt1 As Double, ByRef xInt2 As Double, ByRef yInt2 As Double, ByRef zInt2 As Double, Optional ByRef NCaso As Integer = Nothing) As Short
		'TRIANGLE INTERSECTION PLANE EXPLICITE..........
		'INPUT:
		't1xN;t1yN;t1zN - triangolo 1 -
		't2xN;t2yN;t2zN - triangolo 2 -
		'OUTPUT:
		'xIntN;yIntN;zIntN - intersezione con triangolo 2 -
		'Int_Triangle_Triangle - tipo intersezione -
		' = 0 Intersezione nulla
		' = 1 intersezione in un segmento - xInt1; yInt1; zInt1; xInt2; yInt2; zInt2
		' = 2 un triangolo giace nel piano dell'altro
		Dim t1A, t1b, t1C, t1d, t2A, t2b, t2C, t2d As Double
		' Counts and 1-based coordinate arrays of the points where each triangle meets the other
		' triangle's plane.
		Dim T1P2num_int, T2P1num_int As Integer
		Dim T1P2x(), T1P2y(), T1P2z() As Double
		Dim T2P1x(), T2P1y(), T2P1z() As Double

		Dim Risultato As Boolean

		' Both planes must exist before the cuts. Triangle 1 is cut by plane 2 and triangle 2 by
		' plane 1, so both cut segments lie on the line where the planes meet.
		plane_exp2imp_3d(t1x1, t1y1, t1z1, t1x2, t1y2, t1z2, t1x3, t1y3, t1z3, t1A, t1b, t1C, t1d)
		plane_exp2imp_3d(t2x1, t2y1, t2z1, t2x2, t2y2, t2z2, t2x3, t2y3, t2z3, t2A, t2b, t2C, t2d)
		plane_imp_triangle_int_3d(t1x1, t1y1, t1z1, t1x2, t1y2, t1z2, t1x3, t1y3, t1z3, t2A, t2b, t2C, t2d, T1P2num_int, T1P2x, T1P2y, T1P2z)
		plane_imp_triangle_int_3d(t2x1, t2y1, t2z1, t2x2, t2y2, t2z2, t2x3, t2y3, t2z3, t1A, t1b, t1C, t1d, T2P1num_int, T2P1x, T2P1y, T2P1z)
		Risultato = IntersezioniT1T2(T1P2num_int, T1P2x, T1P2y, T1P2z, T2P1num_int, T2P1x, T2P1y, T2P1z, xInt1, yInt1, zInt1, xInt2, yInt2, zInt2, NCaso)

		' A count of 3 means every vertex of one triangle gave exactly zero against the other
		' plane. Collinear vertices give all-zero plane coefficients and so also land here. This
		' check is made before the segment result, and a single touching vertex falls through to
		' 0.
		If T1P2num_int = 3 Or T2P1num_int = 3 Then
			Int_Triangle_Triangle = 2
		ElseIf Risultato = True Then 
			Int_Triangle_Triangle = 1
		Else
			Int_Triangle_Triangle = 0
		End If

	End Function


	
	Private Function IntersezioniT1T2(ByVal T1P2num_int As Integer, ByRef T1P2x() As Double, ByRef T1P2y() As Double, ByRef T1P2z() As Double, ByVal T2P1num_int As Integer, ByRef T2P1x() As Double, ByRef T2P1y() As Double, ByRef T2P1z() As Double, ByRef xInt1 As Double, ByRef yInt1 As Double, ByRef zInt1 As Double, ByRef xInt2 As Double, ByRef yInt2 As Double, ByRef zInt2 As Double, Optional ByRef NCaso As Integer = Nothing) As Boolean
		IntersezioniT1T2 = True
		Dim u0, v0, u1, v1 As Double
		NCaso = -999
		' Overlap is only tested when both cuts are real segments. u0 and u1 place the two ends of
		' segment 2 on segment 1 as fractions (0 is its first point, 1 its second). v0 and v1 are
		' their distances from that line divided by segment 1's length.
		If T1P2num_int = 2 And T2P1num_int = 2 Then
			'triangoli secanti 2 punti
			line_seg_contains_point_3D(T1P2x(1), T1P2y(1), T1P2z(1), T1P2x(2), T1P2y(2), T1P2z(2), T2P1x(1), T2P1y(1), T2P1z(1), u0, v0)
			line_seg_contains_point_3D(T1P2x(1), T1P2y(1), T1P2z(1), T1P2x(2), T1P2y(2), T1P2z(2), T2P1x(2), T2P1y(2), T2P1z(2), u1, v1)
			
			' Both ends must lie on segment 1's line within Eps; otherwise the segments are not
			' collinear and nothing overlaps.
			If Math.Abs(v0) > Eps Or Math.Abs(v1) > Eps Then 'punti non in comune
				IntersezioniT1T2 = False
			ElseIf u0 < 0.0# Then 
				'punto 1
				If u1 < 0.0# Then 
					' The NCaso values enumerate where each end of segment 2 falls: before (u<0),
					' inside 0..1 or after (u>1) segment 1, and the outputs are the ends of the
					' overlap. For example u0 = -0.5, u1 = 0.4 gives case 2, running from segment
					' 1's first point to segment 2's second end.
					IntersezioniT1T2 = False
					NCaso = 1
				ElseIf 0.0# <= u1 And u1 <= 1.0# Then 
					xInt1 = T1P2x(1)
					yInt1 = T1P2y(1)
					zInt1 = T1P2z(1)
					xInt2 = T2P1x(2)
					yInt2 = T2P1y(2)
					zInt2 = T2P1z(2)
					NCaso = 2
				ElseIf 1.0# < u1 Then 
					xInt1 = T1P2x(1)
					yInt1 = T1P2y(1)
					zInt1 = T1P2z(1)
					xInt2 = T1P2x(2)
					yInt2 = T1P2y(2)
					zInt2 = T1P2z(2)
					' Segment 2 spans all of segment 1, so the overlap is segment 1 itself.
					NCaso = 3
				End If
			ElseIf 0.0# <= u0 And u0 <= 1.0# Then 
				'punto 2
				If u1 < 0.0# Then 
					xInt1 = T1P2x(1)
					yInt1 = T1P2y(1)
					zInt1 = T1P2z(1)
					xInt2 = T2P1x(1)
					yInt2 = T2P1y(1)
					zInt2 = T2P1z(1)
					NCaso = 4
				ElseIf 0.0# <= u1 And u1 <= 1.0# Then 
					xInt1 = T2P1x(1)
					yInt1 = T2P1y(1)
					zInt1 = T2P1z(1)
					xInt2 = T2P1x(2)
					yInt2 = T2P1y(2)
					zInt2 = T2P1z(2)
					' Both ends inside segment 1: segment 2 itself is the overlap.
					NCaso = 5
				ElseIf 1.0# < u1 Then 
					xInt1 = T2P1x(1)
					yInt1 = T2P1y(1)
					zInt1 = T2P1z(1)
					xInt2 = T1P2x(2)
					yInt2 = T1P2y(2)
					zInt2 = T1P2z(2)
					NCaso = 6
				End If
				'Caso 3
			ElseIf 1.0# < u0 Then 
				'punto 2
				If u1 < 0.0# Then 
					xInt1 = T1P2x(1)
					yInt1 = T1P2y(1)
					zInt1 = T1P2z(1)
					xInt2 = T1P2x(2)
					yInt2 = T1P2y(2)
					zInt2 = T1P2z(2)
					' Spanning case with segment 2 reversed; the result is again segment 1.
					NCaso = 7
				ElseIf 0.0# <= u1 And u1 <= 1.0# Then 
					xInt1 = T2P1x(2)
					yInt1 = T2P1y(2)
					zInt1 = T2P1z(2)
					xInt2 = T1P2x(2)
					yInt2 = T1P2y(2)
					zInt2 = T1P2z(2)
					NCaso = 8
				ElseIf 1.0# < u1 Then 
					IntersezioniT1T2 = False
					' Both ends beyond segment 1's second point: disjoint, like case 1.
					NCaso = 9
				End If
			End If
		Else
			' Reached when either cut has 0, 1 or 3 points, so no segment pair exists and NCaso is
			' 0.
			IntersezioniT1T2 = False
			NCaso = 0
		End If

	End Function


	Public Sub line_seg_contains_point_3D(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal z3 As Double, ByRef u As Double, ByRef v As Double)
		'IF_3 line_seg_contains_point_3D: closest point on 3D line segment to point
		Dim segLength As Double

		' u divides by the square of segLength and v by segLength itself, so v is relative to the
		' segment length.
		segLength = Math.Sqrt(((x2 - x1) ^ 2) + ((y2 - y1) ^ 2) + ((z2 - z1) ^ 2))

		' A zero-length segment cannot be divided by. u is fixed at 0.5, and v is 0 for the same
		' point or 1E+38 otherwise, large enough to fail any tolerance test.
		If segLength = 0.0# Then
			If x3 = x1 And y3 = y1 And z3 = z1 Then
				u = 0.5
				v = 0.0#
			Else
				u = 0.5
				v = 1.0E+38
			End If
		Else
			' u is the unclamped projection on the segment direction. Example: ends (0,0,0) and
			' (2,0,0) with point (1,1,0) give u = 2/4 = 0.5. The residual point3 - (p1 + u(p2-p1))
			' is (0,1,0), so v = 1/2 = 0.5.
			u = ((x3 - x1) * (x2 - x1) + (y3 - y1) * (y2 - y1) + (z3 - z1) * (z2 - z1)) / segLength ^ 2
			v = Math.Sqrt(((u - 1.0#) * x1 - (u) * x2 + x3) ^ 2 + ((u - 1.0#) * y1 - (u) * y2 + y3) ^ 2 + ((u - 1.0#) * z1 - (u) * z2 + z3) ^ 2) / segLength
		End If

	End Sub


	Public Sub line_seg_point_dist_3d(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, ByVal x As Double, ByVal y As Double, ByVal z As Double, ByRef dist As Double)
		' 3D_PROC_2 line_seg_point_dist_3d
		Dim t, xn, yn, zn, normsq As Double

		' Unlike line_seg_contains_point_3D, this gives the absolute distance to the nearest point
		' of the segment itself. It clamps the parameter to 0..1, and a degenerate segment uses
		' its single point.
		If ((x1 = x2) And (y1 = y2) And (z1 = z2)) Then
			xn = x1
			yn = y1
			zn = z1

		Else

			normsq = enormsq0_3d(x1, y1, z1, x2, y2, z2)

			' Example: ends (0,0,0) and (2,0,0) with point (3,1,0) give t = 6/4 = 1.5. That clamps
			' to 1, so the nearest point is (2,0,0) and dist = sqrt(2), about 1.414.
			t = ((x1 - x) * (x1 - x2) + (y1 - y) * (y1 - y2) + (z1 - z) * (z1 - z2)) / normsq
			t = DMAX1(t, 0.0#)
			t = DMIN1(t, 1.0#)
			xn = x1 + t * (x2 - x1)
			yn = y1 + t * (y2 - y1)
			zn = z1 + t * (z2 - z1)
		End If

		dist = enorm0_3d(x, y, z, xn, yn, zn)

	End Sub

	''' <summary>
	''' Parameters are Object, so the arithmetic is late-bound under Option Strict Off; Double
	''' arguments give the ordinary distance.
	''' </summary>
	Private Function enorm0_3d(ByVal x0 As Object, ByVal y0 As Object, ByVal z0 As Object, ByVal x1 As Object, ByVal y1 As Object, ByVal z1 As Object) As Double
		'3D_NORM_2 ENORM0_3D: Euclidean norm in 3D.

		Return Math.Sqrt(((x1 - x0) ^ 2) + ((y1 - y0) ^ 2) + ((z1 - z0) ^ 2))

	End Function

	''' <summary>
	''' Comparisons are late-bound on Object values, and at least one argument is required because
	''' the first one seeds the maximum.
	''' </summary>
	Private Function DMAX1(ByVal ParamArray vD() As Object) As Double
		'restituisce il valore massimo del vettore
		Dim i As Integer
		Dim iLow, iHigh As Integer
		Dim dMax As Object

		iLow = LBound(vD)
		iHigh = UBound(vD)
		dMax = vD(iLow)
		For i = iLow + 1 To iHigh
			If dMax < vD(i) Then dMax = vD(i)
		Next i

		DMAX1 = CDbl(dMax)

	End Function

	''' <summary>
	''' Same scheme as DMAX1, keeping the smallest value; at least one argument is required.
	''' </summary>
	Private Function DMIN1(ByVal ParamArray vD() As Object) As Double
		'restituisce il valore minimo del vettore
		Dim i As Integer
		Dim iLow, iHigh As Integer
		Dim dMin As Object

		iLow = LBound(vD)
		iHigh = UBound(vD)
		dMin = vD(iLow)
		For i = iLow + 1 To iHigh
			If dMin > vD(i) Then dMin = vD(i)
		Next i

		DMIN1 = CDbl(dMin)

	End Function

	''' <summary>
	''' Squared distance; line_seg_point_dist_3d divides by it only after ruling out equal
	''' endpoints.
	''' </summary>
	Private Function enormsq0_3d(ByVal x0 As Object, ByVal y0 As Object, ByVal z0 As Object, ByVal x1 As Object, ByVal y1 As Object, ByVal z1 As Object) As Double
		'3D_NORM_3 ENORMSQ0_3D: Euclidean squared norm in 3D:
		'3D_FORMULA

		Return (((x1 - x0) ^ 2) + ((y1 - y0) ^ 2) + ((z1 - z0) ^ 2))

	End Function


	Public Sub line_seg_contains_point_2d(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByRef u As Double, ByRef v As Double)
		'IF_2 line_seg_contains_point_2d: point on line segment closest to point
		' x1; y1 = x, y of segment end point 1.
		' x2; y2 = x, y of segment end point 2.
		' x3; y3 = x, y of main point.
		'  u = fraction of line segment t at which (xs,ys)=(x1+u(x2-x1),y1+u(y2-y1))=(xt,yt) is closest to (xm,ym).
		'  V = distance from (xm,ym)to(xs,ys).

		Dim segLength As Double

		segLength = Math.Sqrt(((x2 - x1) ^ 2) + (y2 - y1) ^ 2)

		' Same degenerate handling as the 3D version.
		If segLength = 0.0# Then 'P1=p2
			If x3 = x1 And y3 = y1 Then 'p1=p0
				u = 0.5
				v = 0.0#
			Else
				u = 0.5
				v = 1.0E+38
			End If
		Else 'P1<>p2
			' As in the 3D version, u is unclamped and v is relative to the length.
			u = ((x3 - x1) * (x2 - x1) + (y3 - y1) * (y2 - y1)) / segLength ^ 2
			v = Math.Sqrt(((u - 1.0#) * x1 - (u) * x2 + x3) ^ 2 + ((u - 1.0#) * y1 - (u) * y2 + y3) ^ 2) / segLength
		End If

	End Sub


	''' <summary>
	''' (A,b,C) is the cross product (P2-P1) x (P3-P1), an unnormalized normal, and collinear points
	''' give all zeros. Example: (0,0,0),(1,0,0),(0,1,0) gives A = 0, b = 0, C = 1.
	''' </summary>
	Public Sub plane_exp2imp_3d(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal z3 As Double, ByRef A As Double, ByRef b As Double, ByRef C As Double, ByRef d As Double)
		'PLANE_3D"""plane_exp2imp_3d: implicit plane through 3 points in 3D"""
		'x1; y1; z1 = compon. punto 1
		'INPUT:
		'x2; y2; z2 = compon. punto 2
		'x3; y3; z3 = compon. punto 3
		'OUTPUT:
		'A; b; C; d - Ax + by + Cz + d = 0

		A = (y2 - (y1)) * (z3 - (z1)) - (z2 - (z1)) * (y3 - (y1))
		b = (z2 - (z1)) * (x3 - (x1)) - (x2 - (x1)) * (z3 - (z1))
		C = (x2 - (x1)) * (y3 - (y1)) - (y2 - (y1)) * (x3 - (x1))

		' d makes P2 satisfy the equation; with the example d = 0, the plane z = 0.
		d = -x2 * A - y2 * b - z2 * C


	End Sub
	''' <summary>
	''' Returns P1 as the plane point and the unit normal from the same cross product as
	''' plane_exp2imp_3d. With collinear points it returns False and leaves the zero normal.
	''' </summary>
	Private Function plane_exp2norm_3d(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal z3 As Double, ByRef xp As Double, ByRef yp As Double, ByRef zp As Double, ByRef xn As Double, ByRef yn As Double, ByRef zn As Double) As Boolean
		'PLANE_3D plane_exp2norm_3d: normal form from explicit plane 3D"

		xp = x1
		yp = y1
		zp = z1

		xn = (y2 - (y1)) * (z3 - (z1)) - (z2 - (z1)) * (y3 - (y1))
		yn = (z2 - (z1)) * (x3 - (x1)) - (x2 - (x1)) * (z3 - (z1))
		zn = (x2 - (x1)) * (y3 - (y1)) - (y2 - (y1)) * (x3 - (x1))
		Dim norm As Double

		norm = Math.Sqrt((xn * xn) + (yn * yn) + (zn * zn))
		If norm = 0.0# Then
			plane_exp2norm_3d = False
		Else
			xn = xn / norm
			yn = yn / norm
			zn = zn / norm
			plane_exp2norm_3d = True
		End If
	End Function


	Private Function plane_exp_normal_3d(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal z3 As Double, ByRef xn As Double, ByRef yn As Double, ByRef zn As Double) As Boolean
		' plane_exp_normal_3d: unit normal to a plane in 3D.
		Dim norm As Double

		' cross0_3d uses P1 as the origin, so this is the same normal as plane_exp2norm_3d.
		Call cross0_3d(x1, y1, z1, x2, y2, z2, x3, y3, z3, xn, yn, zn)
		norm = Math.Sqrt((xn * xn) + (yn * yn) + (zn * zn))
		If norm = 0.0# Then
			plane_exp_normal_3d = False
		Else
			xn = xn / norm
			yn = yn / norm
			zn = zn / norm
			plane_exp_normal_3d = True
		End If

	End Function


	''' <summary>
	''' Cross product of the edge vectors P1-P0 and P2-P0; swapping the last two points flips its
	''' sign.
	''' </summary>
	Private Sub cross0_3d(ByVal x0 As Double, ByVal y0 As Double, ByVal z0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, ByRef x3 As Double, ByRef y3 As Double, ByRef z3 As Double)
		'PLANE_3D cross0_3d: cross product of 3D vectors.
		x3 = (y1 - y0) * (z2 - (z0)) - (z1 - (z0)) * (y2 - (y0))
		y3 = (z1 - z0) * (x2 - x0) - (x1 - x0) * (z2 - (z0))
		z3 = (x1 - x0) * (y2 - y0) - (y1 - y0) * (x2 - x0)

	End Sub

	Private Sub plane_exp_point_dist_3d(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal z3 As Double, ByVal x As Double, ByVal y As Double, ByVal z As Double, ByRef dist As Double)
		'PLANE_3D plane_exp_point_dist_3d: distance from point to plane, explicit form, in 3D.
		Dim A, b, C, d As Double

		' The local names are permuted (A receives C and so on), but they are passed back in the
		' same order. plane_imp_point_dist_3d therefore gets each coefficient in its original
		' position.
		Call plane_exp2imp_3d(x1, y1, z1, x2, y2, z2, x3, y3, z3, b, C, A, d)
		' The Boolean result is ignored, so for collinear points dist keeps the caller's value.
		Call plane_imp_point_dist_3d(b, C, A, d, x, y, z, dist)


	End Sub


	Private Function plane_imp_point_dist_3d(ByVal A As Double, ByVal b As Double, ByVal C As Double, ByVal d As Double, ByVal x As Double, ByVal y As Double, ByVal z As Double, ByRef dist As Double) As Boolean
		'PLANE_3D 	plane_imp_point_dist_3d: distance from point to plane, implicit form, in 3D.
		Dim norm As Double
		norm = Math.Sqrt((A * A) + (b * b) + (C * C))
		If norm = 0.0# Then
			plane_imp_point_dist_3d = False
		Else
			' Dividing by the normal's length makes the result independent of coefficient scale.
			' Example: plane z = 0 (C = 1) and point (3,4,5) give dist = 5.
			dist = Math.Abs(A * x + b * y + C * z + d) / norm
			plane_imp_point_dist_3d = True
		End If
	End Function


	Public Sub plane_imp_triangle_int_3d(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal z3 As Double, ByVal A As Double, ByVal b As Double, ByVal C As Double, ByVal d As Double, ByRef num_int As Integer, ByRef x() As Double, ByRef y() As Double, ByRef z() As Double)
		'PLANE_3D plane_imp_triangle_int_3d: points common to plane and triangle in 3D.
		' A; b; C; d - Ax + by + Cz + d = 0
		' x1; y1; z1 - punto triangolo 1
		'INPUT:
		' x2; y2; z2 - punto triangolo 2
		' x3; y3; z3 - punto triangolo 3
		'OUTPUT:
		'num_int - numero elementi array
		'x; y; z - vettori punti comuni

		Dim dist1, dist2, dist3 As Double

		' Output points sit at indices 1..num_int and index 0 is unused. The arrays only grow and
		' are never cleared, so callers must read no more than num_int entries.
		num_int = 0

		' These values are proportional to each vertex's signed distance; only their signs and
		' exact zeros matter, so no normalization is done.
		dist1 = A * x1 + b * y1 + C * z1 + d
		dist2 = A * x2 + b * y2 + C * z2 + d
		dist3 = A * x3 + b * y3 + C * z3 + d

		' Vertices exactly on the plane are taken first; all three give num_int = 3, which
		' Int_Triangle_Triangle reads as coplanar.
		If dist1 = 0.0# Then
			num_int = num_int + 1
			ReDim Preserve x(num_int), y(num_int), z(num_int)
			x(num_int) = x1
			y(num_int) = y1
			z(num_int) = z1
		End If

		If dist2 = 0.0# Then
			num_int = num_int + 1
			ReDim Preserve x(num_int), y(num_int), z(num_int)
			x(num_int) = x2
			y(num_int) = y2
			z(num_int) = z2
		End If

		If dist3 = 0.0# Then
			num_int = num_int + 1
			ReDim Preserve x(num_int), y(num_int), z(num_int)
			x(num_int) = x3
			y(num_int) = y3
			z(num_int) = z3
		End If

		' Two vertices on the plane already define the cut edge.
		If num_int >= 2 Then Return
		' With one vertex on the plane, the cut can only continue through the opposite edge, and a
		' point is added only if that edge's ends straddle the plane.
		If num_int = 1 Then
			If dist1 = 0.0# Then
				plane_triangle_int_add_3d(x2, y2, z2, x3, y3, z3, dist2, dist3, num_int, x, y, z)
			ElseIf dist2 = 0.0# Then 
				plane_triangle_int_add_3d(x1, y1, z1, x3, y3, z3, dist1, dist3, num_int, x, y, z)
			ElseIf dist3 = 0.0# Then 
				plane_triangle_int_add_3d(x1, y1, z1, x2, y2, z2, dist1, dist2, num_int, x, y, z)
			End If
		Else
			' No vertex on the plane: the vertex whose sign differs from both others is cut off by
			' the two edges leaving it. Example: plane z = 0 with vertices
			' (0,0,1),(2,0,-1),(0,2,-1) gives 1,-1,-1, so the points are (1,0,0) and (0,1,0). All
			' one sign leaves num_int = 0.
			If dist1 * dist2 < 0.0# And dist1 * dist3 < 0.0# Then
				plane_triangle_int_add_3d(x1, y1, z1, x2, y2, z2, dist1, dist2, num_int, x, y, z) 'punto intersezione tra il piano e il lato comune ai triangoli 1 e 3
				plane_triangle_int_add_3d(x1, y1, z1, x3, y3, z3, dist1, dist3, num_int, x, y, z) 'punto intersezione tra il piano e il lato comune ai triangoli 1 e 2
			ElseIf dist2 * dist1 < 0.0# And dist2 * dist3 < 0.0# Then 
				plane_triangle_int_add_3d(x2, y2, z2, x1, y1, z1, dist2, dist1, num_int, x, y, z)
				plane_triangle_int_add_3d(x2, y2, z2, x3, y3, z3, dist2, dist3, num_int, x, y, z)
			ElseIf dist3 * dist1 < 0.0# And dist3 * dist2 < 0.0# Then 
				plane_triangle_int_add_3d(x3, y3, z3, x1, y1, z1, dist3, dist1, num_int, x, y, z)
				plane_triangle_int_add_3d(x3, y3, z3, x2, y2, z2, dist3, dist2, num_int, x, y, z)
			End If
		End If

	End Sub


	Private Sub plane_imp_triangle_near_3d(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal z3 As Double, ByVal A As Double, ByVal b As Double, ByVal C As Double, ByVal d As Double, ByRef dist As Double, ByRef num_near As Integer, ByRef x() As Double, ByRef y() As Double, ByRef z() As Double)
		'PLANE_3D plane_imp_triangle_near_3d: points on triangle closest to plane, in 3D.


		Dim dist1, dist2, dist3 As Double
		Dim xint, yint, zint As Double
		Dim xnear, ynear, znear As Double
		' Arrays are written without ReDim, so the caller must size them. Edge 1 adds up to 2
		' entries and each tying edge up to 2 more, reaching index 6.
		num_near = 0

		' Each edge yields its nearest point (xnear) and that point's projection on the plane
		' (xint); the projection is stored only when the distance is above zero.
		plane_imp_line_seg_near_3d(x1, y1, z1, x2, y2, z2, A, b, C, d, dist1, xint, yint, zint, xnear, ynear, znear)

		dist = dist1
		num_near = num_near + 1
		x(num_near) = xnear
		y(num_near) = ynear
		z(num_near) = znear

		If dist1 > 0 Then
			num_near = num_near + 1
			x(num_near) = xint
			y(num_near) = yint
			z(num_near) = zint
		End If


		plane_imp_line_seg_near_3d(x2, y2, z2, x3, y3, z3, A, b, C, d, dist2, xint, yint, zint, xnear, ynear, znear)

		' A strictly closer edge restarts the list and an equal distance appends. The equality is
		' exact, so rounding-level near ties stay separate.
		If dist2 < dist Then
			num_near = 0
			dist = dist2

			num_near = num_near + 1
			x(num_near) = xnear
			y(num_near) = ynear
			z(num_near) = znear

			If dist2 > 0.0# Then
				num_near = num_near + 1
				x(num_near) = xint
				y(num_near) = yint
				z(num_near) = zint
			End If
		ElseIf dist2 = dist Then 
			num_near = num_near + 1
			x(num_near) = xnear
			y(num_near) = ynear
			z(num_near) = znear
			If dist2 > 0.0# Then
				num_near = num_near + 1
				x(num_near) = xint
				y(num_near) = yint
				z(num_near) = zint
			End If
		End If


		plane_imp_line_seg_near_3d(x3, y3, z3, x1, y1, z1, A, b, C, d, dist3, xint, yint, zint, xnear, ynear, znear)

		' Same rule for the closing edge P3-P1.
		If dist3 < dist Then
			num_near = 0
			dist = dist3

			num_near = num_near + 1
			x(num_near) = xnear
			y(num_near) = ynear
			z(num_near) = znear

			If dist3 > 0.0# Then
				num_near = num_near + 1
				x(num_near) = xint
				y(num_near) = yint
				z(num_near) = zint
			End If
		ElseIf dist3 = dist Then 
			num_near = num_near + 1
			x(num_near) = xnear
			y(num_near) = ynear
			z(num_near) = znear
			If dist3 > 0.0# Then
				num_near = num_near + 1
				x(num_near) = xint
				y(num_near) = yint
				z(num_near) = zint
			End If
		End If

	End Sub


	Private Function plane_imp_line_seg_near_3d(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, ByVal A As Double, ByVal b As Double, ByVal C As Double, ByVal d As Double, ByRef dist As Double, ByRef xp As Double, ByRef yp As Double, ByRef zp As Double, ByRef xls As Double, ByRef yls As Double, ByRef zls As Double) As Boolean
		'PLANE_3D plane_imp_line_seg_near_3d: nearest line segment point to plane, 3D.
		Dim norm As Double
		Dim xa, yb, zc, dn, t As Double
		Dim dist1, dist2 As Double
		xls = 0.0#
		yls = 0.0#
		zls = 0.0#
		xp = 0.0#
		yp = 0.0#
		zp = 0.0#

		' With a zero normal the function returns False, with the point outputs zeroed and dist
		' untouched.
		norm = Math.Sqrt((A * A) + (b * b) + (C * C))


		If norm = 0.0# Then
			plane_imp_line_seg_near_3d = False
			Exit Function
		End If

		' Normalizing turns dist1 and dist2 into true signed distances, so subtracting normal
		' times distance gives the foot of the perpendicular.
		xa = A / norm
		yb = b / norm
		zc = C / norm
		dn = d / norm

		If x1 = x2 And y1 = y2 And z1 = z2 Then
			'P1 e P2 stesso punto
			dist1 = xa * (x1) + yb * (y1) + zc * (z1) + dn

			dist = Math.Abs(dist1)
			xls = x1
			yls = y1
			zls = z1

			xp = xls - (xa * dist1)
			yp = yls - (yb * dist1)
			zp = zls - (zc * dist1)

			plane_imp_line_seg_near_3d = True
			Exit Function
		End If

		'1st end point.
		dist1 = xa * (x1) + yb * (y1) + zc * (z1) + dn

		'2nd end point.
		dist2 = xa * (x2) + yb * (y2) + zc * (z2) + dn

		' Both ends on the same side: the closer end is nearest, and on equal distance the second
		' end wins.
		If (dist1 > 0.0# And dist2 > 0.0#) Or (dist1 < 0.0# And dist2 < 0.0#) Then
			If Math.Abs(dist1) < Math.Abs(dist2) Then
				xls = x1
				yls = y1
				zls = z1

				xp = xls - (xa * dist1)
				yp = yls - (yb * dist1)
				zp = zls - (zc * dist1)

				dist = Math.Abs(dist1)
			Else

				xls = x2
				yls = y2
				zls = z2
				dist = Math.Abs(dist2)


				xp = xls - (xa * dist2)
				yp = yls - (yb * dist2)
				zp = zls - (zc * dist2)
			End If
		Else
			If dist1 = 0.0# Then
				t = 0.0#
			ElseIf dist2 = 0.0# Then 
				t = 1.0#
			Else
				' Linear interpolation of the signed distance. Example: dist1 = 1, dist2 = -3 give
				' t = 0.75 and point 0.75*P1 + 0.25*P2, where the distance is 0.75 - 0.75 = 0.
				t = dist2 / (dist2 - dist1)
			End If
			xls = t * (x1) + (1.0# - t) * (x2)
			yls = t * (y1) + (1.0# - t) * (y2)
			zls = t * (z1) + (1.0# - t) * (z2)

			xp = xls
			yp = yls
			zp = zls

			dist = 0.0#
		End If

		plane_imp_line_seg_near_3d = True

	End Function


	Private Sub plane_triangle_int_add_3d(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, ByVal dist1 As Double, ByVal dist2 As Double, ByRef num_int As Integer, ByRef x() As Double, ByRef y() As Double, ByRef z() As Double)
		' PLANE_3D plane_triangle_int_add_3d: add an intersection of 3d plane and a triangle.
		Dim t As Double
		' Adds at most one point: an edge end exactly on the plane, else the crossing point when
		' the ends have opposite signs, while same-sign ends add nothing. ReDim Preserve grows the
		' arrays so the new point lands at the new num_int.
		If dist1 = 0.0# Then
			num_int = num_int + 1
			ReDim Preserve x(num_int), y(num_int), z(num_int)
			x(num_int) = x1
			y(num_int) = y1
			z(num_int) = z1
		ElseIf dist2 = 0.0# Then 
			num_int = num_int + 1
			ReDim Preserve x(num_int), y(num_int), z(num_int)
			x(num_int) = x2
			y(num_int) = y2
			z(num_int) = z2
		ElseIf dist1 * dist2 < 0.0# Then
			' t weights the first end; dist1 = 2, dist2 = -2 give t = 0.5, the midpoint.
			t = dist2 / (dist2 - dist1)
			num_int = num_int + 1
			ReDim Preserve x(num_int), y(num_int), z(num_int)
			x(num_int) = t * x1 + (1.0# - t) * x2
			y(num_int) = t * y1 + (1.0# - t) * y2
			z(num_int) = t * z1 + (1.0# - t) * z2
		End If

	End Sub


End Module
