' Chooses the colour range for the map classes from the state of the main form's controls and
' copies it into an array the caller supplies. SelectionnerGammeCouleur first has
' CompterClassesNegatives count how many class bounds in Born fall below a limit. It then picks a
' palette routine from the selected ListBox1 item and the checked radio button. Finally it copies
' the CouleurLissage_R/G/B entries for Nclas classes into the caller's array, either in order or
' reversed. DesactiverBoutonsCouleurs unchecks every palette radio button except the one numbered
' NouveauBoutonCouleur, and NomCouleurModalitesDansListe turns an index into a paired
' English/French colour name; all state is shared through module-level values and Fform1 controls
' rather than parameters.
#Region "Imports"
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Reflection

#End Region


Partial Module GAMMES_COULEURS

#Region "Variables Module"
#End Region

#Region "Procédures Module"

    ''' <summary>
    ''' Désactive les Radiobutton de selection des cartes couleurs automatique sauf celle selectionnée pour le fichier en cours
    ''' </summary>
    Public Sub DesactiverBoutonsCouleurs()
        ' Nothing is unchecked while TypeCarteEnCours is empty, so the user's manual choice stands
        ' until a map type is known.
        If TypeCarteEnCours <> "" Then
            ' The twenty buttons handled here, 27 to 36 and 55 to 64, are exactly the ones
            ' SelectionnerGammeCouleur tests, so leaving only NouveauBoutonCouleur checked decides
            ' which palette branch it takes; if NouveauBoutonCouleur matches none of them, every
            ' checked one is cleared.
            If NouveauBoutonCouleur <> 27 Then
                If Fform1.RadioButton27.Checked = True Then
                    Fform1.RadioButton27.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 28 Then
                If Fform1.RadioButton28.Checked = True Then
                    Fform1.RadioButton28.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 29 Then
                If Fform1.RadioButton29.Checked = True Then
                    Fform1.RadioButton29.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 30 Then
                If Fform1.RadioButton30.Checked = True Then
                    Fform1.RadioButton30.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 31 Then
                If Fform1.RadioButton31.Checked = True Then
                    Fform1.RadioButton31.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 32 Then
                If Fform1.RadioButton32.Checked = True Then
                    Fform1.RadioButton32.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 33 Then
                If Fform1.RadioButton33.Checked = True Then
                    Fform1.RadioButton33.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 34 Then
                If Fform1.RadioButton34.Checked = True Then
                    Fform1.RadioButton34.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 35 Then
                If Fform1.RadioButton35.Checked = True Then
                    Fform1.RadioButton35.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 36 Then
                If Fform1.RadioButton36.Checked = True Then
                    Fform1.RadioButton36.Checked = False
                End If
            End If
            ' Second block of palette buttons, 55 to 64, handled the same way as 27 to 36 above.
            If NouveauBoutonCouleur <> 55 Then
                If Fform1.RadioButton55.Checked = True Then
                    Fform1.RadioButton55.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 56 Then
                If Fform1.RadioButton56.Checked = True Then
                    Fform1.RadioButton56.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 57 Then
                If Fform1.RadioButton57.Checked = True Then
                    Fform1.RadioButton57.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 58 Then
                If Fform1.RadioButton58.Checked = True Then
                    Fform1.RadioButton58.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 59 Then
                If Fform1.RadioButton59.Checked = True Then
                    Fform1.RadioButton59.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 60 Then
                If Fform1.RadioButton60.Checked = True Then
                    Fform1.RadioButton60.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 61 Then
                If Fform1.RadioButton61.Checked = True Then
                    Fform1.RadioButton61.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 62 Then
                If Fform1.RadioButton62.Checked = True Then
                    Fform1.RadioButton62.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 63 Then
                If Fform1.RadioButton63.Checked = True Then
                    Fform1.RadioButton63.Checked = False
                End If
            End If
            If NouveauBoutonCouleur <> 64 Then
                If Fform1.RadioButton64.Checked = True Then
                    Fform1.RadioButton64.Checked = False
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' couleur is passed ByRef because the ReDim below replaces the array, and the caller must
    ''' receive the new one, sized rows 0 to Nclas by columns 0 to 3, with column 0 never written.
    ''' </summary>
    Public Sub SelectionnerGammeCouleur(ByRef couleur(,) As Integer)

        ' Procedure qui determine la couleur et l'attribue a l'objet en fonction de son numero d'ordre

        ReDim couleur(Nclas, 3)

        ' Compte le nombre de classes negatives
        Dim ToutesNegatives As Integer = 0
        ' Both counters must start at zero, because CompterClassesNegatives only adds to them and
        ' never resets them.
        Dim NclasNegatives As Integer = 0
        CompterClassesNegatives(NclasNegatives, ToutesNegatives)


        ' gestion des couleurs proportionnelles par rapport à la densité
        Dim MethodeCouleur As String = Fform1.ListBox1.SelectedItem.ToString()
        Dim Tmp_Fac As Long
        ' InStr returns the 1-based position or 0, and with Option Strict Off a non-zero Long
        ' counts as True in the If; UCase on both sides makes this test case-insensitive, unlike
        ' the FAC test further down.
        Tmp_Fac = InStr(1, UCase(MethodeCouleur), UCase("Densi"))
        If Tmp_Fac Then
            ' For density-based methods the negative counts are discarded, so no diverging palette
            ' is forced and the all-negative inversion flip below never happens.
            ToutesNegatives = 0 : NclasNegatives = 0
        Else
            ' Same case-insensitive test for the second keyword, tried only when the first one is
            ' absent.
            Tmp_Fac = InStr(1, UCase(MethodeCouleur), UCase("Dicht"))
            If Tmp_Fac Then
                ToutesNegatives = 0 : NclasNegatives = 0
            End If
        End If

        ' gestion des couleurs básicos
        Dim ch As String = Fform1.ListBox1.SelectedItem
        Dim Fac As Long = InStr(1, ch, "FAC")
        Dim Coord As Long = InStr(1, ch, "Coordonnées")
        ' With a FAC coordinates item and some, but not all, bounds below zero, the blue/red
        ' diverging range is used whatever radio button is checked; lists matched through "CP" in
        ' CompterClassesNegatives do not enter here and fall to the next test.
        If Fac <> 0 And Coord <> 0 AndAlso NclasNegatives > 0 And ToutesNegatives = 0 Then
            ' NclassesFroides receives the full negative count here because ToutesNegatives is 0
            ' in this branch.
            NclassesFroides = NclasNegatives
            CouleurLissagesOpposeesBleuRouge()
        ElseIf NclasNegatives > 0 And ToutesNegatives = 0 AndAlso Not (Fform1.RadioButton27.Checked) And Not (Fform1.RadioButton30.Checked) And Not (Fform1.RadioButton64.Checked) Then   ' on force la couleur de lissage des classes négatives
            ' Any other source of negatives, such as the CheckBox2 threshold, also forces
            ' blue/red, unless the user already chose one of the three two-sided ranges 27, 30 or
            ' 64, which are then honoured by their own branches.
            NclassesFroides = NclasNegatives
            CouleurLissagesOpposeesBleuRouge()
        ElseIf Fform1.RadioButton27.Checked Then
            ' NclassesFroides is only updated when some bounds are below the limit; otherwise it
            ' keeps its previous value. Nclas + 1 bounds all below the limit make Nclas cold classes.
            If NclasNegatives <> 0 Then
                ' When only some bounds are negative, ToutesNegatives is 0 and NclassesFroides
                ' equals NclasNegatives. For example, Nclas = 5 with two bounds below the limit
                ' gives 2.
                NclassesFroides = NclasNegatives - ToutesNegatives
            End If
            CouleurLissagesOpposeesVertRouge()
        ElseIf Fform1.RadioButton30.Checked Then
            ' Same cold-class rule as the button 27 branch, followed by the blue/red range.
            If NclasNegatives <> 0 Then
                NclassesFroides = NclasNegatives - ToutesNegatives
            End If
            CouleurLissagesOpposeesBleuRouge()
        ElseIf Fform1.RadioButton64.Checked Then
            ' Same cold-class rule again, followed by the brown/green range.
            If NclasNegatives <> 0 Then
                NclassesFroides = NclasNegatives - ToutesNegatives
            End If
            CouleurLissagesOpposeesMarronVert()
        ElseIf Fform1.RadioButton28.Checked Then
            ' The single-range buttons from here on leave NclassesFroides untouched and only call
            ' their palette routine; if no branch matches, the CouleurLissage arrays are read
            ' below as they already stand.
            CouleurLissagesOlive()
        ElseIf Fform1.RadioButton29.Checked Then
            CouleurLissagesMauve()
        ElseIf Fform1.RadioButton31.Checked Then
            CouleurLissagesViolet()
        ElseIf Fform1.RadioButton32.Checked Then
            CouleurLissagesGris()
        ElseIf Fform1.RadioButton33.Checked Then
            CouleurLissagesBleu()
        ElseIf Fform1.RadioButton34.Checked Then
            CouleurLissagesVert()
        ElseIf Fform1.RadioButton35.Checked Then
            CouleurLissagesRouge()
        ElseIf Fform1.RadioButton36.Checked Then
            CouleurLissagesMarron()
        ElseIf Fform1.RadioButton55.Checked Then
            CouleurRose2()
        ElseIf Fform1.RadioButton56.Checked Then
            CouleurRouge2()
        ElseIf Fform1.RadioButton57.Checked Then
            CouleurBleu4()
        ElseIf Fform1.RadioButton58.Checked Then
            CouleurBleu2()
        ElseIf Fform1.RadioButton59.Checked Then
            CouleurRose1()
        ElseIf Fform1.RadioButton60.Checked Then
            CouleurMarron1()
        ElseIf Fform1.RadioButton61.Checked Then
            CouleurBleu3()
        ElseIf Fform1.RadioButton62.Checked Then
            CouleurVert2()
        ElseIf Fform1.RadioButton63.Checked Then
            CouleurVert3()
        End If

        'Inversion des couleurs (option case à cocher)
        couleur(0, 1) = CouleurLissage_R(Nclas, 0)
        ' Row 0, begun on the previous line, always takes palette index 0 and stays out of the
        ' reversal below, which only reorders rows 1 to Nclas.
        couleur(0, 2) = CouleurLissage_G(Nclas, 0)
        couleur(0, 3) = CouleurLissage_B(Nclas, 0)
        Dim k As Long
        Dim NumCouleur As Long
        ' Under Option Strict Off the CheckState converts to Boolean: Unchecked gives False, while
        ' Checked and Indeterminate both give True.
        Dim Inverser As Boolean = Fform1.CheckBox1.CheckState
        If ToutesNegatives Then
            ' When every bound is below the limit, the checkbox meaning is flipped. An unchecked
            ' box then yields reversed colours, and a checked box yields them in palette order.
            If ToutesNegatives = 1 Then
                If Inverser = True Then Inverser = False Else Inverser = True
            End If
        End If
        Select Case Inverser
            Case False
                ' Direct copy: row k takes palette entry k for each of the three channels.
                For k = 1 To Nclas
                    couleur(k, 1) = CouleurLissage_R(Nclas, k)
                    couleur(k, 2) = CouleurLissage_G(Nclas, k)
                    couleur(k, 3) = CouleurLissage_B(Nclas, k)
                Next k
            Case True
                NumCouleur = 0
                ' Reversed copy with a separate output counter. For example, with Nclas = 3, row 1
                ' gets palette entry 3, row 2 gets entry 2 and row 3 gets entry 1.
                For k = Nclas To 1 Step -1
                    NumCouleur = NumCouleur + 1
                    couleur(NumCouleur, 1) = CouleurLissage_R(Nclas, k)
                    couleur(NumCouleur, 2) = CouleurLissage_G(Nclas, k)
                    couleur(NumCouleur, 3) = CouleurLissage_B(Nclas, k)
                Next k
        End Select

    End Sub


    ''' <summary>
    ''' Adds to the ByRef counters without clearing them. NclasNegatives counts bounds below the
    ''' limit, and ToutesNegatives becomes 1 only when all Nclas + 1 bounds are below it.
    ''' </summary>
    Private Sub CompterClassesNegatives(ByRef NclasNegatives As Integer, ByRef ToutesNegatives As Integer)
        Dim ch As String = Fform1.ListBox1.SelectedItem
        Dim Fac As Long = InStr(1, ch, "FAC")
        Dim Coord As Long = InStr(1, ch, "Coordonnées")
        ' An item holding "Coordonnées" but not "FAC" is tested again for "CP", so both kinds of
        ' coordinate list switch to the zero limit.
        If Fac = 0 And Coord <> 0 Then
            ch = Fform1.ListBox1.SelectedItem
            Fac = InStr(1, ch, "CP")
            Coord = InStr(1, ch, "Coordonnées")
        End If
        ' Counting happens only for coordinate lists or when CheckBox2 is checked; otherwise both
        ' counters come back unchanged.
        If (Fac <> 0 And Coord <> 0) OrElse Fform1.CheckBox2.Checked = True Then
            Dim Limite As Double
            ' Coordinate lists always split at zero, even when CheckBox2 is also checked and
            ' TextBox6 holds another value.
            If Fac <> 0 And Coord <> 0 Then
                Limite = 0
            Else
                ' Val reads the leading number with a period as decimal separator in any culture.
                ' Text with no leading number gives 0, so the split then falls back to zero.
                Limite = Val(Fform1.TextBox6.Text)
            End If
            ' Born holds Nclas + 1 bounds, indexed 0 to Nclas, and the test is strict. For
            ' example, with bounds -3, -1, 0, 2, 5 and a limit of 0, the count is 2, since 0
            ' itself is not counted.
            For j As Long = 0 To Nclas
                If Born(j) < Limite Then NclasNegatives = NclasNegatives + 1
            Next
            ' Only a count equal to the full bound count marks the set as entirely below the
            ' limit; one bound at or above the limit keeps ToutesNegatives at 0.
            If NclasNegatives = Nclas + 1 Then ToutesNegatives = 1
            ' NumericUpDown5 is set only when counting ran. Assigning a value outside its Minimum
            ' to Maximum range throws ArgumentOutOfRangeException.
            Fform1.NumericUpDown5.Value = Nclas
        End If
    End Sub
    ''' <summary>
    ''' Retourne le Nom d'une couleur de la liste, l'index étant le numéro de la couleur à retourner
    ''' </summary>
    ''' <param name="Index">Numéro de la couleur</param>
    ''' <returns>Nom de la couleur</returns>
    Public Function NomCouleurModalitesDansListe(ByVal Index As Long) As String

        ' Each entry pairs an English colour name and a French label, separated by an underscore.
        ' The array is rebuilt on every call, and its zero-based order is what gives an index its
        ' colour.
        Dim Couleurs() As String = {"LightGray_Gris clair", "Red_Rouge", "Blue_Bleu", "Lime_Lime", "Yellow_Jaune", _
                                    "LightPink_Rose clair", "LightSkyBlue_Bleu ciel clair", "GreenYellow_Vert jaune", _
                                    "LightCyan_Cyan clair", "Brown_Brun", "DarkBlue_Bleu foncé", "DarkGreen_Vert foncé", _
                                    "WhiteSmoke_Blanc cassé", "SandyBrown_Sable", "MediumTurquoise_Turquoise moyen", _
                                    "LightGreen_Vert clair", "MistyRose_Rose léger", "DodgerBlue_Bleu dodge", "Peru_Pérou", _
                                    "Orchid_Ordchidée", "Moccasin_Mocassin", "MediumSlateBlue_Bleu ardoise moyen", "Gold_Or", _
                                    "SlateGray_Gris ardoise", "OliveDrab_Olive terne", "DarkCyan_Cyan foncé", "Fuchsia_Fuchsi", _
                                    "DarkOrchid_Orchidée foncé", "Tomato_Tomate", "DarkSlateBlue_Bleu ardoise foncé", _
                                    "HotPink_Rose chaud", "DarkSlateGray_Gris ardoise foncé", "DimGray_Gris profond", _
                                    "LightSlateGray_Gris ardoise clair", "Gray_Gris", "DarkGray_Gris foncé", "Silver_Argent", _
                                    "Gainsboro_Gris bore", "GhostWhite_Blanc fantôme", "Black_Noir", "MidnightBlue_Bleu minuit", _
                                    "Navy_Bleu marine", "MediumBlue_Bleu moyen", "RoyalBlue_Bleu roi", "CornflowerBlue_Bleu fleur de maïs", _
                                    "DeepSkyBlue_Bleu ciel profond", "SteelBlue_Bleu acier", "LightSteelBlue_Bleu acier léger", _
                                    "SkyBlue_Bleu ciel", "LightSkyBlue_Bleu ciel léger", "PowderBlue_Bleu poudre", _
                                    "PaleTurquoise_Turquoise clair", "Aqua_Eau", "Cyan_Cyan", "Turquoise_Turquoise", _
                                    "Azure_Azur", "MintCream_Crème de menthe", "AliceBlue_Bleu Alice", "Teal_Bleu Sarcelle", _
                                    "CadetBlue_Bleu cadet", "DarkTurquoise_Turquoise foncé", "MediumAquamarine_Aigue marine moyen", _
                                    "AquaMarine_Aigue marine", "HoneyDew_HoneyDew", "LightSeaGreen_Vert mer léger", "Green_Vert", _
                                    "ForestGreen_Vert forêt", "SeaGreen_Vert mer", "MediumSeaGreen_Vert mer moyen", "LimeGreen_Vert lime", _
                                    "MediumSpringGreen_Vert printemps moyen", "SpringGreen_Vert printemps", "LawnGreen_Vert jardin", _
                                    "Chartreuse_Chartreuse", "PaleGreen_vert pâle", "YellowGreen_vert jaune", "DarkOliveGreen_vert olive foncé", _
                                    "DarkSeaGreen_Vert mer foncé", "Olive_Olive", "DarkKhaki_Caqui foncé", "Khaki_Caqui", _
                                    "PaleGoldenrod_Lingot d'or clair", "Beige_Beige", "Indigo_Indigo", "SlateBlue_Bleu ardoise", _
                                    "Purple_Violet", "DarkMagenta_Magenta foncé", "DarkViolet_Violet foncé", "BlueViolet_Violet bleu", _
                                    "MediumPurple_Violet moyen", "Plum_Prune", "Lavender_Lavande", "MediumOrchid_Orchidée moyen", _
                                    "Violet_Violet rose", "Magenta_Magenta", "MediumVioletRed_Violet-rouge moyen", _
                                    "PaleVioletRed_Violet-rouge pâle", "DeepPink_Rose profond", "Pink_Rose", "Thistle_Rose chardon", _
                                    "LavenderBlush_Lavande clair", "SeaShell_Coquille", "DarkRed_Rouge foncé", "FireBrick_Rouge brique", _
                                    "SaddleBrown_Brun selle", "Sienna_Sienne", "IndianRed_Rouge indien", "Chocolate_Chocolat", _
                                    "DarkGoldenrod_Lingot d'or foncé", "Goldenrod_Lingot d'or", "Wheat_Blé", "BurlyWood_Bois clair", _
                                    "Tan_Bronze", "RosyBrown_Brun-rose", "Coral_Corail", "DarkOrange_Orange foncé", "Orange_Orange", _
                                    "Crimson_Cramoisi", "OrangeRed_Orange-rouge", "LightCoral_Corail léger", "DarkSalmon_Saumon foncé", _
                                    "Salmon_Saumon", "LightSalmon_Saumon clair", "PeachPuff_Peau de pêche", "NavajoWhite_Blanc navaro", _
                                    "Bisque_Bisque", "BlanchedAlmond_Amande blanche", "PapayaWhip_Papaye", "AntiqueWhite_Blanc antique", _
                                    "Linen_Lin", "OldLace_Vieille dentelle", "LemonChiffon_Citron clair", "Cornsilk_Cocon de maïs", _
                                    "LightYellow_Jaune clair", "Ivory_Ivoire clair", "FloralWhite_Blanc floral", "Snow_Neige", _
                                    "LightGoldenrodYellow_Jaune lingot clair", "White_Blanc"}

        ' The Long index is converted to Integer for the lookup, and an index below 0 or past the
        ' last entry throws IndexOutOfRangeException instead of returning a default name.
        NomCouleurModalitesDansListe = Couleurs(Index)

    End Function
#End Region

End Module
