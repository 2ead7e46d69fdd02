' Builds and shows colored-circle maps. C5a_CerclesColoresLancer runs the definition, calibration
' and class/color steps according to the requested level, then draws the map and adjusts the
' form's panels, group boxes and menus. For a ratio variable,
' C5b_CerclesColoresAffecterCouleursRapport builds the class brushes and copies their colors onto
' every circle; for a nominal variable a tabulation step runs instead.
' TransfererGraphicsVersPictureBox places a finished bitmap either in the single picture box or in
' one cell of a 2x2 grid of picture boxes. The routines share module-level state such as Nclas,
' NumVarSelectCouleur, CarteEnCercles and the form Fform1, and Option Strict Off lets controls be
' read through late-bound Object members.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing
Partial Module TraceCarte

#Region "C2 Choropleth"


#Region "C2e ChoroplethePositifNegatif"

#End Region

#End Region

#Region "Fonctions Diverses"
    ''' <summary>
    ''' Returns True as soon as one control in Panel4 whose text passes the ".S" test is checked;
    ''' C5a uses the result to show or hide Panel12.
    ''' </summary>
    Private Function HabillageCalqueSurfaceRecherche() As Boolean
        '---------------------------------------------------------------------------
        'Calques VAR S cochés
        '---------------------------------------------------------------------------
        Dim temp1 As Object = Fform1.Panel4.Controls
        For Each UnControle As Object In temp1
            Dim nom As String = UnControle.text
            ' The match requires the first ".S" to start at the second-to-last character: "pop.s"
            ' has length 5 and InStr gives 4 = 5 - 1, while "a.s.b" gives 2, not 4, and fails.
            If InStr(1, UCase(nom), ".S") = Len(nom) - 1 Then
                ' checkstate is resolved at run time, so a control in Panel4 without that member
                ' raises an error here.
                If UnControle.checkstate = CheckState.Checked Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
#End Region

#Region "C5: Cartes cerclees coloriees"

#Region "C5c Affichage Carte Cercle Colore"

#Region "Scinder surface du PictureBox "

    ''' <summary>
    ''' In single mode the bitmap goes to PictureBox3; in multiple mode it goes to whichever of the
    ''' four grid boxes has its radio button checked.
    ''' </summary>
    Public Sub TransfererGraphicsVersPictureBox(ByVal CarteBitmap As Bitmap)
        If YaAffichageMultiple = False Then
            ' In quadrant mode PictureBox3 stays hidden even though it still receives the bitmap
            ' below.
            If YaQuadrant = True Then
                Fform1.PictureBox3.Hide()
            Else
                Fform1.PictureBox3.Show()
            End If
            Fform1.Panel45.Hide()
        Else
            '1. Cacher PictureBox sans multiples
            Fform1.PictureBox3.Hide()
            '2. Afficher les 4 PBox
            '2.1 Panel
            Fform1.Panel45.Width = Fform1.Width
            Fform1.Panel45.Height = Fform1.Height
            '2.2 PBox 19 (premier)
            Fform1.PictureBox19.Top = 1
            Fform1.PictureBox19.Left = 1
            Fform1.PictureBox19.Width = CarteBitmap.Width
            Fform1.PictureBox19.Height = CarteBitmap.Height
            ' Every cell's border is reset to None first, so that only the cell filled below shows
            ' the Fixed3D border.
            Fform1.PictureBox19.BorderStyle = BorderStyle.None
            '2.3 PBox 20 (second, suivant le 1er à droite =1+w)
            Fform1.PictureBox20.Top = 1
            Fform1.PictureBox20.Left = CarteBitmap.Width
            Fform1.PictureBox20.Width = CarteBitmap.Width
            Fform1.PictureBox20.Height = CarteBitmap.Height
            Fform1.PictureBox20.BorderStyle = BorderStyle.None
            '2.4 PBox 21 (troisime, suivant le 1er en dessous 1+H)
            Fform1.PictureBox21.Top = CarteBitmap.Height
            Fform1.PictureBox21.Left = 1
            Fform1.PictureBox21.Width = CarteBitmap.Width
            Fform1.PictureBox21.Height = CarteBitmap.Height
            Fform1.PictureBox21.BorderStyle = BorderStyle.None
            '2.5 PBox 22 (quatrime , suivant le 2e en dessous 1+H)
            Fform1.PictureBox22.Top = CarteBitmap.Height
            Fform1.PictureBox22.Left = CarteBitmap.Width
            Fform1.PictureBox22.Width = CarteBitmap.Width
            Fform1.PictureBox22.Height = CarteBitmap.Height
            Fform1.PictureBox22.BorderStyle = BorderStyle.None
            '3. Pbox globale Afficher
            Fform1.Panel45.Top = 0
            Fform1.Panel45.Left = 0
            Fform1.Panel45.Show()
        End If

        If YaAffichageMultiple = False Then
            Fform1.PictureBox3.Top = 0
            Fform1.PictureBox3.Left = 0
            Fform1.PictureBox3.Width = CarteBitmap.Width
            Fform1.PictureBox3.Height = CarteBitmap.Height
            Fform1.PictureBox3.Image = CarteBitmap
        Else
            ' If no radio button is checked, no box receives the bitmap. Each filled box's Tag
            ' records TypeCarteEnCours for that cell.
            If Fform1.RadioButton44.Checked = True Then
                Fform1.PictureBox19.Image = CarteBitmap
                Fform1.PictureBox19.BorderStyle = BorderStyle.Fixed3D
                Fform1.PictureBox19.Tag = TypeCarteEnCours
            End If
            If Fform1.RadioButton45.Checked = True Then
                Fform1.PictureBox20.Image = CarteBitmap
                Fform1.PictureBox20.BorderStyle = BorderStyle.Fixed3D
                Fform1.PictureBox20.Tag = TypeCarteEnCours
            End If
            If Fform1.RadioButton46.Checked = True Then
                Fform1.PictureBox21.Image = CarteBitmap
                Fform1.PictureBox21.BorderStyle = BorderStyle.Fixed3D
                Fform1.PictureBox21.Tag = TypeCarteEnCours
            End If
            If Fform1.RadioButton47.Checked = True Then
                Fform1.PictureBox22.Image = CarteBitmap
                Fform1.PictureBox22.BorderStyle = BorderStyle.Fixed3D

                Fform1.PictureBox22.Tag = TypeCarteEnCours
            End If
        End If
    End Sub


