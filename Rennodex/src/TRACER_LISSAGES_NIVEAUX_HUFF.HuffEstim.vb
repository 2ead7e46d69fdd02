' Builds a square grid of cells over the screen extent of all layers, gives each unit of the
' circle layer the value of the grid cell holding its first screen point, stores that value as a
' new report variable, and sorts cell values into colour classes. C8t_BatirCarroyage must run
' first: it sizes MaillageElement, MaillageElementPost and MaillageValeur, sets nCellules, and
' sets every cell to VAL1, and the estimation and class steps read all of these.
' C9c_HuffEstimGradientInfluence adds the variable, looks up cells through HuffProbPoint, appends
' missing rows to TabloStat, and then writes the values with MettreAJourVariableEstimHuff. The two
' listing methods fill ComboBox3 and then Panel30 with one checkbox for each distinct value of the
' chosen variable.
Option Strict Off
Option Explicit On
Imports Rennodex.FICHIER_UTILITAIRES
Imports Rennodex.LISSAGE_CONTOURS
Imports Rennodex.LISSAGE_DENSITES
Imports Rennodex.PROJET_PROPRIETES_ELEMENTAIRES
Imports Rennodex.QUADRILLAGE_GRILLE
Imports Rennodex.ROUTINES_AUTOUR_POINTS
Imports Rennodex.TRACER_LIGNE_EDITEE
Imports Rennodex.TRACER_LISSAGES_NIVEAUX_HUFF
Imports Rennodex.TRACER_NIVEAUX_CARROYAGE
Imports System.Drawing.Drawing2D

