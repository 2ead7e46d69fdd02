Imports System.IO
Imports System.Math
Imports System.Threading

Partial Module MACRO_EXECUTER

    '----------------------------------------------------
    'ENREGISTRER CARTE MACRO
    '----------------------------------------------------
    Private Sub EnregistrerCarteMacro(TypeCarteMacro As String,
                              ByVal CMD As String,
                              ByVal YaCartesIteration As Boolean,
                              ByVal NomVariableIterationCouleurs As String,
                              ByVal NomVariableIterationCercles As String,
                              ByVal nCartesEnCours As Long)


        'Déclarations
        Dim Extension As String
        Dim Repertoire As String
        Dim NomVarCercle As String
        Dim NomVarChoro As String
        Dim s As String


        ' A file name of "0" means no map is saved for this line.
        If UCase(CMD) = "0" Then Exit Sub

        'Récupérer l'extension du nom de fichier
        Extension = Path.GetExtension(CMD)

        'Récupérer le nom du répertoire
        Repertoire = Path.GetDirectoryName(CMD) & "\"

        '----------------------------------------------------
        'LE NOM DE FICHIER COMPREND-IL DES NOMS DE VARIABLES ?
        '----------------------------------------------------
        'ATTENTION : dans le cas de cartes multiples,
        'il conviendra de créer un nom de fichier spécifique pour chaque carte
        '--------------------------------------------------------------
        'NETTOYER LES CARACTERES INTERDITS (CONSERVER LES CHIFFRES !!!)
        '--------------------------------------------------------------
        NomVariableIterationCouleurs = NettoyerNomFichierCarteMacro(NomVariableIterationCouleurs)
        NomVariableIterationCercles = NettoyerNomFichierCarteMacro(NomVariableIterationCercles)

        'Limiter la longueur des nom de variables
        NomVarCercle = Mid(NomVariableIterationCercles, 1, 30)
        NomVarChoro = Mid(NomVariableIterationCouleurs, 1, 30)

        ' Names are cut to 30 characters before the brackets are added. An empty name adds nothing
        ' to the file name.
        If NomVarCercle <> "" Then NomVarCercle = "[" & NomVarCercle & "]"
        If NomVarChoro <> "" Then NomVarChoro = "[" & NomVarChoro & "]"

        'S'il y a plusieurs cartes à traiter
        'Insérer le NUMERO des cartes dans le nom de fichier de la carte
        If YaCartesIteration = True Then
            'Chaîner le numéro de carte courante
            s = Str(nCartesEnCours)
            'Supprimer les espaces parasites
            s = LTrim(s)
            ' Str puts a leading space before non-negative numbers, so Str(3) is " 3". Example:
            ' map 3 with circle variable POP and colour variable DENS gives "n°3 [POP][DENS].emf"
            ' in the same directory.
            s = RTrim(s)

            'Ajouter le numéro de la carte dans le nom de la carte
            s = "n°" & s & " "

            'Ajouter au nom de fichier de la carte macro
            CMD = Repertoire & s & NomVarCercle & NomVarChoro & Extension
        End If

        'Mémoriser le nom du fichier dans la variables dédiée
        FichierCarteMacro = CMD


        'Effacer le fichier s'il existe déja
        'NB :nécessaire car carte.save n'efface pas le fichier s'il existe déja
        Try
            ' Errors from Delete are swallowed, so a file that cannot be removed does not stop the
            ' save.
            File.Delete(FichierCarteMacro)
        Catch
        End Try

        'Créer le répertoire de sauvegarde des cartes s'il n'existe pas
        Dim dir As String = Path.GetDirectoryName(FichierCarteMacro)
        ' CreateDirectory also creates any missing parent folders.
        If Not Directory.Exists(dir) Then
            Directory.CreateDirectory(dir)
        End If




        'Enregistrer
        FormatFichierCarteMacro = UCase(Path.GetExtension(FichierCarteMacro))
        ' The extension is uppercased, so ".emf" and ".EMF" both match. Any other extension draws
        ' nothing, and by then the old file has already been deleted.
        Select Case TypeCarteMacro

            Case "CERCLES"
                Select Case FormatFichierCarteMacro
                    Case ".EMF"
                        ' Every EMF branch calls its tracer twice, "MetaFile" first and "Ecran"
                        ' second. The AI and SVG branches make a single call with the file name.
                        C3d_CerclesTracer("MetaFile")
                        C3d_CerclesTracer("Ecran")
                    Case ".AI"
                        C3a_CerclesTracerAI(FichierCarteMacro)
                    Case ".SVG"
                        C3a_CerclesTracerSVG(FichierCarteMacro)
                End Select

                'Enregistrer les noms de variables dans le fichier des noms de variables
                If Fform1.CheckBox34.Checked Or Fform1.CheckBox27.Checked Then
                    ' The variable names file is written only for CERCLES maps, and only when one
                    ' of the two boxes is checked.
                    EnregistrerTabloNOMS(FichierCarteMacro)
                End If

            Case "CHORO"
                ' CHORO picks the tracer from TypeCarteEnCours, and any other value saves nothing.
                Select Case TypeCarteEnCours
                    Case "Choro_VariableRapport"
                        Select Case FormatFichierCarteMacro
                            Case ".EMF"
                                C1c_ChoroRapportTracer("MetaFile")
                                C1c_ChoroRapportTracer("Ecran")
                            Case ".AI"
                                C1a_ChoroRapportTracerAI(NumVarSelectCouleur, FichierCarteMacro)
                            Case ".SVG"
                                C1a_ChoroRapportTracerSVG(NumVarSelectCouleur, FichierCarteMacro)
                        End Select
                    Case "Choro_VariableNominale"

                        Select Case FormatFichierCarteMacro
                            Case ".EMF"
                                C2b_ChoroNominaleTracer("MetaFile")
                                C2b_ChoroNominaleTracer("Ecran")
                            Case ".AI"
                                C2a_ChoroNominaleTracerAI(NumVarSelectCouleur, FichierCarteMacro)
                            Case ".SVG"
                                C2a_ChoroNominaleTracerSVG(NumVarSelectCouleur, FichierCarteMacro)
                        End Select


                End Select

                '-----------------------------
                'CERCLES COLORES
                '-----------------------------
            Case "CERCLES_COLORES"
                Select Case FormatFichierCarteMacro
                    Case ".EMF"
                        'Tracer le titre de la carte
                        'Dessiner l'expression + symbolisation des cercles colorés
                        C5a_CerclesColoresLancer("MetaFile", 3)
                        C5a_CerclesColoresLancer("Ecran", 3)
                    Case ".AI"
                        C5a_CerclesColoresTracerAI(FichierCarteMacro)
                    Case ".SVG"
                        C5a_CerclesColoresTracerSVG(FichierCarteMacro)
                End Select

                '-----------------------------
                'NUAGES DE POINTS
                '-----------------------------
            Case "NUAGES"
                Select Case FormatFichierCarteMacro
                    Case ".EMF"
                        C6a_NuagesLancer("MetaFile", 3)
                        C6a_NuagesLancer("Ecran", 3)
                    Case ".AI"
                        C6a_NuagesTracerAI(FichierCarteMacro)
                    Case ".SVG"
                        C6a_NuagesTracerSVG(FichierCarteMacro)
                End Select

                '-----------------------------
                'NUAGES DE POINTS COLORES
                '-----------------------------
            Case "NUAGES_COLORES"
                Select Case FormatFichierCarteMacro
                    Case ".EMF"
                        C7a_NuagesColoresLancer("MetaFile", 3)
                        C7a_NuagesColoresLancer("Ecran", 3)
                    Case ".AI"
                        C7a_NuagesColoresTracerAI(FichierCarteMacro)
                    Case ".SVG"
                        C7a_NuagesColoresTracerSVG(FichierCarteMacro)
                End Select

                '------------------------------------------------------------------------------------------------------------
            Case "LIGNES", "LIGNES_COLOREES"    '<----- AJOUTE 3.0
                '------------------------------------------------------------------------------------------------------------
                Select Case FormatFichierCarteMacro
                    Case ".EMF"
                        C15d_LignesTracer("MetaFile")
                        C15d_LignesTracer("Ecran")
                    Case ".AI"
                        C15a_LignesColoreesTracerAI(FichierCarteMacro)
                    Case ".SVG"
                        C15a_LignesColoreesTracerSVG(FichierCarteMacro)
                End Select

                '-----------------------------
                'CHORO PLUS CERCLES
                '-----------------------------
            Case "CHORO_CERCLES"

                Select Case FormatFichierCarteMacro
                    Case ".EMF"
                        'Dessiner l'expression + symbolisation des cercles colorés
                        C4a_ChoroPlusCerclesLancer("MetaFile", 3)
                        C4a_ChoroPlusCerclesLancer("Ecran", 3)

                    Case ".AI"
                        'CHOROPLETHES
                        If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then
                            C1a_ChoroRapportTracerAI(NumVarSelectCouleur, FichierCarteMacro)
                        Else
                            C2a_ChoroNominaleTracerAI(NumVarSelectCouleur, FichierCarteMacro)
                        End If
                        'CERCLES
                        C3a_CerclesTracerAI(FichierCarteMacro)

                    Case ".SVG"
                        'CHOROPLETHES
                        If TypeStat(NumVarSelectCouleur) = "TypeRapport" Then
                            C1a_ChoroRapportTracerSVG(NumVarSelectCouleur, FichierCarteMacro)
                        Else
                            C2a_ChoroNominaleTracerSVG(NumVarSelectCouleur, FichierCarteMacro)
                        End If
                        'CERCLES
                        C3a_CerclesTracerSVG(FichierCarteMacro)


                End Select

        End Select

    End Sub

    '----------------------------------------------------------
    'EXTRAIRE LA COMMANDE ET LE PARAMETRE D'UN LIGNE DE MACRO
    '----------------------------------------------------------
    Private Sub ExtraireCommandeParametreLigneMacro(Texte As String, ByRef Commande As String, ByRef Param As String)


        'Déclarations
        Dim w As Long

        '------------------------------
        'NETTOYER LA LIGNE DE LA MACRO
        '------------------------------
        Texte = NettoyerCMDMacro(Texte)

        ' InStr is 1-based and returns 0 when "=" is absent. w > 1 also sends a line starting with
        ' "=" to the command-only branch. Only the first "=" splits, and later ones stay in Param.
        ' Example: "Pause = 5" gives "PAUSE" and "5".
        w = InStr(1, Texte, "=")

        'Trouver le caractère séparateur = entre de paramètres éventuels
        If w > 1 Then
            'La commande est à la gauche du signe =
            Commande = UCase(Mid(Texte, 1, w - 1))
            'Le paramètre est à la droite du signe égal
            Param = Mid(Texte, w + 1)

        Else
            'La commande n'est présente que sur la ligne
            Commande = UCase(Texte)

            'Le paramètre est vide
            Param = ""

        End If

        'Nettoyer les espaces en trop
        Commande = LTrim(Commande)
        ' LTrim and RTrim remove spaces only, so tabs stay.
        Commande = RTrim(Commande)
        Param = LTrim(Param)
        Param = RTrim(Param)

    End Sub

    '---------------------------------------------------------------
    'DETECTER SI L'ENREGISTREMENT DE LA LIGNE DE MACRO EST UN TORCHON
    '---------------------------------------------------------------
    Private Function CommentaireMacro(Texte As String) As Boolean

        'Retourner TRUE si l'enregistrement Mtexte est un commentaire ou une ligne vide
        Dim ReponseCommentaireMacro As Boolean = False

        'Détecter les lignes blanches et commentaires
        Select Case Mid(Texte, 1, 1)
            ' Only the first character is tested. A blank line, or a line starting with a space,
            ' "'", "*", "/" or "\", is skipped, so an indented command is treated as a comment
            ' too.
            Case "", "'", "*", " ", "/", "\"
                ReponseCommentaireMacro = True
            Case Else
                'Cool, c'est une commande à exécuter
        End Select

        Return ReponseCommentaireMacro

    End Function

    '----------------------------------------------------------------------
    'INTERROMPRE L'EXECUTION DE LA MACRO PENDANT UN CERTAIN NOMBRE DE SECONDES
    'Paramètre=nombre de secondes
    '----------------------------------------------------------------------
    Private Sub PauseMacro(secondes As Long)

        ' Thread.Sleep takes milliseconds, so 5 gives 5000 ms. A negative count throws, and a
        ' count above 2147483 seconds does not fit. The thread running the macro is blocked for
        ' the whole pause.
        Thread.Sleep(secondes * 1000)

    End Sub

    '------------------------------------------------------------
    'REGLER LES COULEUR MODALES DES CARTES CHOROPLETHES (SUR CARTE)
    '------------------------------------------------------------
    Private Sub AffecterCouleursModalesMacro(Param As String)

        'Affecter la couleurs des ranges
        'Sélectionner la ou les variables
        'Choisir: 	la PREMIERE variable proportionnelle à sélectionner dans la liste (sous réserve qu'elle soit compatible avec les densités s'il y en a un)
        '           la ou les variables complémentaires d'effectif ou de densité qui vous semblent pertinentes.
        'Syntaxe : 	COULEUR=VAR_SOURCE#COULEUR,VAR_DEST1,VAR_DEST2,VAR_DEST3...
        'Ex : couleur=population#52

        'Déclarations
        Dim VarSource As String
        Dim Couleur As String
        Dim CodeColor As String

        'Déclarations
        Dim ControlesPanel1 As Object
        Dim t As Double
        Dim BoutonsPanel2 As Object
        Dim VarColChoro As Boolean = False
        Dim z As Long

        VarSource = ""
        Couleur = ""
        z = InStr(1, Param, "#")
        ' z > 1 needs a non-empty source name, and Len(Param) > z needs a colour after "#".
        ' Otherwise the sub returns with nothing changed. Example: "population#52,dens" gives
        ' source "population" and colour "52". Text after "'" is dropped the same way.
        If z > 1 Then
            'La variables source est à gauche du #
            VarSource = Mid(Param, 1, z - 1)
            If Len(Param) > z Then
                'La couleur est placée à droite du SEPARATEUR #
                Param = Mid(Param, z + 1)
                'Couleur est à gauche du séparateur ,
                z = InStr(1, Param, ",")
                'Test si c'est un THEMATIQUE
                If z > 0 Then
                    '------------------------------------------------------
                    'SI VARIABLE SOURCE THEMATIQUE
                    '------------------------------------------------------

                    Couleur = Mid(Param, 1, z - 1)
                Else
                    'Sinon couleur est à gauche du séparateur '
                    z = InStr(1, Param, "'")
                    If z > 0 Then
                        Couleur = Mid(Param, 1, z - 1)
                    Else
                        'Sinon couleur est toute seule
                        Couleur = Param
                    End If
                End If
                'Tester si le param de la couleur est bien compris entre 0 et 138
                If Val(Couleur) < 0 Or Val(Couleur) > 138 Then
                    MsgBox(RechercheResource("T0178") & Couleur & RechercheResource("T0179") & vbCrLf & vbCrLf & RechercheResource("T0180") & vbCrLf & vbCrLf & RechercheResource("T0178") & Couleur & RechercheResource("T0181"), vbInformation, "Rennodex")
                    Couleur = "138"
                End If

                CodeColor = NumeroCouleurVersNomCouleurMacro(Couleur)


                'Cliquer sur la couleur dans Panel1
                'Aller chercher la couleur dans Panel2
                ControlesPanel1 = Fform1.Panel1.Controls
                BoutonsPanel2 = Fform1.Panel2.Controls
                t = 0
                For Each owner In ControlesPanel1
                    t = t + 1
                    ' t counts controls from 1, and t / 2 <> t \ 2 holds only for odd t, so Panel1
                    ' is read as pairs: the odd control carries the variable name, and the even
                    ' one right after it gets the colour.
                    If t / 2 <> t \ 2 Then
                        If owner.text.ToString = VarSource Then
                            'Cliquer sur la couleur
                            If owner.backcolor.name <> CodeColor Then
                                owner.backcolor = Color.FromName(CodeColor)
                                VarColChoro = True
                            End If
                        End If
                    Else
                        ' Only the control directly after a matching name is recoloured and
                        ' clicked, because VarColChoro is reset after every even control. If the
                        ' name already had this colour, nothing is changed.
                        If VarColChoro Then
                            'Affecter cette couleur aux variables suivantes dans la liste
                            owner.backcolor = Color.FromName(CodeColor)
                            owner.Performclick()
                            ' Only the first Panel2 button with the same colour name is clicked.
                            ' This Exit For leaves the inner loop only, so every matching pair in
                            ' Panel1 is still handled.
                            For Each BT In BoutonsPanel2
                                If BT.backcolor.name = CodeColor Then
                                    'Désélectionner le bouton de la couleur si elle existe dans la zone 2
                                    BT.performclick()
                                    VarColChoro = False
                                    Exit For
                                End If
                            Next
                        End If
                        VarColChoro = False
                    End If
                Next

                Exit Sub

            End If
        End If


    End Sub

    '-----------------------------------------------------------------------------------
    'SELECTIONNER TOUTES LES VARIABLES A TRACER EN COULEURS
    '-----------------------------------------------------------------------------------
    Private Sub SelectToutesVariablesCouleursMacro(ByRef Param As String,
                                                   ByRef kIterCartesCouleurs As Long,
                                                   ByRef ListeVarCouleurs As String,
                                                   ByRef NomVariableIterationCouleurs As String, ByRef YaCartesIteration As Boolean)

        'Déclarations
        Dim q As Long


        ' Param is uppercased before the comparison, so only an all-uppercase resource text can
        ' match.
        If UCase(Param) <> RechercheResource("T0613") Then Exit Sub

        ' A zero count marks the first call of the batch. The "§"-terminated list is built once,
        ' and later calls only consume it. If ListBox1 is empty, the count stays 0 and an empty
        ' list is rebuilt on each call.
        If kIterCartesCouleurs = 0 Then
            ListeVarCouleurs = ""
            kIterCartesCouleurs = Fform1.ListBox1.Items.Count

            For k = 0 To kIterCartesCouleurs - 1
                ListeVarCouleurs = ListeVarCouleurs & Fform1.ListBox1.Items(k).ToString() & "§"
            Next
        End If

        q = InStr(1, ListeVarCouleurs, "§")

        If q > 1 Then
            Param = Mid(ListeVarCouleurs, 1, q - 1)
            NomVariableIterationCouleurs = Param

            Fform1.Panel1.Controls.Clear()

            ' q + 1 < Len holds for every entry but the last. Example: "A§B§" gives Param "A" and
            ' leaves "B§". The next call gives "B" but leaves "B§" as it is and does not change
            ' YaCartesIteration, so each later call returns the last variable again.
            If q + 1 < Len(ListeVarCouleurs) Then
                ListeVarCouleurs = Mid(ListeVarCouleurs, q + 1)
                YaCartesIteration = True
            End If
        End If


    End Sub

    '-----------------------------------------------------------------------------------
    'NETTOYER LES CARACTERES UTILISES POUR LES INTERVALLES
    '-----------------------------------------------------------------------------------
    Private Sub NettoyerVarIntervalMacro(ByRef Texte As String)

        ' Going through "#" also turns any "#" already in the text into "_". Example:
        ' "pop.1992[a]" becomes "pop_1992(a)".
        Texte = Replace(Texte, ".", "#")
        Texte = Replace(Texte, "[", "(")
        Texte = Replace(Texte, "]", ")")
        Texte = Replace(Texte, "#", "_")

    End Sub

    '-----------------------------------------------------------------------------------
    'SELECTIONNER UN INTERVALLE DES VARIABLES A TRACER
    '-----------------------------------------------------------------------------------
    Private Sub SelectIntervalleVariableCouleursMacro(kPos As Long, ByRef Param As String,
                                                      ByRef kIterCartesCouleurs As Long,
                                                      ByRef ListeVarCouleurs As String,
                                                      ByRef NomVariableIterationCouleurs As String, ByRef YaCartesIteration As Boolean)

        'Ex :	? nommenaj trunc(1) [1992..1999]
        'REMPLACEMENT DES CARACTERES DE FORMATAGE
        '. par [ par ] par ( par _

        'Déclarations
        Dim VarInterDEB As String
        Dim VarInterFIN As String
        Dim kok As Boolean
        Dim kokFIN As Boolean
        Dim Temp As String


        'NB : les fonctions d'exploitation des variables si le nom de variable est incomplet accepte
        '2 à 3 caractères en début de variable.

        '----------------------------------------------------------
        'ONE VARIABLE A PLUSIEURS CARTES
        'Extraire le lot de variables à tracer
        '----------------------------------------------------------
        If kPos <= 0 Then Exit Sub

        'On suppose que la tranche de variables est du type : [80-89]
        If kPos > 2 And kPos + 1 < Len(Param) Then
            VarInterDEB = Mid(Param, 1, kPos - 1)
            Call NettoyerVarIntervalMacro(VarInterDEB)

            VarInterFIN = Mid(Param, kPos + 1)
            Call NettoyerVarIntervalMacro(VarInterFIN)

        Else
            MsgBox(RechercheResource("T0576") & vbCrLf & RechercheResource("T0182") & vbCrLf & vbCrLf &
                   RechercheResource("T0725") & vbCrLf &
                   RechercheResource("T0726") & vbCrLf & vbCrLf &
                   RechercheResource("T0570"), vbCritical, "Rennodex")
            End

        End If

        'Vérifier si la variable existe dans la liste des variables --> Cas du rapport
        kok = False : kOkFIN = False
        For k = 0 To Fform1.ListBox1.Items.Count - 1
            Temp = Fform1.ListBox1.Items(k).ToString()

            If Temp = VarInterDEB Then kok = True
            ' The end name only counts once the start name has been seen at or above it in the
            ' list, so a reversed range is rejected. The same name for both is accepted.
            If Temp = VarInterFIN And kok Then kOkFIN = True

        Next

        'S'il y a des variables valides faire le tri
        If kok And kOkFIN Then

            ' The count is zero only on the first call. Later calls skip the rebuild and keep
            ' consuming the list left by the previous call.
            If kIterCartesCouleurs = 0 Then
                ListeVarCouleurs = ""
                kok = False
                For k = 0 To Fform1.ListBox1.Items.Count - 1
                    Temp = Fform1.ListBox1.Items(k).ToString()

                    ' Collection starts at the item equal to the start name and stops after the
                    ' item equal to the end name, both included. Example: items A, B, C, D with
                    ' range B to C give "B§C§" and a count of 2.
                    If Temp = VarInterDEB Then kok = True

                    If kok = True Then
                        ListeVarCouleurs = ListeVarCouleurs & Fform1.ListBox1.Items(k).ToString() & "§"
                        'Variable incrément
                        kIterCartesCouleurs = kIterCartesCouleurs + 1
                    End If

                    If Temp = VarInterFIN Then kok = False
                Next

            Else
                'Passer cette instruction car le tri a déja été fait
            End If

        Else
            'Printer les messages d'erreur
            MsgBox(RechercheResource("T0576") & vbCrLf & vbCrLf &
                   RechercheResource("T0725") & vbCrLf &
                   RechercheResource("T0726") & vbCrLf & vbCrLf &
                   RechercheResource("T0570"), vbCritical, "Rennodex")
            End

        End If


        kPos = InStr(1, ListeVarCouleurs, "§")

        If kPos > 1 Then
            Param = Mid(ListeVarCouleurs, 1, kPos - 1)
            NomVariableIterationCouleurs = Param

            Fform1.Panel1.Controls.Clear()

            ' As with the full list, the last entry stays in ListeVarCouleurs and
            ' YaCartesIteration is left unchanged.
            If kPos + 1 < Len(ListeVarCouleurs) Then
                ListeVarCouleurs = Mid(ListeVarCouleurs, kPos + 1)
                YaCartesIteration = True
            End If
        End If

    End Sub

End Module
