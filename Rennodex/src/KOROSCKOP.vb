Module KOROSCKOP
    ''' <summary>
    ''' One unit of the Koroskop table: its identifier, its class (KoroDiscret1, the "L:" of the boxes'
    ''' Tag), the RGB code of that class's colour (KoroDiscret2, the "C:"), and the crossed category
    ''' kept when its box is ticked in Form11 ("" otherwise).
    ''' </summary>
    Structure LigneKoroskop
        Dim Iden As String
        Dim KoroDiscret1 As String
        Dim KoroDiscret2 As String
        Dim ModaliteCroiseeKoroskop As String
    End Structure
    Public TabKoroskop() As LigneKoroskop
    Public CollectionCheckBoxKoroskop As Control.ControlCollection
    ''' <summary>
    ''' Rebuilds the crossed categories in TabKoroskop from the ticked boxes in Form11.Panel2, then
    ''' redraws the map on screen.
    ''' </summary>
    Public Sub CaseACocherKoroskop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)


        Dim TailleTable As Long
        Dim Objet As Object
        Dim NomObjet, tagCheckBox As String
        Dim IndexDeuxPoints1, IndexDeuxPoints2 As Integer
        Dim val1, val2 As String

        Dim k As String
        Dim Icpt As Long

        Application.DoEvents()

        ' Par precaution, on vide toutes les valeurs du tableau des modalités
        Try
            ' Any exception ends the scan silently, yet the map below is still redrawn with
            ' whatever was marked so far.
            TailleTable = UBound(TabKoroskop)
            ' The loop starts at 1, so element 0 is never cleared or matched. Everything is
            ' emptied first so that only the boxes ticked now stay marked.
            For Icpt = 1 To TailleTable
                TabKoroskop(Icpt).ModaliteCroiseeKoroskop = ""
            Next Icpt

            CollectionCheckBoxKoroskop = Form11.Panel2.Controls

            For Each Objet In CollectionCheckBoxKoroskop

                tagCheckBox = ""
                NomObjet = Objet.GetType.Name

                If NomObjet = "CheckBox" Then

                    ' An Indeterminate box counts as unticked.
                    If Objet.CheckState = CheckState.Checked Then

                        'Les propriétés tag sont de la forme : L:12C:888
                        'où L:12 est le n° de la ligne et C:888 le code de la couleur

                        k = Objet.tag
                        IndexDeuxPoints1 = InStr(1, k, ":")
                        IndexDeuxPoints2 = InStr(IndexDeuxPoints1 + 1, k, ":")

                        ' For "L:12C:888" the colons are at 2 and 6, giving Mid(k, 3, 2) = "12".
                        ' Using -2 rather than -1 drops the "C", and val2 becomes "888".
                        val1 = Mid$(k, IndexDeuxPoints1 + 1, IndexDeuxPoints2 - IndexDeuxPoints1 - 2)
                        val2 = Mid$(k, IndexDeuxPoints2 + 1)
                        tagCheckBox = "L:" & val1 & "C:" & val2

                    End If
                    'Combinaisons de modalités dans les tables :

                    For Icpt = 1 To TailleTable

                        k = "L:" & TabKoroskop(Icpt).KoroDiscret1 & "C:" & TabKoroskop(Icpt).KoroDiscret2

                        If tagCheckBox = k Then
                            TabKoroskop(Icpt).ModaliteCroiseeKoroskop = k
                        End If

                    Next Icpt

                End If

            Next Objet

        Catch
        End Try


        Koroskop_Preparer_Carte("Ecran")
        Application.DoEvents()


    End Sub

    Public Sub Koroskop_Preparer_Carte(ByVal TypeAffichage As String)

        Dim FichierAffichage As String = ""

        ' Any value other than "MetaFile" leaves FichierAffichage empty, exactly as "Ecran" does.
        Select Case TypeAffichage

            Case "MetaFile"

                If YaAffichageMultiple Then
                    FichierAffichage = FichierMetaFileAffichageMultiple()

                Else

                    ' A non-empty FichierCarteMacro takes precedence over building a new metafile
                    ' name.
                    If Len(FichierCarteMacro) > 0 Then
                        FichierAffichage = FichierCarteMacro

                    Else

                        FichierAffichage = FichierMetaFile()

                    End If

                End If

            Case "Ecran"
                FichierAffichage = ""

        End Select
        Fform1.RadioButton46.PerformClick() 'Style de fond = Aucun

        TRACER_CARTES_ECRAN.DefinirEspaceGraphique(CarteBitmap, AffichageCarte, MetaFichier, FichierAffichage)

        AjouterVariableKoroskop()

        'Carte des modalités cochées (nominale KOROSKOP) : la liste des modalités à montrer
        '(CheckedListBox3) est faite pour elle, puis laissée vide pour les cartes suivantes
        TypeCarteEnCours = "Choro_VariableNominale"
        Fform1.CheckedListBox3.Items.Clear()
        DistribuerCartes(TypeAffichage, 1)
        Fform1.CheckedListBox3.Items.Clear()

        Application.DoEvents()

    End Sub
    Private Sub EffacerCarteKoroskop()

        SupprimerMacro21DossierAlias()
        Fform1.PictureBox21.BorderStyle = BorderStyle.None
        Fform1.PictureBox21.Image = Nothing
        Fform1.PictureBox21.Tag = ""
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Writes the crossed categories of TabKoroskop as the nominal variable KOROSKOP; units whose
    ''' category is not ticked get the missing value.
    ''' </summary>
    Private Sub AjouterVariableKoroskop()
        Dim n As Long
        If TabKoroskop Is Nothing Then Exit Sub
        n = UBound(TabKoroskop)
        Dim Iden(CInt(n)), Valeurs(CInt(n)) As String
        For i As Long = 1 To n
            Iden(i) = TabKoroskop(i).Iden
            If TabKoroskop(i).ModaliteCroiseeKoroskop = "" Then Valeurs(i) = StringManquant Else Valeurs(i) = TabKoroskop(i).ModaliteCroiseeKoroskop
        Next i
        NumVarSelectCouleur = AjouterVariableCalculee("KOROSKOP", "TypeNominal", Iden, Valeurs, n)
    End Sub

    ''' <summary>
    ''' The Koroskop of the choropleth on screen: TabKoroskop takes each unit with its class (the
    ''' line L) and the colour of its class (C); Form11.Panel2 gets one box a class, painted in its
    ''' colour, whose Tag "L:...C:..." is what CaseACocherKoroskop_CheckedChanged reads.
    ''' </summary>
    Public Sub Koroskop_Initialiser()
        Dim Unites As New Dictionary(Of String, Long)
        For k As Long = 1 To UBound(CarteChoro)
            If CarteChoro(k).ClasseStatCouleur >= 1 AndAlso Not Unites.ContainsKey(CarteChoro(k).IdenChoro) Then
                Unites.Add(CarteChoro(k).IdenChoro, CLng(CarteChoro(k).ClasseStatCouleur))
            End If
        Next
        ReDim TabKoroskop(Unites.Count)
        Dim n As Long = 0
        For Each Unite In Unites
            n += 1
            TabKoroskop(n).Iden = Unite.Key
            TabKoroskop(n).KoroDiscret1 = Unite.Value.ToString
            TabKoroskop(n).KoroDiscret2 = (PinceauxChoro(Unite.Value).Color.ToArgb() And &HFFFFFF).ToString
        Next
        Form11.Panel2.Controls.Clear()
        For Classe As Long = 1 To UBound(PinceauxChoro)
            Dim CaseKoroskop As New CheckBox
            CaseKoroskop.Text = RechercheResource("T0308") & " " & Classe.ToString
            CaseKoroskop.BackColor = PinceauxChoro(Classe).Color
            CaseKoroskop.Tag = "L:" & Classe.ToString & "C:" & (PinceauxChoro(Classe).Color.ToArgb() And &HFFFFFF).ToString
            CaseKoroskop.Top = CInt((Classe - 1) * 22)
            CaseKoroskop.Width = 200
            Form11.Panel2.Controls.Add(CaseKoroskop)
        Next
        Form11.Show()
    End Sub

End Module