Partial Module TRACER_LISSAGES_NIVEAUX_HUFF
    Private Sub C8t_BatirCarroyage()

        Fform1.CheckBox7.CheckState = CheckState.Unchecked

        Dim TailleGrille As Long

        ' Any other map type leaves TailleGrille at 0, so no cell is built and nCellules ends at
        ' 0.
        Select Case TypeCarteEnCours
            Case "Lissages"
                TailleGrille = Fform1.NumericUpDown6.Value
            Case "Huff"
                TailleGrille = Fform1.NumericUpDown10.Value
        End Select

        nCellules = TailleGrille * TailleGrille
        ' The arrays are used from index 1 to nCellules, and slot 0 stays unused because Indice is
        ' incremented before each store.
        ReDim MaillageElement(nCellules)
        ReDim MaillageElementDoitTracer(nCellules)
        ReDim MaillageElementPost(nCellules)
        ReDim MaillageValeur(nCellules)

        Dim LongueurX = XmaxEcranTousCalques - XminEcranTousCalques
        Dim LongueurY = YmaxEcranTousCalques - YminEcranTousCalques
        Dim LargeurMaille = LongueurX / TailleGrille
        HauteurMaille = LongueurY / TailleGrille
        Dim Indice As Long = 0

        ' Cells are numbered column by column, Indice = (i - 1) * TailleGrille + j, so with
        ' TailleGrille 4 the cell in column 2, row 3 is number 7.
        For i = 1 To TailleGrille
            Dim MaillageMinX = XminEcranTousCalques + LargeurMaille * (i - 1)
            ' The last column takes the exact maximum rather than a product of LargeurMaille, so
            ' summed rounding cannot leave it short; X from 0 to 100 with 4 columns gives edges 0,
            ' 25, 50, 75, 100.
            Dim MaillageMaxX = If(i = TailleGrille, XmaxEcranTousCalques, XminEcranTousCalques + LargeurMaille * i)
            For j = 1 To TailleGrille
                Dim MaillageMinY = YminEcranTousCalques + HauteurMaille * (j - 1)
                Dim MaillageMaxY = If(j = TailleGrille, YmaxEcranTousCalques, YminEcranTousCalques + HauteurMaille * j)
                Indice += 1
                ' Whole pixels from the map's first one, each cell ending where the next starts; the
                ' last column and row also take the map's last pixel, so every point of it is in a cell.
                MaillageElement(Indice) = Rectangle.FromLTRB(Math.Floor(MaillageMinX), Math.Floor(MaillageMinY), Math.Floor(MaillageMaxX) + i \ TailleGrille, Math.Floor(MaillageMaxY) + j \ TailleGrille)
                ' Each edge is converted separately from the unfloored cell bounds through
                ' C8m_LissagesCalculMaillePost_X and C8n_LissagesCalculMaillePost_Y.
                Dim MinX = C8m_LissagesCalculMaillePost_X(MaillageMinX)
                Dim MaxX = C8m_LissagesCalculMaillePost_X(MaillageMaxX)
                Dim MinY = C8n_LissagesCalculMaillePost_Y(MaillageMinY)
                Dim MaxY = C8n_LissagesCalculMaillePost_Y(MaillageMaxY)
                MaillageElementPost(Indice) = New RectangleF(MinX, MinY, MaxX, MaxY)
                ' VAL1 (-1.0E+99) marks a cell that has no value yet. C8e_LissageDiscretiserZBornes
                ' puts such a cell in class 1 because it lies below any bound.
                MaillageValeur(Indice) = VAL1
            Next j
        Next i

        ' Indice equals TailleGrille squared here, so the count is unchanged.
        nCellules = Indice

    End Sub

    Public Sub C9g_HuffListerVariablesNiveauxHierarchiques()

        Fform1.Label50.Hide()
        Fform1.Panel30.Hide()

        ' Items are added after whatever ComboBox3 already holds;
        ' C9g_HuffListerNiveauxHierarchiques uses the selected index directly as the rank in
        ' ValeurStat.
        For i = 1 To NumVarStat
            Fform1.ComboBox3.Items.Add(NomVarStatSansType(i))
        Next i

    End Sub

    Public Sub C9g_HuffListerNiveauxHierarchiques()

        Dim ValString(NumLignesFichierStat) As String
        Dim ValNumerique(NumLignesFichierStat) As Double

        Dim IndVar = Fform1.ComboBox3.SelectedIndex
        ' Index 0 clears and hides the checkbox panel instead of listing values.
        If IndVar = 0 Then
            Fform1.Panel30.Hide()
            Fform1.Panel30.Controls.Clear()
            Fform1.Label50.Hide()
            Exit Sub
        End If

        ' Missing values are skipped, so n counts only present values and both arrays are packed
        ' from index 1.
        Dim n As Long = 0
        For i = 1 To NumLignesFichierStat
            Dim ValeurStockeeEnString = TabloStat(i).ValeurStat(IndVar)
            If ValeurStockeeEnString = StringManquant Then Continue For ' Ignore valeurs manquantes
            n = n + 1
            ValString(n) = ValeurStockeeEnString
            ValNumerique(n) = Val(ValeurStockeeEnString)
        Next i

        Dim NombreValeursPresentes = n

        ReDim Preserve ValString(NombreValeursPresentes)
        ' Both sorts start at index 1 over n entries, leaving slot 0 out; ValNumerique is refilled
        ' and used again below only for numeric data.
        Array.Sort(ValString, 1, CInt(NombreValeursPresentes))

        ReDim Preserve ValNumerique(NombreValeursPresentes)
        Array.Sort(ValNumerique, 1, CInt(NombreValeursPresentes))

        ' The data stays numeric unless some character of some value falls outside digits, E,
        ' signs, period and comma, and the GoTo stops at the first such character: "12,5" stays
        ' numeric, "A1" does not.
        Dim TypeDonnees = "Numérique"

        For i = 1 To NombreValeursPresentes

            Dim Chaine = ValString(i)
            ' n is borrowed here for the string length, which is why it is reset to 0 before the
            ' distinct-value step.
            n = Len(Chaine)
            For k = 1 To n
                Dim Lettre = Mid(Chaine, k, 1)
                Select Case Lettre
                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "E", "+", "-", ".", ","
                    Case Else
                        TypeDonnees = "Alphanumérique"
                        GoTo FinTestTypeDonnees
                End Select
            Next k

        Next i
