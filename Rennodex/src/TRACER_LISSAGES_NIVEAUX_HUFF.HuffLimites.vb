' Builds and draws the boundary lines between the zones of influence of pairs of circles held in
' CarteEnCercles. C9e_HuffCalculLimitesInfluence compares every pair once. For equal values it
' scans the perpendicular bisector of the two centres. For unequal values it scans the circle of
' points whose distances to the two centres are in the ratio of their values. In both cases
' C9f_HuffTypeAttraction classifies sample points and bisection locates where the classification
' changes. The crossings are appended as coded records to the shared arrays Limites (screen
' coordinates) and LimitesPost (coordinates converted by the C8m/C8n functions), with
' ErreurCalculLimite reporting failure. C9e_HuffTracerLimitesInfluence must run afterwards to clip
' and draw those records.
Partial Module TRACER_LISSAGES_NIVEAUX_HUFF

    '
    'Calcul des limites de contour dans la zone d'influence des cercles
    '
    Sub C9e_HuffCalculLimitesInfluence()
        ' Rebuilds Limites and LimitesPost from scratch. A record is a code followed by its data:
        ' 9, x, y, value for a header, or 2 or 3, x, y for a point. Records start at index 1 and
        ' the arrays are trimmed to the last used slot on success. Limite counts used slots and
        ' starts at 0.
        Dim Xa As Double, Ya As Double, Xb As Double, Yb As Double
        Dim NombreLimite As Long
        '
        ErreurCalculLimite = False
        ' Discards earlier results. LimitesPost is not reset here, but it is resized alongside
        ' Limites at the first append, because Limite plus 4 (or plus 3) already exceeds the bound
        ' of 1.
        ReDim Limites(1)
        '
        ' Pour chaque COMPARAISON de cercle Id - Cercle Jd
        '
        Dim NumCerclesFin As Long, NumCercleId As Long, NumCercleJd As Long
        Dim CercleEcranIdXs As Double, CercleEcranIdYs As Double, CercleEcranIdVal As Double
        Dim CercleEcranJdXs As Double, CercleEcranJdYs As Double, CercleEcranJdVal As Double
        Dim IdenCercleId As String, IdenCercleJd As String
        Dim NomCercleId As String, NomCercleJd As String
        Dim NItMil As Double

        ' Recopies des infos cercles dans des variables de travaux
        NumCerclesFin = UBound(CarteEnCercles)
        ' Local copies are indexed 1..NumCerclesFin as in CarteEnCercles, with index 0 unused.
        ' CercleValeur is rescaled below, so only these copies change and the circle records keep
        ' their values.
        Dim CercCoordEcran_X(NumCerclesFin) As Double
        Dim CercCoordEcran_Y(NumCerclesFin) As Double
        Dim CercleValeur(NumCerclesFin) As Double
        Dim CercIden(NumCerclesFin) As String
        Dim CercNom(NumCerclesFin) As String
        Dim Xcercle As Long, Ycercle As Double
        For Xcercle = 1 To NumCerclesFin
            With CarteEnCercles(Xcercle)
                CercCoordEcran_X(Xcercle) = .CoordCercleEcran.X
                CercCoordEcran_Y(Xcercle) = .CoordCercleEcran.Y
                ' The signed value is kept so that the sign survives the exponent rescaling below.
                CercleValeur(Xcercle) = .ValeurStatCercleSignee
                CercIden(Xcercle) = .IdenCercle
                CercNom(Xcercle) = .NomCercle
            End With
        Next Xcercle
        ' Limites du calcul
        Dim XminEcran As Double, XmaxEcran As Double, YmaxEcran As Double, YminEcran As Double
        ' The calculation area is the screen extent of all layers; its half-diagonal becomes the
        ' search radius.
        XminEcran = XminEcranTousCalques : XmaxEcran = XmaxEcranTousCalques : YminEcran = YminEcranTousCalques : YmaxEcran = YmaxEcranTousCalques
        ' Coefficient d'exposant
        Dim Exposant As Double
        ' Val reads the leading number of the combo text, so empty or non-numeric text gives 0,
        ' which is replaced by 2; anything above 5 is capped at 5, while fractions and negatives
        ' pass through unchanged.
        Exposant = Val(Fform1.ComboBox2.Text) : Select Case Exposant : Case 0 : Exposant = 2 : Case Is > 5 : Exposant = 5
        End Select
        '
        'Marge : Cote de la maille pour la recherche du sommet de l'inconu
        Dim MargeCvg As Double
        ' Convergence width of the bisection searches: a crossing is located to within 0.01 screen
        ' units, measured along the line or as arc length on a circle.
        MargeCvg = 0.01
        '
        ' Marge : Cote de la maille pour la recherche du sommet de l'inconu
        Dim Marge As Double
        Marge = 50
        '
        Dim NItMilLimite As Double
        ' Sampling interval, at least 1; for a width of 1500 it is 30. The equal-value branch
        ' overwrites it with width/150 (10 for 1500), and that value then stays in force for every
        ' later pair, including the unequal-value case, which uses it as the arc length between
        ' samples.
        NItMilLimite = Int((XmaxEcran - XminEcran) / Marge)
        If NItMilLimite <= 0 Then NItMilLimite = 1
        '
        ' Radian
        Dim MarquageAngle As Double
        ' One degree in radians, about 0.01745; the full-circle scan uses 5 of these as its
        ' default angular step.
        MarquageAngle = 1 * 2 * 3.1415927 / 360
        '
        ' Point central
        Dim XcentreEcran As Double, YcentreEcran As Double
        XcentreEcran = (XminEcran + XmaxEcran) / 2 : YcentreEcran = (YminEcran + YmaxEcran) / 2
        '
        If (XmaxEcran - XcentreEcran) ^ 2 + (YmaxEcran - YcentreEcran) ^ 2 < 0 Then
            ErreurCalculLimite = True : Exit Sub
        End If
        Dim RayonRechercheMax As Double
        ' Radius of the disc around the screen centre that circumscribes the calculation
        ' rectangle; for 1500 by 900 it is sqrt(750²+450²) ≈ 874.6. Bisector scans cover about ±2
        ' times this, and circle scans are limited to the part facing this disc.
        RayonRechercheMax = Math.Sqrt((XmaxEcran - XcentreEcran) ^ 2 + (YmaxEcran - YcentreEcran) ^ 2)
        '
        If Exposant <> 1 Then
            If Exposant = 0 Then ErreurCalculLimite = True : Exit Sub
            Dim Cval As Double : Cval = 1 / Exposant
            For NumCercleId = 1 To NumCerclesFin
                ' Each value becomes sign(v)·|v|^(1/Exposant), so with the default 2 a value of -9
                ' becomes -3. All later comparisons and ratio circles use these rescaled values;
                ' an exponent of 1 skips the step since it would change nothing.
                CercleValeur(NumCercleId) = Math.Sign(CercleValeur(NumCercleId)) * Math.Abs(CercleValeur(NumCercleId)) ^ Cval
            Next NumCercleId
        End If
        '
        ' AGREGATION DES LIMITES ADJACENTES
        '
        Dim Limite As Long, La As Long, Lb As Long, L1 As Long, L2 As Long, L3 As Long, NumCercleX As Long
        '
        ' Affichage de l'acquisition manuelle (boite de dialogue)
        FICHIER_UTILITAIRES.Fform1.PictureBox3.Hide()
        FICHIER_UTILITAIRES.Fform1.GroupBox2.Text = RechercheResource("T0540")
        ' Progress bar runs over the outer loop, one tick per reference circle.
        BarreInitialiser_Form1(NumCerclesFin - 1)
        ' Boucle sur les cercles
        For NumCercleJd = 1 To NumCerclesFin - 1
            ' Each unordered pair is visited once, Jd before Id; the label shows the name, or the
            ' identifier when the name is empty.
            If CercNom(NumCercleJd) <> "" Then IdenCercleJd = RTrim(CercNom(NumCercleJd)) Else IdenCercleJd = RTrim(CercIden(NumCercleJd))
            FICHIER_UTILITAIRES.Fform1.GroupBox2.Text = RechercheResource("T0438") & " " & IdenCercleJd & " (" & NumCercleJd.ToString & "/" & NumCerclesFin.ToString & ") " & RechercheResource("T0439")
            BarreMAJ_Form1(NumCercleJd)
            '
            For NumCercleId = NumCercleJd + 1 To NumCerclesFin
                If CercNom(NumCercleJd) <> "" Then NomCercleId = RTrim(CercNom(NumCercleId)) Else NomCercleId = RTrim(CercIden(NumCercleId))
                ' L1 = 1 means no crossing has been found yet for this pair, so a header record 9
                ' may still be written before its first crossing.
                L1 = 1
                '
                Dim XcercleId As Double, XcercleJd As Double, YcercleId As Double, YcercleJd As Double
                Dim MediatX As Double, MediatY As Double
                Dim CoeffA As Double, CoeffB As Double, DistanceBissec As Double
                Dim NbreItMil As Long, MarqueurItMil As Double
                Dim XmilieuEcran As Double, YmilieuEcran As Double
                Dim NombrePoints As Long, NumPoint As Long
                Dim ValeurA As Long, ValeurB As Long
                Dim CoordX As Double, CoordY As Double
                Dim XsA As Double, YsA As Double, Valeur As Long
                '
                ' Le cas des comparaisons de cercles de valeurs identiques
                '
                If CercleValeur(NumCercleJd) = CercleValeur(NumCercleId) Then
                    ' Calcul de la médiatrice des 2 cercles
                    XcercleId = CercCoordEcran_X(NumCercleId) - CercCoordEcran_X(NumCercleJd)
                    YcercleId = CercCoordEcran_Y(NumCercleId) - CercCoordEcran_Y(NumCercleJd)
                    ' Rayon cercleA vers cercleB
                    If XcercleId ^ 2 + YcercleId ^ 2 < 0 Then
                        ErreurCalculLimite = True : Exit Sub
                    End If
                    ' Equal values: the scanned curve is the perpendicular bisector of the two
                    ' centres. XcercleId/YcercleId is the vector from Jd to Id and DistanceBissec
                    ' its length.
                    DistanceBissec = Math.Sqrt(XcercleId ^ 2 + YcercleId ^ 2)
                    'Point central de la bissèctrice
                    MediatX = (CercCoordEcran_X(NumCercleJd) + CercCoordEcran_X(NumCercleId)) / 2
                    MediatY = (CercCoordEcran_Y(NumCercleJd) + CercCoordEcran_Y(NumCercleId)) / 2
                    '
                    ' Si la distance entre les cercles est nulle
                    If DistanceBissec = 0 Then
                        ' Coincident centres give no bisector direction. Unlike the other error
                        ' exits, this one also closes the progress bar and shows PictureBox3
                        ' again.
                        ErreurCalculLimite = True
                        FICHIER_UTILITAIRES.BarreFermer_Form1()
                        FICHIER_UTILITAIRES.Fform1.PictureBox3.Show()
                        Exit Sub
                    End If
                    ' Calcul du vecteur normé de la bissectrice
                    ' d'où il est facile de déduire l'équation de la droite
                    CoeffA = -YcercleId / DistanceBissec
                    CoeffB = XcercleId / DistanceBissec
                    '
                    ' Nombre d'itérations pour le calcul de la limite
                    ' DE PART ET D'AUTRE DU POINT CENTRAL
                    If Marge * 3 = 0 Then
                        ErreurCalculLimite = True : Exit Sub
                    End If
                    NItMilLimite = Int((XmaxEcran - XminEcran) / (Marge * 3))
                    If NItMilLimite <= 0 Then NItMilLimite = 1
                    If NItMilLimite * 3 = 0 Then
                        ErreurCalculLimite = True : Exit Sub
                    End If
                    ' Number of samples covering 4·RayonRechercheMax; with a step of 10 and a
                    ' radius of 874.6 it is Int(349.8) = 349.
                    NbreItMil = Int(4 * RayonRechercheMax / NItMilLimite)
                    '
                    ' Marqueur d'itération positif (100 pixels)
                    NItMil = NItMilLimite
                    NItMilLimite = Int((XmaxEcran - XminEcran) / (Marge * 3))
                    If NItMilLimite <= 0 Then NItMilLimite = 1
                    '
                    ' Coordonnées des dernier points (mis à jour pendant le tracé)
                    ValeurB = 2
                    '
                    ' On part du centre
                    MarqueurItMil = -2 * RayonRechercheMax
                    ' The scan starts at -2·RayonRechercheMax and steps forward before each
                    ' sample, so with the numbers above it runs from about -1739 to +1741 around
                    ' the midpoint. ValeurB starts at 2, so a first sample classified other than 2
                    ' already counts as a crossing.
                    For NumPoint = 1 To NbreItMil
                        MarqueurItMil = MarqueurItMil + NItMil
                        XmilieuEcran = MediatX + CoeffA * MarqueurItMil
                        YmilieuEcran = MediatY + CoeffB * MarqueurItMil
                        ValeurA = ValeurB
                        ' C9f_HuffTypeAttraction classifies the sample for this pair.
                        ' ErreurCalculLimite is re-read after the classification calls, and the
                        ' sub returns at once when it is set.
                        ValeurB = C9f_HuffTypeAttraction(XmilieuEcran, YmilieuEcran, NumCercleJd, NumCercleId, NumCerclesFin, MargeCvg, XminEcran, XmaxEcran, YminEcran, YmaxEcran, CercCoordEcran_X, CercCoordEcran_Y, CercleValeur)
                        If ErreurCalculLimite Then Exit Sub
                        If ValeurB <> ValeurA Then
                            Dim MarqueurA As Double, MarqueurB As Double
                            ' The crossing lies between the previous sample (MarqueurB, still
                            ' ValeurA) and the current one (MarqueurA, new value).
                            MarqueurA = MarqueurItMil : MarqueurB = MarqueurItMil - NItMil
                            Dim Marqueur As Double
                            ' Dichotomie
                            Do
                                Marqueur = (MarqueurB + MarqueurA) / 2
                                XsA = MediatX + CoeffA * Marqueur
                                YsA = MediatY + CoeffB * Marqueur
                                ' The point is computed before the exit test, so XsA/YsA end at
                                ' the midpoint of the final interval; a first interval of 10 needs
                                ' 10 halvings to drop below 0.01.
                                If Math.Abs(MarqueurB - MarqueurA) < MargeCvg Then Exit Do
                                Valeur = C9f_HuffTypeAttraction(XsA, YsA, NumCercleJd, NumCercleId, NumCerclesFin, MargeCvg, XminEcran, XmaxEcran, YminEcran, YmaxEcran, CercCoordEcran_X, CercCoordEcran_Y, CercleValeur)
                                If ErreurCalculLimite Then Exit Sub
                                ' A midpoint that differs from ValeurA replaces the new-value end,
                                ' otherwise the old-value end, so the crossing always stays inside
                                ' the interval.
                                If Valeur <> ValeurA Then
                                    MarqueurA = Marqueur
                                Else
                                    MarqueurB = Marqueur
                                End If
                            Loop
                            ' On mémorise les valeurs adjacentes
                            Lb = ValeurB
                            If L1 = 1 Then
                                L1 = 0
                                ' Header only before the pair's first crossing, and only when the
                                ' midpoint of the two centres is itself classified 3. It stores
                                ' that midpoint and Jd's rescaled value; no value is written to
                                ' LimitesPost for the value slot.
                                If C9f_HuffTypeAttraction(MediatX, MediatY, NumCercleJd, NumCercleId, NumCerclesFin, MargeCvg, XminEcran, XmaxEcran, YminEcran, YmaxEcran, CercCoordEcran_X, CercCoordEcran_Y, CercleValeur) = 3 Then
                                    If ErreurCalculLimite Then Exit Sub
                                    ' Grows both arrays by 10000 slots when fewer than the 4 about
                                    ' to be written remain, keeping LimitesPost the same length as
                                    ' Limites.
                                    Limite = Limite + 1 : If Limite + 4 > UBound(Limites) Then ReDim Preserve Limites(UBound(Limites) + 10000) : ReDim Preserve LimitesPost(UBound(Limites))
                                    Limites(Limite) = 9 : LimitesPost(Limite) = 9
                                    Limite = Limite + 1 : Limites(Limite) = MediatX : LimitesPost(Limite) = C8m_LissagesCalculMaillePost_X(MediatX)
                                    Limite = Limite + 1 : Limites(Limite) = MediatY : LimitesPost(Limite) = C8n_LissagesCalculMaillePost_Y(MediatY)
                                    Limite = Limite + 1 : Limites(Limite) = CercleValeur(NumCercleJd)
                                End If
                            End If
                            ' Crossing record: the code, then the bisection point.
                            Limite = Limite + 1 : If Limite + 3 > UBound(Limites) Then ReDim Preserve Limites(UBound(Limites) + 10000) : ReDim Preserve LimitesPost(UBound(Limites))
                            Limites(Limite) = Lb : LimitesPost(Limite) = Lb
                            Limite = Limite + 1 : Limites(Limite) = XsA : LimitesPost(Limite) = C8m_LissagesCalculMaillePost_X(XsA)
                            Limite = Limite + 1 : Limites(Limite) = YsA : LimitesPost(Limite) = C8n_LissagesCalculMaillePost_Y(YsA)
                        End If
                        ' Every sample not classified 2 is appended as a code 2 point, so inside
                        ' such a run the drawing pass joins consecutive samples with segments.
                        If ValeurB <> 2 Then
                            ' On mémorise les valeurs adjacentes
                            La = 2 : Lb = 2
                            Limite = Limite + 1 : If Limite + 3 > UBound(Limites) Then ReDim Preserve Limites(UBound(Limites) + 10000) : ReDim Preserve LimitesPost(UBound(Limites))
                            Limites(Limite) = Lb : LimitesPost(Limite) = Lb
                            Limite = Limite + 1 : Limites(Limite) = XmilieuEcran : LimitesPost(Limite) = C8m_LissagesCalculMaillePost_X(XmilieuEcran)
                            Limite = Limite + 1 : Limites(Limite) = YmilieuEcran : LimitesPost(Limite) = C8n_LissagesCalculMaillePost_Y(YmilieuEcran)
                        End If
                    Next NumPoint
                Else
                    ' Le cas des comparaisons de cercle de valeurs inégales
                    '
                    'Points de contact des cercles
                    If CercleValeur(NumCercleJd) - CercleValeur(NumCercleId) = 0 Then
                        ErreurCalculLimite = True : Exit Sub
                    End If
                    ' A sum of 0, for opposite values such as 3 and -3, leaves the internal
                    ' division point undefined.
                    If CercleValeur(NumCercleJd) + CercleValeur(NumCercleId) = 0 Then
                        ErreurCalculLimite = True : Exit Sub
                    End If
                    Dim ValeurXa As Double, ValeurXb As Double
                    ' ValeurXa/ValeurC and ValeurXb/ValeurD are the external and internal points
                    ' dividing the centre segment in the ratio of the values. Both satisfy
                    ' distance to Jd over distance to Id = vJd/vId. Example: Jd at (0,0) with
                    ' value 1 and Id at (10,0) with value 2 give x = (10-0)/(1-2) = -10 and x =
                    ' 10/3 ≈ 3.33.
                    ValeurXa = (CercleValeur(NumCercleJd) * CercCoordEcran_X(NumCercleId) - CercleValeur(NumCercleId) * CercCoordEcran_X(NumCercleJd)) / (CercleValeur(NumCercleJd) - CercleValeur(NumCercleId))
                    ValeurXb = (CercleValeur(NumCercleJd) * CercCoordEcran_X(NumCercleId) + CercleValeur(NumCercleId) * CercCoordEcran_X(NumCercleJd)) / (CercleValeur(NumCercleJd) + CercleValeur(NumCercleId))
                    Dim ValeurC As Double, ValeurD As Double
                    ValeurC = (CercleValeur(NumCercleJd) * CercCoordEcran_Y(NumCercleId) - CercleValeur(NumCercleId) * CercCoordEcran_Y(NumCercleJd)) / (CercleValeur(NumCercleJd) - CercleValeur(NumCercleId))
                    ValeurD = (CercleValeur(NumCercleJd) * CercCoordEcran_Y(NumCercleId) + CercleValeur(NumCercleId) * CercCoordEcran_Y(NumCercleJd)) / (CercleValeur(NumCercleJd) + CercleValeur(NumCercleId))
                    'Point central du segment de contact
                    Dim MediatCX As Double, MediatCY As Double
                    ' These two points are the ends of a diameter of the circle of all such
                    ' points. The example gives centre (-3.33, 0) and RayonCs 6.67, and (3.33, 0)
                    ' lies 3.33 from Jd and 6.67 from Id.
                    MediatCX = (ValeurXa + ValeurXb) / 2
                    MediatCY = (ValeurC + ValeurD) / 2
                    ' Rayon cercleA vers cercleC
                    If (ValeurXa - MediatCX) ^ 2 + (ValeurC - MediatCY) ^ 2 < 0 Then
                        ErreurCalculLimite = True : Exit Sub
                    End If
                    Dim RayonCs As Double : RayonCs = Math.Sqrt((ValeurXa - MediatCX) ^ 2 + (ValeurC - MediatCY) ^ 2)
                    '
                    ' Vecteur CentreEcran > CentreCercleContact (c'est le cas le plus fréquent)
                    Dim VecteCeCoX As Double, VecteCeCoY As Double
                    If (MediatCX - XcentreEcran) ^ 2 + (MediatCY - YcentreEcran) ^ 2 < 0 Then
                        ErreurCalculLimite = True : Exit Sub
                    End If
                    Dim DistanceCeCo As Double
                    ' The distance from the screen centre to this circle's centre decides how much
                    ' of the circle is scanned.
                    DistanceCeCo = Math.Sqrt((MediatCX - XcentreEcran) ^ 2 + (MediatCY - YcentreEcran) ^ 2)
                    Dim AngleA As Double, MarquageCarte As Double
                    ' Circle centre outside the search disc: only the arc inside the cone of
                    ' tangents from that centre to the disc is scanned.
                    If Not (DistanceCeCo < RayonRechercheMax) Then
                        ' Rayon
                        '
                        If DistanceCeCo ^ 2 - RayonRechercheMax ^ 2 <= 0 Then
                            ErreurCalculLimite = True : Exit Sub
                        End If
                        ' Angle de la tangente
                        Dim AngleTangen As Double
                        ' Half-angle of that cone, asin(R/d), written as atan(R/sqrt(d²-R²)); d
                        ' equal to R would divide by zero, hence the check above. For d = 2R it is
                        ' 30 degrees.
                        AngleTangen = Math.Atan(RayonRechercheMax / Math.Sqrt(DistanceCeCo ^ 2 - RayonRechercheMax ^ 2))
                        ' Angle du point de contact
                        ' Sens
                        Dim VectorielX As Double, VectorielY As Double, AngleMediane As Double
                        VectorielX = XcentreEcran - MediatCX
                        VectorielY = YcentreEcran - MediatCY
                        If VectorielX = 0 Then GoTo L232
                        If VectorielX = 0 Then ErreurCalculLimite = True : Exit Sub
                        ' Direction from the circle centre towards the screen centre. Atan only
                        ' covers -90 to 90 degrees, so pi is added when the vector points to
                        ' negative X, and a vertical vector is handled at L232.
                        AngleMediane = Math.Atan(VectorielY / VectorielX)
                        If VectorielX < 0 Then AngleMediane = AngleMediane + 3.1415927
                        '
