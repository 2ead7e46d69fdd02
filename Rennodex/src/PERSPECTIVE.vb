Option Strict Off
Option Explicit On
Partial Module PERSPECTIVE
    ''' <summary>
    ''' Builds the screen transform and applies it to every grid point. Matrices act on row vectors,
    ''' so in a product the left matrix acts first. Projector must be built before this runs.
    ''' </summary>
    Private Sub DrawData()

        Try

            Dim SCALE(4, 4) As Double
            Dim TRANSLATE(4, 4) As Double
            Dim STP1(4, 4) As Double
            Dim PROJECTIONPOINTS(4, 4) As Double

            CreateData()

            ' The negative Y scale flips the vertical axis, because screen Y grows downward.
            m3Scale(SCALE, 35, -35, 1) 'En principe, ces échelles devraient être fixées dynamiquement en fonction des données.
            m3Translate(TRANSLATE, 230, 175, 0)
            ' Scale then shift. Example: a projected point (1, 2) becomes (1*35+230, 2*-35+175) =
            ' (265, 105).
            m3MatMultiplyFull(STP1, SCALE, TRANSLATE)

            ' Projector is on the left, so the scale and shift act on projected coordinates, not
            ' on the raw data.
            m3MatMultiplyFull(PROJECTIONPOINTS, Projector, STP1)

            TheGrid.ApplyFull(PROJECTIONPOINTS)
            TheGrid.Draw()

        Catch

        End Try
    End Sub

    Public Sub NewDraw1()
        'Dessine le tableau de données 3D
        m3PProject(Projector, m3Parallel, EyeR, EyePhi, EyeTheta, FocusX, FocusY, FocusZ, 0, 1, 0) 'projection classique
        ' Projector was just rebuilt from the current Eye values, so changes to EyeR, EyePhi or
        ' EyeTheta appear on this draw.
        DrawData()
    End Sub

    Public Sub Initialiser3D()
        Fform1.Button59.Hide()
        Tourne = 0
        Size3D = 14
        ContourCarreau = 1
        EyeR = 10 ' Longueur du vecteur
        ' Angles are in radians, since m3PProject passes them straight to Math.Sin and Math.Cos.
        EyeTheta = 1.2566370614359161 '0 à 2Pi
        EyePhi = 1.0367255756846308 '0 à 2Pi
        ' Type 0 gives a parallel view with no perspective term, the target at the origin and up
        ' along +Y. This must run before DrawData, which reads Projector.
        m3PProject(Projector, m3Parallel, EyeR, EyePhi, EyeTheta, FocusX, FocusY, FocusZ, 0, 1, 0) 'projection classique
        DrawData()
    End Sub

    ''' <summary>
    ''' Counts how many leading cells share the X of cell 1, stopping at the first different X.
    ''' Example: X = 0, 0, 0, 1 gives 3. Equal X values must therefore be stored in one contiguous
    ''' run starting at cell 1.
    ''' </summary>
    Private Function MaillageNombreColonnes() As Long
        Dim s, x0 As Double
        x0 = MaillageElement(1).X
        MaillageNombreColonnes = 1
        For i As Long = 2 To nCellules
            s = MaillageElement(i).X
            If x0 <> s Then Exit For
            MaillageNombreColonnes += 1
        Next
    End Function

    ''' <summary>
    ''' Construit TheGrid à partir du maillage du lissage en cours : les cellules sont rangées par
    ''' colonnes de même X (MaillageNombreColonnes cellules chacune) ; chaque cellule donne un point
    ''' (X, hauteur, Y) centré sur l'origine dans un carré de côté Size3D / 2, la hauteur allant de 0
    ''' à Size3D / 8 entre la valeur mini et la valeur maxi (une cellule sans valeur, -1E+99, reste
    ''' à 0), avec sa classe et son état de tracé.
    ''' </summary>
    Private Sub CreateData()
        NumZ = MaillageNombreColonnes()
        NumX = nCellules \ NumZ
        ReDim points(CInt(NumX), CInt(NumZ))
        ReDim Klasses(CInt(NumX), CInt(NumZ))
        ReDim DoitTracer(CInt(NumX), CInt(NumZ))
        Dim Xmin, Xmax, Ymin, Ymax, Vmin, Vmax As Double
        Xmin = INFINITY : Ymin = INFINITY : Vmin = INFINITY
        Xmax = -INFINITY : Ymax = -INFINITY : Vmax = -INFINITY
        For i As Long = 1 To NumX * NumZ
            Xmin = Math.Min(Xmin, MaillageElement(i).X) : Xmax = Math.Max(Xmax, MaillageElement(i).X)
            Ymin = Math.Min(Ymin, MaillageElement(i).Y) : Ymax = Math.Max(Ymax, MaillageElement(i).Y)
            If MaillageValeur(i) <> -1.0E+99 Then Vmin = Math.Min(Vmin, MaillageValeur(i)) : Vmax = Math.Max(Vmax, MaillageValeur(i))
        Next
        Dim Etendue As Double = Math.Max(Math.Max(Xmax - Xmin, Ymax - Ymin), 1)
        Dim EtendueV As Double = Vmax - Vmin
        If EtendueV = 0 Then EtendueV = 1
        For i1 As Long = 1 To NumX
            For i2 As Long = 1 To NumZ
                Dim i As Long = (i1 - 1) * NumZ + i2
                ReDim points(i1, i2).coord(4)
                ReDim points(i1, i2).trans(4)
                points(i1, i2).coord(1) = (MaillageElement(i).X - (Xmin + Xmax) / 2) / Etendue * Size3D / 2
                points(i1, i2).coord(2) = Math.Max(MaillageValeur(i) - Vmin, 0) / EtendueV * Size3D / 8
                points(i1, i2).coord(3) = (MaillageElement(i).Y - (Ymin + Ymax) / 2) / Etendue * Size3D / 2
                points(i1, i2).coord(4) = 1
                Klasses(i1, i2) = CByte(Math.Max(0, Math.Min(255, MaillageElementClasse(i))))
                DoitTracer(i1, i2) = MaillageElementDoitTracer(i)
            Next
        Next
        TheGrid = New ValeyGrid3D
    End Sub

    ''' <summary>
    ''' Only indexes 1 to 4 are filled; index 0 of the (4, 4) arrays is never used. Arrays are
    ''' reference types, so ByVal still writes into the caller's matrix.
    ''' </summary>
    Private Sub m3Identity(ByVal Matrice(,) As Double)
        Dim i, j As Long

        For i = 1 To 4
            For j = 1 To 4
                If i = j Then
                    Matrice(i, j) = 1
                Else
                    Matrice(i, j) = 0
                End If
            Next j
        Next i

    End Sub

    ''' <summary>
    ''' With this matrix, w becomes 1 - z / D. Example: D = 10 and z = 5 give w = 0.5, so
    ''' m3ApplyFull doubles X and Y. D = 0 leaves the identity, meaning no perspective.
    ''' </summary>
    Private Sub m3PerspectiveXZ(ByVal Matrice(,) As Double, ByVal D As Double)

        'Matrice de perspective.
        'Il peut sembler étrange que l'effet de perspective soit appliqué à l'axe des Y.
        'En fait, après la rotation des axes de sorte que le nouvel axe OV de vue se superpose
        'à l'axe Z, l'axe vertical Y est devenu l'axe Z.De même, l'axe Z perpendiculaire à la droite de vue est
        'devenu l'axe Y et l'axe X horizontal est devenue l'axe de profondeur.C'est donc normal.:)

        'D = Distance du plan de projection par rapport au centre optique.

        m3Identity(Matrice)
        If D <> 0 Then
            Matrice(3, 4) = -1 / D
        End If

    End Sub

    Private Sub m3Project(ByVal M(,) As Double, _
                          ByVal ptype As Long, _
                          ByVal Cx As Double, ByVal Cy As Double, ByVal Cz As Double, _
                          ByVal Fx As Double, ByVal Fy As Double, ByVal Fz As Double, _
                          ByVal ux As Double, ByVal uy As Double, ByVal uz As Double)

        'Transformer puis projeter sur un plan bidimensionnel le champ de vision spécifié par la droite de vue (C-F) et le vecteur U.

        'M() = Matrice de projetion
        'ptype = Type de projection
        'Cx, Cy, Cz = Coordonnée de la droite de vue, point par lequel passe le rayon visuel de l'oeil de l'observateur (l'origine du système de référence des données)
        'Fx, Fy, Fz = Point cible vers lequel regarde l'oeil de l'observateur 
        'ux , uy, uz = Vecteur de visibilité de l'oeil humain, c'est-à-dire le bas de la pupille

        'Explication des termes

        '1) Cx, Cy, Cz désignent les coordonnées de l'oeil de l'observateur.Plus précisement, elles indiquent  
        'l'point de la tête de l'observateur par lequel passe une droite traversant sa tête ainsi que son cou,
        'une droite traversant sa tête latéralement à la base de ses deux oreilles ainsi qu'une droite traversant
        ' ses deux oreilles latéralement à sa gorge.Un point par lequel passent ces trois droites, tolles sont 
        'perpendiculaires


        '2) Le vecteur (v - Cx, v - Cy, v - Cz) qui part de  l'oeil de l'observateur pour aboutir au point désigné 
        'par les coordonnées de l'objet cible (Fx, Fy, Fz) symbolise en quelque sorte le rayon visuel dans un canon
        'de fusil qui se dirige vers une proie. La cible peut être fixe à droite ou à gauche mais elle peut-être aussi 
        ' en mouvement.Ce peut être aussi un but dans un match de soccer qui est en mouvement.Le vecteur (ux, uy, uz) 
        ' symbolise quant à lui le point géométrique où passe le bas de la pupille, là où il est le plus visible.


        '3) nous pouvons chercher à placer la cible (Fx, Fy, Fz), exactement la au centre du champ visuel qui vas de Cx à
        '   la cible (Fx, Fy, Fz), c'est ce qui nous donne le vecteur de visualisation ( v - Cx, v - Cy, v - Cz). Deux  
        '   projections de la visibilité du bout de l'objectif de l'appareil sont possibles ( deltal et delta2).
        '   Le vecteumentation ( v - Cx, v - Cy, v - Cz). Deux projections de la visi bout de l'objectif de l'appareil 
        '   est possibles par rapport à ( v - Cx ,v - Cy, v - Cz)sont possibles ( deltal et delta2)

        '   Delta1= v4 * u
        '   Delta2 = v2 * u

        '    Ces deux réglages sont perpendiculaires ( delta1 * delta2 = 0 ) .Comme ces deux projections sont
        '    perpendiculaires , nous poussons lès cad à 45 degres du dernier  réglage delta1 et delta2 .
        '    Si en tournant,  la composante de delta1, v1 est l'axe vertical de delta1 alors :

        '    v = v1 + v2 + v3.

        '    v1 doit être a droite de v2.
        '   Avec v1 = v4 et v2 * v3 = 0

        '   v3 = v * v2
        '   v1 = v2 * v3 (Produit vectoriel.)

        Dim VX, VY, VZ As Double 'Coordonnées de l’oeil par rapport au centre de la cible.
        Dim VHORIZONTAL, VDISTANCE, VD, SinPhi, CosPhi, CosTheta As Double
        Dim VectorialNorm As Double 'Norme du produit vectoriel.
        Dim ScalaireNorm As Double 'Norme du produit scalaire.
        Dim CosVectoriel As Double

        ' Static keeps these arrays between calls, but each is fully rebuilt before it is read, so
        ' no value carries over from one call to the next.
        Static MTotal(4, 4) As Double 'Matrice totale
        Static MatriceRotationGauDr(4, 4) As Double 'Rotation du vecteur de décalage d'un angle de Phi autour de l'axe des Y.(Ce qui donne le vecteur U2)
        Static MatriceTransit(4, 4) As Double ' Matrice provisoire de transition (utilisée dans réorientation avant les deux rotations successives vectorielles).
        Static RotationVectoriellInterFin(4, 4) As Double 'Matrice intermédiaire pour la rotation vectorielle finale
        Static MatricePerspective(4, 4) As Double 'Trasformation de perspective
        Static MatriceDePhaseFinale(4, 4) As Double 'matrice de transition d'orientation finale.
        Static RotationSommeGauDrTra(4, 4) As Double 'multiplication de la matrice de transition avec la matrice de rotation vectorielle finale.
        Static RotationVectoriel(4, 4) As Double 'multiplication de la matrice de phase finale avec la matrice de rotation combinée.

        Dim Buffer(4) As Double 'Vecteur de décalage représente ici les rotations qui doivent affectée les coordonnées dans le système tridimensionnel afin que l'oeil de l'observateur se dirige directement sur la cible (Fx, Fy, Fz). 
        Dim varresult(4) As Double 'Tableau d'enregistrement temporaire de transition.


        'Calcul des corrections à apporter aux coordonnées en fonction des positions de l'oeil et de sa cible. Exemple : si je regarde en direction de la tour Eiffel alors cette tour doit être centré sur l'oeil de mon panorama et l'espace que je vois doit-être projeté de façon perspective selon l'orientation du vecteur de visiblité à l'endroit de mon pupille.
        m3Translate(MTotal, -Fx, -Fy, -Fz) 'currentnMatrix is replaced by a translation matrix that moves the viewpoint to coincide with the target point.

        VX = Cx - Fx
        VY = Cy - Fy
        VZ = Cz - Fz
        ' VD is zero when the eye is straight above or below the target. The yaw then stays the
        ' identity, because SinPhi and CosPhi are only used under the same test.
        VD = Math.Sqrt(VX * VX + VZ * VZ) 'Distance horizontale entre le centre de vue et l'élément observé.

        'Compute terms of pure unit rotation matrix that: 
        ' carries the viewpoint horizontally to the target point, and
        ' carries the up vector U2_buffer perpendicular to the plane formed by the negative Z axis and the rotated view vector. 
        If VD <> Nothing Then
            ' Example: eye at (10, 0, 0) with the target at the origin gives SinPhi = -1 and
            ' CosPhi = 0. Eye at (0, 0, 10) gives no yaw.
            SinPhi = -VX / VD
            CosPhi = VZ / VD
        End If

        VDISTANCE = Math.Sqrt(VX * VX + VY * VY + VZ * VZ) 'Distance totale entre le centre de vue et l'élément observé.
        If VDISTANCE <> Nothing Then
            ' Sine and cosine of the eye's elevation. Example: eye at (0, 10, 10) gives 10 / 14.14
            ' = 0.707 for both.
            VHORIZONTAL = VY / VDISTANCE
            CosTheta = VD / VDISTANCE
        End If

        'Create CYAW, the rotation matrix of phi degrees about the Y axis.
        m3Identity(MatriceRotationGauDr)
        If VD <> Nothing Then
            MatriceRotationGauDr(1, 1) = CosPhi
            MatriceRotationGauDr(1, 3) = -SinPhi
            MatriceRotationGauDr(3, 1) = SinPhi
            MatriceRotationGauDr(3, 3) = CosPhi
        End If

        m3Identity(MatriceTransit)
        If VDISTANCE <> Nothing Then
            MatriceTransit(2, 2) = CosTheta
            MatriceTransit(2, 3) = VHORIZONTAL
            MatriceTransit(3, 2) = -VHORIZONTAL
            MatriceTransit(3, 3) = CosTheta
        End If

        'Rotate the U2 vector by phi degrees about the Y axis.
        Buffer(1) = ux
        Buffer(2) = uy
        Buffer(3) = uz
        Buffer(4) = 1 'Cette assignation est d'une importance capitale et crée considérablement d'erreur lors du calcul du rayon de l'objet aux dessins.

        ' m3Apply ignores Buffer(4) and column 4. The translation rows of these two matrices are
        ' zero, so the up vector is only rotated, never shifted.
        m3Apply(Buffer, MatriceRotationGauDr, varresult) 'varresult = CYoR 'Applique la rotation   (CYaw) gauche droite
        'Rotate the U2 vector to lie along the Y axis by rotating it by: theta (the negative angle between the view vector and the Y axis)about the X axis.
        m3Apply(varresult, MatriceTransit, Buffer) 'Applique la rotation  (CPitch) bas haut sur varresult et envoie le résultat dans Buffer.

        'Rotate the Z axis by phi about the Y axis
        '(Z axis is now along the view vector and Y is in the up direction.)

        VectorialNorm = Math.Sqrt(Buffer(1) * Buffer(1) + Buffer(2) * Buffer(2)) 'TheUnitVector = ( X*X+ Y*Y)^1/2
        ' Roll in the XY plane that turns the rotated up vector onto +Y, with sine = x / norm and
        ' cosine = y / norm. A zero norm means up lies along the view line, and then no roll is
        ' applied.
        m3Identity(RotationVectoriellInterFin)
        If VectorialNorm <> Nothing Then
            ScalaireNorm = Buffer(1) / VectorialNorm 'Cri
            CosVectoriel = Buffer(2) / VectorialNorm 'Ci
            RotationVectoriellInterFin(1, 1) = CosVectoriel
            RotationVectoriellInterFin(1, 2) = ScalaireNorm
            RotationVectoriellInterFin(2, 1) = -ScalaireNorm
            RotationVectoriellInterFin(2, 2) = CosVectoriel
        End If

        'Perspective matric creation:
        'A perspective call stored in variable NPerspective the view distance, which is the length of the view vector (angrar = The Table Distance.)

        If ptype = m3Perspective And VDISTANCE <> Nothing Then
            m3PerspectiveXZ(MatricePerspective, VDISTANCE)
        Else
            m3Identity(MatricePerspective)
        End If

        ' Order: move the target to the origin, then yaw, pitch and roll. All of these are affine,
        ' so the shorter product is enough here.
        m3MatMultiply(MatriceDePhaseFinale, MTotal, MatriceRotationGauDr)
        m3MatMultiply(RotationSommeGauDrTra, MatriceTransit, RotationVectoriellInterFin)
        m3MatMultiply(RotationVectoriel, MatriceDePhaseFinale, RotationSommeGauDrTra)

        'if ( ptype == 1 )  The presence of perspective adjust our numeric values to distorsions, they present to us a reality where objects closest to the observer seem magnified in size.
        If ptype = m3Perspective Then
            ' The full product is required to keep the (3, 4) perspective term, which
            ' m3MatMultiply would overwrite with 0. Without perspective, MatricePerspective is the
            ' identity, so the affine product gives the same result.
            m3MatMultiplyFull(M, RotationVectoriel, MatricePerspective)
        Else
            m3MatMultiply(M, RotationVectoriel, MatricePerspective) 'Dissymétrie
        End If


        'Voilà maintenant appliquée une matrice global de transformation vers tous les élèments du monde réel au dessin imagés.
        'Exemple la Tour Eiffel à Paris vas être globalement transformer en un tableau ( imagé).
    End Sub

    Private Sub m3PProject(ByVal M(,) As Double, _
                           ByVal ptype As Long, _
                           ByVal R As Double, ByVal phi As Double, ByVal theta As Double, _
                           ByVal Fx As Double, ByVal Fy As Double, ByVal Fz As Double, _
                           ByVal ux As Double, ByVal uy As Double, ByVal uz As Double)

        ' Phi = Angle d'inclinaison de l'observateur (bas haut) par rapport à l'horizonal.
        ' theta = Angle d'orientation de l'observateur (gauche à droire) horizontalement.

        Dim Cx As Double
        Dim r1, VDISTANCE, Cz As Double

        ' Spherical to Cartesian, with Y as the vertical axis. Example: phi = 0 puts the eye on
        ' the horizontal circle of radius R. phi = Pi / 2 puts it straight above the target.
        r1 = R * Math.Sin(phi)
        VDISTANCE = R * Math.Cos(phi)

        Cx = VDISTANCE * Math.Cos(theta)
        Cz = VDISTANCE * Math.Sin(theta)
        m3Project(M, ptype, Cx, r1, Cz, Fx, Fy, Fz, ux, uy, uz)

    End Sub

    Private Sub m3Scale(ByVal M(,) As Double, ByVal Sx As Double, ByVal Sy As Double, ByVal Sz As Double)

        m3Identity(M)
        M(1, 1) = Sx
        M(2, 2) = Sy
        M(3, 3) = Sz

    End Sub

    ''' <summary>
    ''' Row-vector convention: the translation sits in row 4, not in column 4.
    ''' </summary>
    Private Sub m3Translate(ByVal M(,) As Double, ByVal TX As Double, ByVal Ty As Double, ByVal Tz As Double)

        m3Identity(M)
        M(4, 1) = TX
        M(4, 2) = Ty
        M(4, 3) = Tz
    End Sub

    ''' <summary>
    ''' Full homogeneous product. V(4) must hold 1, because it multiplies row 4. X and Y are then
    ''' divided by the resulting w, while Z is left undivided.
    ''' </summary>
    Private Sub m3ApplyFull(ByVal V() As Double, ByVal M(,) As Double, ByVal Result() As Double)
        Try
            'Apply matrix M to vector V and place the result in result.
            'V(1) = V(x), V(2) = V(y) and V(3) = V(z)),
            'This function assumes that the matrix type is MATRIX3D and treats V as a 3D vector and M as a 4 X 4 matrix such that:
            ' (V1, V2, V3, 1)       (M1,1 M1,2 M1,3 M1,4)
            '                     *
            '                        (M2,1 M2,2 M1,3 M1,4)
            ' (result1, result2, result4)   (M3,1 M3,2 M4,3 M4,4)
            ' result = V * M

            Dim i As Long
            Dim h As Long
            Dim sum As Double

            For i = 1 To 4
                sum = 0

                For h = 1 To 4
                    sum = sum + V(h) * M(h, i)
                Next h
                Result(i) = sum
            Next i

            ' Compared with a Double, Nothing means 0. When w is 0, X and Y stay undivided and Z
            ' is set to Integer.MaxValue.
            If sum <> Nothing Then
                Result(1) = Result(1) / sum
                Result(2) = Result(2) / sum
            Else
                Result(3) = Integer.MaxValue
            End If

            Result(4) = 1
        Catch x As System.Exception
            ' End stops the whole application after the message.
            MsgBox(x.Message & vbCrLf & vbCrLf & RechercheResource("T0808") & _
        vbCrLf & vbCrLf & RechercheResource("T0139") & vbCrLf, MsgBoxStyle.Exclamation, "Rennodex")
            End
        End Try
    End Sub

    ''' <summary>
    ''' Affine shortcut: V(4) is taken as 1, column 4 of M is ignored, and the result always has w =
    ''' 1.
    ''' </summary>
    Private Sub m3Apply(ByVal V() As Double, ByVal M(,) As Double, ByVal Result() As Double)
        'Apply matrix M to vector V and place the result in result.
        'V(1) = V(x), V(2) = V(y) and V(3) = V(z)),
        'This function assumes that the matrix type is MATRIX3D and treats V as a 3D vector and M as a 4 X 4 matrix such that:
        ' (V1, V2, V3, 1)       (M1,1 M1,2 M1,3 M1,4)
        '                     *
        '                        (M2,1 M2,2 M1,3 M1,4)
        ' (result1, result2, result4)   (M3,1 M3,2 M4,3 M4,4)
        ' result = V * M

        Result(1) = V(1) * M(1, 1) + V(2) * M(2, 1) + V(3) * M(3, 1) + M(4, 1)
        Result(2) = V(1) * M(1, 2) + V(2) * M(2, 2) + V(3) * M(3, 2) + M(4, 2)
        Result(3) = V(1) * M(1, 3) + V(2) * M(2, 3) + V(3) * M(3, 3) + M(4, 3)
        Result(4) = 1

    End Sub

    ''' <summary>
    ''' General 4 x 4 product, with no assumption about column 4.
    ''' </summary>
    Private Sub m3MatMultiplyFull(ByVal Result(,) As Double, ByVal A(,) As Double, ByVal B(,) As Double)

        Dim i, j, h As Long
        Dim sum As Double

        For i = 1 To 4
            For j = 1 To 4
                sum = 0
                For h = 1 To 4
                    sum = sum + A(i, h) * B(h, j)
                Next h
                Result(i, j) = sum
            Next j
        Next i

    End Sub

    ''' <summary>
    ''' Assumes the last column of A and B is (0, 0, 0, 1). Column 4 of the result is forced to that
    ''' value, so any perspective term is lost.
    ''' </summary>
    Private Sub m3MatMultiply(ByVal Result(,) As Double, ByVal A(,) As Double, ByVal B(,) As Double)

        Result(1, 1) = A(1, 1) * B(1, 1) + A(1, 2) * B(2, 1) + A(1, 3) * B(3, 1)
        Result(1, 2) = A(1, 1) * B(1, 2) + A(1, 2) * B(2, 2) + A(1, 3) * B(3, 2)
        Result(1, 3) = A(1, 1) * B(1, 3) + A(1, 2) * B(2, 3) + A(1, 3) * B(3, 3)
        Result(1, 4) = 0

        Result(2, 1) = A(2, 1) * B(1, 1) + A(2, 2) * B(2, 1) + A(2, 3) * B(3, 1)
        Result(2, 2) = A(2, 1) * B(1, 2) + A(2, 2) * B(2, 2) + A(2, 3) * B(3, 2)
        Result(2, 3) = A(2, 1) * B(1, 3) + A(2, 2) * B(2, 3) + A(2, 3) * B(3, 3)
        Result(2, 4) = 0

        Result(3, 1) = A(3, 1) * B(1, 1) + A(3, 2) * B(2, 1) + A(3, 3) * B(3, 1)
        Result(3, 2) = A(3, 1) * B(1, 2) + A(3, 2) * B(2, 2) + A(3, 3) * B(3, 2)
        Result(3, 3) = A(3, 1) * B(1, 3) + A(3, 2) * B(2, 3) + A(3, 3) * B(3, 3)
        Result(3, 4) = 0

        Result(4, 1) = A(4, 1) * B(1, 1) + A(4, 2) * B(2, 1) + A(4, 3) * B(3, 1) + B(4, 1)
        Result(4, 2) = A(4, 1) * B(1, 2) + A(4, 2) * B(2, 2) + A(4, 3) * B(3, 2) + B(4, 2)
        Result(4, 3) = A(4, 1) * B(1, 3) + A(4, 2) * B(2, 3) + A(4, 3) * B(3, 3) + B(4, 3)
        Result(4, 4) = 1

    End Sub

    Public Class ValeyGrid3D
        'classe grille, c'est ici que l'on crée la procédure d'application générale

        Sub ApplyFull(ByVal M(,) As Double)
            Dim i1, i2 As Long

            ' Each point's coord is transformed into its trans. Both grid indexes start at 1, and
            ' coord(4) must be 1.
            For i1 = 1 To NumX
                For i2 = 1 To NumZ
                    m3ApplyFull(points(i1, i2).coord, M, points(i1, i2).trans)
                Next i2
            Next i1
        End Sub

        ''' <summary>
        ''' Dessine à l'écran les facettes de la grille projetée (trans) : chaque carreau prend la
        ''' couleur de classe de son coin (PinceauxChoro), de l'arrière vers l'avant, avec son contour
        ''' si ContourCarreau = 1.
        ''' </summary>
        Sub Draw()
            DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, "")
            C0_CadreTracer()
            Dim Contour As New Pen(Color.DimGray)
            For Each C As Point In ENREGISTRER_CARTES_AI.Carreaux3DOrdonnes()
                Dim Facette() As PointF = {New PointF(points(C.X, C.Y).trans(1), points(C.X, C.Y).trans(2)),
                                           New PointF(points(C.X + 1, C.Y).trans(1), points(C.X + 1, C.Y).trans(2)),
                                           New PointF(points(C.X + 1, C.Y + 1).trans(1), points(C.X + 1, C.Y + 1).trans(2)),
                                           New PointF(points(C.X, C.Y + 1).trans(1), points(C.X, C.Y + 1).trans(2))}
                AffichageCarte.FillPolygon(PinceauxChoro(Math.Min(Klasses(C.X, C.Y), UBound(PinceauxChoro))), Facette)
                If ContourCarreau = 1 Then AffichageCarte.DrawPolygon(Contour, Facette)
            Next
            TransfererGraphicsVersPictureBox(CarteBitmap)
        End Sub

    End Class

End Module