FinTestTypeDonnees:

        ' Three-character codes "000" to "030" count as text, so they are listed in text order.
        For i = 1 To NombreValeursPresentes

            Dim Chaine = ValString(i)
            If Len(Chaine) <> 3 Then Continue For
            Select Case Chaine
                Case "000", "001", "002", "003", "004", "005", "006", "007", "008", "009",
                     "010", "011", "012", "013", "014", "015", "016", "017", "018", "019",
                     "020", "021", "022", "023", "024", "025", "026", "027", "028", "029",
                     "030"
                    TypeDonnees = "Alphanumérique"
            End Select

        Next i

        If TypeDonnees <> "Alphanumérique" Then

            ' Numeric values are put in numeric order, giving 2 before 10, each keeping its own
            ' text ("01", "1,5"), which is what C9b_HuffDefinir compares with the table.
            If TypeDonnees = "Numérique" Then
                For i = 1 To NombreValeursPresentes
                    ValNumerique(i) = Val(ValString(i))
                Next i
                ' Sorting ValString with ValNumerique as keys orders the text by number: "2" comes
                ' before "10", whereas the text sort above put "10" first.
                Array.Sort(ValNumerique, ValString, 1, CInt(NombreValeursPresentes))
            End If

        End If

        ' Equal values are adjacent after sorting, so each value is compared only with the last
        ' one kept: "A", "A", "B" yields "A", "B". With no present value, n stays 0 and no
        ' checkbox is made.
        Dim ValeursDistinctes(NombreValeursPresentes) As String
        n = 0
        If NombreValeursPresentes > 0 Then
            n = 1
            ValeursDistinctes(n) = ValString(1)
        End If

        For i = 2 To NombreValeursPresentes
            If ValString(i) = ValeursDistinctes(n) Then Continue For
            n = n + 1
            ValeursDistinctes(n) = ValString(i)
        Next i

        ReDim Preserve ValeursDistinctes(n)

        Fform1.Panel30.Controls.Clear()

        For i = 1 To n

            Dim ck As New CheckBox
            Fform1.Panel30.Controls.Add(ck)
            ck.Text = ValeursDistinctes(i)
            ck.CheckState = CheckState.Checked
            ck.Height = 16
            ck.Width = 150
            ' Each checkbox starts checked and sits 17 px below the previous one, so with a height
            ' of 16 they stand at 0, 17, 34 with a one-pixel gap.
            ck.Top = (i - 1) * 17

        Next i

        Fform1.Label50.Show()
        Fform1.Panel30.Show()

        Application.DoEvents()

    End Sub

    Private Sub C9c_HuffEstimGradientInfluence()

        TrierIdentifiantsDonnees()
        TrierIdentifiantsCalqueEnCours()

        ' The variable is added before anything below is sized, so NumVarEstimHuff is set before
        ' MettreAJourVariableEstimHuff runs.
        AjouterVariableHuff()
        Dim NumElementsEnCours = FondAI(CalqueCarteCercle).NumUnitesCalqueAI

        Dim TabloIdentifiantsEnCours(NumElementsEnCours) As String
        Dim TabloValeurs(NumElementsEnCours) As Double
        Dim TabloNoms(NumElementsEnCours) As String

        Dim TabloAAjouter(NumElementsEnCours) As Boolean

        ' HuffProbPoint tests points against one Region per cell, made from its pixel rectangle;
        ' the path is reset before each cell so a region holds only that cell's rectangle.
        Dim Region(nCellules) As Region
        Dim chemin As New GraphicsPath
        Dim Indice As Long = 0
        Dim NomVariable As String
        Dim NumElementsTotal As Long
        Dim id2 As String
        Dim PointCentre As PointF

        While Indice < nCellules
            Indice += 1
            chemin.Reset()
            chemin.AddRectangle(MaillageElement(Indice))
            Region(Indice) = New Region(chemin)
        End While

        With FondAI(CalqueCarteCercle)
            Fform1.PictureBox3.Hide()
            NomVariable = "Huff Exp." & Fform1.ComboBox2.Text & " " & NomVarStatSansType(NumVarSelectCercle)
            Fform1.GroupBox2.Text = RechercheResource("T0541") & " " & RechercheResource("T1091") & " " & NomVariable
            BarreInitialiser_Form1(NumElementsEnCours)
            For Enreg = 1 To NumElementsEnCours
                BarreMAJ_Form1(Enreg)
                Dim Influence As Double = 0.0
                With .DataCalque(Enreg)
                    ' A unit is placed by its first screen coordinate, in the same screen space
                    ' the grid was built in.
                    PointCentre.X = .CoordEcran(1).X
                    PointCentre.Y = .CoordEcran(1).Y
                    Influence = HuffProbPoint(PointCentre, Region)
                    TabloIdentifiantsEnCours(Enreg) = .Iden
                    TabloNoms(Enreg) = .Nom
                    TabloValeurs(Enreg) = Influence
                End With
            Next Enreg

            BarreFermer_Form1()
            Fform1.PictureBox3.Show()
        End With

        ' Regions hold GDI+ resources, so they are disposed once every unit has been looked up.
        For Indice = 1 To nCellules
            Region(Indice).Dispose()
        Next
        chemin.Dispose()
        Erase Region
        ' Chaque identifiant qui ne figure pas dans le fichier stat doit être ajouté
        ' recherche s'il le fichier d'états le contient ou pas
        ' s'il y sera à ajouter s'il ne le contient pas
        For CalqueEnCours = 1 To NumElementsEnCours

            TabloAAjouter(CalqueEnCours) = True
            Dim idEnCours = TabloIdentifiantsEnCours(CalqueEnCours)

            ' The search covers TabloStat only as it stood before any row was appended, because
            ' NumLignesFichierStat changes only after the next loop, so two units sharing a new
            ' identifier each get a row.
            For EnregStat = 1 To NumLignesFichierStat
                id2 = TabloStat(EnregStat).Iden
                If idEnCours = id2 Then
                    TabloAAjouter(CalqueEnCours) = False
                    Exit For
                End If
            Next EnregStat

        Next CalqueEnCours

        ' Grossit les tableaux de stats
        NumElementsTotal = NumLignesFichierStat

        For CalqueEnCours = 1 To NumElementsEnCours
            If TabloAAjouter(CalqueEnCours) = False Then Continue For
            NumElementsTotal += 1
            ReDim Preserve TabloStat(NumElementsTotal)
            ' A new row gets every variable set to StringManquant, with ValeurStat sized from
            ' NumVarStat as it stands after AjouterVariableHuff.
            ReDim Preserve TabloStat(NumElementsTotal).ValeurStat(NumVarStat)
            TabloStat(NumElementsTotal).Iden = TabloIdentifiantsEnCours(CalqueEnCours)
            TabloStat(NumElementsTotal).Nom = TabloNoms(CalqueEnCours)
            For j = 1 To NumVarStat
                TabloStat(NumElementsTotal).ValeurStat(j) = StringManquant
            Next j

            ReDim Preserve TabIdentifiantsDonneesEnCours(NumElementsTotal)
            TabIdentifiantsDonneesEnCours(NumElementsTotal) = TabloIdentifiantsEnCours(CalqueEnCours)
        Next CalqueEnCours

        ' The row count is updated before any value is written, because
        ' MettreAJourVariableEstimHuff scans only rows 1 to NumLignesFichierStat, so new rows
        ' receive their estimate too.
        NumLignesFichierStat = NumElementsTotal

        For i = 1 To NumElementsEnCours
            ' Values are rounded to 4 decimals before being turned into text, so 0.123456 becomes
            ' 0.1235.
            TabloValeurs(i) = Math.Round(TabloValeurs(i), 4)
            MettreAJourVariableEstimHuff(TabloIdentifiantsEnCours(i), TabloValeurs(i))
        Next i

        Fform1.CheckBox33.CheckState = CheckState.Unchecked

        Application.DoEvents()

    End Sub

    'rang, dans les variables statistiques, de la variable qui reçoit l'estimation de Huff
    Private NumVarEstimHuff As Long

    ''' <summary>
    ''' Ajoute (ou reprend si elle existe) la variable rapport "Huff Exp.[exposant] [variable]",
    ''' manquante pour toutes les unités tant que MettreAJourVariableEstimHuff ne l'a pas remplie.
    ''' </summary>
    Private Sub AjouterVariableHuff()
        Dim NomVariable As String = "Huff Exp." & Fform1.ComboBox2.Text & " " & NomVarStatSansType(NumVarSelectCercle)
        NumVarEstimHuff = AjouterVariableCalculee(NomVariable, "TypeRapport", New String() {""}, New String() {""}, 0)
    End Sub

    ''' <summary>
    ''' Écrit la valeur estimée de Huff de l'identifiant Iden dans la variable ajoutée par
    ''' AjouterVariableHuff, dans TabloStat et dans les unités des calques qui portent cet identifiant.
    ''' </summary>
    Private Sub MettreAJourVariableEstimHuff(ByVal Iden As String, ByVal Valeur As Double)
        ' Str writes a period as the decimal separator whatever the culture, and a leading space
        ' before non-negative numbers; the same text goes to TabloStat and to every layer unit
        ' with this identifier.
        Dim Texte As String = Str(Valeur)
        For i As Long = 1 To NumLignesFichierStat
            If TabloStat(i).Iden = Iden Then TabloStat(i).ValeurStat(NumVarEstimHuff) = Texte
        Next i
        For NumCalque As Long = 1 To NumCalquesAI
            With FondAI(NumCalque)
                For k As Long = 1 To .NumUnitesCalqueAI
                    ' Units without a ValeurStat array are skipped, and every other unit in any
                    ' layer with a matching identifier is updated.
                    If .DataCalque(k).Iden = Iden AndAlso .DataCalque(k).Stat.ValeurStat IsNot Nothing Then
                        .DataCalque(k).Stat.ValeurStat(NumVarEstimHuff) = Texte
                    End If
                Next k
            End With
        Next NumCalque
    End Sub

    Private Function HuffProbPoint(ByVal PointCentre As PointF, ByVal Maillage() As Region) As Double
        Dim ValeurCellule As Double = 0
        Dim Indice As Long = 0
        ' Cells are scanned in index order and the first one holding the point gives its value; 0
        ' is returned when no cell holds it, which differs from the VAL1 of a cell without a
        ' value.
        While Indice < nCellules
            Indice += 1
            If Maillage(Indice).IsVisible(PointCentre) = False Then Continue While
            ValeurCellule = MaillageValeur(Indice)
            Exit While
        End While
        Return ValeurCellule
    End Function

    Public Sub C8e_LissageDiscretiserZBornes()

        Dim TablEffectifs(20) As Long, NombreClasses As Integer
        ReDim MaillageElementClasse(nCellules)

        NombreClasses = Fform1.NumericUpDown22.Value
        ' Born has NombreClasses + 1 entries, 0 to NombreClasses, filled from Panel64's controls
        ' in collection order starting at 0; Val gives 0 for text that does not start with a
        ' number.
        ReDim Born(NombreClasses)

        Dim ControlesBornes As Object = Fform1.Panel64.Controls
        Dim n As Long = -1
        For Each MaBorne In ControlesBornes
            n = n + 1
            Born(n) = Val(MaBorne.text)
        Next MaBorne

        Dim NomVar = NomVarStatSansType(NumVarSelectCouleur)

        ' Names containing DENSI or DICHT, in any case, turn the bounds into natural logs, and
        ' bounds of 0 or below are kept as they are.
        Dim Indice = InStr(1, UCase(NomVar), "DENSI", 0)

        If Indice = 0 Then
            Indice = InStr(1, UCase(NomVar), "DICHT", 0)
        End If

        If Indice > 0 Then ' cas du log
            For i = 0 To NombreClasses
                Dim x = Born(i)
                If x > 0.0 Then x = Math.Log(x)
                Born(i) = x
            Next i
        End If

        Dim Valeur As Double

        ' recherche de la classe de chaque maille
        For Cellule = 1 To nCellules
            Valeur = MaillageValeur(Cellule)
            Dim Classe As Long = -1
            ' A value above the top bound takes the last class, one below Born(0) takes class 1,
            ' and any other value takes the first class whose upper bound it does not exceed; with
            ' bounds 0, 10, 20, 30, 15 gives class 2, 10 gives class 1 and 30 gives class 3.
            Select Case Valeur
                Case Is > Born(NombreClasses)
                    Classe = NombreClasses
                Case Is < Born(0)
                    Classe = 1
                Case Else
                    For i = 1 To NombreClasses
                        If Valeur > Born(i) Then Continue For
                        Classe = i
                        Exit For
                    Next i
            End Select
            MaillageElementClasse(Cellule) = Classe
            ' TablEffectifs counts the cells in each class.
            TablEffectifs(Classe) += 1
        Next Cellule

        ' The dressing region is emptied and its flag cleared, and C8i_LissagesRegionHabillage
        ' then rebuilds both.
        RegionHabillage.MakeEmpty()
        YaRegionHabillage = False

        C8i_LissagesRegionHabillage(RegionHabillage, YaRegionHabillage)

        Fform1.Panel12.Hide()

        ' Residual estimates are computed only for AST smoothing with CheckBox18 ticked.
        Select Case TypeLissage
            Case "AST"
                If Fform1.CheckBox18.Checked Then
                    C8s_LissagesEstimationsResidus()
                End If
        End Select

        C8p_LissagesGererDialogues()

        ' GroupBox17 takes GroupBox5's top and GroupBox6's left, and the menu items and Button1
        ' are enabled once every cell has a class.
        Fform1.GroupBox17.Top = Fform1.GroupBox5.Top
        Fform1.GroupBox17.Left = Fform1.GroupBox6.Left
        Fform1.GroupBox17.Show()

        Fform1.ToolStripMenuItem4.Enabled = True
        Fform1.ToolStripMenuItem5.Enabled = True
        Fform1.ToolStripMenuItem15.Enabled = True
        Fform1.ToolStripMenuItem30.Enabled = True
        Fform1.ToolStripMenuItem18.Enabled = True
        Fform1.Button1.Enabled = True

        Application.DoEvents()


    End Sub

End Module