L231:                   ' Intervalle minimum de marquage 1 degré (= MarquageAngle) R = MARGE
                        ' The sweep starts at one edge of the cone; the loop adds the step before
                        ' the first sample.
                        AngleA = AngleMediane - AngleTangen
                        ' Nombre d'itérations entre les points de contact
                        If RayonCs = 0 Then ErreurCalculLimite = True : Exit Sub
                        ' Angular step giving an arc length of NItMilLimite between samples; the
                        ' count spans the whole cone angle 2·AngleTangen, plus one. The jump to
                        ' L25 runs the shared sampling loop with these values.
                        MarquageCarte = NItMilLimite / RayonCs
                        If MarquageCarte = 0 Then ErreurCalculLimite = True : Exit Sub
                        NbreItMil = (Int(2 * AngleTangen / MarquageCarte) + 1)
                        GoTo L25
L232:
                        ' Vertical direction: +pi/2 when the screen centre has the larger Y, -pi/2
                        ' when it has the smaller.
                        If YcentreEcran - MediatCY > 0 Then AngleMediane = 1.57079635
                        If YcentreEcran - MediatCY < 0 Then AngleMediane = -1.57079635
                        GoTo L231
                    Else
                        ' Circle centre inside the search disc: the whole circle is scanned,
                        ' starting from angle 0.
                        AngleA = 0
