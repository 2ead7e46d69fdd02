' Draws an exploratory scatter plot of two statistical variables onto a picture box or into a
' metafile, and lets a selection region update the points that fall inside it.
' GraphBivarExploListerVariables fills the two variable lists and the rank table that
' GraphBivarExploTracer later reads through the selected list indexes. The tracer turns the chosen
' columns into coordinate arrays and takes their ranges with GraphBivarExploMinMax. It then builds
' axis ticks with GraphBivarExploGraduations and plots points coloured through
' JointureCouleursGraphiqueAvecCouleursCarteChoro, with optional regression and lowess curves.
' GraphBivarExploRechercherPointsDansRegionSelection reuses the coordinate arrays and pixel
' margins of the last tracing, so it must follow one; missing values are carried as -1.0E+99
' throughout.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports System.Diagnostics
Partial Module EXPLO

    ''' <summary>
    ''' Returns one more than the exploration number read from the layer list, or 1 when none is
    ''' found. Every item containing the R315 resource string overwrites the result, so the last
    ''' matching item wins, not the largest. The number is read from a fixed offset counted from the
    ''' start of the item (14 characters for Portugais, 15 for the other listed languages), not from
    ''' where the string was found; e.g. with offset 15, an item whose characters after the 15th
    ''' read 3 yields 4.
    ''' </summary>
    Private Function NumeroExploration() As Long
        Dim i As Long
        Dim PositionExploMax As Long
        Dim LigneEnCours As String
        Dim StringExploMax As String
        Dim LongueurStringExploRecherche As Long

        NumeroExploration = 0

        For i = 0 To Fform1.ListBox1.Items.Count - 1
            LigneEnCours = Fform1.ListBox1.Items.Item(i) 'lecture des noms de couches
            PositionExploMax = InStr(1, LigneEnCours, RechercheResource("R315")) 'recherche de la chaine de caractere precedant les numeros d'exploration (dos double du tableau)

            ' Reset for each item; for a Langue value outside the listed cases it stays 0, and the
            ' whole item is then handed to CLng.
            LongueurStringExploRecherche = 0
            If PositionExploMax > 0 Then 'chaine trouvee : recherche de la longueur de la signature
                Select Case Langue
                    Case "Français" : LongueurStringExploRecherche = 15
                    Case "Anglais" : LongueurStringExploRecherche = 15
                    Case "Espagnol" : LongueurStringExploRecherche = 15
                    Case "Portugais" : LongueurStringExploRecherche = 14
                    Case "Allemand" : LongueurStringExploRecherche = 15
                    Case "Vietnamien" : LongueurStringExploRecherche = 15
                    Case "Italien" : LongueurStringExploRecherche = 15
                End Select

                ' Items no longer than the offset are ignored; CLng raises an error when the
                ' characters after the offset do not form a number.
                If Len(LigneEnCours) > LongueurStringExploRecherche Then
                    StringExploMax = Mid(LigneEnCours, LongueurStringExploRecherche + 1) 'prise en compte des caracteres suivant la signature
                    NumeroExploration = CLng(StringExploMax)
                End If
            End If
        Next i

        ' A parsed value of 0 cannot be told apart from no match, so both give 1.
        If NumeroExploration = 0 Then
            NumeroExploration = 1
        Else
            NumeroExploration = NumeroExploration + 1
        End If

    End Function


    ''' <summary>
    ''' Fills ListBox6 (abscissa) and ListBox7 (ordinate) with the same untyped variable names, and
    ''' records in RangVariablesGraphiqueBivarie, from index 1, the statistical column of each
    ''' listed entry, so list index k maps to element k+1. Element 0 is never written here, which
    ''' lets the tracer detect a list with no selection.
    ''' </summary>
    Public Sub GraphBivarExploListerVariables()
        Dim i As Long
        Dim IIndirect As Long
        Dim NomVarConserve As String
        Dim NomVarConserveMf As String
        Dim PosI As Long
        Dim PosMf As Long
        Dim PosN As Long
        Dim NbVar As Long

        Form3.ListBox6.Items.Clear()
        Form3.ListBox7.Items.Clear()
        NbVar = 0

        For i = 1 To NumVarStat
            IIndirect = i
            NomVarConserve = NomVarStat(IIndirect)
            NomVarConserveMf = UCase(NomVarConserve)
            PosI = InStr(1, NomVarConserveMf, "_Q_") 'quantitative
            PosMf = InStr(1, NomVarConserveMf, "_R_") 'qualitative
            PosN = InStr(1, NomVarConserveMf, "_N_") 'categorielle
            ' InStr returns the first occurrence, and a match starting at Len-2 means the name
            ' ends with that three-character tag. A name is kept when its first _Q_ or _R_ ends
            ' it, or when its first _N_ does not; e.g. ABC_Q_ (length 6, tag at 4) is kept, and so
            ' is a name with none of the tags, since PosN is then 0.
            If PosI = Len(NomVarConserve) - 2 OrElse PosMf = Len(NomVarConserve) - 2 OrElse PosN <> Len(NomVarConserve) - 2 Then
                Form3.ListBox6.Items.Add(NomVarStatSansType(i))
                Form3.ListBox7.Items.Add(NomVarStatSansType(i))
                NbVar = NbVar + 1
                ' ReDim Preserve grows the table by one slot per kept variable so earlier ranks
                ' survive.
                ReDim Preserve RangVariablesGraphiqueBivarie(NbVar)
                RangVariablesGraphiqueBivarie(NbVar) = i
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Widens Minimum and Maximum with every value of Tableau(1..nPts) except the -1.0E+99 missing
    ''' marker; the caller must seed them (1.0E+99 and -1.0E+99 here) because they are only widened
    ''' from what is passed in. If every value is missing the seeds come back unchanged and give a
    ''' negative range.
    ''' </summary>
    Private Sub GraphBivarExploMinMax(ByVal Tableau() As Double, ByVal nPts As Long, ByRef Minimum As Double, ByRef Maximum As Double)
        Dim Num As Long
        Dim X As Double

        For Num = 1 To nPts
            X = Tableau(Num)
            If X = -1.0E+99 Then 'valeur manquante
            Else
                Minimum = Math.Min(X, Minimum)
                Maximum = Math.Max(X, Maximum)
            End If
        Next Num
    End Sub


    ''' <summary>
    ''' Chooses tick spacing from the range and fills TabGraduation(1..kGraduations) with minor
    ''' ticks, from the first multiple of the minor step at or above MinX up to but excluding MaxX.
    ''' The major step starts at 10^(integer digits - 1) and the minor at half of it; both are
    ''' halved while the range covers at most 4 minor steps. Example: range 120 has 3 digits, so
    ''' major 100 and minor 50; 120/50 rounds to 2, so minor 25 and major 50; 120/25 rounds to 5 and
    ''' the loop stops.
    ''' </summary>
    Private Sub GraphBivarExploGraduations(ByRef TabGraduation() As Double, ByRef kGraduations As Long, ByVal Etendue As Double, ByRef GraduationMajeure As Double, ByRef GraduationMineure As Double, ByVal MinX As Double, ByVal MaxX As Double)
        Dim AxeY As Double
        Dim i As Long
        Dim NbChiffre As Long
        Dim StringEtendue As String

        ' Str puts a leading space before non-negative numbers and always uses a period as decimal
        ' separator; Mid(…, 2) drops the space, and a value below 1 such as 0.05 becomes .05,
        ' giving 0 integer digits and a major step of 0.1.
        StringEtendue = Mid(Str(Etendue), 2)
        StringEtendue = LTrim(StringEtendue)
        StringEtendue = RTrim(StringEtendue)
        Dim Position As Long
        If Etendue >= 0 Then
            Position = InStr(1, StringEtendue, ".") 'Pour des etendues positives
            If Position > 0 Then 'il y a une virgule -> nombre decimal
                NbChiffre = Len(Mid(StringEtendue, 1, Position - 1))
            Else 'pas de virgule -> nombre entier
                NbChiffre = Len(StringEtendue)
            End If
        Else ' pour les etendues negatives
            ' Counts the digits after the period and uses a negative power of ten;
            ' GraphBivarExploTracer returns before calling this when a range is zero or less.
            Position = InStr(1, StringEtendue, ".") 'il y a une virgule -> nombre decimal
            NbChiffre = Len(Mid(StringEtendue, Position + 1))
        End If

        If Etendue >= 0 Then
            GraduationMajeure = 10 ^ (NbChiffre - 1) 'graduation majeure en mode plafond
        Else
            GraduationMajeure = 10 ^ ((NbChiffre - 1) * (-1)) 'graduation majeure en mode plafond

        End If

        GraduationMineure = GraduationMajeure / 2
        Do
            ' Math.Round rounds halves to even, so a ratio of 4.5 counts as 4 and halves once
            ' more; after each halving the major step is kept at twice the minor one.
            If CLng(Math.Round(Etendue / GraduationMineure, 0)) <= 4 Then
                GraduationMineure = GraduationMineure / 2
                GraduationMajeure = GraduationMineure * 2
            Else
                Exit Do
            End If
        Loop

        ' AxeY first holds MinX in minor steps; rounding it up to a whole number gives the first
        ' tick at or above MinX, e.g. MinX 37 with step 25 gives 1.48, then 2 × 25 = 50.
        AxeY = (MinX) / GraduationMineure
        ' ajustement pour graduation parfaitement ronde (2300 au lieu de 2312 par ex.)
        If AxeY = Int(AxeY) Then
            AxeY = AxeY * GraduationMineure
        Else
            AxeY = (Int(AxeY) + 1) * GraduationMineure
        End If

        ' The first tick is always stored; later ones are added only while strictly below MaxX, so
        ' a tick equal to MaxX is left out.
        kGraduations = 1
        ReDim TabGraduation(kGraduations)
        TabGraduation(kGraduations) = AxeY
        Do
            AxeY = AxeY + GraduationMineure
            If AxeY < MaxX Then
                kGraduations = kGraduations + 1
                ReDim Preserve TabGraduation(kGraduations)
                TabGraduation(kGraduations) = AxeY
            Else
                Exit Do
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Plots the variables selected in ListBox6 (abscissa) and ListBox7 (ordinate) for every row of
    ''' TabloStat, on screen or, when TypeAffichage is MetaFile, into a metafile in
    ''' RepertoireSortie. The coordinate arrays, identifiers and click positions it fills stay in
    ''' module state for click handling and region selection. Values map to pixels as margin +
    ''' (value - min) × pixels-per-unit, with the plot spanning x from 40 to width-10 and y from
    ''' height-25 up to 10.
    ''' </summary>
    Public Sub GraphBivarExploTracer(ByVal TypeAffichage As String, ByVal RepertoireSortie As String)
        Dim NbPoints As Long
        Dim i As Long
        Dim NumVariableX As Long
        Dim NumVariableY As Long
        Dim MinX As Double
        Dim MaxX As Double
        Dim EtendueX As Double
        Dim MinY As Double
        Dim MaxY As Double
        Dim EtendueY As Double
        Dim Repertoire As String
        Dim Xmin As Long
        Dim XmaX As Long
        Dim Ymin As Long
        Dim Ymax As Long
        Dim YNorm As Long
        Dim PxUnitX As Double
        Dim PxUnitY As Double
        Dim LonPix As Long
        Dim UneCouleur As Color
        Dim StringEtiquette As String
        Dim PosX As Double
        Dim Angle As Long 'pour inclinaison texte
        Dim WI As Single
        Dim HE As Single
        Dim GraduationMajeure As Double
        Dim GraduationMineure As Double
        Dim TabGraduation() As Double
        Dim kGraduations As Long
        Dim ValeurX As Double
        Dim PosX2 As Double
        Dim ValeurGrad As Double
        Dim ValeurXUnitPix As Double
        Dim ValeurY As Double
        Dim PosY As Double
        Dim ValeurY2 As Double
        Dim AbscisseU As Double
        Dim OrdonneeU As Double
        Dim PositionPoint As System.Drawing.Rectangle
        Dim CustomDartCap As System.Drawing.Drawing2D.CustomLineCap
        Dim CustomDartCap2 As System.Drawing.Drawing2D.CustomLineCap
        Dim ArrowPath As System.Drawing.Drawing2D.GraphicsPath
        Dim MyPen2 As Pen
        Dim MyPen As Pen
        Dim BrushPour As SolidBrush
        Dim BrushTexteLeg As SolidBrush
        Dim Solidbrush2 As SolidBrush
        Dim LongueurString As SizeF
        Dim RectangleAxes As Rectangle
        Dim PolicePetite As System.Drawing.Font
        Dim Police As System.Drawing.Font
        Dim PenTrait As Pen
        Dim PenTraitGraphique As Pen
        Dim TexteStringFormat As StringFormat
        Dim PosXtexte As Long

        ' A list with no selection gives SelectedIndex -1, so element 0 of the rank table is read;
        ' GraphBivarExploListerVariables never writes it, so it reads 0 and the next line exits.
        NumVariableX = RangVariablesGraphiqueBivarie(Form3.ListBox6.SelectedIndex + 1)
        NumVariableY = RangVariablesGraphiqueBivarie(Form3.ListBox7.SelectedIndex + 1)
        If NumVariableX = 0 Or NumVariableY = 0 Then Exit Sub
        NbPoints = UBound(TabloStat)
        ReDim AbscissesExplo(NbPoints)
        ReDim OrdonneesExplo(NbPoints)
        ReDim ModalGraphBivar(NbPoints)
        ReDim IdenExplo(NbPoints)
        ReDim NomExplo(NbPoints)

        ' Val turns non-numeric text into 0; each value goes through
        ' GraphBivarExploTransformations with its axis letter before the ranges are taken.
        For i = 1 To NbPoints
            AbscissesExplo(i) = Val(TabloStat(i).ValeurStat(NumVariableX)) 'abscisses
            OrdonneesExplo(i) = Val(TabloStat(i).ValeurStat(NumVariableY)) 'ordonnees
            GraphBivarExploTransformations(AbscissesExplo(i), "X")
            GraphBivarExploTransformations(OrdonneesExplo(i), "Y")
            IdenExplo(i) = TabloStat(i).Iden
            NomExplo(i) = TabloStat(i).Nom
        Next i

        'determination des min et max
        MinX = 1.0E+99
        MaxX = -1.0E+99
        GraphBivarExploMinMax(AbscissesExplo, NbPoints, MinX, MaxX) 'abscisse
        MinY = 1.0E+99
        MaxY = -1.0E+99
        GraphBivarExploMinMax(OrdonneesExplo, NbPoints, MinY, MaxY) 'ordonnee

        EtendueX = MaxX - MinX
        EtendueY = MaxY - MinY
        ' A zero or negative range (a single distinct value, or all values missing) leaves nothing
        ' to scale: pixels per unit and the tick steps are both found by dividing by it.
        If EtendueX <= 0 Or EtendueY <= 0 Then Exit Sub

        ' Previous drawing objects are cleared before GraphBivarExploDefinirEspaceGraphique is
        ' called with the folder (empty for screen display); all drawing below goes through
        ' AffichageGraphBivarExplo and is shown through BitmapGraphBivarExplo.
        BitmapGraphBivarExplo = Nothing
        AffichageGraphBivarExplo = Nothing
        MetaFichierGraphiqueBivarExplo = Nothing

        Repertoire = ""
        Select Case TypeAffichage
            Case "MetaFile" : Repertoire = RepertoireSortie
            Case "Ecran" : Repertoire = ""
        End Select

        GraphBivarExploDefinirEspaceGraphique(Repertoire)
        Form3.PictureBox17.Show()

        RectangleAxes = New Rectangle
        RectangleAxes.X = 0
        RectangleAxes.Y = -3
        RectangleAxes.Width = Form3.PictureBox17.Width
        RectangleAxes.Height = Form3.PictureBox17.Height
        AffichageGraphBivarExplo.DrawRectangle(Pens.Black, RectangleAxes)
        ' RadioButton3 selects a black background, which is why the colour choice below keeps
        ' white when it is checked.
        If Form3.RadioButton3.Checked Then AffichageGraphBivarExplo.FillRectangle(Brushes.Black, RectangleAxes)
        Dim Position As Point
        Dim Largeur As Long
        'trace de l'axe des abscisses
        Dim ArrowPath2 As System.Drawing.Drawing2D.GraphicsPath
        ' The two strokes form a V at the origin; as a CustomLineCap stroke path it becomes the
        ' arrow head, used as end cap on the X axis and as start cap on the Y axis.
        ArrowPath2 = New System.Drawing.Drawing2D.GraphicsPath()
        ArrowPath2.AddLine(0, 0, -7, -7)
        ArrowPath2.AddLine(0, 0, 7, -7)
        CustomDartCap = New Drawing2D.CustomLineCap(Nothing, ArrowPath2)
        CustomDartCap2 = New Drawing2D.CustomLineCap(Nothing, ArrowPath2)

        Dim UneCouleur2 As Color
        Dim MyPen3 As Pen
        ' Screen drawing is always white; when EnregistrementGraphique is set for a saved image,
        ' axes and text are black unless the black background is selected.
        If EnregistrementGraphique = False Then
            UneCouleur2 = Color.White
            MyPen3 = Pens.White
        Else
            If Form3.RadioButton3.Checked Then
                UneCouleur2 = Color.White
                MyPen3 = Pens.White
            Else
                UneCouleur2 = Color.Black
                MyPen3 = Pens.Black
            End If
        End If

        MyPen2 = New Pen(UneCouleur2)
        MyPen2.Width = 1
        MyPen2.CustomEndCap = CustomDartCap

        Xmin = 40
        XmaX = Form3.PictureBox17.Width - 10
        LonPix = XmaX - Xmin
        Ymin = Form3.PictureBox17.Height - 25
        Ymax = Ymin
        AffichageGraphBivarExplo.DrawLine(MyPen3, Xmin, Ymin, XmaX, Ymax)
        ' A one-pixel segment at the right end carries the arrow cap, so the head points along the
        ' axis without redrawing the whole line.
        AffichageGraphBivarExplo.DrawLine(MyPen2, XmaX - 1, Ymin, XmaX, Ymax) 'fleche
        'graduations axe X
        PolicePetite = New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Pixel)
        LongueurString = New SizeF
        BrushPour = New SolidBrush(UneCouleur2)
        ReDim TabGraduation(0)
        kGraduations = 0
        GraduationMajeure = 0
        GraduationMineure = 0
        ' TabGraduation is reset and then filled ByRef with tick values, whose pixel positions
        ' follow the same mapping as the points.
        GraphBivarExploGraduations(TabGraduation, kGraduations, EtendueX, GraduationMajeure, GraduationMineure, MinX, MaxX)
        PxUnitX = LonPix / EtendueX
        ValeurGrad = 0
        For i = 1 To kGraduations
            ValeurX = TabGraduation(i) - MinX
            PosX2 = ValeurX * PxUnitX
            PosX2 = PosX2 + Xmin
            ' A tick is major when its value is a whole multiple of the major step; only major
            ' ticks get a 6-pixel mark and a label, minor ones a 3-pixel mark.
            If TabGraduation(i) / GraduationMajeure = Int(TabGraduation(i) / GraduationMajeure) Then
                AffichageGraphBivarExplo.DrawLine(MyPen3, PosX2, Ymax, PosX2, Ymax + 6) 'trait fort
                StringEtiquette = Str(Math.Round(TabGraduation(i), 2))
                StringEtiquette = RTrim(StringEtiquette)
                StringEtiquette = LTrim(StringEtiquette)
                LongueurString = AffichageGraphBivarExplo.MeasureString(StringEtiquette, PolicePetite, Largeur)
                ' A label is drawn only if it fits inside the picture and starts after the end of
                ' the previous major label; ValeurGrad advances even for skipped labels, so a
                ' label at 100 pixels measuring 20 pixels blocks the next one until past 120.
                If PosX2 + LongueurString.Width < Form3.PictureBox17.Width And PosX2 > ValeurGrad Then
                    AffichageGraphBivarExplo.DrawString(StringEtiquette, PolicePetite, BrushPour, PosX2, Ymax + 10)
                End If
                ValeurGrad = PosX2 + LongueurString.Width
            Else
                AffichageGraphBivarExplo.DrawLine(MyPen3, PosX2, Ymax, PosX2, Ymax + 3) 'trait fin
            End If
        Next i

        'etiquette axe des abscisses
        Police = New Font("Arial", 11, FontStyle.Regular, GraphicsUnit.Pixel)
        LongueurString = AffichageGraphBivarExplo.MeasureString(Form3.ListBox6.SelectedItem, Police, Largeur)
        PosXtexte = LongueurString.Width
        ' The axis name is written vertically near the arrow, and its measured length places its
        ' end 8 pixels above the axis.
        TexteStringFormat = New StringFormat(StringFormatFlags.DirectionVertical)
        AffichageGraphBivarExplo.DrawString(Form3.ListBox6.SelectedItem, Police, BrushPour, XmaX - 5, Ymax - PosXtexte - 8, TexteStringFormat)

        'trace de l'axe des ordonnees
        PenTraitGraphique = New Pen(UneCouleur2)
        PenTraitGraphique.Width = 1
        PenTraitGraphique.CustomStartCap = CustomDartCap2
        ' The Y axis reuses the same layout variables: a vertical line at x 40 from height-25 up
        ' to 10, with the arrow cap on a one-pixel segment at the top.
        Xmin = 40
        XmaX = Xmin
        Ymin = Form3.PictureBox17.Height - 25
        Ymax = 10
        LonPix = Ymin - Ymax
        AffichageGraphBivarExplo.DrawLine(MyPen3, Xmin, Ymin, XmaX, Ymax)
        AffichageGraphBivarExplo.DrawLine(PenTraitGraphique, Xmin, Ymax, XmaX, Ymax + 1)

        'graduations axe Y
        ReDim TabGraduation(0)
        kGraduations = 0
        GraduationMajeure = 0
        GraduationMineure = 0
        GraphBivarExploGraduations(TabGraduation, kGraduations, EtendueY, GraduationMajeure, GraduationMineure, MinY, MaxY)
        PxUnitY = LonPix / EtendueY 'pixels par unite

        For i = 1 To kGraduations
            ValeurY = TabGraduation(i) - MinY
            PosY = ValeurY * PxUnitY
            ' Pixel y grows downward, so the scaled offset is subtracted from the baseline.
            PosY = Ymin - PosY
            If TabGraduation(i) / GraduationMajeure = Int(TabGraduation(i) / GraduationMajeure) Then
                AffichageGraphBivarExplo.DrawLine(MyPen3, Xmin, PosY, Xmin - 6, PosY) 'trait fort
                StringEtiquette = Str(Math.Round(TabGraduation(i), 2))
                StringEtiquette = RTrim(StringEtiquette)
                StringEtiquette = LTrim(StringEtiquette)
                LongueurString = AffichageGraphBivarExplo.MeasureString(StringEtiquette, PolicePetite, Largeur)
                ' Labels are right-aligned 7 pixels left of the axis and clamped to the left edge
                ' when too wide.
                PosX2 = Xmin - 7 - LongueurString.Width
                If PosX2 < 0 Then PosX2 = 0
                AffichageGraphBivarExplo.DrawString(StringEtiquette, PolicePetite, BrushPour, PosX2, PosY - 5)
            Else
                AffichageGraphBivarExplo.DrawLine(MyPen3, Xmin, PosY, Xmin - 3, PosY) 'trait fin
            End If
        Next i

        'etiquette axe des ordonnees
        AffichageGraphBivarExplo.DrawString(Form3.ListBox7.SelectedItem, Police, BrushPour, 1, Ymax - 11)

        'points
        RectangleAxes = New Rectangle
        ' PinceauPointsCree keeps the brush created here so it can be disposed at the end even if
        ' JointureCouleursGraphiqueAvecCouleursCarteChoro replaces Solidbrush2 with one of the
        ' PinceauxChoro brushes, which this method does not dispose.
        Solidbrush2 = New SolidBrush(Color.Black)
        Dim PinceauPointsCree As SolidBrush = Solidbrush2

        ReDim PointExploClic(NbPoints)
        ' Each point is a square whose side in pixels comes from NumericUpDown14, centred on the
        ' point.
        RectangleAxes.Width = CInt(Form3.NumericUpDown14.Value)
        RectangleAxes.Height = RectangleAxes.Width
        ' JointurePreparerCarteEnCercles is called once, before the loop, when circles are the
        ' current map type.
        Select Case TypeCarteEnCours
            Case "CerclesColores" : JointurePreparerCarteEnCercles()
        End Select

        For i = 1 To NbPoints
            AbscisseU = AbscissesExplo(i)
            OrdonneeU = OrdonneesExplo(i)
            ' A point with either coordinate missing is not drawn, and its value for the colour
            ' variable in TabloStat is set to StringManquant.
            If AbscisseU = -1.0E+99 Or OrdonneeU = -1.0E+99 Then
                TabloStat(i).ValeurStat(NumVarSelectCouleur) = StringManquant
            Else
                PosX = AbscisseU
                PosX = PosX - MinX
                PosX = PosX * PxUnitX
                PosX = PosX + Xmin
                PosY = OrdonneeU
                PosY = PosY - MinY
                PosY = PosY * PxUnitY
                PosY = Form3.PictureBox17.Height - 25 - PosY
                ' Pixel centres are kept in PointExploClic for click lookup; entries for missing
                ' points keep their freshly cleared default.
                PointExploClic(i).X = PosX 'memorisation pour clic
                PointExploClic(i).Y = PosY
                RectangleAxes.X = PosX - RectangleAxes.Width / 2
                RectangleAxes.Y = PosY - RectangleAxes.Height / 2
                ' The brush stays as it was when the identifier has no match; points whose
                ' resolved colour is white are not drawn.
                JointureCouleursGraphiqueAvecCouleursCarteChoro(IdenExplo(i), Solidbrush2)

                If Solidbrush2.Color <> Color.White Then
                    AffichageGraphBivarExplo.FillRectangle(Solidbrush2, RectangleAxes)
                End If
            End If
        Next i

        'trace de la regression lineaire
        If Form3.CheckBox1.Checked Then

            'premier point
            ValeurXUnitPix = MinX
            ' The fitted line is evaluated from CoeffA and CoeffB at MinX and MaxX, and both ends
            ' are mapped to pixels like the points, so it spans exactly the plotted X range.
            ValeurY = ValeurXUnitPix * CoeffA + CoeffB
            ValeurXUnitPix = ValeurXUnitPix - MinX
            ValeurXUnitPix = ValeurXUnitPix * PxUnitX
            ValeurXUnitPix = ValeurXUnitPix + Xmin

            ValeurY = ValeurY - MinY
            ValeurY = ValeurY * PxUnitY
            ValeurY = Form3.PictureBox17.Height - 25 - ValeurY

            'deuxieme point
            ValeurX = MaxX
            ValeurY2 = ValeurX * CoeffA + CoeffB
            ValeurX = ValeurX - MinX
            ValeurX = ValeurX * PxUnitX
            ValeurX = ValeurX + Xmin

            ValeurY2 = ValeurY2 - MinY
            ValeurY2 = ValeurY2 * PxUnitY
            ValeurY2 = Form3.PictureBox17.Height - 25 - ValeurY2

            AffichageGraphBivarExplo.DrawLine(MyPen3, ValeurXUnitPix, ValeurY, ValeurX, ValeurY2)

            ' The correlation and equation text is right-aligned at the top of the picture, 1
            ' pixel from the right edge.
            StringEtiquette = GraphBivarExploRegressionEcrireCorrelation()
            StringEtiquette = StringEtiquette & "  " & GraphBivarExploRegressionEcrireEquation()
            LongueurString = AffichageGraphBivarExplo.MeasureString(StringEtiquette, PolicePetite, Largeur)
            PosX = Form3.PictureBox17.Width - LongueurString.Width - 1
            PosY = LongueurString.Height - 12

            AffichageGraphBivarExplo.DrawString(StringEtiquette, PolicePetite, BrushPour, PosX, PosY)
        End If

        ' The lowess curve is drawn as segments joining consecutive (XLowess, YLowessEstim) pairs
        ' from 1 to NLowess, each end mapped like the points; element 0 of XLowess holds the R2
        ' value shown in the label.
        If Form3.CheckBox2.Checked And YaLowess = True Then

            'premier point
            ValeurXUnitPix = XLowess(1)
            ValeurXUnitPix = ValeurXUnitPix - MinX
            ValeurXUnitPix = ValeurXUnitPix * PxUnitX
            ValeurXUnitPix = ValeurXUnitPix + Xmin

            ValeurY = YLowessEstim(1)
            ValeurY = ValeurY - MinY
            ValeurY = ValeurY * PxUnitY
            ValeurY = Form3.PictureBox17.Height - 25 - ValeurY

            For i = 2 To NLowess

                ValeurY2 = YLowessEstim(i)
                ValeurY2 = ValeurY2 - MinY
                ValeurY2 = ValeurY2 * PxUnitY
                ValeurY2 = Form3.PictureBox17.Height - 25 - ValeurY2

                ValeurX = XLowess(i)
                ValeurX = ValeurX - MinX
                ValeurX = ValeurX * PxUnitX
                ValeurX = ValeurX + Xmin

                AffichageGraphBivarExplo.DrawLine(MyPen3, ValeurXUnitPix, ValeurY, ValeurX, ValeurY2)
                ValeurXUnitPix = ValeurX
                ValeurY = ValeurY2
            Next i

            ' Uses the same top-right position as the regression text.
            StringEtiquette = "R2=" & Str(Math.Round(XLowess(0), 2))
            LongueurString = AffichageGraphBivarExplo.MeasureString(StringEtiquette, PolicePetite, Largeur)
            PosX = Form3.PictureBox17.Width - LongueurString.Width - 1
            PosY = LongueurString.Height - 12

            AffichageGraphBivarExplo.DrawString(StringEtiquette, PolicePetite, BrushPour, PosX, PosY)
        End If

        ' Only objects created in this method are disposed; the stock Pens.White and Pens.Black
        ' are left alone.
        MyPen2.Dispose()
        PenTraitGraphique.Dispose()
        BrushPour.Dispose()
        PinceauPointsCree.Dispose()
        PolicePetite.Dispose()
        Police.Dispose()
        CustomDartCap.Dispose()
        CustomDartCap2.Dispose()
        ArrowPath2.Dispose()

        ' Assigned after all drawing so the picture box shows the finished bitmap.
        Form3.PictureBox17.Image = BitmapGraphBivarExplo

        If TypeAffichage = "MetaFile" Then
            If Repertoire <> "" Then MetaFichierGraphiqueBivarExplo.Dispose() 'dispose
        End If

        YaGraphBivarExplo = True 'pour bloquer le bouton copier
        ' Resetting EnregistrementGraphique makes the next tracing use screen colours unless a
        ' save sets it again.
        EnregistrementGraphique = False
    End Sub

    ''' <summary>
    ''' Every plotted point whose pixel position lies inside RegionSelection, and whose row is not
    ''' switched off in Fform1.Panel44, is passed to MettreAJourVariableExplo with its identifier.
    ''' Positions are rebuilt from AbscissesExplo and OrdonneesExplo with the same min/max and
    ''' margins as GraphBivarExploTracer, so those arrays must come from a tracing and the margins
    ''' here must match the tracer's.
    ''' </summary>
    Public Sub GraphBivarExploRechercherPointsDansRegionSelection(ByVal RegionSelection As Region)
        Dim controle As Object
        Dim NbPoints As Long
        Dim MinX As Double
        Dim MaxX As Double
        Dim MinY As Double
        Dim MaxY As Double
        Dim EtendueX As Double
        Dim EtendueY As Double
        Dim LonPix As Long
        Dim i As Long
        Dim X As Double
        Dim Y As Double
        Dim Xmin As Long
        Dim XmaX As Long
        Dim YMin As Long
        Dim YMax As Long
        Dim PxUnitX As Double
        Dim PxUnitY As Double
        Dim PositionPoint As PointF
        Dim DansLaZone As Boolean
        Dim LigneVariableAAnalyser As String
        Dim LigneIdentifiantAAnalyser As String
        Dim LigneCopieTabloStat As String

        controle = Fform1.Panel44.Controls
        NbPoints = UBound(TabloStat)

        MinX = 1.0E+99
        MaxX = -1.0E+99
        GraphBivarExploMinMax(AbscissesExplo, NbPoints, MinX, MaxX)
        MinY = 1.0E+99
        MaxY = -1.0E+99
        GraphBivarExploMinMax(OrdonneesExplo, NbPoints, MinY, MaxY)
        EtendueX = MaxX - MinX
        EtendueY = MaxY - MinY
        Xmin = 40
        XmaX = Form3.PictureBox17.Width - 10
        LonPix = XmaX - Xmin 'longueur axe des x
        PxUnitX = LonPix / EtendueX
        YMin = Form3.PictureBox17.Height - 25
        YMax = 10
        LonPix = YMin - YMax
        PxUnitY = LonPix / EtendueY 'pixels par unite

        For i = 1 To NbPoints
            X = AbscissesExplo(i)
            Y = OrdonneesExplo(i)
            ' Points with a missing coordinate are skipped, as they were never drawn.
            If X = -1.0E+99 Or Y = -1.0E+99 Then
            Else
                X = X - MinX
                X = X * PxUnitX
                X = X + Xmin
                Y = Y - MinY
                Y = Y * PxUnitY
                Y = Form3.PictureBox17.Height - 25 - Y
                PositionPoint.X = X
                PositionPoint.Y = Y

                DansLaZone = False
                ' IsVisible tests only the pixel centre, so a point counts when its centre lies
                ' inside the region, whatever its drawn size.
                If RegionSelection.IsVisible(PositionPoint) = True Then 'ce point est dans la zone choisie
                    DansLaZone = True
                    LigneIdentifiantAAnalyser = IdenExplo(i)
                    LigneVariableAAnalyser = RenvoyerRangCouleursExploSelectionLasso()

                    'verification pour chaque point qu'il n'est pas exclu
                    LigneCopieTabloStat = CopieTabloStat(i)
                    ' Option Strict Off allows late-bound Name and checked on each panel control;
                    ' a control named CopieTabloStat(i) that is unchecked excludes the point,
                    ' while a row with no such control stays included.
                    For Each zingazoo As Object In controle
                        If zingazoo.Name = LigneCopieTabloStat Then
                            If zingazoo.checked = False Then DansLaZone = False
                        End If
                    Next

                    If DansLaZone = True Then MettreAJourVariableExplo(LigneIdentifiantAAnalyser, LigneVariableAAnalyser)
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Gives a plotted point the colour of the same identifier on the current map.
    ''' Choro_VariableNominale and Choro+Cercles replace the ByRef brush with the class brush from
    ''' PinceauxChoro, while NuagesColores and CerclesColores only change the colour of the brush
    ''' passed in; other map types leave it untouched.
    ''' </summary>
    Private Sub JointureCouleursGraphiqueAvecCouleursCarteChoro(ByVal IdenExploEnCours As String, ByRef PinceauPoint As SolidBrush)
        Dim PosIden As Long

        Select Case TypeCarteEnCours
            Case "Choro_VariableNominale", "Choro+Cercles", "NuagesColores"
                ' Array.BinarySearch needs TabIdentifiantsCalqueSurfaceEnCours sorted; a miss
                ' returns a negative number, and a hit at index 0 is also treated as no match,
                ' leaving the brush as it was. A hit is mapped through
                ' TabRangsIdentifiantsCalqueSurfaceEnCours to its CarteChoro entry.
                PosIden = Array.BinarySearch(TabIdentifiantsCalqueSurfaceEnCours, IdenExploEnCours)
                If PosIden <= 0 Then Exit Sub
                PosIden = TabRangsIdentifiantsCalqueSurfaceEnCours(PosIden)
                If TypeCarteEnCours <> "NuagesColores" Then
                    PinceauPoint = PinceauxChoro(CarteChoro(PosIden).ClasseStatCouleur)
                Else
                    PinceauPoint.Color = CarteChoro(PosIden).CouleurPointNuages
                End If
            Case "CerclesColores"
                ' Same lookup on the circle identifiers, mapped through
                ' TabRangsCerclesIdentifiants to the CarteEnCercles entry.
                PosIden = Array.BinarySearch(TabCerclesIdentifiants, IdenExploEnCours)
                If PosIden <= 0 Then Exit Sub
                PosIden = CLng(TabRangsCerclesIdentifiants(PosIden))
                PinceauPoint.Color = CarteEnCercles(PosIden).CouleurDisque
        End Select

    End Sub

End Module
