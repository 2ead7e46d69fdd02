Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports VB = Microsoft.VisualBasic
Partial Module EXPLO

    ''' <summary>
    ''' Sets the brush for IdenExploEnCours to that object's colour on the current map. For an
    ''' unmatched map type or an identifier not found, the brush is left as passed in.
    ''' </summary>
    Private Sub JointureCouleursGraphiqueAvecCouleursCarteChoro(ByVal IdenExploEnCours As String, ByRef PinceauPoint As SolidBrush)

        Dim Trouve As Int64

        Select Case TypeCarteEnCours
            Case "Choro_VariableNominale", "Choro+Cercles"
                Try
                    Trouve = Array.BinarySearch(TabIdentifiantsCalqueSurfaceEnCours, IdenExploEnCours)
                Catch
                    Trouve = 0
                End Try
                ' BinarySearch returns a negative value when the identifier is absent, and the
                ' Catch turns a failed search into 0. Both skip the lookup, and so does index 0,
                ' since entries start at 1.
                If Trouve > 0 Then
                    ' Converts the sorted position into the object's own index in CarteChoro.
                    Trouve = TabRangsIdentifiantsCalqueSurfaceEnCours(CInt(Trouve))
                    ' Replaces the caller's brush with a shared class brush. The other cases
                    ' instead change Color on the brush passed in, so anything else holding that
                    ' brush is recoloured too.
                    PinceauPoint = PinceauxChoro(CInt(CarteChoro(Trouve).ClasseStatCouleur))
                End If
                Exit Sub

            Case "NuagesColores"
                Try
                    Trouve = Array.BinarySearch(TabIdentifiantsCalqueSurfaceEnCours, IdenExploEnCours)
                Catch
                    Trouve = 0
                End Try
                If Trouve > 0 Then
                    Trouve = TabRangsIdentifiantsCalqueSurfaceEnCours(CInt(Trouve))
                    PinceauPoint.Color = CarteChoro(Trouve).CouleurPointNuages
                End If
                Exit Sub

            Case "CerclesColores"
                Try
                    Trouve = Array.BinarySearch(TabCerclesIdentifiants, IdenExploEnCours)
                Catch
                    Trouve = 0
                End Try
                If Trouve > 0 Then
                    Trouve = CLng(TabRangsCerclesIdentifiants(CInt(Trouve)))
                    PinceauPoint.Color = CarteEnCercles(CInt(Trouve)).CouleurDisque
                End If
                Exit Sub

            Case "LignesColorees"
                Try
                    Trouve = Array.BinarySearch(TabCerclesIdentifiants, IdenExploEnCours)
                Catch
                    Trouve = 0
                End Try
                If Trouve > 0 Then
                    Trouve = CLng(TabRangsCerclesIdentifiants(CInt(Trouve)))
                    PinceauPoint.Color = CarteEnLignes(CInt(Trouve)).CouleurLigne
                End If
                Exit Sub

        End Select

    End Sub

    ''' <summary>
    ''' Stores CouleurExplo as variable NumVarSelectCouleur for IdenSelect, in the statistics table
    ''' and in every object carrying that identifier on the area, circle and line layers.
    ''' </summary>
    Sub MettreAJourVariableExplo(ByVal IdenSelect As String, ByVal CouleurExplo As String)

        Dim NumDeb As Int64
        Dim NumFin As Int64
        Dim NumRech As Int64
        Dim L As Int64
        Dim M As Int64
        Dim i As Int64

        L = UBound(TabloStat)
        Try
            NumRech = Array.BinarySearch(TabIdentifiantsDonneesEnCours, IdenSelect)
        Catch
            NumRech = 0
        End Try
        ' Not-found and failed searches are skipped, and the upper bound keeps the index inside
        ' TabloStat.
        If NumRech > 0 And NumRech <= L Then
            TabloStat(CInt(TabRangsIdentifiantsDonneesEnCours(CInt(NumRech)))).ValeurStat(NumVarSelectCouleur) = CouleurExplo
        End If

        M = CalqueCarteSurface
        If M > 0 Then
            L = UBound(TabIdentifiantsCalqueSurfaceEnCours)

            'recherche du rang de l'objet cliqué
            Try
                NumRech = Array.BinarySearch(TabIdentifiantsCalqueSurfaceEnCours, IdenSelect)
            Catch
                NumRech = 0
            End Try


            If NumRech > 0 Then

                'affectation au tableau des modalités de la variable statistique de la modalité èlue
                FondAI(M).DataCalque(TabRangsIdentifiantsCalqueSurfaceEnCours(CInt(NumRech))).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo

                'recherche du début de liste des objets du calque ayant même identifiant que l'objet cliqué
                NumDeb = 1
                ' Several objects can share an identifier and BinarySearch may return any of them,
                ' so the run of equal entries is widened both ways. Example: sorted entries
                ' A,B,B,B,C at 1..5 and a hit at 3 give NumDeb 2 and NumFin 4.
                For i = NumRech - 1 To 1 Step -1
                    If TabIdentifiantsCalqueSurfaceEnCours(CInt(i)) <> IdenSelect Then
                        NumDeb = i + 1
                        Exit For
                    End If
                Next i

                'recherche de fin de liste des objets du calque ayant même identifiant que l'objet cliqué
                NumFin = L
                For i = NumRech + 1 To L
                    If TabIdentifiantsCalqueSurfaceEnCours(CInt(i)) <> IdenSelect Then
                        NumFin = i - 1
                        Exit For
                    End If
                Next i

                'affichage de l'objet cliqué et des objet de même identifiant
                If NumDeb <= 0 Then NumDeb = 1
                ' When the hit is the first or last entry a scan does not run and its bound stays
                ' at 1 or L; these checks keep NumDeb at least 1 and NumFin at most L.
                If NumFin > L Then NumFin = L
                For i = NumDeb To NumFin
                    FondAI(M).DataCalque(TabRangsIdentifiantsCalqueSurfaceEnCours(CInt(i))).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                Next i
            End If
        End If

        M = CalqueCarteCercle
        If M > 0 Then

            L = UBound(TabIdentifiantsCalquePointEnCours)

            'recherche du rang de l'objet cliqué
            Try
                NumRech = Array.BinarySearch(TabIdentifiantsCalquePointEnCours, IdenSelect)
            Catch
                NumRech = 0
            End Try

            If NumRech > 0 Then

                'affectation au tableau des modalités de la variable statistique de la modalité èlue
                FondAI(M).DataCalque(TabRangsIdentifiantsCalquePointEnCours(CInt(NumRech))).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo

                'recherche du début de liste des objets du calque ayant même identifiant que l'objet cliqué
                NumDeb = 1
                For i = NumRech - 1 To 1 Step -1
                    If TabIdentifiantsCalquePointEnCours(CInt(i)) <> IdenSelect Then
                        NumDeb = i + 1
                        Exit For
                    End If
                Next i

                'recherche de fin de liste des objets du calque ayant même identifiant que l'objet cliqué
                NumFin = L
                For i = NumRech + 1 To L
                    If TabIdentifiantsCalquePointEnCours(CInt(i)) <> IdenSelect Then
                        NumFin = i - 1
                        Exit For
                    End If
                Next i

                'affichage de l'objet cliqué et des objet de même identifiant
                If NumDeb <= 0 Then NumDeb = 1
                If NumFin > L Then NumFin = L
                For i = NumDeb To NumFin
                    FondAI(M).DataCalque(TabRangsIdentifiantsCalquePointEnCours(CInt(i))).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                Next i
            End If
        End If


        M = CalqueCarteLigne
        If M > 0 Then

            L = UBound(TabIdentifiantsCalquePointEnCours)

            'recherche du rang de l'objet cliqué
            Try
                NumRech = Array.BinarySearch(TabIdentifiantsCalquePointEnCours, IdenSelect)
            Catch
                NumRech = 0
            End Try

            If NumRech > 0 Then

                'affectation au tableau des modalités de la variable statistique de la modalité èlue
                FondAI(M).DataCalque(TabRangsIdentifiantsCalquePointEnCours(CInt(NumRech))).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo

                'recherche du début de liste des objets du calque ayant même identifiant que l'objet cliqué
                NumDeb = 1
                For i = NumRech - 1 To 1 Step -1
                    If TabIdentifiantsCalquePointEnCours(CInt(i)) <> IdenSelect Then
                        NumDeb = i + 1
                        Exit For
                    End If
                Next i

                'recherche de fin de liste des objets du calque ayant même identifiant que l'objet cliqué
                NumFin = L
                For i = NumRech + 1 To L
                    If TabIdentifiantsCalquePointEnCours(CInt(i)) <> IdenSelect Then
                        NumFin = i - 1
                        Exit For
                    End If
                Next i

                'affichage de l'objet cliqué et des objet de même identifiant
                If NumDeb <= 0 Then NumDeb = 1
                If NumFin > L Then NumFin = L
                For i = NumDeb To NumFin
                    FondAI(M).DataCalque(TabRangsIdentifiantsCalquePointEnCours(CInt(i))).Stat.ValeurStat(NumVarSelectCouleur) = CouleurExplo
                Next i
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sorts identifiers and row numbers together, so TabRangsIdentifiantsDonneesEnCours maps a
    ''' sorted position back to its TabloStat row.
    ''' </summary>
    Public Sub TrierIdentifiantsDonnees()

        Dim NB As Int64
        Dim M As Int64

        NB = UBound(TabloStat)

        ' Slot 0 stays Nothing, which sorts before every string, so provided no Iden is Nothing
        ' the filled entries keep positions 1..NB after sorting.
        ReDim TabIdentifiantsDonneesEnCours(NB)
        ReDim TabRangsIdentifiantsDonneesEnCours(NB)

        For M = 1 To NB
            With TabloStat(M)
                TabIdentifiantsDonneesEnCours(M) = .Iden
                TabRangsIdentifiantsDonneesEnCours(M) = M
            End With
        Next M

        Array.Sort(TabIdentifiantsDonneesEnCours, TabRangsIdentifiantsDonneesEnCours)
        Array.Sort(TabIdentifiantsDonneesEnCours)

    End Sub

    ''' <summary>
    ''' The three lists get the same variables, and RangVariablesDiagTri(k) gives the variable
    ''' number shown at list index k-1.
    ''' </summary>
    Public Sub DiagTriExploListerVariable()

        Dim i As Int64
        Dim NomMajuscules As String
        Dim NomEntier As String
        Dim NumVar As Int64

        Form4.ListBox1.Items.Clear()
        Form4.ListBox2.Items.Clear()
        Form4.ListBox3.Items.Clear()
        NumVar = 0
        For i = 1 To NumVarStat
            NomEntier = NomVarStat(CInt(i))
            NomMajuscules = UCase(NomEntier)
            ' InStr is 1-based, so a position of Len-2 means the first "_N_" forms the last three
            ' characters, and such variables are left out. Example: "POP_N_" has length 6 and
            ' "_N_" at 4.
            If InStr(1, NomMajuscules, "_N_") <> Len(NomEntier) - 2 Then
                Form4.ListBox1.Items.Add(NomVarStatSansType(CInt(i)))
                Form4.ListBox2.Items.Add(NomVarStatSansType(CInt(i)))
                Form4.ListBox3.Items.Add(NomVarStatSansType(CInt(i)))
                NumVar += 1
                ReDim Preserve RangVariablesDiagTri(NumVar)
                RangVariablesDiagTri(NumVar) = i
            End If
        Next i

        ListerVariablesColoriageExplo(Form4.ListBox4)

        ' Lets the form repaint the refilled lists before the caller continues.
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' The colouring list of an exploration window: entry 0 for no variable, then the nominal
    ''' variables, whose numbers RangVariablesColoriageDiagTriExplo keeps by list index.
    ''' </summary>
    Public Sub ListerVariablesColoriageExplo(Liste As ListBox)
        Dim i As Int64
        Dim NumVar As Int64 = 0
        Liste.Items.Clear()
        Liste.Items.Add(RechercheResource("R334"))
        ReDim RangVariablesColoriageDiagTriExplo(0)
        For i = 1 To NumVarStat
            If TypeStat(CInt(i)) = "TypeNominal" Then
                Liste.Items.Add(NomVarStatSansType(CInt(i)))
                NumVar += 1
                ReDim Preserve RangVariablesColoriageDiagTriExplo(NumVar)
                RangVariablesColoriageDiagTriExplo(NumVar) = i
            End If
        Next i
    End Sub

    ''' <summary>
    ''' The X pixel is the midpoint of V1 and 101 - V3, scaled by 2.78 and shifted by 15. Example:
    ''' V1 = 50, V3 = 50 gives 50.5, then 140.39 + 15 = 155.39, rounded to 155.
    ''' </summary>
    Public Function DiagTriExploCoordXTriangle(ByVal V1 As Double, ByVal V3 As Double) As Double

        Dim VariableX As Double
        Dim dblBase As Double
        Dim resu As Double

        'V1 : valeur position X sur un axe (équivalent distance entre origine et V1 sur un axe)
        'V3 : valeur position X sur un autre axe (équivalent distance entre origine et V3 autre axe)
        'Fonction renvoyant Xpixel img_diagTri
        dblBase = V1
        VariableX = 101 - V3

        resu = dblBase + ((VariableX - dblBase) / 2)
        resu = resu * 2.78
        resu = resu + 15

        ' A fraction of exactly .5 rounds down, anything above rounds up.
        If resu - VB.Int(resu) <= 0.5 Then
            resu = VB.Int(resu)
        Else
            resu = VB.Int(resu) + 1
        End If
        DiagTriExploCoordXTriangle = resu

    End Function

    ''' <summary>
    ''' Larger V2 gives a smaller Y because screen Y grows downward from 255. Example: V2 = 100
    ''' gives 87 × 2.78 = 241.86, and 255 - 241.86 = 13.14, rounded to 13, while V2 = 0 gives 255.
    ''' </summary>
    Public Function DiagTriExploCoordYTriangle(ByVal V2 As Double) As Double

        Dim resu As Double
        Dim dblBase As Double

        'V2 : valeur position Y sur l'axe (équivalent distance entre origine et V2)
        'Fonction renvoyant Ypixel img_diagTri
        dblBase = V2 * 0.87
        resu = dblBase
        resu = resu * 2.78

        resu = (resu * -1) + 255
        ' Same rounding as the X coordinate, so exactly .5 rounds down.
        If resu - VB.Int(resu) <= 0.5 Then
            resu = VB.Int(resu)
        Else
            resu = VB.Int(resu) + 1
        End If
        DiagTriExploCoordYTriangle = resu

    End Function

End Module
