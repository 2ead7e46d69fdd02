' Builds a plain-text report of descriptive statistics for several numeric variables, broken down
' by the classes of one more variable, followed by a bar display of class profiles. The procedure
' picks variables from NomVarStat by name and reads their values for every unit in TabloStat into
' one matrix. The last picked variable supplies each unit's class number. It then fills
' per-variable, per-class matrices in a fixed order: counts, minimum and maximum, means, standard
' deviations built from those means, coefficients of variation, and differences of class means
' from the overall mean, first raw and then divided by the overall standard deviation. Each matrix
' is written by ExploEcrireEnTete followed by ExploEcrireValeurs, all sharing one column width,
' one label width and one array of shown columns, and the standardised differences are also copied
' into ProfilsClasses.
Partial Module EXPLO
    ''' <summary>
    ''' Texte is passed by reference: it is used as scratch while names are scanned and ends up
    ''' holding the whole report; in every matrix below, column 0 is the total over all classed
    ''' units and columns 1 to 30 are the classes.
    ''' </summary>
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
        Dim NbUnites As Long
        Dim NumVariable As Long
        Dim NumVarCroise As Long
        Dim TitreEffectifs As String, TitreMoyennes As String, TitreEcartTypes As String
        Dim TitreMinimums As String, TitreMaximums As String
        Dim TitreCoeffVariation As String, TitreEcartsMoyennes As String, TitreEcartsRelatifs As String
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
        Dim EcartRelatif As Double
        ' Both tables start with one slot so that index 0 stays unused and kept variables are
        ' stored from 1, the two tables running in parallel.
        Dim OrdreOrigine(0) As Long
        Dim ModalitesVariableReference(0) As String
        OrdreOrigine(0) = 0
        ModalitesVariableReference(0) = ""
        ' The selected item is uppercased so that the prefix test against the uppercased variable
        ' names does not depend on case.
        VarZoneComboSelectionnee = CStr(Fform1.ListBox1.SelectedItem)
        VarZoneComboSelectionnee = UCase(VarZoneComboSelectionnee)
        Dim ValeursCroisees(,) As Double, Moyennes(,) As Double, Eff(,) As Double, EcartTypes(,) As Double
        Dim EcartsMoyennes(,) As Double, Minimums(,) As Double, Maximums(,) As Double, CoeffVariation(,) As Double
        Dim ModaliteActiveC() As Boolean
        Dim NbClassesActives() As Long

        '================================================================================================================
        '                         DETERMINE LES VARIABLES NUMERIQUES A CROISER
        '================================================================================================================
        For I = 1 To NumVarStat
            ' Texte is reused here as a temporary holder for each variable name.
            Texte = NomVarStat(I)
            Ch = UCase(Texte)
            ' InStr gives the first position of a match, or 0 when there is none; a position equal
            ' to Len - 2 means the three-character tag is exactly the last three characters, e.g.
            ' "POP_Q_" has length 6 and "_Q_" at 4.
            PositionSelection = InStr(1, Ch, VarZoneComboSelectionnee, CompareMethod.Binary)
            PositionQ = InStr(1, Ch, "_Q_", CompareMethod.Binary) '               ' Q COMME QUANTITE
            PositionR = InStr(1, Ch, "_R_", CompareMethod.Binary) '               R COMME RAPPORT
            PositionN = InStr(1, Ch, "_N_", CompareMethod.Binary) '               ' N COMME NOMINALE

            ' A variable is kept when its name starts with the selected text, or ends with "_Q_"
            ' or "_R_", or when the first "_N_" is not its last three characters; with OrElse, the
            ' only names dropped are those ending in "_N_" that meet none of the other tests.
            If PositionSelection = 1 OrElse PositionQ = Len(Texte) - 2 OrElse PositionR = Len(Texte) - 2 OrElse PositionN <> Len(Texte) - 2 Then
                '------------------------------------------------------------------------------------------------------------
                'CONSTITUE LA TABLE DES REFERENCES AUX VARIABLES SELECTIONNEES
                NumVarMultiplesNominales = NumVarMultiplesNominales + 1
                ' Each kept variable grows both tables by one, so the I-th kept variable has its
                ' index in NomVarStat in OrdreOrigine(I) and its label in
                ' ModalitesVariableReference(I).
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
        ' Units are read from index 1 up to UBound, so row 0 of ValeursCroisees stays unused.
        NbUnites = UBound(TabloStat)
        '----------------------------------------------------------------------------------------------------------
        'CONSTITUE LA TABLE DES VALEURS
        '----------------------------------------------------------------------------------------------------------
        ReDim ValeursCroisees(NbUnites, NumVarModalitesCarto)
        For J = 1 To NbUnites
            For I = 1 To NumVarModalitesCarto
                NumVariable = OrdreOrigine(I)
                ' Val reads the leading number of the stored text, and text that does not begin
                ' with a number gives 0; throughout, only the value -1.0E+99 is treated as a
                ' missing value.
                ValeursCroisees(J, I) = Val(TabloStat(J).ValeurStat(NumVariable))
            Next I
        Next J
        'LA DERNIERE VARIABLE EST LA VARIABLE DE CROISEMENT
        NumVarCroise = NumVarModalitesCarto
        ' From here on, columns 1 to NumVarModalitesCarto are the described variables and column
        ' NumVarCroise holds the class; the order of selection therefore decides which variable
        ' classifies the units.
        NumVarModalitesCarto = NumVarModalitesCarto - 1
        '----------------------------------------------------------------------------------------------------------------
        'REDIMMENSIONNE LES MATRICES DE CALCUL
        '----------------------------------------------------------------------------------------------------------------
        ' Columns 0 to 139, as ExploEcrireEnTete and ExploEcrireValeurs read them.
        ReDim Moyennes(NumVarModalitesCarto, 139)
        ReDim Eff(NumVarModalitesCarto, 139)
        ReDim EcartTypes(NumVarModalitesCarto, 139)
        ReDim EcartsMoyennes(NumVarModalitesCarto, 139)
        ReDim Minimums(NumVarModalitesCarto, 139)
        ReDim Maximums(NumVarModalitesCarto, 139)
        ReDim CoeffVariation(NumVarModalitesCarto, 139)
        ReDim ModaliteActiveC(139)

        TitreEffectifs = ""
        TitreMoyennes = ""
        TitreEcartTypes = ""
        TitreMinimums = ""
        TitreMaximums = ""
        TitreCoeffVariation = ""
        TitreEcartsMoyennes = ""
        TitreEcartsRelatifs = ""
        InformationsSupplementaires = ""
        MoyenneConditionnelle = ""
        TexteCriteresCalcul = ""
        '-----------------------------------------------------------------------------------------------------------
        'TITRE DU PLAN
        '-----------------------------------------------------------------------------------------------------------
        Texte = Texte & _initialisations.RechercheResource("R042") & Str(NbValPleines) _
            & " " & _initialisations.RechercheResource("R043") & Mid(Str(Nblig), 2) & Chr(13) & Chr(10)
        '----------------------------------------------------------------------------------------------------------------------------
        TitreEffectifs = _initialisations.RechercheResource("R045")
        TitreMoyennes = _initialisations.RechercheResource("R046")
        TitreEcartTypes = _initialisations.RechercheResource("R047")
        TitreMinimums = _initialisations.RechercheResource("R048")
        TitreMaximums = _initialisations.RechercheResource("R049")
        TitreCoeffVariation = _initialisations.RechercheResource("R050")
        TitreEcartsMoyennes = _initialisations.RechercheResource("R051")
        TitreEcartsRelatifs = _initialisations.RechercheResource("R052")
        InformationsSupplementaires = _initialisations.RechercheResource("R053")
        ' These two lines get five spaces here and five more further down, so they print indented
        ' by ten spaces.
        MoyenneConditionnelle = "     " & _initialisations.RechercheResource("R054")
        TexteCriteresCalcul = "     " & _initialisations.RechercheResource("R055")

        ' The numbers follow the order in which the sections are written.
        TitreEffectifs = "1. " & TitreEffectifs
        TitreMoyennes = "4. " & TitreMoyennes
        TitreEcartTypes = "5. " & TitreEcartTypes
        TitreMinimums = "2. " & TitreMinimums
        TitreMaximums = "3. " & TitreMaximums
        TitreCoeffVariation = "6. " & TitreCoeffVariation
        TitreEcartsMoyennes = "7. " & TitreEcartsMoyennes
        TitreEcartsRelatifs = "8. " & TitreEcartsRelatifs
        InformationsSupplementaires = "9. " & InformationsSupplementaires
        MoyenneConditionnelle = "     " & MoyenneConditionnelle
        TexteCriteresCalcul = "     " & TexteCriteresCalcul
        '-----------------------------------------------------------------------------------------------------------
        'On détermine la longueur de la plus longue modalité de variable
        '-----------------------------------------------------------------------------------------------------------
        LgNumLeg = 0
        ' The longest trimmed label among the described variables (the class variable excluded)
        ' sets the label width used by every table and by the bar rows.
        For J = 1 To NumVarModalitesCarto
            LgMot = Len(RTrim(ModalitesVariableReference(J)))
            LgNumLeg = Math.Max(LgNumLeg, LgMot)
        Next J

        'On initialise le minimum et le maximum de chaque ligne
        '-----------------------------------------------------------------------------------------------------------
        For J = 1 To NumVarModalitesCarto
            ' Sentinels ensure that the first present value replaces them; a variable with no
            ' value in a column keeps +1E+99 and -1E+99 there.
            For I = 0 To 30
                Minimums(J, I) = 1.0E+99
                Maximums(J, I) = -1.0E+99
            Next I
        Next J

        'CALCUL DES MINIMUMS ET DES MAXIMUMS
        '----------------------------------------------------------------------------------------------------------
        For J = 1 To NbUnites
            ' Units whose class is missing are skipped here and in every later pass, so they count
            ' nowhere, not even in column 0.
            ValCroise = ValeursCroisees(J, NumVarCroise)
            If ValCroise <> -1.0E+99 Then
                ' CLng rounds to the nearest whole number, halves going to the even one (2.5 gives
                ' 2, 3.5 gives 4), and the result is used directly as a column index.
                NumClasse = CLng(ValCroise)
                For I = 1 To NumVarModalitesCarto
                    ValCroise = ValeursCroisees(J, I)
                    If ValCroise <> -1.0E+99 Then
                        Minimums(I, 0) = System.Math.Min(ValCroise, Minimums(I, 0))
                        Maximums(I, 0) = System.Math.Max(ValCroise, Maximums(I, 0))
                        ' A class of 0 updates column 0 again with the same value, so the totals
                        ' are unchanged.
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
                ' Example: a maximum of 1234567.5 formats as "1234567.50", 10 characters, giving a
                ' width of 14 after the padding below; NbValPleines is not assigned in this
                ' procedure, so only column 0 maxima are measured.
                LgValeur = Len(Format(Maximums(J, I), "###############0.00"))
                If LgChPourcent < LgValeur Then LgChPourcent = LgValeur
            Next I
        Next J
        LgChPourcent = LgChPourcent + 4
        ' The width is never below 12, so a largest value of 12345.68 (8 characters + 4) still
        ' gets 12.
        If LgChPourcent < 12 Then LgChPourcent = 12

        ' Texte restarts here with the first section title; whatever the name scan and the title
        ' step left in it is replaced, and the page header is put in front of it later.
        Texte = TitreEffectifs & Chr(13) & Chr(10)
        '-----------------------------------------------------------------------------------------------------------
        'EFFECTIFS
        '-----------------------------------------------------------------------------------------------------------
        For J = 1 To NumVarModalitesCarto
            For I = 0 To NbValPleines
                Eff(J, I) = 0.0
            Next I
        Next J

        ' Counts use the same filters as the sums for means and squares, so dividing those sums by
        ' Eff gives averages over present values only.
        For J = 1 To NbUnites
            ValCroise = ValeursCroisees(J, NumVarCroise)
            If ValCroise <> -1.0E+99 Then
                NumClasse = CLng(ValCroise)
                For I = 1 To NumVarModalitesCarto
                    ' A row that has a class counts for a variable only where that variable's own
                    ' value is present, as in the sums that these counts divide.
                    If ValeursCroisees(J, I) <> -1.0E+99 Then
                        Eff(I, 0) = Eff(I, 0) + 1.0  'EFFECTIF TOTAL
                        ' A unit of class 0 counts only in the total column.
                        If NumClasse > 0 Then
                            Eff(I, NumClasse) = Eff(I, NumClasse) + 1.0  'EFFECTIF DE LA CLASSE
                        End If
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
        ' A column is shown as soon as any variable has a count there, while NbClassesActives
        ' keeps a separate non-empty class count per variable.
        For I = 1 To NumVarModalitesCarto
            For NumCol = 1 To 30
                If Eff(I, NumCol) > 0.0 Then
                    NbClassesActives(I) = NbClassesActives(I) + 1
                    ModaliteActiveC(NumCol) = True
                End If
            Next NumCol
        Next I
        ' The largest per-variable class count is what the page header reports.
        For I = 1 To NumVarModalitesCarto
            If NbClassesActives(I) > NbMaxClassesActives Then
                NbMaxClassesActives = NbClassesActives(I)
            End If
        Next I
        '=======================================================================================================================
        TexteEnTete = ""
        ' The header frames the class count between two rules of 150 dashes and ends with a blank
        ' line.
        TexteEnTete = RepeterChaine(150, "-") & Chr(13) & Chr(10)
        TexteEnTete = TexteEnTete & _initialisations.RechercheResource("R332") & Str(NbMaxClassesActives) & " " & _initialisations.RechercheResource("R333") & Chr(13) & Chr(10)
        TexteEnTete = TexteEnTete & RepeterChaine(150, "-") & Chr(13) & Chr(10) & Chr(13) & Chr(10)
        ' The header is placed in front of the first section title, so the report opens with it.
        Texte = TexteEnTete & Texte
        ' Every table is written as a header row then one row per variable, both calls using the
        ' same width, label width and shown-column flags so that the rows line up under the
        ' header.
        ExploEcrireEnTete(LgNumLeg, Texte, LgChPourcent, ModaliteActiveC)
        ExploEcrireValeurs(NumVarModalitesCarto, Texte, ModalitesVariableReference, Eff, LgChPourcent, LgNumLeg, ModaliteActiveC)

        '-----------------------------------------------------------------------------------------------------------
        'MINIMUMS
        '-----------------------------------------------------------------------------------------------------------
        Texte = Texte & Chr(13) & Chr(10) & TitreMinimums & Chr(13) & Chr(10)
        ExploEcrireEnTete(LgNumLeg, Texte, LgChPourcent, ModaliteActiveC)
        ExploEcrireValeurs(NumVarModalitesCarto, Texte, ModalitesVariableReference, Minimums, LgChPourcent, LgNumLeg, ModaliteActiveC)

        '-----------------------------------------------------------------------------------------------------------
        'MAXIMUMS
        '-----------------------------------------------------------------------------------------------------------
        Texte = Texte & Chr(13) & Chr(10) & TitreMaximums & Chr(13) & Chr(10)
        ExploEcrireEnTete(LgNumLeg, Texte, LgChPourcent, ModaliteActiveC)
        ExploEcrireValeurs(NumVarModalitesCarto, Texte, ModalitesVariableReference, Maximums, LgChPourcent, LgNumLeg, ModaliteActiveC)

        '-----------------------------------------------------------------------------------------------------------
        'MOYENNES
        '-----------------------------------------------------------------------------------------------------------
        Texte = Texte & Chr(13) & Chr(10) & TitreMoyennes & Chr(13) & Chr(10)
        For J = 1 To NumVarModalitesCarto
            For I = 0 To NbValPleines
                Moyennes(J, I) = 0.0
            Next I
        Next J

        ' Sums of present values per variable, in total and per class; class 0 adds only to the
        ' total.
        For J = 1 To NbUnites
            ValCroise = ValeursCroisees(J, NumVarCroise)
            If ValCroise <> -1.0E+99 Then
                NumClasse = CLng(ValCroise)
                For I = 1 To NumVarModalitesCarto
                    ValCroise = ValeursCroisees(J, I)
                    If ValCroise <> -1.0E+99 Then
                        Moyennes(I, 0) = Moyennes(I, 0) + ValCroise
                        If NumClasse > 0 Then
                            Moyennes(I, NumClasse) = Moyennes(I, NumClasse) + ValCroise
                        End If
                    End If
                Next I
            End If
        Next J

        ' Sums become means by dividing by the matching count, e.g. values 2 and 4 give 6 / 2 = 3;
        ' an empty cell gets 0 rather than a division by zero.
        For I = 1 To NumVarModalitesCarto
            For J = 0 To 30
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
        Texte = Texte & Chr(13) & Chr(10) & TitreEcartTypes & Chr(13) & Chr(10)

        For J = 1 To NumVarModalitesCarto
            For I = 0 To NbValPleines
                EcartTypes(J, I) = 0.0
            Next I
        Next J

        For J = 1 To NbUnites
            ValCroise = ValeursCroisees(J, NumVarCroise)
            If ValCroise <> -1.0E+99 Then
                NumClasse = CLng(ValCroise)
                For I = 1 To NumVarModalitesCarto
                    ValCroise = ValeursCroisees(J, I)
                    If ValCroise <> -1.0E+99 Then
                        ' Sums of squares use the same filters, so they pair cell by cell with the
                        ' counts and means.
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
                ' Population formula, mean of squares minus square of mean: values 2 and 4 give 20
                ' / 2 - 3 * 3 = 1, so a deviation of 1; cells with one unit or none get 0.
                If Eff(I, J) > 1.0 Then
                    EcartTypes(I, J) = EcartTypes(I, J) / Eff(I, J) - Moyennes(I, J) * Moyennes(I, J)
                    ' Rounding can make the difference slightly negative when all values are
                    ' equal, which gives 0 instead of the square root of a negative number.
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
        Texte = Texte & Chr(13) & Chr(10) & TitreCoeffVariation & Chr(13) & Chr(10)

        For J = 1 To NumVarModalitesCarto
            For I = 0 To 30
                CoeffVariation(J, I) = 0.0
            Next I
        Next J

        ' Ratio of deviation to mean, e.g. 1 / 3 = 0.333; a mean of 0, which includes every empty
        ' cell, gives 0.
        For I = 1 To NumVarModalitesCarto
            For J = 0 To 30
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
        Texte = Texte & Chr(13) & Chr(10) & TitreEcartsMoyennes & Chr(13) & Chr(10)
        For J = 1 To NumVarModalitesCarto
            For I = 0 To 30
                EcartsMoyennes(J, I) = 0.0
            Next I
        Next J

        For I = 1 To NumVarModalitesCarto
            For J = 0 To 30
                ' Class mean minus overall mean: a class mean of 5 with an overall mean of 3 gives
                ' 2. Column 0 is always 0, and an empty class, whose mean was set to 0, gives
                ' minus the overall mean.
                EcartsMoyennes(I, J) = Moyennes(I, J) - Moyennes(I, 0)
            Next J
        Next I

        ExploEcrireEnTete(LgNumLeg, Texte, LgChPourcent, ModaliteActiveC)
        ExploEcrireValeurs(NumVarModalitesCarto, Texte, ModalitesVariableReference, _
                           EcartsMoyennes, LgChPourcent, LgNumLeg, ModaliteActiveC)

        '-----------------------------------------------------------------------------------------------------------
        'ECARTS RELATIFS (EN UNITES D'ECART-TYPE GENERAL)
        '-----------------------------------------------------------------------------------------------------------
        Texte = Texte & Chr(13) & Chr(10) & TitreEcartsRelatifs & Chr(13) & Chr(10)

        ' The division is done in place, so EcartsMoyennes now holds differences in units of the
        ' overall deviation, and both the table and the bars below read these values.
        For I = 1 To NumVarModalitesCarto
            For J = 0 To 30
                ' Example: a difference of 2 with an overall deviation of 4 gives 0.5; a variable
                ' with a zero overall deviation gets 0 in every column.
                If EcartTypes(I, 0) <> 0.0 Then
                    EcartsMoyennes(I, J) = EcartsMoyennes(I, J) / EcartTypes(I, 0)
                Else
                    EcartsMoyennes(I, J) = 0.0
                End If
            Next J
        Next I

        ' Rebuilt on each call; the first index is always 0 and holds the standardised
        ' differences per variable and column.
        ' SERT A CONSTITUER LE TABLEAU DE VALEURS ANALYSE PAR NMF
        ReDim ProfilsClasses(0, NumVarModalitesCarto, 30) '                     DIM DS MODULE INITIALISATION

        ' The copy is made before the table is written, so ProfilsClasses holds the same numbers
        ' as section 8.
        For I = 1 To NumVarModalitesCarto
            For J = 0 To 30
                ProfilsClasses(0, I, J) = EcartsMoyennes(I, J)
            Next J
        Next I

        ExploEcrireEnTete(LgNumLeg, Texte, LgChPourcent, ModaliteActiveC)
        ExploEcrireValeurs(NumVarModalitesCarto, Texte, ModalitesVariableReference, _
                           EcartsMoyennes, LgChPourcent, LgNumLeg, ModaliteActiveC)

        ' Section 9 ends the numeric tables with the two indented explanatory lines.
        Texte = Texte & Chr(13) & Chr(10) & InformationsSupplementaires & Chr(13) & Chr(10) & Chr(13) & Chr(10)
        Texte = Texte & MoyenneConditionnelle & Chr(13) & Chr(10)
        Texte = Texte & TexteCriteresCalcul & Chr(13) & Chr(10) & Chr(13) & Chr(10)

        '-----------------------------------------------------------------------------------------------------------
        'AFFICHE LES PROFILS SOUS FORME DE BARRES
        '-----------------------------------------------------------------------------------------------------------
        ExploEcrireEnTete(LgNumLeg, Texte, LgChPourcent, ModaliteActiveC)
        For J = 1 To NumVarModalitesCarto
            ' Variables are tagged by position, e.g. 3 gives "  V03 " and 12 gives "  V12 ".
            If J < 10 Then
                Texte = Texte & Format(J, "  V0# ")
            Else
                Texte = Texte & Format(J, "  V## ")
            End If
            LgMot = Len(RTrim(ModalitesVariableReference(J)))
            ' Padding uses the full trimmed length, which is never more than LgNumLeg, so the
            ' difference is never negative.
            EspaceLg = LgNumLeg - LgMot
            Texte = Texte & Mid(RTrim(ModalitesVariableReference(J)), 1, 40) _
            & RepeterChaine(EspaceLg, " ") & "     "

            ChPourcent = ""
            ' Only shown columns get a cell, so the cell count matches the header written above.
            For I = 0 To 30
                If ModaliteActiveC(I) Then
                    EcartRelatif = EcartsMoyennes(J, I)
                    ' The absolute standardised difference picks a band: exactly 0 gives a bare
                    ' bar, below 0.5 one sign, 0.5 to below 1 two, 1 to below 1.5 three, 1.5 and
                    ' more four; the sign puts pluses right of the bar and minuses left, e.g. -0.7
                    ' gives "  --|    ". Column 0 is always the bare bar.
                    Select Case Math.Abs(EcartRelatif)
                        Case 0
                            ChPourcent = "    |    "
                        Case Is < 0.5
                            If EcartRelatif > 0 Then
                                ChPourcent = "    |+   "
                            Else
                                ChPourcent = "   -|    "
                            End If
                        Case 0.5 To 0.999999999999
                            If EcartRelatif > 0 Then
                                ChPourcent = "    |++  "
                            Else
                                ChPourcent = "  --|    "
                            End If
                        Case 1.0 To 1.499999999999
                            If EcartRelatif > 0 Then
                                ChPourcent = "    |+++ "
                            Else
                                ChPourcent = " ---|    "
                            End If
                        Case Is >= 1.5
                            If EcartRelatif > 0 Then
                                ChPourcent = "    |++++"
                            Else
                                ChPourcent = "----|    "
                            End If
                    End Select

                    ' Each 9-character bar is right-aligned in a cell of the shared column width,
                    ' as the numbers are in the tables above.
                    ChPourcent = RepeterChaine(LgChPourcent - Len(ChPourcent), " ") & ChPourcent
                    Texte = Texte & ChPourcent
                End If
            Next I
            ' Each variable's bar row ends with CR LF.
            Texte = Texte & Chr(13) & Chr(10)
        Next J
    End Sub

End Module
