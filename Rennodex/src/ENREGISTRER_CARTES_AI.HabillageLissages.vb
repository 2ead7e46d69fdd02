' Writes the user's chosen background layers into an Illustrator-format file through FileStreamAI,
' replacing the map background. Each checked control in Fform1.Panel4 is matched by name against
' the layers in FondAI. For each match, the code writes a layer header, the stroke colour, the
' line width and an optional fill colour. It then writes every unit's path, with coordinates
' converted by C8m_LissagesCalculMaillePost_X and C8n_LissagesCalculMaillePost_Y. FileStreamAI
' must already be open, and FondAI and NumCalquesAI must be filled, before the call.
Imports System.Drawing.Drawing2D
Imports Rennodex.FICHIER_UTILITAIRES
Imports Rennodex.outils
Imports Rennodex.TRACER_LISSAGES_NIVEAUX_HUFF
Imports Rennodex.CARTES_GenereChaineColoree

Partial Module ENREGISTRER_CARTES_AI


    Private Sub CarteHabillageLissagesAI()
        'on remplace le fond de carte par le choix utilisateur
        Dim numcalquehabillage As Integer
        ' TypeCoupure is the painting operator written after each path. It is reset to "s"
        ' (stroke) for each layer.
        Dim TypeCoupure As String = "s",
        EpaisseurTrait As String = ""
        For Each objet1 In Fform1.Panel4.Controls
            If objet1.checkstate <> CheckState.Unchecked Then
                TypeCoupure = "s"
                If Fform1.CheckBox3.Checked = True Then
                    EpaisseurTrait = "0.6 w"
                Else
                    EpaisseurTrait = "0.2 w"
                End If
                'définition de la couleur du calque (fond)
                Dim CouleurContourHabillage As String = CouleurContoursGdiToAI(objet1.backcolor)
                'on compare le nom du calque à ceux de FondChaine
                Dim NomCalque As String = objet1.text
                ' If several layers share the name, the last match sets numcalquehabillage and can
                ' set the operator.
                For compteur1 As Long = 1 To NumCalquesAI
                    If FondAI(compteur1).NomCalqueAI = NomCalque Then
                        numcalquehabillage = compteur1
                        ' Mid$ starting at length minus one takes the last two characters. For
                        ' example, "Roads.l" gives ".l", which becomes ".L" after UCase$ and
                        ' switches the operator to "S".
                        Dim longueur2 As Long = Len(NomCalque),
                        ExtensionNomCalque As String = UCase$(Mid$(NomCalque, longueur2 - 1, 2))
                        If ExtensionNomCalque = ".L" Then
                            TypeCoupure = "S"
                        End If
                    End If
                Next
                Dim Texte As String = "%AI5_BeginLayer" & vbNewLine &
                "1 1 1 1 0 0 1 255 79 79 Lb" & vbNewLine &
                "(" & NomCalque & ") Ln"
                ' The header holds user-supplied layer text, so it goes through RecoderTexteAI
                ' before being written.
                Texte = RecoderTexteAI(Texte)
                FileStreamAI.WriteLine(Texte)
                FileStreamAI.WriteLine(CouleurContourHabillage)
                FileStreamAI.WriteLine(EpaisseurTrait)
                ' A fill colour is chosen only for "Lissages" maps with RadioButton6 checked and
                ' CheckBox39 unchecked. In that case "b" replaces the stroke-only operator. Other
                ' map types reuse whatever CouleurHabillageFond already holds.
                If TypeCarteEnCours = "Lissages" Then
                    'on remplit de blanc les fonds
                    'EPS2
                    If Fform1.RadioButton6.Checked = True AndAlso
                   Fform1.CheckBox39.Checked = False Then
                        'remplissage du fond
                        'on collecte la couleur cochée
                        Dim CouleurCochee As Color = Color.White
                        ' The first checked control in Panel11 supplies the colour. White is kept
                        ' if none is checked.
                        For Each item In Fform1.Panel11.Controls
                            If item.checked = True Then
                                CouleurCochee = item.backcolor
                                Exit For
                            End If
                        Next
                        ' CouleurHabillageFond is module-level, so this value remains for later
                        ' layers and calls.
                        CouleurHabillageFond = CouleurSurfacesGdiToAI(CouleurCochee)
                        FileStreamAI.WriteLine(CouleurHabillageFond)
                        TypeCoupure = "b"
                    End If
                Else
                    'on inscrit la couleur de la coche
                    FileStreamAI.WriteLine(CouleurHabillageFond)
                End If
                For NumUnite As Long = 1 To FondAI(numcalquehabillage).NumUnitesCalqueAI
                    With FondAI(numcalquehabillage).DataCalque(NumUnite)
                        Dim lim As Long = .NumCoordAI
                        ' The first point is written with "m" and every following point with "l".
                        ' All coordinates are rounded to four decimals, and Str$ adds a leading
                        ' space for non-negative numbers.
                        Dim X_POST As Double = C8m_LissagesCalculMaillePost_X(.CoordEcran(1).X)
                        Dim Y_POST As Double = C8n_LissagesCalculMaillePost_Y(.CoordEcran(1).Y)
                        FileStreamAI.WriteLine(Str$(Math.Round(X_POST, 4)) & " " & Str$(Math.Round(Y_POST, 4)) & " m")
                        For compteur As Long = 2 To lim
                            X_POST = C8m_LissagesCalculMaillePost_X(.CoordEcran(compteur).X)
                            Y_POST = C8n_LissagesCalculMaillePost_Y(.CoordEcran(compteur).Y)
                            FileStreamAI.WriteLine(Str$(Math.Round(X_POST, 4)) & " " & Str$(Math.Round(Y_POST, 4)) & " l")
                        Next compteur
                        ' The operator follows the last point, so each unit becomes one separate
                        ' painted path.
                        FileStreamAI.WriteLine(TypeCoupure)
                        'on insère l'identifiant s'il y a lieu
                        If VieuxPostscript = False Then
                            ' The unit's identifier is attached as a note attribute only when
                            ' VieuxPostscript is False.
                            Dim InsertionIdentifiant As String = "/AdobeNoteAttribute (" & .Iden & ") XT"
                            InsertionIdentifiant = RecoderTexteAI(InsertionIdentifiant)
                            FileStreamAI.WriteLine(InsertionIdentifiant)
                        End If

                    End With
                Next NumUnite
                Dim Fermeture As String = "%AI5_EndLayer--"
                ' "LB" is written before the end-of-layer marker to close the layer begun by "Lb".
                Fermeture = "LB" & vbNewLine & Fermeture
                FileStreamAI.WriteLine(Fermeture)
            End If
        Next

    End Sub

End Module
