Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Math
Imports VB = Microsoft.VisualBasic
Partial Module EXPLO
    Public Sub GraphBivarExploAnnulerSelections()
        '------------------------------------------
        'Objet : annule les selections issues des sélections par lasso
        '------------------------------------------

        Dim IdentifiantZone As String
        Dim VarZone As String
        Dim NBELT As Long

        VarZone = "000"

        'déselectionner
        '--------------
        NBELT = UBound(TabloStat)
        For IndiceZone = 1 To NBELT

            IdentifiantZone = IdenExplo(IndiceZone)

            ' Zones whose colour variable is missing keep the missing marker. Every other zone
            ' goes back to "000", the no-colour code. Clearing therefore never gives a value to a
            ' zone that had none.
            If TabloStat(IndiceZone).ValeurStat(NumVarSelectCouleur) = StringManquant Then
                VarZone = StringManquant
            Else
                VarZone = "000"
            End If

            'Updates value in data base (ta/vo after modifs)
            MettreAJourVariableExplo(IdentifiantZone, VarZone)

        Next

        'Redessine la carte
        DistribuerCartes("Ecran", 1)
        'Trace la partition ou le diagramme triangulaire du tableau de stats
        GraphBivarExploTracer("Ecran", 1)
        SelecteursAfficherCouleurExplo()

        ' DoEvents lets the redrawn map and chart paint before control returns.
        System.Windows.Forms.Application.DoEvents()

    End Sub


    Public Sub JointurePreparerCarteEnCercles()

        '-----------------------------------------------------------------
        'Objet : préparer la sélection proportionnel par type de valeurs
        '-----------------------------------------------------------------

        Dim CARDI As Long
        Dim IndiceZone As Long

        CARDI = UBound(CarteEnCercles)
        ReDim TabCerclesIdentifiants(CARDI)
        ReDim TabRangsCerclesIdentifiants(CARDI)
        For IndiceZone = 1 To CARDI

            With CarteEnCercles(IndiceZone)
                TabCerclesIdentifiants(IndiceZone) = .IdenCercle
                TabRangsCerclesIdentifiants(IndiceZone) = IndiceZone
            End With
        Next

        ' The keyed sort reorders the rank array together with the identifiers, so the rank at any
        ' position still points into CarteEnCercles after sorting. Slot 0 is never filled, and
        ' Nothing sorts ahead of any identifier.
        Array.Sort(Of String, String)(TabCerclesIdentifiants, TabRangsCerclesIdentifiants)
        Array.Sort(Of String)(TabCerclesIdentifiants)

    End Sub

    Public Sub JointurePreparerCarteEnLignes()

        '-----------------------------------------------------------------
        'Objet : préparer la sélection proportionnel par type de valeurs
        '-----------------------------------------------------------------

        Dim CARDI As Long
        Dim IndiceZone As Long

        CARDI = UBound(CarteEnLignes)
        ReDim TabCerclesIdentifiants(CARDI)
        ReDim TabRangsCerclesIdentifiants(CARDI)
        For IndiceZone = 1 To CARDI

            With CarteEnLignes(IndiceZone)
                TabCerclesIdentifiants(IndiceZone) = .IdenLigne
                TabRangsCerclesIdentifiants(IndiceZone) = IndiceZone
            End With
        Next

        ' This fills the same two arrays as JointurePreparerCarteEnCercles, so only the layout
        ' prepared last is available.
        Array.Sort(Of String, String)(TabCerclesIdentifiants, TabRangsCerclesIdentifiants)
        Array.Sort(Of String)(TabCerclesIdentifiants)

    End Sub

    Public Sub DiagTriExploPartition16Classes()

        '------------------------------------------------------------------
        'Objet : Trace les symboles dans le triangle pour fabriquer
        ' les symboles d'exploration du diagramme triangulaire
        ' on se sert d'une PictureBox invisible
        '------------------------------------------------------------------

        Dim gra As System.Drawing.Graphics
        Dim IndiceZone As Long
        Dim CARDI As Long
        Dim X0 As Long
        Dim Y0 As Long

        'Dessin des symboles triangulaires esthétiques
        gra = Form4.PictureBox1.CreateGraphics

        X0 = 70
        Y0 = 61
        ' One triangle is drawn per class, 16 in all. The sign of Y0 is the only difference
        ' between the two triangles drawn at (50, 194), (190, 194), (120, 72), (85, 134), (155,
        ' 134) and (120, 194).
        DiagTriTrianglePartition(15, 256, X0, Y0, gra, "Brown")
        DiagTriTrianglePartition(85, 256, X0, Y0, gra, "LightPink")
        DiagTriTrianglePartition(50, 194, X0, Y0, gra, "SandyBrown")
        DiagTriTrianglePartition(50, 194, X0, -Y0, gra, "Tomato")
        DiagTriTrianglePartition(155, 256, X0, Y0, gra, "LightSkyBlue")
        DiagTriTrianglePartition(225, 256, X0, Y0, gra, "DarkBlue")
        DiagTriTrianglePartition(190, 194, X0, Y0, gra, "MediumTurquoise")
        DiagTriTrianglePartition(190, 194, X0, -Y0, gra, "Blue")
        DiagTriTrianglePartition(85, 134, X0, Y0, gra, "GreenYellow")
        DiagTriTrianglePartition(155, 134, X0, Y0, gra, "LightGreen")
        DiagTriTrianglePartition(120, 72, X0, Y0, gra, "DarkGreen")
        DiagTriTrianglePartition(120, 72, X0, -Y0, gra, "Lime")
        DiagTriTrianglePartition(85, 134, X0, -Y0, gra, "Gold")
        DiagTriTrianglePartition(120, 194, X0, -Y0, gra, "MistyRose")
        DiagTriTrianglePartition(155, 134, X0, -Y0, gra, "LightCyan")
        DiagTriTrianglePartition(120, 194, X0, Y0, gra, "Moccasin")
        gra.Dispose()

        ' The partition is drawn through CreateGraphics and is not kept on repaint. This pause
        ' keeps it visible before the map and diagram are redrawn over it.
        Temporiser(1.5)

        'retrace la carte sans couleur
        DistribuerCartes("Ecran", 1)

        'Trace la partition ou le diagramme triangulaire du tableau de stats
        DiagTriExploTracer("Ecran", 1)

        'réactive les selecteurs 
        SelecteursAfficherCouleurExplo()

        'Reinitialise selection
        PathSelection.Reset()

        ' DoEvents lets the redrawn map, diagram and selectors paint before returning.
        System.Windows.Forms.Application.DoEvents()

    End Sub

    Public Function DiagTriRenvoyerRangCouleursExploPartition(ByVal Couleur As String) As String

        '-------------------------------------------------------------------
        'Objet : renvoie le rang du premier Checkbox coché
        ' sur les récupère la couleur sa couleur, son rang et son Nom
        '-------------------------------------------------------------------

        Dim NomColor As String
        Dim I As Long
        Dim StringIntermed As String

        I = 0
        For Each Controle In Fform1.Panel43.Controls

            I = I + 1
            NomColor = Controle.backcolor.name

            'Impossible d'utiliser le nom de couleur
            'car plusieurs couleurs peuvent avoir le même nom
            If InStr(1, NomColor, Couleur) = 1 Then

                StringIntermed = Str(I)
                StringIntermed = RTrim(StringIntermed)
                StringIntermed = LTrim(StringIntermed)
                Select Case Len(StringIntermed)
                    Case Is = 1
                        StringIntermed = "00" & StringIntermed
                    Case Is = 2
                        StringIntermed = "0" & StringIntermed
                End Select
                DiagTriRenvoyerRangCouleursExploPartition = StringIntermed
                Exit Function
            End If
        Next
        'IR!
        DiagTriRenvoyerRangCouleursExploPartition = "000"

    End Function


    Public Sub DiagTriExploRechercherPointsDansRegionSelection(ByVal RegionSelection As System.Drawing.Region)

        '-----------------------------------------------------------------------
        'Objet : coloriage des symboles tracés dans la forme tracée par l'utilisateur
        '
        '-----------------------------------------------------------------------

        Dim IdentifiantZone As String
        Dim VarZone As String
        Dim NBELT As Long
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim xx As Double
        Dim yy As Double
        Dim PointRecupere As PointF
        Dim IZON As Long

        Dim Couleur As String

        Dim CaseTest As Boolean

        '06/02/2008
        'Travail sur les coords du diag. triang
        Dim ecartMinMaxScreen As Double
        Dim facteurRendreXY_0_100 As Double

        '06/02/2008

        Dim GrapheVariable As Object
        Dim Controle As Object

        GrapheVariable = Fform1.Panel44.Controls

        '----------------------------------
        'Facteur pour se ramener à 0,100
        'Calcul un facteur de (0,100) vers (0, 100-ecart)

        '--------------------
        ecartMinMaxScreen = XtriangleMax - XtriangleMin 'ecart screen min max
        ' This factor is 100 divided by the screen spread of X. For a spread of 80, (100 - 80) /
        ' 80 + 1 = 1.25, so a shifted X between 0 and 80 is stretched to 0 to 100.
        facteurRendreXY_0_100 = (100 - ecartMinMaxScreen) / ecartMinMaxScreen '----------------------------------
        facteurRendreXY_0_100 = facteurRendreXY_0_100 + 1 '

        '------=========--------------------
        ') regarde les points situés dans le lasso pour chaque couleur
        '    selectionnée indépendamment des autres

        NBELT = UBound(TabloStat)
        '----
        'Boucle sur toutes les coords
        For IZON = 1 To NBELT
            X = X_DiagTri(IZON)
            Y = Y_DiagTri(IZON)
            Z = Z_DiagTri(IZON)

            'N'a pas de coordonnées
            If X = -1.0E+99 Or Y = -1.0E+99 Or Z = -1.0E+99 Then
            Else
                '-----
                'Transforme en 0,100
                '-----
                'Demarrer XY à 0,100-facteur998
                X = X - XtriangleMin
                Y = Y - YtriangleMin
                Z = 100 - (X + Y)

                'facteur 99,8%
                X = X * facteurRendreXY_0_100
                Y = Y * facteurRendreXY_0_100
                ' Z is computed again after scaling because it must stay the complement to 100 of
                ' the scaled X and Y. The value from the line above is discarded.
                Z = 100 - (X + Y)

                'Pas de X et Y multiplié par 100 ici

                'Transforme les coordonnées 0,100 écran en coordonnées affichables sur le BMP
                'Ne pas utiliser Z
                xx = DiagTriExploCoordXTriangle(X, Z)
                yy = DiagTriExploCoordYTriangle(Y)

                'Coordonnée dans le triangle de la PictureBox
                PointRecupere.X = xx
                PointRecupere.Y = yy

                'Contrôle si point dans lasso
                'si point dans lasso la var liste = Vrai
                'var liste de on le verra
                'La procedure MettreAJour Zone, moddifie la variable
                'dans la table des stats ou des cercles ou dans les 2 à la fois
                'affiche le symbole ou dans la nouvelle couleur

                'Un point peut avoir plusieurs couleurs

                'Contrôle si la position est incluse dans le Lasso tracé par l'utilisateur
                'Toute la variable
                CaseTest = False
                If RegionSelection.IsVisible(PointRecupere) Then

                    'Le point est dans le lasso
                    '--------------------------
                    CaseTest = True

                    'Renvoie l'identifiant de la zone en cours de traitement 
                    'par exemple qui contient le triangle IR
                    IdentifiantZone = IdenDiagTri(IZON)

                    'Renvoie le Numéro de variable
                    '(X)ème Check coché
                    VarZone = RenvoyerRangCouleursExploSelectionLasso

                    'Remplace la variable de la couleur
                    'par VarZone
                    '======================

                    'Préalable : Regarder l'état des check boxes
                    '-------------------------------------------
                    'Le code ci-dessous sera exécuté uniquement lors de la 
                    'première itération de la boucle X by X sur tous les point
                    'car la selection Lasso est compétée pout tous les point en 1 seul foi

                    'Recupère la couleur en cours de traitement (click en cours)
                    Couleur = CopieTabloStat(IZON)

                    ' A point is dropped only when a Panel44 checkbox has the same name as the
                    ' point's variable and is unchecked. If no control has that name, CaseTest
                    ' stays True and the zone is updated.
                    For Each Controle In GrapheVariable

                        If (Controle.Name = Couleur) Then

                            If Controle.Checked = False Then

                                'Cette variable n'a pas été sélectionnée
                                'Ne pas lui ajouter cet element

                                CaseTest = False

                            End If

                        End If
                    Next

                    '--------------
                    'Update DB
                    '--------------
                    If CaseTest Then

                        'Updates value in data base (ta/vo after modifs)
                        'CaseTest = variable continue à passer
                        MettreAJourVariableExplo(IdentifiantZone, VarZone)
                    End If

                End If
            End If
        Next

    End Sub

    Public Function RenvoyerRangCouleursExploSelectionLasso() As String

        '----------------------------------------------------------------------
        'Objet : recherche la Premiere couleur selectionnée
        'dans le panel 43 de Fform1 de la Boxcolor I R
        'à partir de laquelle le lasso est démarré par l'utilisateur
        'Fform1.panel43 correspond aux couleurs de la zone AireColoree
        '--------------------------------------------------
        'Selectionne uniquement 1 couleur
        '----------------------------------------------------------------------

        Dim NomColor As String
        Dim I As Long
        Dim StringIntermed As String
        Dim GrapheVariable As Object

        GrapheVariable = Fform1.Panel43.Controls

        'pas de prise en compte de la variables selectionnee par click
        If Form3.Visible AndAlso Form3.CheckBox3.Checked Then

            'Point pas en cours de coloriage
            RenvoyerRangCouleursExploSelectionLasso = StringManquant
            Exit Function
        End If

        I = 0
        For Each Controle In GrapheVariable

            I = I + 1
            NomColor = Controle.backcolor.name

            '----------------
            If Controle.Checked = True Then

                'Convertit le numéro en string 3 caratères
                StringIntermed = Str(I)
                StringIntermed = RTrim(StringIntermed)
                StringIntermed = LTrim(StringIntermed)

                Select Case Len(StringIntermed)
                    Case Is = 1
                        StringIntermed = "00" & StringIntermed
                    Case Is = 2
                        StringIntermed = "0" & StringIntermed
                End Select

                RenvoyerRangCouleursExploSelectionLasso = StringIntermed
                Exit Function

            End If
        Next

        'IR 
        RenvoyerRangCouleursExploSelectionLasso = "000"

    End Function
    Public Sub JouerSon(ByVal Type As String)

        '----------------------------------------------
        'Objet : joue un son wav si le fichier son existe
        '----------------------------------------------

        Dim Nom As String

        Nom = ""
        ' An unknown Type leaves Nom empty. File.Exists is then False, and nothing plays.
        Select Case Type
            Case "PointNouveau" : Nom = DossierDemarrageRennodex + "\Sons\PointNouveau.WAV"
            Case "Cloche" : Nom = DossierDemarrageRennodex + "\Sons\Cloche.WAV"
        End Select

        'Test si fichier présent

        If System.IO.File.Exists(Nom) = True Then

            Try
                ' playing the Wav file
                My.Computer.Audio.Play(Nom, AudioPlayMode.Background)
            Catch
                'Problème avec le fichier son. On ignore
            End Try

        End If

    End Sub

    Public Sub ExploRepertoireSortie(ByVal TypeExplo As String)

        '-------------------------------------------------------------------------
        'Objet : exploration des profils
        'on lance cette procédure si on sait que des classes sont sélectionnées
        'on appconsulte cette demande
        'la demande passe par la procédure CAS_ExportTaillePoliceOK
        '-------------------------------------------------------------------------
        '-------------------------------------------------------------------------
        'Objet : Exportation du tableau de stats brut et centré réduit
        '-------------------------------------------------------------------------

        Dim DossierExplo As String
        Dim DossierSortie As String
        Dim Titre As String
        Dim Chem As String
        Dim Explo As Object
        Dim NomStatBrut As String

        Dim Message As String
        Dim Texte As String
        Dim Rep As System.Windows.Forms.DialogResult
        Dim FenetreDialogue As FolderBrowserDialog

        Titre = "" : DossierSortie = ""
        ' An unknown TypeExplo leaves the title and subfolder empty, so files go straight into the
        ' chosen folder and no chart is exported.
        Select Case TypeExplo

            Case "DiagTri"
                Titre = RechercheResource("T0382")
                DossierSortie = RechercheResource("T0383")
                NomStatBrut = "\" + RechercheResource("T0384") + ".txt"

            Case "GraphBivar"
                Titre = RechercheResource("T0385")
                DossierSortie = RechercheResource("T0373")
                NomStatBrut = "\" + RechercheResource("T0386") + ".txt"

        End Select

        '-----------------------------
        'Choix du Dossier de sortie
        '-----------------------------

        FenetreDialogue = New FolderBrowserDialog()
        FenetreDialogue.ShowNewFolderButton = True
        FenetreDialogue.RootFolder = Environment.SpecialFolder.Desktop
        FenetreDialogue.Description = Titre
        Rep = FenetreDialogue.ShowDialog()
        ' Cancelling the dialog exits before any folder or file is created.
        If Rep = DialogResult.OK Then
            DossierExplo = FenetreDialogue.SelectedPath
        Else
            DossierExplo = ""
            Message = RechercheResource("T0387")
            MsgBox(Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Rennodex")
            Exit Sub
        End If

        Chem = DossierExplo + "\" + DossierSortie

        If Directory.Exists(Chem) = False Then
            ' CreateDirectory also creates any missing parent folders.
            Directory.CreateDirectory(Chem)
        End If

        ' Repainting here clears the area left by the dialog before the chart is drawn again.
        Fform1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        'Récupère le texte du plan d'exploration
        'Dimension de la variable Texte supérieure à 64000
        'Allocation dynamique de mémoire
        Texte = ""
        Select Case TypeExplo
            Case "DiagTri"
                Message = RechercheResource("T0383")
                ' The chart is written to an EMF metafile first, then the profile text is
                ' gathered, then the chart is drawn back on screen.
                DiagTriExploTracer("MetaFile", Chem + "\" + Message + ".emf")
                ExploProfilsSelections(Texte)
                DiagTriExploTracer("Ecran", "")

            Case "GraphBivar"
                Message = RechercheResource("T0373")
                GraphBivarExploTracer("MetaFile", Chem + "\" + Message + ".emf")
                ExploProfilsSelections(Texte)
                GraphBivarExploTracer("Ecran", "")
        End Select

        'Writes in file
        Message = RechercheResource("T0388")
        ' False overwrites an existing file. On .NET, Encoding.Default is UTF-8, not the ANSI code
        ' page.
        Explo = New StreamWriter(Chem + "\" + Message + ".txt", False, System.Text.Encoding.Default)
        Explo.Write(Texte)
        Explo.dispose()

    End Sub
    Private Sub ExploEcrireValeurs(ByVal CARDJ As Long, ByRef Texte As String, ByVal NomsVariablesSelectionnees() As String, ByVal TableauDeValeurs(,) As Double, ByVal PasAffichage As Integer, ByVal MaxLenNomVar As Integer, ByVal ClassePresente() As Boolean)
         '-----------------------------------------------------------------------
         'Objet : écrire les valeurs de 1 ligne
         '-----------------------------------------------------------------------

         Dim P As Long
         Dim IndiceModalite As Integer
         Dim StringIntermed As String
         Dim NbRestant As Integer

         For J = 1 To CARDJ

             ' The row label is "  V" plus a two-digit number and a space: 5 gives "  V05 " and 12
             ' gives "  V12 ".
             If J < 10 Then
                 Texte = Texte + VB.Format(J, "  V0# ")
             Else
                 Texte = Texte + VB.Format(J, "  V## ")
             End If

             P = VB.Len(RTrim(NomsVariablesSelectionnees(J)))
             NbRestant = MaxLenNomVar - P

             ' Names are cut to 40 characters, which matches the cap applied in ExploEcrireEnTete.
             Texte = Texte + VB.Mid(RTrim(NomsVariablesSelectionnees(J)), 1, 40) + RepeterChaine(NbRestant, " ") + "  "

             ' A column is written only where ClassePresente is True. ClassePresente must cover
             ' indices 0 to 139, and TableauDeValeurs must have a second dimension of at least
             ' 139.
             For IndiceModalite = 0 To 139
                 If ClassePresente(IndiceModalite) Then
                     StringIntermed = VB.Format(TableauDeValeurs(J, IndiceModalite), "##############0.00")
                     StringIntermed = RTrim(StringIntermed)
                     ' The value has two decimals and is right-aligned to PasAffichage. With a
                     ' width of 10, 3.5 becomes "      3.50".
                     StringIntermed = RepeterChaine(PasAffichage - VB.Len(StringIntermed), " ") + StringIntermed
                     Texte = Texte + StringIntermed
                 End If
             Next

             Texte = Texte + vbCrLf
         Next

     End Sub
     Private Sub ExploEcrireEnTete(ByRef MaxLenNomVar As Integer, ByRef Texte As String, ByVal PasAffichage As Integer, ByVal ClassePresente() As Boolean)
         '-----------------------------------------------------------------
         'Objet : écrire l'entete de chaque colonne
         '-----------------------------------------------------------------

         Dim IndiceModalite As Integer

         ' The cap is passed back ByRef, so the value rows written afterwards pad names to the
         ' same capped width.
         If MaxLenNomVar > 40 Then MaxLenNomVar = 40
         Texte = Texte + RepeterChaine(MaxLenNomVar + PasAffichage + 2, " ") + RechercheResource("T0082")

         For IndiceModalite = 1 To 139
             If ClassePresente(IndiceModalite) Then
                 Select Case IndiceModalite
                     Case Is > 99
                         ' Position 139 is labelled MOD000. Its column therefore holds the "000"
                         ' code rather than a class numbered 139.
                         If IndiceModalite = 139 Then
                             ' Each label is six characters long, so PasAffichage - 6 spaces
                             ' right-align it in its column. For example, 7 gives "MOD007" and 45
                             ' gives "MOD045".
                             Texte = Texte + RepeterChaine(PasAffichage - 6, " ") + "MOD000"
                         Else
                             Texte = Texte + RepeterChaine(PasAffichage - 6, " ") + "MOD" + VB.Format(IndiceModalite, "###")
                         End If
                     Case Is > 9
                         Texte = Texte + RepeterChaine(PasAffichage - 6, " ") + "MOD" + VB.Format(IndiceModalite, "0##")
                     Case Else
                         Texte = Texte + RepeterChaine(PasAffichage - 6, " ") + "MOD" + VB.Format(IndiceModalite, "00#")
                 End Select
             End If
         Next

         Texte = Texte + vbCrLf
     End Sub


    Public Function GraphBivarExploRegressionEcrireEquation() As String

        '--------------------------------------------
        'Ecrit l'equation de la regression
        '--------------------------------------------

        Dim StringCoeffA As String
        Dim StringCoeffB As String
        Dim Operateur As String
        Dim TransfoIdentite As String
        Dim TransformationChoisie As String
        Dim TexteTerme As String

        ' Str always uses "." as the decimal separator whatever the culture. It adds a leading
        ' space for non-negative numbers, which Trim removes.
        StringCoeffA = Str(Math.Round(CoeffA, 3))
        StringCoeffA = Trim(StringCoeffA)

        TransformationChoisie = Form3.ListBox1.Text
        TransfoIdentite = RechercheResource("T0391")
        TexteTerme = ""
        ' ListBox1 holds the X transform. An entry not in this list leaves the X term without a
        ' variable suffix.
        Select Case TransformationChoisie
            Case TransfoIdentite : TexteTerme = "x"
            Case "log10(x)" : TexteTerme = "log10(x)"
            Case "rac2(x)" : TexteTerme = "rac2(x)"
            Case "(x)**2" : TexteTerme = "x**2"
            Case "1/(x)" : TexteTerme = "1/x"
        End Select
        StringCoeffA = StringCoeffA + TexteTerme

        StringCoeffB = Str(Math.Round(CoeffB, 3))
        StringCoeffB = Trim(StringCoeffB)

        ' Str keeps the minus sign of a negative coefficient, so an operator is added only for B
        ' >= 0. For example, A = 2.34567 and B = -1.5 give "y=2.346x-1.5" with no transform.
        If CoeffB >= 0 Then
            Operateur = "+"
        Else
            Operateur = ""
        End If

        TransformationChoisie = Form3.ListBox2.Text
        TexteTerme = ""
        ' ListBox2 holds the Y transform. An unknown entry drops the "y=" part.
        Select Case TransformationChoisie
            Case TransfoIdentite : TexteTerme = "y="
            Case "log10(y)" : TexteTerme = "log10(y)="
            Case "rac2(y)" : TexteTerme = "rac2(y)="
            Case "(y)**2" : TexteTerme = "y**2="
            Case "1/(y)" : TexteTerme = "1/y="
        End Select

        GraphBivarExploRegressionEcrireEquation = TexteTerme + StringCoeffA + Operateur + StringCoeffB

    End Function


    Public Function GraphBivarExploRegressionEcrireCorrelation() As String
        '--------------------------------------------
        'Ecrit le coeff de corrélation et la determination
        '--------------------------------------------

        Dim StringCoeffR As String
        Dim StringCoeffR2 As String

        StringCoeffR = Str(Math.Round(CoeffR, 2))
        StringCoeffR = Trim(StringCoeffR)

        StringCoeffR2 = Str(Math.Round(CoeffR2, 2))
        StringCoeffR2 = Trim(StringCoeffR2)

        GraphBivarExploRegressionEcrireCorrelation = "R=" + StringCoeffR + " R2=" + StringCoeffR2

    End Function

End Module