#End Region
#End Region

#Region "C5a Lancer Carte Cercle Colore"
    ''' <summary>
    ''' kNiveau picks the starting step: 2 skips circle definition, 3 skips definition and
    ''' calibration and only draws; any other value runs all steps.
    ''' </summary>
    Public Sub C5a_CerclesColoresLancer(ByVal TypeAffichage As String, ByVal kNiveau As Long)
        '---------------------------------------------------------
        'Lancer la carte en cercles colories a partir du niveau demande
        '1 : definir les cercles, 2 : calibrer, 3 : tracer
        '---------------------------------------------------------
        Dim codeTabulation As Integer
        Dim abandon As Boolean = False
        Fform1.GroupBox14.Text = RechercheResource("R118")
        Fform1.Label6.Text = RechercheResource("R184")
        Fform1.Label10.Text = RechercheResource("R136")
        Fform1.Label12.Text = RechercheResource("R138")
        Fform1.RadioButton51.Checked = True
        Fform1.Panel47.Hide()
        Fform1.CheckBox21.Show()
        Fform1.Label11.Show()
        Fform1.Panel8.Show()
        Fform1.CheckBox25.Hide()

        ' Example: kNiveau = 1 runs C3b, C3c, class assignment and drawing; kNiveau = 3 reaches
        ' the drawing step directly with existing classes and colors.
        If kNiveau <> 2 And kNiveau <> 3 Then
            C3b_CerclesDefinir(TypeAffichage)
        End If
        If kNiveau <> 3 Then
            C3c_CerclesCalibrer()
            Select Case TypeStat(NumVarSelectCouleur)
                Case "TypeRapport"
                    ' The per-class arrays get indices 0 to Nclas, e.g. 6 slots for Nclas = 5,
                    ' before discretization fills them.
                    ReDim Effectifs(Nclas)
                    ReDim EffectifsHistogramme(Nclas)
                    ReDim Moyennes(Nclas)
                    ReDim EcartTypes(Nclas)
                    Discretisations.Discret_Initialiser(NumVarSelectCouleur, abandon)
                    ' An abandoned discretization hands control back through ClicSurBoutonCarto
                    ' and nothing is drawn.
                    If abandon Then
                        ClicSurBoutonCarto()
                        Exit Sub
                    End If
                    Discretisations.AffecterClasseCerclesColores_1()
                    C5b_CerclesColoresAffecterCouleursRapport()
                    If Not Fform1.GroupBox8.Visible And Not Fform1.GroupBox7.Visible Then
                        Fform1.GroupBox5.Left = Fform1.GroupBox4.Left
                        Fform1.GroupBox5.Show()
                    End If
                Case "TypeNominal"
                    Discretisations.Tabulation(codeTabulation)
                    ' A tabulation code of 1 stops the launch before colors are assigned or
                    ' anything is drawn.
                    If codeTabulation = 1 Then Exit Sub
                    C5b_CerclesColoresAffecterCouleursNominale()
            End Select
        End If

        'Tracer
        If YaAffichageMultiple Then
            C5c_CerclesColoresTracer("MetaFile")
        End If
        C5c_CerclesColoresTracer(TypeAffichage)
        If HabillageCalqueSurfaceRecherche() Then
            Fform1.Panel12.Show()
        Else
            Fform1.Panel12.Hide()
        End If
        ' The legend box is placed under GroupBox8 for ratio variables and under GroupBox1 for
        ' nominal ones.
        Select Case TypeStat(NumVarSelectCouleur)
            Case "TypeRapport"
                Fform1.GroupBox14.Top = Fform1.GroupBox8.Bottom
            Case "TypeNominal"
                Fform1.GroupBox14.Top = Fform1.GroupBox1.Bottom
        End Select
        Fform1.GroupBox14.Show()
        Fform1.MenuItem4.Enabled = True
        Fform1.MenuItem5.Enabled = True
        Fform1.MenuItem15.Enabled = True
        Fform1.MenuItem18.Enabled = True
        Fform1.MenuItem23.Enabled = False
        Fform1.Button1.Enabled = True
    End Sub
