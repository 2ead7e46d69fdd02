' Provides helpers for shapefile import. They find a label point inside a polygon, re-decode
' attribute text in a chosen encoding, and project latitude and longitude with ellipsoidal
' Mercator and gnomonic formulas. They also show an encoding error message and clean DBF field
' names. The polygon routines take 1-based point arrays, and CalculCentre uses PolygonArea as the
' divisor for its centroid. The Mercator helpers both go through MERCATOR_deg_rad, and no routine
' keeps state between calls.
Imports Rennodex.CListe_Objets

Partial Module IMPORTER_SHP

    ''' <summary>
    ''' PolyPoints is read from index 1 to nPointsTotal. A closed copy goes into PPts, and a GDI+
    ''' Region built from it tests whether a candidate point lies inside. nPointsTotal is ByVal, so
    ''' its increment stays local. Example: for the square (0,0),(2,0),(2,2),(0,2) the cross
    ''' products are 0,4,4,0, both weighted sums are 24 and the area is 4, so the centroid is 24/6/4
    ''' = (1,1).
    ''' </summary>
    Public Function CalculCentre(ByVal PolyPoints() As System.Drawing.PointF, ByVal nPointsTotal As Long) As PointF
        Dim CentreGravite As New System.Drawing.PointF
        Dim Cx As Double
        Dim Cy As Double
        Dim i As Long
        Dim Aire As Double
        Dim ProduitCroise, SommeCroise As Double
        Dim PPts() As System.Drawing.PointF
        Dim Agr As System.Drawing.Drawing2D.GraphicsPath
        Dim Reg As Region
        ' Index 0 keeps its default value, and slot nPointsTotal+1 receives the copy of point 1
        ' that closes the ring.
        ReDim PPts(0 To nPointsTotal + 1)
        'centroide
        For i = 1 To nPointsTotal
            PPts(i).X = PolyPoints(i).X
            PPts(i).Y = PolyPoints(i).Y
        Next i
        nPointsTotal += 1
        PPts(nPointsTotal).X = PolyPoints(1).X
        PPts(nPointsTotal).Y = PolyPoints(1).Y
        Agr = New System.Drawing.Drawing2D.GraphicsPath
        Agr.AddPolygon(PPts)
        Reg = New Region(Agr)

        Cx = 0
        Cy = 0
        ' Applies the shoelace formula over each edge i to i+1, including the closing edge.
        ' SommeCroise ends as twice the signed area: positive for counter-clockwise rings when y
        ' points up.
        For i = 1 To nPointsTotal - 1
            ProduitCroise = (PPts(i).X * PPts(i + 1).Y - PPts(i + 1).X * PPts(i).Y)
            Cx += (PPts(i).X + PPts(i + 1).X) * ProduitCroise
            Cy += (PPts(i).Y + PPts(i + 1).Y) * ProduitCroise
            SommeCroise += ProduitCroise
        Next i
        ' PolygonArea returns an absolute value, so a clockwise ring (negative sum of cross
        ' products) leaves both sums negated here.
        Aire = PolygonArea(PPts, nPointsTotal)
        Cx = Cx / 6 / Aire
        Cy = Cy / 6 / Aire
        ' Flips both signs for a clockwise ring, which undoes that negation.
        If SommeCroise < 0 Then
            Cx = -Cx
            Cy = -Cy
        End If

        ' A degenerate ring has zero area, so 0/0 gives NaN. The If is then skipped and the
        ' function reaches End Function without a Return, so VB returns the default PointF (0,0).
        If Double.IsNaN(Cx) = False AndAlso Double.IsNaN(Cy) = False Then
            CentreGravite.X = Cx
            CentreGravite.Y = Cy

            ' A concave ring can have its centroid outside the shape. The first fallback is the
            ' bounding-box centre. Next come points a quarter and three quarters along the box's
            ' middle lines, then the four points at quarter offsets on both axes. The first one
            ' the region contains is kept.
            If Reg.IsVisible(CentreGravite) = False Then
                'En cas préalable, obtenir les coordonnées du rectangle englobant
                Dim MinX As Double = 1.0E+99
                Dim MinY As Double = 1.0E+99
                Dim MaxX As Double = -1.0E+99
                Dim MaxY As Double = -1.0E+99
                ' The closing point repeats point 1, so including it does not change the extremes.
                For i = 1 To nPointsTotal
                    MinX = Math.Min(MinX, PPts(i).X) : MaxX = Math.Max(MaxX, PPts(i).X)
                    MinY = Math.Min(MinY, PPts(i).Y) : MaxY = Math.Max(MaxY, PPts(i).Y)
                Next
                Dim W As Double = MaxX - MinX
                Dim H As Double = MaxY - MinY
                'Tester le centre d'abord
                CentreGravite.X = MinX + (W / 2)
                CentreGravite.Y = MinY + (H / 2)
                If Not Reg.IsVisible(CentreGravite) Then
                    'Tester le tiers supérieur
                    CentreGravite.X = MinX + (W / 2)
                    CentreGravite.Y = MinY + (H * 0.25)
                    If Not Reg.IsVisible(CentreGravite) Then
                        'Tester le tiers inférieur
                        CentreGravite.X = MinX + (W / 2)
                        CentreGravite.Y = MinY + (H * 0.75)
                        If Not Reg.IsVisible(CentreGravite) Then
                            'Tester le tiers gauche
                            CentreGravite.X = MinX + (W * 0.25)
                            CentreGravite.Y = MinY + (H / 2)
                            If Not Reg.IsVisible(CentreGravite) Then
                                'Tester le tiers droit
                                CentreGravite.X = MinX + (W * 0.75)
                                CentreGravite.Y = MinY + (H / 2)
                                If Not Reg.IsVisible(CentreGravite) Then
                                    'Tester le quart inférieur gauche
                                    CentreGravite.X = MinX + (W * 0.25)
                                    CentreGravite.Y = MinY + (H * 0.25)
                                    If Not Reg.IsVisible(CentreGravite) Then
                                        'Tester le quart inférieur droit
                                        CentreGravite.X = MinX + (W * 0.25)
                                        CentreGravite.Y = MinY + (H * 0.75)
                                        If Not Reg.IsVisible(CentreGravite) Then
                                            'Tester le quart supérieur gauche
                                            CentreGravite.X = MinX + (W * 0.75)
                                            CentreGravite.Y = MinY + (H * 0.25)
                                            If Not Reg.IsVisible(CentreGravite) Then
                                                'Tester le quart supérieur droit
                                                CentreGravite.X = MinX + (W * 0.75)
                                                CentreGravite.Y = MinY + (H * 0.75)
                                                If Not Reg.IsVisible(CentreGravite) Then
                                                    'Autre méthode : le premier sommet du premier quart du polygone
                                                    CentreGravite.X = PPts(1 + nPointsTotal / 4).X
                                                    CentreGravite.Y = PPts(1 + nPointsTotal / 4).Y
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            End If

            Return CentreGravite
        End If
    End Function

    ''' <summary>
    ''' Adds the trapezoid under each edge, x difference times mean height, to get the signed area.
    ''' Math.Abs drops the orientation, so CalculCentre keeps it through SommeCroise. The ring must
    ''' be closed, or the last edge is left out. For the square above the sum is -4, returned as 4.
    ''' </summary>
    Private Function PolygonArea(ByVal PolyPoints() As System.Drawing.PointF, ByVal nPointsTotal As Long) As Double
        Dim Aire As Double = 0

        For i As Long = 1L To nPointsTotal - 1
            Aire += (PolyPoints(i + 1).X - PolyPoints(i).X) * (PolyPoints(i + 1).Y + PolyPoints(i).Y) / 2
        Next i
        Return Math.Abs(Aire)
    End Function

    ''' <summary>
    ''' Only the exact spellings listed are matched; other names, such as "Utf8", go to GetEncoding.
    ''' The DEFAULT spellings return the input without re-decoding. Any exception, such as an
    ''' unknown encoding name, also returns the input unchanged.
    ''' </summary>
    Public Function ChaineEncoding(ByVal ChaineAEncoder As String, ByVal Encoding As String) As String
        Dim BytesChaine() As Byte             ' chaine d'origine
        Try
            ' The text was read in code page 28591 (LireDBF2), one character a byte, so the same
            ' code page gives back the file's bytes, which are reread in the requested encoding.
            BytesChaine = System.Text.Encoding.GetEncoding(28591).GetBytes(ChaineAEncoder)
            Select Case Encoding
                Case "DEFAULT", "Default", "default"
                    ChaineEncoding = ChaineAEncoder
                Case "ASCII", "Ascii", "ascii"
                    ChaineEncoding = System.Text.Encoding.ASCII.GetString(BytesChaine)
                Case "BIGENDIANUNICODE", "BigEndianUnicode", "bigendianunicode"
                    ChaineEncoding = System.Text.Encoding.BigEndianUnicode.GetString(BytesChaine)
                Case "UNICODE", "Unicode", "unicode"
                    ChaineEncoding = System.Text.Encoding.Unicode.GetString(BytesChaine)
                Case "UTF32", "UTF-32", "utf32", "utf-32"
                    ChaineEncoding = System.Text.Encoding.UTF32.GetString(BytesChaine)
                Case "UTF8", "UTF-8", "utf8", "utf-8"
                    ChaineEncoding = System.Text.Encoding.UTF8.GetString(BytesChaine)
                Case Else
                    ChaineEncoding = System.Text.Encoding.GetEncoding(Encoding).GetString(BytesChaine)
            End Select
        Catch ex As Exception
            Return ChaineAEncoder
        End Try
        Return ChaineEncoding
    End Function

    Private Function MERCATOR_deg_rad(ByVal deg As Double) As Double
        Return deg * Math.PI / 180.0#
    End Function
    ''' <summary>
    ''' Easting is the equatorial radius times longitude in radians; longitude 180 gives about
    ''' 20037508.34 m.
    ''' </summary>
    Private Function MERCATOR_merc_x(ByVal lon As Double) As Double
        Dim radius_major As Double = 6378137.0#
        Return radius_major * MERCATOR_deg_rad(lon)
    End Function
    ''' <summary>
    ''' Computes Mercator northing on the WGS84 ellipsoid, with eccentricity derived from the ratio
    ''' of the two semi-axes. Latitude is clamped to ±89.5 because at a pole ts reaches 0 and Log
    ''' diverges. At latitude 0, con is 1 and ts is tan(π/4) = 1, so the result is 0.
    ''' </summary>
    Private Function MERCATOR_merc_y(ByVal lat As Double) As Double
        Dim radius_major As Double = 6378137.0#
        Dim radius_minor As Double = 6356752.3142#
        If lat > 89.5 Then lat = 89.5
        If lat < -89.5 Then lat = -89.5
        Dim temp As Double = radius_minor / radius_major
        Dim eccent As Double = Math.Sqrt(1.0 - (temp ^ 2))

        Dim phi As Double = MERCATOR_deg_rad(lat)

        Dim sinphi As Double = Math.Sin(phi)

        Dim con As Double = eccent * sinphi
        Dim com As Double = 0.5 * eccent
        ' This factor corrects the spherical term for the ellipsoid; with zero eccentricity it
        ' equals 1 and the formula becomes spherical Mercator.
        con = Math.Pow((1.0 - con) / (1.0 + con), com)
        Dim ts As Double = Math.Tan(0.5 * (Math.PI * 0.5 - phi)) / con
        Return 0 - radius_major * Math.Log(ts)

    End Function
    ''' <summary>
    ''' Both denominators are the cosine of the angular distance from the centre (Lat0, Lon0). They
    ''' reach zero 90° away, giving infinite or undefined output, and go negative for points on the
    ''' far hemisphere. At the centre itself both outputs are 0. The ByRef outputs come in the order
    ''' ProjY, then ProjX.
    ''' </summary>
    Private Sub ProjectionGnomonique(ByVal Lat As Double, ByVal Lon As Double, ByVal Lat0 As Double, ByVal Lon0 As Double, ByRef ProjY As Double, ByRef ProjX As Double)
        'Lon et Lat en radians en radians, le calcul est fait directemen en coordonnées cartésiennes, le résultat (coordonnées cartésiennes) retourné ici en radians
        'ProjX : East, ProjY : North
        Dim Numerator As Double = Math.Cos(Lat) * Math.Sin(Lon - Lon0)
        Dim DenumeratorX As Double = (Math.Sin(Lat) * Math.Sin(Lat0)) + (Math.Cos(Lat) * Math.Cos(Lat0) * Math.Cos(Lon - Lon0))
        ProjX = Numerator / DenumeratorX
        Numerator = Math.Sin(Lat) * Math.Cos(Lat0) - Math.Cos(Lat) * Math.Sin(Lat0) * Math.Cos(Lon - Lon0)
        Dim DenumeratorY As Double = Math.Sin(Lat) * Math.Sin(Lat0) + Math.Cos(Lat) * Math.Cos(Lat0) * Math.Cos(Lon - Lon0)
        ProjY = Numerator / DenumeratorY
    End Sub

    ''' <summary>
    ''' Joins three resource texts, looked up by key, with blank lines between them and shows them
    ''' in an information box.
    ''' </summary>
    Private Sub ErreurEncodageSHP()
        MsgBox(_INITIALISATIONS.RechercheResource("T0159") & vbCrLf & vbCrLf &
                  _INITIALISATIONS.RechercheResource("T0160") & vbCrLf & vbCrLf &
                  _INITIALISATIONS.RechercheResource("T0161"), MsgBoxStyle.Information, "Rennodex")
    End Sub
    ''' <summary>
    ''' Uppercases each character and removes every NUL (code 0) wherever it occurs; all other
    ''' characters, including spaces, are kept. For example, "nom" followed by two NULs becomes
    ''' "NOM", and empty input gives "".
    ''' </summary>
    Public Function NettoyerNomVarDBF(texte As String) As String
        Dim s As String = ""
        Dim c As String
        Dim t As Integer

        For nn As Long = 1 To Len(texte)
            c = UCase(Mid(texte, nn, 1))
            t = AscW(c)
            If t <> 0 Then
                s &= c
            End If
        Next
        NettoyerNomVarDBF = s
    End Function

End Module