L24:                    ' Si le rayon du cercle est inférieur à l'intervalle minimum 5 degré (5 * MarquageAngle)
                        MarquageCarte = 5 * MarquageAngle
                        If RayonCs = 0 Then ErreurCalculLimite = True : Exit Sub
                        ' The default step is 5 degrees, reduced when that would space samples
                        ' more than NItMilLimite apart along the arc. With a limit of 10, RayonCs
                        ' 6.67 keeps 5 degrees, about 73 samples. RayonCs 500 gives 43.6 > 10, so
                        ' the step becomes 0.02 rad and Int(314.16)+1 = 315 samples.
                        If RayonCs * MarquageCarte > NItMilLimite Then
                            MarquageCarte = NItMilLimite / RayonCs
                        End If
                        If MarquageCarte = 0 Then ErreurCalculLimite = True : Exit Sub
                        NbreItMil = (Int(360 * MarquageAngle / MarquageCarte) + 1)
L25:                    ' On part du centre
                        ' ValeurB restarts at 2 for each circle scan, so a first sample not
                        ' classified 2 counts as a crossing, as on the bisector.
                        ValeurB = 2
                        For NumPoint = 1 To NbreItMil
                            ValeurA = ValeurB
                            AngleA = AngleA + MarquageCarte
                            XmilieuEcran = MediatCX + RayonCs * Math.Cos(AngleA)
                            YmilieuEcran = MediatCY + RayonCs * Math.Sin(AngleA)
                            ValeurB = C9f_HuffTypeAttraction(XmilieuEcran, YmilieuEcran, NumCercleJd, NumCercleId, NumCerclesFin, MargeCvg, XminEcran, XmaxEcran, YminEcran, YmaxEcran, CercCoordEcran_X, CercCoordEcran_Y, CercleValeur)
                            If ErreurCalculLimite Then Exit Sub
                            If ValeurB <> ValeurA Then
                                Dim AngleAA As Double, AngleAB As Double
                                ' Bisection on the angle between the previous sample (AngleAB,
                                ' still ValeurA) and the current one (AngleAA, new value).
                                AngleAA = AngleA : AngleAB = AngleA - MarquageCarte
                                Dim AngleIt As Double
                                ' Dichotomie
                                Do
                                    AngleIt = (AngleAA + AngleAB) / 2
                                    XsA = MediatCX + RayonCs * Math.Cos(AngleIt)
                                    YsA = MediatCY + RayonCs * Math.Sin(AngleIt)
                                    ' la différence entre les angles multiplié par le rayon.
                                    If RayonCs * (AngleAA - AngleAB) < MargeCvg Then Exit Do
                                    Valeur = C9f_HuffTypeAttraction(XsA, YsA, NumCercleJd, NumCercleId, NumCerclesFin, MargeCvg, XminEcran, XmaxEcran, YminEcran, YmaxEcran, CercCoordEcran_X, CercCoordEcran_Y, CercleValeur)
                                    If ErreurCalculLimite Then Exit Sub
                                    If Valeur <> ValeurA Then
                                        AngleAA = AngleIt
                                    Else
                                        AngleAB = AngleIt
                                    End If
                                Loop
                                ' On mémorise la valeur adjacente
                                Lb = ValeurB
                                ' Header for the pair's first crossing. CgP is the point of the
                                ' ratio circle on the ray from its centre towards Id's centre.
                                ' Only if that point is classified 3 is a 9 record written,
                                ' holding CgP and Jd's rescaled value divided by the distance from
                                ' Jd's centre to CgP.
                                If L1 = 1 Then
                                    L1 = 0
                                    ' Vecteur contact centre cercle
                                    If (MediatCX - CercCoordEcran_X(NumCercleId)) ^ 2 + (MediatCY - CercCoordEcran_Y(NumCercleId)) ^ 2 < 0 Then
                                        ErreurCalculLimite = True : Exit Sub
                                    End If
                                    Dim DistanceCsCc As Double
                                    DistanceCsCc = Math.Sqrt((MediatCX - CercCoordEcran_X(NumCercleId)) ^ 2 + (MediatCY - CercCoordEcran_Y(NumCercleId)) ^ 2)
                                    ' Zero distance means Id's centre is the circle centre,
                                    ' leaving no direction for CgP.
                                    If DistanceCsCc = 0 Then ErreurCalculLimite = True : Exit Sub
                                    Dim CoeffCs As Double, CgPx As Double, CgPy As Double
                                    CoeffCs = RayonCs / DistanceCsCc
                                    CgPx = MediatCX + (CercCoordEcran_X(NumCercleId) - MediatCX) * CoeffCs
                                    CgPy = MediatCY + (CercCoordEcran_Y(NumCercleId) - MediatCY) * CoeffCs
                                    If C9f_HuffTypeAttraction(CgPx, CgPy, NumCercleJd, NumCercleId, NumCerclesFin, MargeCvg, XminEcran, XmaxEcran, YminEcran, YmaxEcran, CercCoordEcran_X, CercCoordEcran_Y, CercleValeur) = 3 Then
                                        If ErreurCalculLimite Then Exit Sub
                                        ' Vecteur contacte - cercleA
                                        If (CercCoordEcran_X(NumCercleJd) - CgPx) ^ 2 + (CercCoordEcran_Y(NumCercleJd) - CgPy) ^ 2 < 0 Then
                                            ErreurCalculLimite = True : Exit Sub
                                        End If
                                        Dim DistanceCgCa As Double
                                        DistanceCgCa = Math.Sqrt((CercCoordEcran_X(NumCercleJd) - CgPx) ^ 2 + (CercCoordEcran_Y(NumCercleJd) - CgPy) ^ 2)
                                        If DistanceCgCa = 0 Then ErreurCalculLimite = True : Exit Sub
                                        Dim CoeffCgCb As Double
                                        CoeffCgCb = CercleValeur(NumCercleJd) / DistanceCgCa
                                        Limite = Limite + 1 : If Limite + 4 > UBound(Limites) Then ReDim Preserve Limites(UBound(Limites) + 10000) : ReDim Preserve LimitesPost(UBound(Limites))
                                        Limites(Limite) = 9 : LimitesPost(Limite) = 9
                                        Limite = Limite + 1 : Limites(Limite) = CgPx : LimitesPost(Limite) = C8m_LissagesCalculMaillePost_X(CgPx)
                                        Limite = Limite + 1 : Limites(Limite) = CgPy : LimitesPost(Limite) = C8n_LissagesCalculMaillePost_Y(CgPy)
                                        Limite = Limite + 1 : Limites(Limite) = CoeffCgCb
                                    End If
                                End If
                                ' Crossing record with the new side's code and the bisection
                                ' point, as in the bisector case.
                                Limite = Limite + 1 : If Limite + 3 > UBound(Limites) Then ReDim Preserve Limites(UBound(Limites) + 10000) : ReDim Preserve LimitesPost(UBound(Limites))
                                Limites(Limite) = Lb : LimitesPost(Limite) = Lb
                                Limite = Limite + 1 : Limites(Limite) = XsA : LimitesPost(Limite) = C8m_LissagesCalculMaillePost_X(XsA)
                                Limite = Limite + 1 : Limites(Limite) = YsA : LimitesPost(Limite) = C8n_LissagesCalculMaillePost_Y(YsA)
                            End If
                            ' Samples not classified 2 are appended as code 2 points, so the run
                            ' follows the circle.
                            If ValeurB <> 2 Then
                                La = 2 : Lb = 2
                                Limite = Limite + 1 : If Limite + 3 > UBound(Limites) Then ReDim Preserve Limites(UBound(Limites) + 10000) : ReDim Preserve LimitesPost(UBound(Limites))
                                Limites(Limite) = Lb : LimitesPost(Limite) = Lb
                                Limite = Limite + 1 : Limites(Limite) = XmilieuEcran : LimitesPost(Limite) = C8m_LissagesCalculMaillePost_X(XmilieuEcran)
                                Limite = Limite + 1 : Limites(Limite) = YmilieuEcran : LimitesPost(Limite) = C8n_LissagesCalculMaillePost_Y(YmilieuEcran)
                            End If
                        Next NumPoint
                    End If
                End If
                '
            Next NumCercleId
        Next NumCercleJd
        ' Trims both arrays to the last used slot; with no records Limite stays 0 and the drawing
        ' loops do not run.
        ReDim Preserve Limites(Limite) : ReDim Preserve LimitesPost(Limite)
        ' Fin gestion Label de progression
        FICHIER_UTILITAIRES.BarreFermer_Form1()
        ' Fin gestion Message de progression
        FICHIER_UTILITAIRES.Fform1.GroupBox2.Hide()
        ' Boite de dialogue active
        FICHIER_UTILITAIRES.Fform1.PictureBox3.Show()
        ' Lets the form process pending messages after the progress controls change.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Draws the records of Limites built by C9e_HuffCalculLimitesInfluence on AffichageCarte. When
    ''' a region is supplied and CheckBox11 is checked, points outside RegionHabillage are first
    ''' recoded 0 in both shared arrays, and that change persists.
    ''' </summary>
    Private Sub C9e_HuffTracerLimitesInfluence(ByVal RegionHabillage As Region, ByVal YaRegionHabillage As Boolean)
        Dim LimiteMax As Long, NumLimite As Long
        Dim PointABx As Double, PointABy As Double
        Dim ValeurLimite As Double
        Dim Crayon As New Pen(Color.White)
        Crayon.Width = 1
        '
        Dim Controle As Object
        ' The pen colour is the BackColor of the first checked control in Panel24, read through
        ' late binding. If none is checked, the pen stays white and HuffPlumeLimitesPost is left
        ' unchanged.
        For Each Controle In Fform1.Panel24.Controls
            If Controle.checked = True Then
                Crayon.Color = Controle.backcolor
                HuffPlumeLimitesPost = CouleurContoursGdiToAI(Crayon.Color)
                Exit For
            End If
        Next Controle
        LimiteMax = UBound(Limites)
        Dim PointAA As New PointF
        If (YaRegionHabillage And (Fform1.CheckBox11.CheckState = CheckState.Checked)) = True Then
            ' Walks the records by their length: the explicit increments plus the Next step skip 3
            ' slots for codes 2 and 3, and 4 for a 9 header.
            For NumLimite = 1 To LimiteMax
                Select Case Limites(NumLimite)
                    Case 2, 3
                        ' Si limite en dehors de la région d'habillage
                        PointABx = Limites(NumLimite + 1) : PointABy = Limites(NumLimite + 2)
                        PointAA.X = PointABx : PointAA.Y = PointABy
                        ' A point outside the region is recoded 0. The drawing pass then moves to
                        ' it without drawing, so only the segment ending at that point is dropped.
                        If RegionHabillage.IsVisible(PointAA) = False Then Limites(NumLimite) = 0 : LimitesPost(NumLimite) = 0
                        NumLimite = NumLimite + 2
                    Case 9
                        PointABx = Limites(NumLimite + 1) : PointABy = Limites(NumLimite + 2)
                        ValeurLimite = Limites(NumLimite + 3)
                        NumLimite = NumLimite + 3
                End Select
            Next NumLimite
        Else
            For NumLimite = 1 To LimiteMax
                Select Case Limites(NumLimite)
                    Case 2, 3
                        NumLimite = NumLimite + 2
                    Case 9
                        NumLimite = NumLimite + 3
                End Select
            Next NumLimite
        End If
        Dim X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer
        Dim CPointAAx As Double, CPointAAy As Double
        ' Draws connected runs: 3 sets the current point, 2 draws from the current point to its
        ' own point and makes that the current point, 0 moves without drawing, and 9 headers are
        ' read and skipped.
        For NumLimite = 1 To LimiteMax
            Select Case Limites(NumLimite)
                Case 9
                    PointABx = Limites(NumLimite + 1) : PointABy = Limites(NumLimite + 2)
                    ValeurLimite = Limites(NumLimite + 3)
                    NumLimite = NumLimite + 3
                Case 3
                    PointABx = Limites(NumLimite + 1) : PointABy = Limites(NumLimite + 2)
                    NumLimite = NumLimite + 2
                    CPointAAx = PointABx : CPointAAy = PointABy
                Case 2
                    PointABx = Limites(NumLimite + 1) : PointABy = Limites(NumLimite + 2)
                    NumLimite = NumLimite + 2
                    ' Coordinates are converted from Double to Integer, rounded to whole pixels,
                    ' before drawing.
                    X1 = CPointAAx : Y1 = CPointAAy : X2 = PointABx : Y2 = PointABy
                    AffichageCarte.DrawLine(Crayon, X1, Y1, X2, Y2)
                    ' On mémorise le point (B) jusqu'au prochain tracé
                    CPointAAx = PointABx : CPointAAy = PointABy
                Case 0
                    PointABx = Limites(NumLimite + 1) : PointABy = Limites(NumLimite + 2)
                    NumLimite = NumLimite + 2
                    CPointAAx = PointABx : CPointAAy = PointABy
            End Select
        Next NumLimite
        ' The pen is released once all records are drawn.
        Crayon.Dispose()
    End Sub

End Module
