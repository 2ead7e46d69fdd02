' Builds the drawing surface for a map, shows the finished map image on the main form, and runs
' the coloured-circles map through its stages. DefinirEspaceGraphique sizes a bitmap from the form
' and, when the metafile opens, points the returned Graphics at an EMF+ dual metafile instead of
' the bitmap. C5a_CerclesColoresLancer enters at a stage chosen by its level argument, assigns
' class colours (through C5b for ratio variables), draws, then adjusts panels and menus.
' TransfererGraphicsVersPictureBox puts the bitmap in one full picture box or in one of four
' quadrant boxes. All parts share state through Fform1 and module globals such as
' YaAffichageMultiple, Nclas and CarteEnCercles.
Imports System.Drawing.Imaging
Imports System.IO

Partial Module TRACER_CARTES_ECRAN

    ''' <summary>
    ''' Returns True as soon as a checked control in Panel4 has text whose first ".S" (any case)
    ''' starts at the second-to-last character: "routes.s" has length 8 and InStr gives 7, so it
    ''' matches. CheckState is read only after the text test passes.
    ''' </summary>
    Public Function HabillageCalqueSurfaceRecherche() As Boolean

        For Each ctrl As Object In Fform1.Panel4.Controls
            Dim nomCtrl As String = ctrl.text
            If InStr(1, UCase(nomCtrl), ".S") = Len(nomCtrl) - 1 AndAlso
                ctrl.checkstate = CheckState.Checked Then
                Return True
            End If
        Next
        Return False

    End Function

    Public Sub DefinirEspaceGraphique(ByRef CarteBitmap As Bitmap,
                                      ByRef AffichageCarte As Graphics,
                                      ByRef MetaFichier As Imaging.Metafile,
                                      ByVal FichierCarteEnregistree As String)
        ' The width leaves room for GroupBox3 plus a 3% margin, and the Double result is rounded
        ' to Integer: a 1200-wide form with a 300-wide GroupBox3 gives 1200 - 309 = 891.
        Dim LargeurAffichage As Integer = Fform1.Width - Fform1.GroupBox3.Width * 1.03
        Dim HauteurAffichage As Integer = Fform1.Height - 10
        ' Exits before anything is created, so the caller's ByRef bitmap, Graphics and metafile
        ' keep their previous values.
        If LargeurAffichage <= 0 Or HauteurAffichage <= 0 Then Exit Sub
        ' In multiple display four maps share the form in a 2x2 grid; 891 * 0.5 = 445.5 rounds to
        ' even, giving 446.
        If YaAffichageMultiple Then
            LargeurAffichage *= 1 / 2
            HauteurAffichage *= 0.45
        End If

        CarteBitmap = New Bitmap(LargeurAffichage, HauteurAffichage)
        'le conteneur graphique:
        AffichageCarte = Graphics.FromImage(CarteBitmap)

        'le fichier vectoriel (commun a tous):
        Dim hdc As IntPtr = Nothing
        ' The bitmap's device context serves as the reference device for the metafile, and it must
        ' be released before the Graphics is used again or later GDI+ calls on it fail.
        hdc = AffichageCarte.GetHdc
        ' A failure here sets MetaFichier = Nothing, and drawing then goes into the bitmap.
        Try
            Dim fi As New FileInfo(FichierCarteEnregistree)
            If fi.Exists Then
                ' An existing file is removed first so the new metafile starts empty.
                fi.Delete()
            End If
            ' EmfPlusDual records each drawing call both as EMF+ and as plain GDI EMF records.
            MetaFichier = New Imaging.Metafile(FichierCarteEnregistree,
                                               hdc, EmfType.EmfPlusDual)
        Catch
            MetaFichier = Nothing
        End Try

        AffichageCarte.ReleaseHdc(hdc)

        ' When the metafile exists, the bitmap Graphics is disposed and replaced by one that
        ' records into the metafile; CarteBitmap itself is kept for the caller.
        If FichierCarteEnregistree <> "" AndAlso MetaFichier IsNot Nothing Then
            AffichageCarte.Dispose()
            AffichageCarte = Graphics.FromImage(MetaFichier)
        Else
            MetaFichier = Nothing
        End If

        ' Set after the possible swap so antialiased text applies to whichever target is finally
        ' returned.
        AffichageCarte.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Single mode shows PictureBox3 unless YaQuadrant is set; multiple mode hides it and lays out
    ''' Panel45 over the whole form with four boxes the size of one bitmap.
    ''' </summary>
    Public Sub TransfererGraphicsVersPictureBox(ByVal CarteBitmap As Bitmap)
        If YaAffichageMultiple = False Then
            If YaQuadrant Then Fform1.PictureBox3.Hide() Else Fform1.PictureBox3.Show()
            Fform1.Panel45.Hide()

        Else
            Fform1.PictureBox3.Hide()

            Fform1.Panel45.Width = Fform1.Width
            Fform1.Panel45.Height = Fform1.Height

            Fform1.PictureBox19.Top = 1
            Fform1.PictureBox19.Left = 1
            Fform1.PictureBox19.Width = CarteBitmap.Width
            Fform1.PictureBox19.Height = CarteBitmap.Height
            Fform1.PictureBox19.BorderStyle = BorderStyle.None

            ' PictureBox20 sits right of PictureBox19, and PictureBox21 and 22 go one bitmap
            ' height lower, completing the 2x2 grid.
            Fform1.PictureBox20.Top = 1
            Fform1.PictureBox20.Left = CarteBitmap.Width
            Fform1.PictureBox20.Width = CarteBitmap.Width
            Fform1.PictureBox20.Height = CarteBitmap.Height
            Fform1.PictureBox20.BorderStyle = BorderStyle.None

            Fform1.PictureBox21.Top = CarteBitmap.Height
            Fform1.PictureBox21.Left = 1
            Fform1.PictureBox21.Width = CarteBitmap.Width
            Fform1.PictureBox21.Height = CarteBitmap.Height
            Fform1.PictureBox21.BorderStyle = BorderStyle.None

            Fform1.PictureBox22.Top = CarteBitmap.Height
            Fform1.PictureBox22.Left = CarteBitmap.Width
            Fform1.PictureBox22.Width = CarteBitmap.Width
            Fform1.PictureBox22.Height = CarteBitmap.Height
            Fform1.PictureBox22.BorderStyle = BorderStyle.None

            Fform1.Panel45.Top = 0 + Fform1.MenuStrip1.Height
            Fform1.Panel45.Left = 0

            Fform1.Panel45.Show()
        End If

        ' Lets the form apply the new layout before images are assigned.
        System.Windows.Forms.Application.DoEvents()
        If YaAffichageMultiple = False Then

            Fform1.PictureBox3.Top = 0 + Fform1.MenuStrip1.Height
            Fform1.PictureBox3.Left = 0
            Fform1.PictureBox3.Width = CarteBitmap.Width
            Fform1.PictureBox3.Height = CarteBitmap.Height
            ' The picture box holds a reference to the bitmap, so it must stay undisposed while
            ' displayed.
            Fform1.PictureBox3.Image = CarteBitmap
        Else

            Fform1.Panel45.Top = 0 + Fform1.MenuStrip1.Height

            ' Each of RadioButton44 to 47 sends the bitmap to one quadrant; the Fixed3D border
            ' marks filled quadrants and Tag records the map type, with "_sphere" added for circle
            ' maps when RadioButton52 is checked.
            If Fform1.RadioButton44.Checked Then
                Fform1.PictureBox19.Image = CarteBitmap
                Fform1.PictureBox19.BorderStyle = BorderStyle.Fixed3D
                Fform1.PictureBox19.Tag = TypeCarteEnCours
                If (TypeCarteEnCours = "Cercles" Or TypeCarteEnCours = "Choro+Cercles") AndAlso Fform1.RadioButton52.Checked Then
                    Fform1.PictureBox19.Tag += "_sphere"
                End If
            End If
            If Fform1.RadioButton45.Checked Then
                Fform1.PictureBox20.Image = CarteBitmap
                Fform1.PictureBox20.BorderStyle = BorderStyle.Fixed3D
                Fform1.PictureBox20.Tag = TypeCarteEnCours
                If (TypeCarteEnCours = "Cercles" Or TypeCarteEnCours = "Choro+Cercles") AndAlso Fform1.RadioButton52.Checked Then
                    Fform1.PictureBox20.Tag += "_sphere"
                End If
            End If
            If Fform1.RadioButton46.Checked Then
                Fform1.PictureBox21.Image = CarteBitmap
                Fform1.PictureBox21.BorderStyle = BorderStyle.Fixed3D
                Fform1.PictureBox21.Tag = TypeCarteEnCours
                If (TypeCarteEnCours = "Cercles" Or TypeCarteEnCours = "Choro+Cercles") AndAlso Fform1.RadioButton52.Checked Then
                    Fform1.PictureBox21.Tag += "_sphere"
                End If
            End If
            If Fform1.RadioButton47.Checked Then
                Fform1.PictureBox22.Image = CarteBitmap
                Fform1.PictureBox22.BorderStyle = BorderStyle.Fixed3D
                Fform1.PictureBox22.Tag = TypeCarteEnCours
                If (TypeCarteEnCours = "Cercles" Or TypeCarteEnCours = "Choro+Cercles") AndAlso Fform1.RadioButton52.Checked Then
                    Fform1.PictureBox22.Tag += "_sphere"
                End If
            End If

        End If
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' kNiveau 1 rebuilds the circles, 2 keeps them and recalibrates and recolours, 3 only redraws;
    ''' any other value falls through the Select and runs every stage from the start.
    ''' </summary>
    Public Sub C5a_CerclesColoresLancer(ByVal TypeAffichage As String, ByVal kNiveau As Long)

        'Calcul de l'echelle des diametres ronds par rapport au rayon le plus fort
        Dim DoitArreter As Integer
        Dim PinceauReturn As Boolean

        Fform1.GroupBox14.Text = RechercheResource("T0192")  ': Paramètres cartographiques
        Fform1.Label6.Text = RechercheResource("T0254") '= "Mode de discrétisation"
        Fform1.Label10.Text = RechercheResource("T0210") '= "Taille maximale"
        Fform1.Label12.Text = RechercheResource("T0212") '= "Réserver les petits"
        Fform1.RadioButton51.Checked = True

        Fform1.Panel47.Hide()

        Fform1.CheckBox21.Show()
        Fform1.Label11.Show()
        Fform1.Panel8.Show()

        Fform1.CheckBox25.Hide()

        Select Case kNiveau
            Case 1
                GoTo Niveau1
            Case 2
                GoTo Niveau2
            Case 3
                GoTo Niveau3
        End Select

        PinceauReturn = False
Niveau1:
        C3b_CerclesDefinir(TypeAffichage)
Niveau2:
        C3c_CerclesCalibrer()

        ' Ratio variables get class arrays sized 0..Nclas before discretisation; nominal variables
        ' are tabulated into categories instead.
        Select Case TypeStat(NumVarSelectCouleur)
            Case "TypeRapport"
                ReDim Effectifs(Nclas),
                   EffectifsHistogramme(Nclas),
                   Moyennes(Nclas),
                   EcartTypes(Nclas),
                   Minimas(Nclas),
                   Maximas(Nclas)
                DISCRETISATIONS.Discret_Initialiser(NumVarSelectCouleur, PinceauReturn)
                ' When discretisation reports PinceauReturn, ClicSurBoutonCarto is called and the
                ' routine returns before drawing.
                If PinceauReturn Then
                    ClicSurBoutonCarto()
                    Exit Sub
                End If

                AffecterClasseCerclesColores_1()

                C5b_CerclesColoresAffecterCouleursRapport()

                If Fform1.GroupBox8.Visible = False And Fform1.GroupBox7.Visible = False Then
                    Fform1.GroupBox5.Left = Fform1.GroupBox4.Left
                    Fform1.GroupBox5.Show()
                End If

            Case "TypeNominal" 'qualitatif
                DISCRETISATIONS.Tabulation(DoitArreter)
                ' A DoitArreter of 1 from the tabulation stops everything, including drawing and
                ' menu updates.
                If DoitArreter = 1 Then Exit Sub

                C5b_CerclesColoresAffecterCouleursNominale()
        End Select

Niveau3:
        ' In multiple display the map is first drawn with "MetaFile" and then drawn again with the
        ' requested display type.
        If YaAffichageMultiple Then C5c_CerclesColoresTracer("MetaFile")


        C5c_CerclesColoresTracer(TypeAffichage)


        'Panel de choix de surface de recherche: visibilité
        If HabillageCalqueSurfaceRecherche() Then
            Fform1.Panel12.Show()
        Else
            Fform1.Panel12.Hide()
        End If


        ' GroupBox14 is placed below GroupBox8 for ratio variables and below GroupBox1 for nominal
        ' ones; an empty type leaves it where it is.
        Select Case TypeStat(NumVarSelectCouleur)
            Case "TypeRapport"
                Fform1.GroupBox14.Top = Fform1.GroupBox8.Bottom
            Case "TypeNominal" 'qualitatif
                Fform1.GroupBox14.Top = Fform1.GroupBox1.Bottom
            Case ""

        End Select

        Fform1.GroupBox14.Show()

        Fform1.ToolStripMenuItem4.Enabled = True
        Fform1.ToolStripMenuItem5.Enabled = True
        Fform1.ToolStripMenuItem15.Enabled = True 'legende

        Fform1.ToolStripMenuItem30.Enabled = True
        Fform1.ToolStripMenuItem18.Enabled = True
        Fform1.ToolStripMenuItem23.Enabled = False 'metafichier
        ' The metafile menu items are enabled only when YaFondCoordGeo is set.
        If YaFondCoordGeo Then
            Fform1.ToolStripMenuItem23.Enabled = True 'metafichier
            Fform1.ToolStripMenuItem31.Enabled = True '2023_09
        Else
            Fform1.ToolStripMenuItem23.Enabled = False 'metafichier
            Fform1.ToolStripMenuItem31.Enabled = False '2023_09
        End If
        Fform1.Button1.Enabled = True '2014_02 retaillage

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Builds one brush per class from the selected colour range, where columns 1 to 3 of
    ''' GammeRapport are red, green and blue, then copies each class colour onto every circle.
    ''' </summary>
    Public Sub C5b_CerclesColoresAffecterCouleursRapport()
        Dim GammeRapport(0, 0) As Integer
        SelectionnerGammeCouleur(GammeRapport)
        ReDim PinceauxChoro(Nclas)
        ReDim PinceauxChoroPost(Nclas)
        PinceauxChoro(0) = New System.Drawing.SolidBrush(Color.FromArgb(CByte(GammeRapport(0, 1)),
                                                                        CByte(GammeRapport(0, 2)),
                                                                        CByte(GammeRapport(0, 3))))
        PinceauxChoroPost(0) = CouleurSurfacesGdiToAI(PinceauxChoro(0).Color)

        Dim kVariable As String
        Dim kPosit As Long
        Dim NumCouleur As Integer

        ' The first of these prefixes found anywhere sets kPosit, and YaCp is True only when that
        ' prefix begins the variable name.
        kVariable = NomVarStatSansType(NumVarSelectCouleur)
        kPosit = InStr(1, kVariable, "CP1 [")
        If kPosit = 0 Then kPosit = InStr(1, kVariable, "CP2 [")
        If kPosit = 0 Then kPosit = InStr(1, kVariable, "CP3 [")
        If kPosit = 0 Then kPosit = InStr(1, kVariable, "CP4 [")
        If kPosit = 0 Then kPosit = InStr(1, kVariable, "FAC1 [")
        If kPosit = 0 Then kPosit = InStr(1, kVariable, "FAC2 [")
        If kPosit = 0 Then kPosit = InStr(1, kVariable, "FAC3 [")
        If kPosit = 0 Then kPosit = InStr(1, kVariable, "FAC4 [")
        Dim YaCp As Boolean = kPosit = 1
        ' kClasseReserv is the middle class: 5 classes give 5 \ 2 + 1 = 3, and 6 classes give 4.
        Dim kClasseReserv As Integer = Nclas \ 2 + 1

        For i As Long = 1 To Nclas
            Call CouleurChoroReperer(i, NumCouleur)
            ' For a name starting with one of the CP or FAC prefixes, with TypeDiscret 3, the
            ' middle class is painted WhiteSmoke instead of its range colour; NumCouleur is still
            ' looked up first.
            If i = kClasseReserv And YaCp And TypeDiscret = 3 Then
                PinceauxChoro(i) = New System.Drawing.SolidBrush(Color.WhiteSmoke)
            Else
                PinceauxChoro(i) = New System.Drawing.SolidBrush(Color.FromArgb(CByte(GammeRapport(NumCouleur, 1)),
                                                                                CByte(GammeRapport(NumCouleur, 2)),
                                                                                CByte(GammeRapport(NumCouleur, 3))))
            End If
            PinceauxChoroPost(i) = CouleurSurfacesGdiToAI(PinceauxChoro(i).Color)

        Next

        ' Starts at index 1, and each circle's ClasseStatCouleur must lie between 0 and Nclas to
        ' index the brush arrays.
        For i As Long = 1 To UBound(CarteEnCercles)
            With CarteEnCercles(i)
                .CouleurDisque = PinceauxChoro(CInt(.ClasseStatCouleur)).Color
                .CouleurSurfaceCerclePost = PinceauxChoroPost(CInt(.ClasseStatCouleur))
            End With
        Next
    End Sub

End Module
