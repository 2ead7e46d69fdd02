Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Math
Imports System.Drawing.Imaging

Partial Module TraceCarte

    '######################### 12c/ CHOROPLETHE: SQUELETTE
    Public Sub C12c_ChoroSqueletteTracer()
        ' Links are drawn with fgStylo; this brush is not used in this method.
        Dim fgPincteauBlanc As SolidBrush = New SolidBrush(Color.Red)
        Dim fgCodeIden As Int64
        Dim i As Int64
        Dim j As Int64
        Dim NumLigne As Int64
        Dim CodeIden1 As String
        Dim ComparClasse As Int64
        Dim NumCercleVois As Int64
        Dim BufferLien As String
        Dim fgPointDepart As PointF
        Dim fgPointArrivee As PointF
        Dim nVois As Int64
        Dim NumContigu As Int64
        Dim NumVois As Int64
        Dim BufferCoadCarto As String = ""
        Dim fnTypeNomTitre As String
        Dim CodeVormois As String
        Dim fnIdenCercle() As String
        Dim fnIdenLigne() As String
        Dim fnClasseStat() As Int64
        Dim Classes As Long
        Dim IdenCle As String

        Dim fgStylo As Pen = New Pen(Color.Black)
        Dim fgStyloPoint As Pen = New Pen(Color.Black)
        fgStylo.Width = 1

        'on dimensionne les variables
        fgCodeIden = UBound(CarteEnCercles)
        ReDim fnIdenCercle(fgCodeIden)
        ReDim fnClasseStat(fgCodeIden)
        For i = 1 To fgCodeIden
            fnIdenCercle(i) = CarteEnCercles(i).IdenCercle
            fnClasseStat(i) = CarteEnCercles(i).ClasseStatCouleur
        Next

        'on rempli le tableau avec les idens
        j = UBound(ListeVoisins)
        ReDim fnIdenLigne(j)
        For i = 1 To j
            fnIdenLigne(i) = ListeVoisins(i).VoisinageCentreIden
        Next

        'on balaye toutes les lignes pour récupérer les classes
        'et on tire des traits
        BufferCoadCarto = ""
        nVois = 0
        For i = 1 To fgCodeIden
            CodeIden1 = fnIdenCercle(i)

            '2019/ la valeur de la variable
            Classes = CarteEnCercles(i).ClasseStatCouleur
            IdenCle = CarteEnCercles(i).ValeurStatCouleur

            fgPointDepart = CarteEnCercles(i).CoordCercleEcran
            'on recherche avec l'algo la ligne indiquée par i
            NumVois = 0
            For NumLigne = 1 To j
                If fnIdenLigne(NumLigne) = CodeIden1 Then
                    NumVois = NumLigne
                    Exit For
                End If
            Next
            ' A circle with no row in ListeVoisins gets no links and is skipped.
            If NumVois = 0 Then Continue For
            'NumVois = ligne dans le fichier des voisinages qui correspond au cercle i
            'maintenant, on examine cette ligne pour voir les voisins
            For NumContigu = 1 To ListeVoisins(NumVois).VoisinageVoisinPosition(1, 0) 'nombre de contigus
                'pour chaque contigu, on cherche ses coordonnées et on trace la ligne
                NumCercleVois = 0
                CodeVormois = ListeVoisins(NumVois).VoisinageVoisinIden(1, NumContigu)
                ' Index 0 of fnIdenCercle is never filled and IndexOf returns -1 when the code
                ' is absent, so only a result above 0 is a real circle.
                NumCercleVois = Array.IndexOf(fnIdenCercle, CodeVormois)

                'on effectue le test de comparaison
                ComparClasse = 0
                Select Case TypeCarteEnCours
                    Case "Choro_VariableRapport"
                        If NumCercleVois > 0 Then
                            ComparClasse = Abs(fnClasseStat(NumCercleVois) - Classes)
                        Else
                            Continue For
                        End If

                        ' The width carries over to later links: 2 for the same class, 1 for
                        ' adjacent classes. A gap of two classes or more is never drawn or
                        ' recorded.
                        Select Case ComparClasse
                            Case 0
                                fgStylo.Width = 2
                            Case 1
                                fgStylo.Width = 1
                            Case Else
                                'cas le plus fréquent...
                        End Select
                        If ComparClasse < 2 Then
                            fgPointArrivee = CarteEnCercles(NumCercleVois).CoordCercleEcran
                            AffichageCarte.DrawLine(fgStylo, fgPointDepart, fgPointArrivee)
                            'on en profite pour écrire la ligne dans un BufferCoadCarto
                            If CodeIden1 < CodeVormois Then
                                ' Str puts a leading space before a non-negative number, so
                                ' the last field here is " 0" or " 1". The nominal branch
                                ' writes "1" with no space.
                                BufferLien = CodeIden1 & "§" & CodeVormois & "§" & Str(ComparClasse)
                            Else
                                BufferLien = CodeVormois & "§" & CodeIden1 & "§" & Str(ComparClasse)
                            End If
                            If InStr(1, "#" & BufferCoadCarto, "#" & BufferLien & "#") = 0 Then
                                nVois = nVois + 1
                                BufferCoadCarto = BufferCoadCarto & BufferLien & "#"
                            End If
                        End If

                    Case "Choro_VariableNominale"
                        If NumCercleVois > 0 Then
                            ' Nominal maps link neighbours whose colour values are the same
                            ' text. Every such link is recorded with level 1.
                            If CarteEnCercles(NumCercleVois).ValeurStatCouleur = IdenCle Then
                                fgPointArrivee = CarteEnCercles(NumCercleVois).CoordCercleEcran
                                AffichageCarte.DrawLine(fgStylo, fgPointDepart, fgPointArrivee)
                                'on en profite pour écrire la ligne dans un BufferCoadCarto
                                If CodeIden1 < CodeVormois Then
                                    BufferLien = CodeIden1 & "§" & CodeVormois & "§" & "1"
                                Else
                                    BufferLien = CodeVormois & "§" & CodeIden1 & "§" & "1"
                                End If
                                If InStr(1, "#" & BufferCoadCarto, "#" & BufferLien & "#") = 0 Then
                                    nVois = nVois + 1
                                    BufferCoadCarto = BufferCoadCarto & BufferLien & "#"
                                End If
                            End If
                        End If

                End Select
            Next
        Next

        'on prend le nom du calque cartographié
        'on ajoute la variable choroplethe
        'on ajoute le nombre de classes
        'si variable numérique, on ajoute la méthode de discrétisation

        fnTypeNomTitre = Fform1.ListBox1.SelectedItem

        Dim stMetNbClasses As String = ""
        Dim stVNN_EtVNR As String = ""

        stMetNbClasses = RechercheResource("R146")
        stVNN_EtVNR = RechercheResource("R237")

        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport"
                Select Case TypeDiscret
                    Case 1
                        fnTypeNomTitre = fnTypeNomTitre & " [Q6]&"
                    Case 2
                        fnTypeNomTitre = fnTypeNomTitre & " [=EF" & Str(Fform1.NumericUpDown1.Value) & " " & stMetNbClasses & "]&"
                    Case 3
                        fnTypeNomTitre = fnTypeNomTitre & " [St]&"
                    Case 4
                        fnTypeNomTitre = fnTypeNomTitre & " [Jenks" & Str(Fform1.NumericUpDown1.Value) & " " & stMetNbClasses & "]&"
                    Case 5
                        fnTypeNomTitre = fnTypeNomTitre & " [=AM" & Str(Fform1.NumericUpDown1.Value) & " " & stMetNbClasses & "]&"
                    Case 6
                        fnTypeNomTitre = fnTypeNomTitre & " [1,2,3..." & Str(Fform1.NumericUpDown1.Value) & " " & stMetNbClasses & "]&"
                End Select

            Case "Choro_VariableNominale"
                fnTypeNomTitre = fnTypeNomTitre & " [" & stVNN_EtVNR & "]&"
        End Select

        'création du codage
        ' spécifiant: la carto choro, la césure calque/metadata,
        ' identifiant de la variable choroplethe, la méthode de discrétisation, le nombre de classes,
        ' l'ajout des données #

        'boucle de test existence?
        Dim TestExistenceBouclage As Boolean
        TestExistenceBouclage = False
        ' The title (layer name plus method tag, ending in "&") is the key. If any stored
        ' record already begins with it, nothing is added, so redrawing the same map does not
        ' store it twice.
        For i = 1 To nCartesCoadjacencesChoro
            If InStr(1, CoadjacencesChoro(i), fnTypeNomTitre) = 1 Then
                TestExistenceBouclage = True
            End If
        Next

        If TestExistenceBouclage = False Then
            'on remplit pour le cumul avec les autres calques
            nCartesCoadjacencesChoro = nCartesCoadjacencesChoro + 1
            ReDim Preserve CoadjacencesChoro(nCartesCoadjacencesChoro)
            ' Record layout: title, count, "#", then each link followed by "#". For example
            ' "Communes [Q6]& 2#A§B§ 0#A§C§ 1#".
            CoadjacencesChoro(nCartesCoadjacencesChoro) = fnTypeNomTitre & Str(nVois) & "#" & BufferCoadCarto
        End If

        fgStylo.Dispose()
        fgStyloPoint.Dispose()
        fgPincteauBlanc.Dispose()

    End Sub

End Module
