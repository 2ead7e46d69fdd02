Partial Module EXPLO
    Private Sub ExploProfilsSelections(ByRef Texte As String)
        '================================================================================================================
        '                               UTILISE DANS BOUTON DROIT DE LA VARIABLE SELECTIONNEE
        '                               CALCUL ET AFFICHE LES STATISTIQUES DESCRIPTIVES
        '================================================================================================================

        Dim VarZoneComboSelectionnee As String
        Dim I As Long
        Dim J As Long
        Dim Ch As String
        Dim PositionSelection As Long
        Dim PositionQ As Long, PositionR As Long, PositionN As Long
        Dim NumVarMultiplesNominales As Long
        Dim NumVarModalitesCarto As Long
        Dim NumVariableStat As Long
        Dim NumVariable As Long
        Dim NumVarCroise As Long
        Dim TexteDebut As String, TexteCroisement As String, VarCroisement As String
        Dim TexteFin As String, TexteError As String
        Dim TexteTotalL As String, TexteTotalC As String, TexteCalcul As String
        Dim InformationsSupplementaires As String, MoyenneConditionnelle As String, TexteCriteresCalcul As String
        Dim NbValPleines As Long, Nblig As Long
        Dim LgNumLeg As Integer, LgMot As Integer
        Dim ValCroise As Double
        Dim NumClasse As Long
        Dim LgChPourcent As Integer, LgValeur As Integer
        Dim NumCol As Long
        Dim NbMaxClassesActives As Long
        Dim TexteEnTete As String
        Dim EspaceLg As Integer
        Dim ChPourcent As String
        Dim PourcentageEffectifs As Double
        Dim OrdreOrigine(0) As Long
        Dim ModalitesVariableReference(0) As String
        OrdreOrigine(0) = 0
        ModalitesVariableReference(0) = ""
        VarZoneComboSelectionnee = CStr(LireDonnees.Fform1.ListBox1.SelectedItem)
        ' Upper-casing both sides makes the binary InStr comparison case-insensitive.
        VarZoneComboSelectionnee = UCase(VarZoneComboSelectionnee)
        Dim EffectifCroises(,) As Double, Moyennes(,) As Double, Eff(,) As Double, EcartTypes(,) As Double
        Dim EcartsMoyennes(,) As Double, Minimums(,) As Double, Maximums(,) As Double, CoeffVariation(,) As Double
        Dim ModaliteActiveC() As Boolean
        Dim NbClassesActives() As Long

        '================================================================================================================
        '                         DETERMINE LES VARIABLES NUMERIQUES A CROISER
        '================================================================================================================
        For I = 1 To NumVarStat
            ' Texte, the ByRef result, is used as scratch here; it is reset before the report
            ' is assembled.
            Texte = NomVarStat(I)
            Ch = UCase(Texte)
            PositionSelection = InStr(1, Ch, VarZoneComboSelectionnee, CompareMethod.Binary)
            ' A name ends with a three-character marker when the marker is found at Len - 2.
            ' Example: "AGE_N_" has length 6 and "_N_" is found at 4.
            PositionQ = InStr(1, Ch, "_Q_", CompareMethod.Binary) '               ' Q COMME QUALITATIVE
            PositionR = InStr(1, Ch, "_R_", CompareMethod.Binary) '               REPONSES MULTIPLES
            PositionN = InStr(1, Ch, "_N_", CompareMethod.Binary) '               ' N COMME NUMERIQUE

            If PositionSelection = 1 OrElse PositionQ = Len(Texte) - 2 OrElse PositionR = Len(Texte) - 2 OrElse PositionN <> Len(Texte) - 2 Then
                '------------------------------------------------------------------------------------------------------------
                'CONSTITUE LA TABLE DES REFERENCES AUX VARIABLES SELECTIONNEES
                NumVarMultiplesNominales = NumVarMultiplesNominales + 1
                ' Index 0 stays unused, so the tables are 1-based like the loops over them.
                ReDim Preserve OrdreOrigine(NumVarMultiplesNominales)
                OrdreOrigine(NumVarMultiplesNominales) = I
                '----------------------------------------------------------------------------------------------------------------------------
                'CONSTITUE LA TABLE DES LIBELLES DES VARIABLES (MODALITES CARTO)
                ReDim Preserve ModalitesVariableReference(NumVarMultiplesNominales)
                ModalitesVariableReference(NumVarMultiplesNominales) = NomVarStatSansType(I)
                '------------------------------------------------------------------------------------------------------------
            End If
        Next I

        NumVarModalitesCarto = NumVarMultiplesNominales
        ' The rows of TabloStat are read from 1 to UBound; row 0 is never read.
        NumVariableStat = UBound(TabloStat)
        '----------------------------------------------------------------------------------------------------------
        'CONSTITUE LA TABLE DES VALEURS
        '----------------------------------------------------------------------------------------------------------
        ReDim EffectifCroises(NumVariableStat, NumVarModalitesCarto)
        For J = 1 To NumVariableStat
            For I = 1 To NumVarModalitesCarto
                NumVariable = OrdreOrigine(I)
                ' Val reads a leading number with '.' as the decimal sign whatever the
                ' culture; it returns 0 for empty or non-numeric text.
                EffectifCroises(J, I) = Val(TabloStat(J).ValeurStat(NumVariable))
            Next I
        Next J
        'LA DERNIERE VARIABLE EST LA VARIABLE DE CROISEMENT
        NumVarCroise = NumVarModalitesCarto
        NumVarModalitesCarto = NumVarModalitesCarto - 1
        '----------------------------------------------------------------------------------------------------------------
        'REDIMMENSIONNE LES MATRICES DE CALCUL
        '----------------------------------------------------------------------------------------------------------------
        ReDim Moyennes(NumVarModalitesCarto, 138)
        ReDim Eff(NumVarModalitesCarto, 138)
        ReDim EcartTypes(NumVarModalitesCarto, 138)
        ReDim EcartsMoyennes(NumVarModalitesCarto, 138)
        ReDim Minimums(NumVarModalitesCarto, 138)
        ReDim Maximums(NumVarModalitesCarto, 138)
        ReDim CoeffVariation(NumVarModalitesCarto, 138)
        ReDim ModaliteActiveC(138)

        TexteDebut = ""
        TexteCroisement = ""
        VarCroisement = ""
        TexteFin = ""
        TexteError = ""
        TexteTotalL = ""
        TexteTotalC = ""
        TexteCalcul = ""
        InformationsSupplementaires = ""
        MoyenneConditionnelle = ""
        TexteCriteresCalcul = ""
        '-----------------------------------------------------------------------------------------------------------
        'TITRE DU PLAN
        '-----------------------------------------------------------------------------------------------------------
        Texte = Texte & _initialisations.RechercheResource("R042") & Str(NbValPleines) _
            & " " & _initialisations.RechercheResource("R043") & Mid(Str(Nblig), 2) & Chr(13) & Chr(10)
        '----------------------------------------------------------------------------------------------------------------------------
        TexteDebut = _initialisations.RechercheResource("R045")
        TexteCroisement = _initialisations.RechercheResource("R046")
        VarCroisement = _initialisations.RechercheResource("R047")
        TexteFin = _initialisations.RechercheResource("R048")
        TexteError = _initialisations.RechercheResource("R049")
        TexteTotalL = _initialisations.RechercheResource("R050")
        TexteTotalC = _initialisations.RechercheResource("R051")
        TexteCalcul = _initialisations.RechercheResource("R052")
        InformationsSupplementaires = _initialisations.RechercheResource("R053")
        MoyenneConditionnelle = "     " & _initialisations.RechercheResource("R054")
        TexteCriteresCalcul = "     " & _initialisations.RechercheResource("R055")

        ' The numbers follow the order in which the sections are written, not the variable
        ' names or resource codes. R048 (TexteFin) prints as section 2, R049 (TexteError) as
        ' section 3, and R046 (TexteCroisement) as section 4.
        TexteDebut = "1. " & TexteDebut
        TexteCroisement = "4. " & TexteCroisement
        VarCroisement = "5. " & VarCroisement
        TexteFin = "2. " & TexteFin
        TexteError = "3. " & TexteError
        TexteTotalL = "6. " & TexteTotalL
        TexteTotalC = "7. " & TexteTotalC
        TexteCalcul = "8. " & TexteCalcul
        InformationsSupplementaires = "9. " & InformationsSupplementaires
        ' Five spaces were already added when the resource was read, so these lines start with
        ' ten spaces.
        MoyenneConditionnelle = "     " & MoyenneConditionnelle
        TexteCriteresCalcul = "     " & TexteCriteresCalcul
        '-----------------------------------------------------------------------------------------------------------
        'On détermine la longueur de la plus longue modalité de variable
        '-----------------------------------------------------------------------------------------------------------
        LgNumLeg = 0
        For J = 1 To NumVarModalitesCarto
            LgMot = Len(RTrim(ModalitesVariableReference(J)))
            LgNumLeg = Math.Max(LgNumLeg, LgMot)
        Next J

        'On initialise le minimum et le maximum de chaque ligne
        '-----------------------------------------------------------------------------------------------------------
        For J = 1 To NumVarModalitesCarto
            For I = 0 To 30
                ' Starting from the opposite extremes lets the first value replace them. A
                ' class with no value keeps ±1.0E+99.
                Minimums(J, I) = 1.0E+99
                Maximums(J, I) = -1.0E+99
            Next I
        Next J

        'CALCUL DES MINIMUMS ET DES MAXIMUMS
        '----------------------------------------------------------------------------------------------------------
        For J = 1 To NumVariableStat
            ValCroise = EffectifCroises(J, NumVarCroise)
            ' Rows whose class value is -1.0E+99 are treated as missing and skipped by every
            ' statistic.
            If ValCroise <> -1.0E+99 Then
                ' CLng rounds half to even, so a class value of 2.5 lands in class 2 and 3.5
                ' in class 4. The class number indexes the column directly: column 0 holds the
                ' all-rows figures, and class numbers must stay within 0 to 138.
                NumClasse = CLng(ValCroise)
                For I = 1 To NumVarModalitesCarto
                    ValCroise = EffectifCroises(J, I)
                    If ValCroise <> -1.0E+99 Then
                        Minimums(I, 0) = System.Math.Min(ValCroise, Minimums(I, 0))
                        Maximums(I, 0) = System.Math.Max(ValCroise, Maximums(I, 0))
                        Minimums(I, NumClasse) = System.Math.Min(ValCroise, Minimums(I, NumClasse))
                        Maximums(I, NumClasse) = System.Math.Max(ValCroise, Maximums(I, NumClasse))
                    End If
                Next I
            End If
        Next J

        'LARGEUR DES COLONNES DU TABLEAU DES STATISTIQUES DESCRIPTIVES (LgChPourcent)
        '----------------------------------------------------------------------------------------------------------------------------
        LgChPourcent = 0
        For J = 1 To NumVarModalitesCarto
            For I = 0 To NbValPleines
                LgValeur = Len(Format(Maximums(J, I), "###############0.00"))
                If LgChPourcent < LgValeur Then LgChPourcent = LgValeur
            Next I
        Next J
        ' Column width is the widest formatted maximum plus 4, never below 12. Example:
        ' 12345.678 formats as "12345.68", 8 characters, which gives 12.
        LgChPourcent = LgChPourcent + 4
        If LgChPourcent < 12 Then LgChPourcent = 12

        Texte = TexteDebut & Chr(13) & Chr(10)
        '-----------------------------------------------------------------------------------------------------------
        'EFFECTIFS
        '-----------------------------------------------------------------------------------------------------------
        For J = 1 To NumVarModalitesCarto
            For I = 0 To NbValPleines
                Eff(J, I) = 0.0
            Next I
        Next J

        For J = 1 To NumVariableStat
            ValCroise = EffectifCroises(J, NumVarCroise)
            If ValCroise <> -1.0E+99 Then
                NumClasse = CLng(ValCroise)
                For I = 1 To NumVarModalitesCarto
                    ' Every row that has a class is counted for every variable, whether or not
                    ' that variable's own value is missing.
                    Eff(I, 0) = Eff(I, 0) + 1.0  'EFFECTIF TOTAL
                    ' Rows of class 0 count only in the all-rows column.
                    If NumClasse > 0 Then
                        Eff(I, NumClasse) = Eff(I, NumClasse) + 1.0  'EFFECTIF DE LA CLASSE
                    End If
                Next I
            End If
        Next J
        'INITIALISE LA VARIABLE DE CONTROLE D'AFFICHAGE DES COLONNES VIDES
        '-----------------------------------------------------------------------------------------------------------
        ModaliteActiveC(0) = True
        For NumCol = 1 To 30
            ModaliteActiveC(NumCol) = False
        Next NumCol
        '=======================================================================================================================
        'ACTIVE LES COLONNES AYANT AU MOINS UNE VALEUR
        'ET COMPTE LE NOMBRE DE CLASSES NON VIDES DE CHAQUE VARIABLE
        '=======================================================================================================================
        NbMaxClassesActives = 0
        ReDim NbClassesActives(NumVarModalitesCarto)
        For I = 1 To NumVarModalitesCarto
            For NumCol = 1 To 30
                If Eff(I, NumCol) > 0.0 Then
                    NbClassesActives(I) = NbClassesActives(I) + 1
                    ModaliteActiveC(NumCol) = True
                End If
            Next NumCol
        Next I
        For I = 1 To NumVarModalitesCarto
            If NbClassesActives(I) > NbMaxClassesActives Then
                NbMaxClassesActives = NbClassesActives(I)
            End If
        Next I
        '=======================================================================================================================
        TexteEnTete = ""
        TexteEnTete = RepeterChaine(150, "-") & Chr(13) & Chr(10)
        ' The header reports the largest number of non-empty classes found for any single
        ' variable.
        TexteEnTete = TexteEnTete & _initialisations.RechercheResource("R332") & Str(NbMaxClassesActives) & " " & _initialisations.RechercheResource("R333") & Chr(13) & Chr(10)
        TexteEnTete = TexteEnTete & RepeterChaine(150, "-") & Chr(13) & Chr(10) & Chr(13) & Chr(10)
        ' The header is placed in front of the section 1 title before the tables are appended.
        Texte = TexteEnTete & Texte
        ExploEcrireEnTete(LgNumLeg, Texte, LgChPourcent, ModaliteActiveC)
        ExploEcrireValeurs(NumVarModalitesCarto, Texte, ModalitesVariableReference, Eff, LgChPourcent, LgNumLeg, ModaliteActiveC)

        '-----------------------------------------------------------------------------------------------------------
        'MINIMUMS
        '-----------------------------------------------------------------------------------------------------------
        Texte = Texte & Chr(13) & Chr(10) & TexteFin & Chr(13) & Chr(10)
        ExploEcrireEnTete(LgNumLeg, Texte, LgChPourcent, ModaliteActiveC)
        ExploEcrireValeurs(NumVarModalitesCarto, Texte, ModalitesVariableReference, Minimums, LgChPourcent, LgNumLeg, ModaliteActiveC)

        '-----------------------------------------------------------------------------------------------------------
        'MAXIMUMS
        '-----------------------------------------------------------------------------------------------------------
        Texte = Texte & Chr(13) & Chr(10) & TexteError & Chr(13) & Chr(10)
        ExploEcrireEnTete(LgNumLeg, Texte, LgChPourcent, ModaliteActiveC)
        ExploEcrireValeurs(NumVarModalitesCarto, Texte, ModalitesVariableReference, Maximums, LgChPourcent, LgNumLeg, ModaliteActiveC)

        '-----------------------------------------------------------------------------------------------------------
        'MOYENNES
        '-----------------------------------------------------------------------------------------------------------
        Texte = Texte & Chr(13) & Chr(10) & TexteCroisement & Chr(13) & Chr(10)
        For J = 1 To NumVarModalitesCarto
            For I = 0 To NbValPleines
                Moyennes(J, I) = 0.0
            Next I
        Next J

        For J = 1 To NumVariableStat
            ValCroise = EffectifCroises(J, NumVarCroise)
            If ValCroise <> -1.0E+99 Then
                NumClasse = CLng(ValCroise)
                For I = 1 To NumVarModalitesCarto
                    ValCroise = EffectifCroises(J, I)
                    If ValCroise <> -1.0E+99 Then
                        Moyennes(I, 0) = Moyennes(I, 0) + ValCroise
                        If NumClasse > 0 Then
                            Moyennes(I, NumClasse) = Moyennes(I, NumClasse) + ValCroise
                        End If
                    End If
                Next I
            End If
        Next J

        For I = 1 To NumVarModalitesCarto
            For J = 0 To 30
                ' A class with no rows gets a mean of 0 rather than a division by zero.
                If Eff(I, J) <> 0.0 Then
                    Moyennes(I, J) = Moyennes(I, J) / Eff(I, J)
                Else
                    Moyennes(I, J) = 0.0
                End If
            Next J
        Next I

        ExploEcrireEnTete(LgNumLeg, Texte, LgChPourcent, ModaliteActiveC)
        ExploEcrireValeurs(NumVarModalitesCarto, Texte, ModalitesVariableReference, Moyennes, LgChPourcent, LgNumLeg, ModaliteActiveC)

        '-----------------------------------------------------------------------------------------------------------
        'ECART-TYPES
        '-----------------------------------------------------------------------------------------------------------
        Texte = Texte & Chr(13) & Chr(10) & VarCroisement & Chr(13) & Chr(10)

        For J = 1 To NumVarModalitesCarto
            For I = 0 To NbValPleines
                EcartTypes(J, I) = 0.0
            Next I
        Next J

        For J = 1 To NumVariableStat
            ValCroise = EffectifCroises(J, NumVarCroise)
            If ValCroise <> -1.0E+99 Then
                NumClasse = CLng(ValCroise)
                For I = 1 To NumVarModalitesCarto
                    ValCroise = EffectifCroises(J, I)
                    If ValCroise <> -1.0E+99 Then
                        EcartTypes(I, 0) = EcartTypes(I, 0) + ValCroise * ValCroise
                        If NumClasse > 0 Then
                            EcartTypes(I, NumClasse) = EcartTypes(I, NumClasse) + ValCroise * ValCroise
                        End If
                    End If
                Next I
            End If
        Next J

        For I = 1 To NumVarModalitesCarto
            For J = 0 To 30
                If Eff(I, J) > 1.0 Then
                    ' Population variance is computed as E[x²] minus the squared mean, and
                    ' only for more than one row. Example: values 2 and 4 give (4+16)/2 - 3*3
                    ' = 1, so the deviation is 1. A small negative result from rounding is
                    ' clamped to 0 below.
                    EcartTypes(I, J) = EcartTypes(I, J) / Eff(I, J) - Moyennes(I, J) * Moyennes(I, J)
                    If EcartTypes(I, J) >= 0.0 Then
                        EcartTypes(I, J) = System.Math.Sqrt(EcartTypes(I, J))
                    Else
                        EcartTypes(I, J) = 0.0
                    End If
                Else
                    EcartTypes(I, J) = 0.0
                End If
            Next J
        Next I

        ExploEcrireEnTete(LgNumLeg, Texte, LgChPourcent, ModaliteActiveC)
        ExploEcrireValeurs(NumVarModalitesCarto, Texte, ModalitesVariableReference, _
                           EcartTypes, LgChPourcent, LgNumLeg, ModaliteActiveC)

        '-----------------------------------------------------------------------------------------------------------
        'CALCUL DES COEFF DE VARIATION
        '-----------------------------------------------------------------------------------------------------------
        Texte = Texte & Chr(13) & Chr(10) & TexteTotalL & Chr(13) & Chr(10)

        For J = 1 To NumVarModalitesCarto
            For I = 0 To 30
                CoeffVariation(J, I) = 0.0
            Next I
        Next J

        For I = 1 To NumVarModalitesCarto
            For J = 0 To 30
                ' Coefficient of variation is standard deviation divided by mean. Example:
                ' deviation 1, mean 4 gives 0.25. A zero mean gives 0.
                If Moyennes(I, J) <> 0.0 Then
                    CoeffVariation(I, J) = EcartTypes(I, J) / Moyennes(I, J)
                Else
                    CoeffVariation(I, J) = 0.0
                End If
            Next J
        Next I

        ExploEcrireEnTete(LgNumLeg, Texte, LgChPourcent, ModaliteActiveC)
        ExploEcrireValeurs(NumVarModalitesCarto, Texte, ModalitesVariableReference, _
                           CoeffVariation, LgChPourcent, LgNumLeg, ModaliteActiveC)

        '-----------------------------------------------------------------------------------------------------------
        'ECARTS ENTRE MOYENNES DES CLASSES ET MOYENNE GENERALE
        '-----------------------------------------------------------------------------------------------------------
        Texte = Texte & Chr(13) & Chr(10) & TexteTotalC & Chr(13) & Chr(10)
        For J = 1 To NumVarModalitesCarto
            For I = 0 To 30
                EcartsMoyennes(J, I) = 0.0
            Next I
        Next J

        For I = 1 To NumVarModalitesCarto
            For J = 0 To 30
                ' Class mean minus overall mean; column 0 is therefore always 0.
                EcartsMoyennes(I, J) = Moyennes(I, J) - Moyennes(I, 0)
            Next J
        Next I

        ExploEcrireEnTete(LgNumLeg, Texte, LgChPourcent, ModaliteActiveC)
        ExploEcrireValeurs(NumVarModalitesCarto, Texte, ModalitesVariableReference, _
                           EcartsMoyennes, LgChPourcent, LgNumLeg, ModaliteActiveC)

        '-----------------------------------------------------------------------------------------------------------
        'ECARTS RELATIFS (EN UNITES D'ECART-TYPE GENERAL)
        '-----------------------------------------------------------------------------------------------------------
        Texte = Texte & Chr(13) & Chr(10) & TexteCalcul & Chr(13) & Chr(10)

        For I = 1 To NumVarModalitesCarto
            For J = 0 To 30
                ' This overwrites the raw differences with differences in units of the overall
                ' standard deviation, so the raw table must be written before this loop.
                ' Example: class mean 5, overall mean 3, overall deviation 2 gives 1. A
                ' variable with zero overall deviation gets 0 in every column.
                If EcartTypes(I, 0) <> 0.0 Then
                    EcartsMoyennes(I, J) = EcartsMoyennes(I, J) / EcartTypes(I, 0)
                Else
                    EcartsMoyennes(I, J) = 0.0
                End If
            Next J
        Next I

        ' Rebuilt on each call; the first index is always 0 and holds the standardised
        ' differences per variable and column.
        ProfilsClasses = New Double(0, 0, 0) {} ' SERT A CONSTITUER LE TABLEAU DE VALEURS ANALYSE PAR NMF
        ReDim ProfilsClasses(0, NumVarModalitesCarto, 30) '                     DIM DS MODULE INITIALISATION

        For I = 1 To NumVarModalitesCarto
            For J = 0 To 30
                ProfilsClasses(0, I, J) = EcartsMoyennes(I, J)
            Next J
        Next I

        ExploEcrireEnTete(LgNumLeg, Texte, LgChPourcent, ModaliteActiveC)
        ExploEcrireValeurs(NumVarModalitesCarto, Texte, ModalitesVariableReference, _
                           EcartsMoyennes, LgChPourcent, LgNumLeg, ModaliteActiveC)

        Texte = Texte & Chr(13) & Chr(10) & InformationsSupplementaires & Chr(13) & Chr(10) & Chr(13) & Chr(10)
        Texte = Texte & MoyenneConditionnelle & Chr(13) & Chr(10)
        Texte = Texte & TexteCriteresCalcul & Chr(13) & Chr(10) & Chr(13) & Chr(10)

        '-----------------------------------------------------------------------------------------------------------
        'AFFICHE LES PROFILS SOUS FORME DE BARRES
        '-----------------------------------------------------------------------------------------------------------
        ExploEcrireEnTete(LgNumLeg, Texte, LgChPourcent, ModaliteActiveC)
        For J = 1 To NumVarModalitesCarto
            If J < 10 Then
                ' "0#" pads to two digits, so 7 prints as V07; from 10 on, "##" prints all
                ' digits.
                Texte = Texte & Format(J, "  V0# ")
            Else
                Texte = Texte & Format(J, "  V## ")
            End If
            EspaceLg = LgNumLeg - LgMot
            LgMot = Len(RTrim(ModalitesVariableReference(J)))
            EspaceLg = LgNumLeg - LgMot
            Texte = Texte & Mid(RTrim(ModalitesVariableReference(J)), 1, 40) _
            & RepeterChaine(EspaceLg, " ") & "     "

            ChPourcent = ""
            For I = 0 To 30
                If ModaliteActiveC(I) Then
                    PourcentageEffectifs = EcartsMoyennes(J, I)
                    ' Bands of the standardised difference: exactly 0 gives no sign, below 0.5
                    ' one sign, 0.5 to below 1 two, 1 to below 1.5 three, and 1.5 or more
                    ' four. Example: 1.2 shows "+++" and -0.7 shows "--".
                    Select Case Math.Abs(PourcentageEffectifs)
                        Case 0
                            ChPourcent = "    |    "
                        Case Is < 0.5
                            If PourcentageEffectifs > 0 Then
                                ChPourcent = "    |+   "
                            Else
                                ChPourcent = "   -|    "
                            End If
                        Case 0.5 To 0.999999999999
                            If PourcentageEffectifs > 0 Then
                                ChPourcent = "    |++  "
                            Else
                                ChPourcent = "  --|    "
                            End If
                        Case 1.0 To 1.499999999999
                            If PourcentageEffectifs > 0 Then
                                ChPourcent = "    |+++ "
                            Else
                                ChPourcent = " ---|    "
                            End If
                        Case Is >= 1.5
                            If PourcentageEffectifs > 0 Then
                                ChPourcent = "    |++++"
                            Else
                                ChPourcent = "----|    "
                            End If
                    End Select

                    ' Left-padding to LgChPourcent right-aligns the bars with the numeric
                    ' tables written above.
                    ChPourcent = RepeterChaine(LgChPourcent - Len(ChPourcent), " ") & ChPourcent
                    Texte = Texte & ChPourcent
                End If
            Next I
            Texte = Texte & Chr(13) & Chr(10)
        Next J
    End Sub

    Public Function GraphBivarExploRegressionEcrireEquation() As String
        Dim Texte As String
        Dim ChValeur As String
        Dim Chx As String, Chy As String
        Dim ChSigne As String
        Dim Texte1 As String
        ' Str puts a leading space before non-negative numbers, and Mid removes it; a negative
        ' number keeps its "-". Example: 1.2345 rounds to 1.235 and prints "1.235".
        ChValeur = Str(Math.Round(CoeffA, 3))
        If CoeffA >= 0 Then ChValeur = Mid(ChValeur, 2)
        Texte1 = Form3.ListBox1.Text

        Chx = RechercheResource("R334") '   Chaîne Identité
        Texte = ""

        ' The list text must match these items exactly; any other text leaves the
        ' transformation term empty.
        Select Case Texte1
            Case Chx
                Texte = "x"
            Case "log10(x)"
                Texte = "log10(x)"
            Case "rac2(x)"
                Texte = "rac2(x)"
            Case "(x)**2"
                Texte = "x**2"
            Case "1/(x)"
                Texte = "1/x"
        End Select
        ChValeur = ChValeur & Texte
        ChSigne = Str(Math.Round(CoeffB, 3))
        ' A non-negative intercept gets an explicit "+". Example: A=2, B=-1.5 with identity on
        ' both axes gives "y=2x-1.5".
        If CoeffB >= 0 Then
            ChSigne = Mid(ChSigne, 2)
            Chy = "+"
        Else
            Chy = "" 'SIGNE - DEJA AFFICHE PAR STR
        End If
        Texte1 = Form3.ListBox2.Text
        Texte = ""

        Select Case Texte1
            Case Chx
                Texte = "y="
            Case "log10(y)"
                Texte = "log10(y)="
            Case "rac2(y)"
                Texte = "rac2(y)="
            Case "(y)**2"
                Texte = "y**2="
            Case "1/(y)"
                Texte = "1/y="
        End Select
        GraphBivarExploRegressionEcrireEquation = Texte & ChValeur & Chy & ChSigne
    End Function

    Public Function GraphBivarExploRegressionEcrireCorrelation() As String
        Dim ChR2 As String, ChR As String
        ChR = Str(Math.Round(CoeffR, 2))
        If CoeffR >= 0 Then ChR = Mid(ChR, 2)
        ChR2 = Str(Math.Round(CoeffR2, 2))
        ' R² is never negative here, so the leading space from Str is always removed.
        ChR2 = Mid(ChR2, 2)
        GraphBivarExploRegressionEcrireCorrelation = "R=" & ChR & " R2=" & ChR2
    End Function

    Public Sub GraphBivarExploRegression()
        ' List indices are 0-based and RangVariablesGraphiqueBivarie is 1-based, hence the +1.
        Dim NumVarX As Long = RangVariablesGraphiqueBivarie(Form3.ListBox6.SelectedIndex + 1)
        Dim NumVarGraphique As Long = RangVariablesGraphiqueBivarie(Form3.ListBox7.SelectedIndex + 1)
        Dim NbLignes As Long = UBound(TabloStat)
        ReDim AbscissesExplo(NbLignes), OrdonneesExplo(NbLignes), ModalGraphBivar(NbLignes), IdenExplo(NbLignes)
        Dim NumLigne As Long
        Dim SommeX As Double, SommeY As Double, SommeXX As Double, SommeYY As Double, SommeXY As Double
        Dim NbValCalcul As Long
        Dim ValX As Double, ValY As Double, VarX1 As Double, EcartX As Double, EcartY As Double, EcartTxy As Double
        Dim TB As String, SelectionType As String
        Dim SommeResidus As Double, SommeCarreResidus As Double
        Dim NbResidu As Long
        Dim Eval1 As Double, Effresidu As Double, Variance As Double
        Dim ValeurClasse As String
        Dim NumeroCercle As Long
        '----------------------------------------------------------------------------------------------------------------
        For NumLigne = 1 To NbLignes
            AbscissesExplo(NumLigne) = Val(TabloStat(NumLigne).ValeurStat(NumVarX))
            OrdonneesExplo(NumLigne) = Val(TabloStat(NumLigne).ValeurStat(NumVarGraphique))
            ' The transformations are applied in place, so the fit, the equation and the
            ' residuals all use transformed values.
            GraphBivarExploTransformations(AbscissesExplo(NumLigne), "X")
            GraphBivarExploTransformations(OrdonneesExplo(NumLigne), "Y")
            IdenExplo(NumLigne) = TabloStat(NumLigne).Iden
        Next

        ' The coordinate arrays are filled even when the box is unchecked; only the fit and
        ' the colours depend on it.
        If Form3.CheckBox1.Checked = False Then Exit Sub '       La variable de couleur n'est calculee que si la case CheckBox1 a ete cochee
        '----------------------------------------------------------------------------------------------------------------
        'CALCUL STATISTIQUE SUR LES COORDONNEES VALIDES (pas de vide ni de manquant)
        '----------------------------------------------------------------------------------------------------------------
        ' Y = A x X + B + e
        '----------------------------------------------------------------------------------------------------------------
        SommeX = 0
        SommeY = 0
        SommeXX = 0
        SommeYY = 0
        SommeXY = 0
        NbValCalcul = 0
        For NumLigne = 1 To NbLignes
            ValX = AbscissesExplo(NumLigne)
            ValY = OrdonneesExplo(NumLigne)
            ' A missing X or Y marks the colour variable as missing, which also excludes the
            ' row from the sums. A row already holding StringManquant in the colour variable
            ' stays excluded even when both coordinates exist.
            If ValX = -1.0E+99 Or ValY = -1.0E+99 Then
                TabloStat(NumLigne).ValeurStat(NumVarSelectCouleur) = StringManquant
            End If
            If TabloStat(NumLigne).ValeurStat(NumVarSelectCouleur) <> StringManquant Then
                NbValCalcul = NbValCalcul + 1
                SommeX = SommeX + ValX
                SommeY = SommeY + ValY
                SommeXX = SommeXX + ValX * ValX
                SommeYY = SommeYY + ValY * ValY
                SommeXY = SommeXY + ValX * ValY 'PRODUIT CROISE ENTRE LES VARIABLES
            End If
        Next

        '----------------------------------------------------------------------------------------------------------------
        'Calcul les moyennes et les variances en X et Y
        If NbValCalcul > 1 Then
            SommeX = SommeX / NbValCalcul
            SommeY = SommeY / NbValCalcul
            VarX1 = SommeXX / NbValCalcul - SommeX * SommeX
            Dim VarY1 As Double = SommeYY / NbValCalcul - SommeY * SommeY
            EcartX = Math.Sqrt(VarX1)
            EcartY = Math.Sqrt(VarY1)
        Else
            ' With fewer than two valid points nothing is fitted. The label and the colour
            ' variable are left as they were.
            Beep()
            Exit Sub
        End If
        EcartTxy = SommeXY / NbValCalcul - SommeX * SommeY
        ' Least-squares slope and intercept on the transformed values: A = cov(x,y) / var(x),
        ' B = meanY - A*meanX. Example: points (1,2), (2,4), (3,6) give var(x) = 0.667, cov =
        ' 1.333, A = 2, B = 0 and R = 1.
        CoeffA = EcartTxy / VarX1
        CoeffB = SommeY - CoeffA * SommeX
        If EcartX * EcartY <> 0 Then
            CoeffR = EcartTxy / (EcartX * EcartY)
            CoeffR2 = CoeffR * CoeffR
        Else
            ' -1.0E+99 in CoeffR marks the correlation as undefined; the correlation line is
            ' then left off the label.
            CoeffR = -1.0E+99
            CoeffR2 = -1.0E+99
        End If

        TB = ""
        If CoeffR <> -1.0E+99 Then
            TB = TB & GraphBivarExploRegressionEcrireCorrelation() & Chr(13) & Chr(10)
        End If
        TB = TB & GraphBivarExploRegressionEcrireEquation()

        Form3.Label1.Text = TB

        SelectionType = ""
        SommeResidus = 0
        SommeCarreResidus = 0
        NbResidu = 0
        '-----------------------------------------------------------------------------------------------------------
        'Calcul la valeur moyenne et l'ecart-type des Résidus par rapport à la droite des moindres carrés
        '-----------------------------------------------------------------------------------------------------------
        For NumLigne = 1 To NbLignes
            ValX = AbscissesExplo(NumLigne)
            ValY = OrdonneesExplo(NumLigne)
            If ValX = -1.0E+99 Or ValY = -1.0E+99 Then
                TabloStat(NumLigne).ValeurStat(NumVarSelectCouleur) = StringManquant
            End If
            If TabloStat(NumLigne).ValeurStat(NumVarSelectCouleur) <> StringManquant Then
                NbResidu = NbResidu + 1
                Eval1 = CoeffA * ValX + CoeffB
                Effresidu = ValY - Eval1
                SommeResidus = SommeResidus + Effresidu 'TOTALISE LES Résidus
                SommeCarreResidus = SommeCarreResidus + Effresidu * Effresidu 'TOTALISE LES CARRÉS DES Résidus
            End If
        Next

        If NbResidu <= 0 Then
            Variance = 0
        Else
            ' Mean and population standard deviation of the residuals. Despite its name,
            ' Variance ends up holding the square root.
            SommeResidus = SommeResidus / NbResidu
            SommeCarreResidus = SommeCarreResidus / NbResidu
            SommeCarreResidus = SommeCarreResidus - SommeResidus * SommeResidus
            If SommeCarreResidus <= 0 Then
                Variance = 0
            Else
                Variance = Math.Sqrt(SommeCarreResidus)
            End If
        End If
        '-----------------------------------------------------------------------------------------------------------
        'CALCUL CHAQUE RESIDU ET ATTRIBUE LA CLASSE DE COULEUR
        '-----------------------------------------------------------------------------------------------------------
        For NumLigne = 1 To NbLignes
            ValX = AbscissesExplo(NumLigne)
            ValY = OrdonneesExplo(NumLigne)
            If ValX = -1.0E+99 Or ValY = -1.0E+99 Then
                'SI AU MOINS L'UNE DES 2 VARIABLES BIVARIEES EST MANQUANTE, ON ATTRIBUE UNE STRING MANQUANTE A LA VARIABLE DE COULEUR
                TabloStat(NumLigne).ValeurStat(NumVarSelectCouleur) = StringManquant
            End If
            '----------------------------------------------------------------------------------------------------------------------------
            If TabloStat(NumLigne).ValeurStat(NumVarSelectCouleur) <> StringManquant Then
                Eval1 = CoeffA * ValX + CoeffB
                Effresidu = ValY - Eval1
                ' The residual is centred on the mean residual and divided by the residual
                ' standard deviation. Example: residual 3, mean 0, deviation 2 gives 1.5,
                ' which is class "022" with 7 classes and "020" with 5. With zero deviation
                ' every point falls in the middle class.
                Effresidu = Effresidu - SommeResidus
                If Variance > 0 Then
                    Effresidu = Effresidu / Variance 'On considère la valeur Résidu en unités de sigma
                Else
                    Effresidu = 0
                End If
                ' Classe de couleur en fonction de la valeur du Résidu
                '-----------------------------------------------------------------------------------------------------------
                If Form3.RadioButton4.Checked = True Then
                    Select Case Effresidu '           CHOIX POUR 7 CLASSES
                        ' The lower bounds are strict and the upper bounds inclusive. Exactly
                        ' -1.5 falls in "006", and exactly 0.5 falls in "012".
                        Case Is < -1.5
                            SelectionType = "002"
                        Case Is < -1.0
                            SelectionType = "006"
                        Case Is < -0.5
                            SelectionType = "008"
                        Case Is <= 0.5
                            SelectionType = "012"
                        Case Is <= 1.0
                            SelectionType = "020"
                        Case Is <= 1.5
                            SelectionType = "022"
                        Case Is > 1.5
                            SelectionType = "028"
                    End Select
                End If

                '-------------------------------------------------------------------------------------------------------
                If Form3.RadioButton2.Checked Then '       CHOIX POUR 5 CLASSES
                    Select Case Effresidu
                        Case Is < -1.5
                            SelectionType = "002"
                        Case Is < -0.5
                            SelectionType = "008"
                        Case Is <= 0.5
                            SelectionType = "012"
                        Case Is <= 1.5
                            SelectionType = "020"
                        Case Is > 1.5
                            SelectionType = "028"
                    End Select
                End If
                TabloStat(NumLigne).ValeurStat(NumVarSelectCouleur) = SelectionType
            End If

            If TypeCarteEnCours = "CerclesColores" Then
                ValeurClasse = TabloStat(NumLigne).Iden
                ' BinarySearch needs TabCerclesIdentifiants sorted with the default string
                ' comparer; it returns a negative index when the identifier is absent.
                NumeroCercle = System.Array.BinarySearch(Of String)(TabCerclesIdentifiants, ValeurClasse)
                If NumeroCercle > 0 Then
                    'récupère le numéro du cercle à colorier
                    NumeroCercle = CLng(TabRangsCerclesIdentifiants(NumeroCercle))
                    CarteEnCercles(NumeroCercle).ValeurStatCouleur = SelectionType
                End If
            End If
        Next NumLigne
    End Sub

    ''' <summary>
    ''' Clears the equation label, the colour classes and the list selection, then hides the
    ''' panel.
    ''' </summary>
    Public Sub GraphBivarExploAnnulerCouleurs()
        Form3.Label1.Text = ""
        CouleursSelectionInitialiser()
        Form3.ListBox8.ClearSelected()
        GraphBivarExploAnnulerSelections()
        Form3.Panel2.Hide()
    End Sub

End Module