#End Region

#Region "C5b Couleurs Cercles Rapport"
    ''' <summary>
    ''' Fills PinceauxChoro and PinceauxChoroPost for classes 0 to Nclas, then copies each circle's
    ''' class color onto it; Nclas and the class on each circle must already be set.
    ''' </summary>
    Public Sub C5b_CerclesColoresAffecterCouleursRapport()
        '---------------------------------------------------------
        'Affecter les couleurs des classes aux cercles (variable rapport)
        '---------------------------------------------------------
        Dim nomStat As String
        Dim posFacteur As Long
        Dim classeCentrale As Integer
        Dim indiceCouleur As Integer
        Dim gamme(0, 0) As Integer
        GammeCouleurs.SelectionnerGammeCouleur(gamme)
        ReDim PinceauxChoro(Nclas)
        ReDim PinceauxChoroPost(Nclas)
        ' Row 0 of gamme gives class 0's color, with columns 1 to 3 as red, green and blue; CByte
        ' fails for values outside 0 to 255.
        PinceauxChoro(0) = New SolidBrush(Color.FromArgb(CByte(gamme(0, 1)), CByte(gamme(0, 2)), CByte(gamme(0, 3))))
        PinceauxChoroPost(0) = Postscript.CouleurGdiToPostscriptSurface(PinceauxChoro(0).Color)
        nomStat = NomVarStatSansType(NumVarSelectCouleur)
        ' Only the first prefix found in this chain is kept, and the variable counts as a factor
        ' only when that prefix starts the name (position 1).
        posFacteur = InStr(1, nomStat, "CP1 [")
        If posFacteur = 0 Then posFacteur = InStr(1, nomStat, "CP2 [")
        If posFacteur = 0 Then posFacteur = InStr(1, nomStat, "CP3 [")
        If posFacteur = 0 Then posFacteur = InStr(1, nomStat, "CP4 [")
        If posFacteur = 0 Then posFacteur = InStr(1, nomStat, "FAC1 [")
        If posFacteur = 0 Then posFacteur = InStr(1, nomStat, "FAC2 [")
        If posFacteur = 0 Then posFacteur = InStr(1, nomStat, "FAC3 [")
        If posFacteur = 0 Then posFacteur = InStr(1, nomStat, "FAC4 [")
        Dim estFacteur As Boolean
        If posFacteur = 1 Then
            estFacteur = True
        Else
            estFacteur = False
        End If
        ' Integer division picks the middle class: Nclas = 5 gives 3, and Nclas = 4 gives 3 as
        ' well.
        classeCentrale = Nclas \ 2 + 1
        For i As Long = 1 To Nclas
            ' The gamme row used for class i is the indiceCouleur value in effect after this call.
            CouleurChoroReperer(CInt(i), indiceCouleur)
            ' For a factor variable with TypeDiscret = 3, the central class is drawn in WhiteSmoke
            ' instead of its palette color.
            If i = classeCentrale And estFacteur And TypeDiscret = 3 Then
                PinceauxChoro(i) = New SolidBrush(Color.WhiteSmoke)
            Else
                PinceauxChoro(i) = New SolidBrush(Color.FromArgb(CByte(gamme(indiceCouleur, 1)), CByte(gamme(indiceCouleur, 2)), CByte(gamme(indiceCouleur, 3))))
            End If
            PinceauxChoroPost(i) = Postscript.CouleurGdiToPostscriptSurface(PinceauxChoro(i).Color)
        Next i
        ' Circles start at index 1; ClasseStatCouleur must lie between 0 and Nclas to index the
        ' brush arrays.
        For i As Long = 1 To UBound(CarteEnCercles)
            With CarteEnCercles(i)
                .CouleurDisque = PinceauxChoro(CInt(.ClasseStatCouleur)).Color
                .CouleurSurfaceCerclePost = PinceauxChoroPost(CInt(.ClasseStatCouleur))
            End With
        Next i
    End Sub
#End Region

#End Region
End Module
