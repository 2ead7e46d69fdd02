' Exports the current map as a KML document, optionally zipped into a KMZ, and can open it in the
' application registered for KML files. EnregistrerCarteKML dispatches on TypeCarteEnCours:
' choropleth maps go through C1aChoroRapportKML, circle maps through C3aCerclesKML, and the
' combined map through both. In the combined case C1aChoroRapportKML opens the shared
' StreamWriter, and C3aCerclesKML appends the circles and closes it. Each export writes the header
' and a balloon style, then folders of placemarks built from FondCoordGeo, CarteChoro and
' CarteEnCercles, then the closing tags. When YaGoogleEarthPro is set, the output goes to a fixed
' Temp.kml instead of a path the user picks.
Imports System.IO
Imports System.IO.Compression

''' <summary>
''' All procedures write through one StreamWriter, which is opened by the first writer and passed
''' down. The order is header, balloon style, folders and closing tags, and it must hold, or the
''' document is not well-formed.
''' </summary>
Module ENREGISTRER_CARTES_KML
    ''' <summary>
    ''' Entry point of the export. Map types not listed fall into the empty Case Else, so nothing is
    ''' written for them.
    ''' </summary>
    Public Sub EnregistrerCarteKML()

        Select Case TypeCarteEnCours
            Case "Choro_VariableRapport", "Choro_VariableNominale"
                C1aChoroRapportKML()
            Case "Cercles", "CerclesColores"
                C3aCerclesKML(Nothing)
            ' The combined map starts with the choropleth writer. That writer calls C3aCerclesKML
            ' itself, so the circles are not dispatched separately here.
            Case "Choro+Cercles"
                C1aChoroRapportKML()

            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Writes a choropleth map, optionally followed by the circles of the combined map. It ends by
    ''' restoring the main form and playing the completion sound.
    ''' </summary>
    Public Sub C1aChoroRapportKML()

        Dim NomFichier, CheminFichierKmz As String
        ' Passed ByRef as PositionCalque to TracerPolygonesKML, which stores the index of the
        ' layer it found.
        Dim FicImport As Long

        Dim MonDocumentDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

        ' In normal mode the user picks the file, and a cancelled dialog returns "", which ends
        ' the export before anything is created.
        If YaGoogleEarthPro = False Then
            NomFichier = NommerFichierKML()
            If NomFichier = "" Then Exit Sub
            Fform1.Text = RechercheResource("T0825")
        Else
            ' In display mode any earlier Temp.kml is removed first. The existence check made
            ' afterwards in AfficherCarteDansGoogleEarthPro therefore cannot find a file left by a
            ' previous run. A failed delete is ignored.
            Try
                System.IO.File.Delete(MonDocumentDirectory + "\Rennodex alias\Temp.kml")
            Catch
            End Try
        End If

        If YaGoogleEarthPro = True Then
            NomFichier = MonDocumentDirectory + "\Rennodex alias\Temp.kml"
        End If

        ' An empty CheminFichierKmz means no archive is built after writing.
        CheminFichierKmz = ""

        'on a le kmz, on traite le kml
        If Path.GetExtension(NomFichier) = ".kmz" Then
            ' For a .kmz choice the KML is first written to Temp.kml, then zipped into the chosen
            ' path and the temporary file is deleted. The comparison is exact, so only the
            ' lower-case extension takes this path.
            CheminFichierKmz = NomFichier
            NomFichier = MonDocumentDirectory + "\Rennodex alias\Temp.kml"
        End If

        ' Creates or overwrites the file. StreamWriter's default encoding is UTF-8, which matches
        ' the encoding declared in the header written next.
        FileStreamAI = New StreamWriter(NomFichier)

        EcrireOuvrirKML(FileStreamAI)
        ' Declares the shared style "style", whose balloon text pulls the ExtendedData values that
        ' EcrireValeursBulleChoroKML writes into each placemark.
        DecrireBalloonChoroKML(FileStreamAI)

        ' Writes the choropleth layer with filled, outlined and tessellated areas. If the layer is
        ' not found in FondCoordGeo, nothing is written and the document is left with only its
        ' header and style.
        TracerPolygonesKML(FileStreamAI, FicImport, True, True,
                            "CarteChoro", "", "")
        ' Dressing layers follow the map layer inside the same top-level Folder.
        TracerCalqueHabillageKML(FileStreamAI)

        ' In the combined map the still-open stream goes to C3aCerclesKML, which appends the
        ' circles, writes the closing tags and closes the file; the KMZ is then made here.
        If TypeCarteEnCours = "Choro+Cercles" Then
            C3aCerclesKML(FileStreamAI)
        Else
            ' Standalone choropleth: the closing tags must be written before Close, which flushes
            ' the buffered text to disk.
            EcrireFermerKML(FileStreamAI)
            FileStreamAI.Close()
        End If

        ' In display mode the path stays Temp.kml, so no archive is made here;
        ' AfficherCarteDansGoogleEarthPro does the zipping itself.
        If CheminFichierKmz <> "" Then
            ConvertKmlToKmz(NomFichier, CheminFichierKmz)
            Try
                System.IO.File.Delete(NomFichier)
            Catch
            End Try
        End If
        ' Restores the window title that was replaced while saving, and re-enables the main form.
        Fform1.Text = "Rennodex"
        Fform1.Enabled = True
        JouerSonKML()
        ' Lets pending window messages run so the form repaints before control returns.
        Application.DoEvents()

    End Sub


    ''' <summary>
    ''' Writes the circle map. When FileStreamAI is Nothing, this method opens its own file. In the
    ''' combined map it receives the open stream from C1aChoroRapportKML.
    ''' </summary>
    Public Sub C3aCerclesKML(ByVal FileStreamAI As StreamWriter)
        ' ----------------------------------
        ' Ecriture fichier KML des CERCLES 
        ' ----------------------------------

        Dim NomFichier, CheminFichierKmz As String
        Dim FicImport As Long

        ' Ouverture fichier KML
        Dim MonDocumentDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

        ' Combined map: the caller has already chosen the file and written the header, so naming
        ' and opening are skipped, and the stream passed in is used as is.
        If TypeCarteEnCours <> "Choro+Cercles" Then

            ' Same naming rules as in C1aChoroRapportKML: a dialog in normal mode, the fixed
            ' Temp.kml in display mode, and a temporary KML when a .kmz is chosen.
            If YaGoogleEarthPro = False Then
                NomFichier = NommerFichierKML()
                If NomFichier = "" Then Exit Sub
                Fform1.Text = RechercheResource("T0825")
            Else
                Try
                    System.IO.File.Delete(MonDocumentDirectory + "\Rennodex alias\Temp.kml")
                Catch

                End Try
            End If
            If YaGoogleEarthPro = True Then
                NomFichier = MonDocumentDirectory + "\Rennodex alias\Temp.kml"
            End If

            CheminFichierKmz = ""

            'on a le kmz, on traite le kml
            If Path.GetExtension(NomFichier) = ".kmz" Then
                CheminFichierKmz = NomFichier
                NomFichier = MonDocumentDirectory + "\Rennodex alias\Temp.kml"
            End If

            ' Assigning the ByVal parameter only replaces the local reference; the caller's
            ' variable is not changed.
            FileStreamAI = New StreamWriter(NomFichier)

            EcrireOuvrirKML(FileStreamAI)
        End If

        ' Adds a second style with the same id "style" after the choropleth one in the combined
        ' map, with rows for the circle-specific fields.
        DecrireBalloonCerclesKML(FileStreamAI)
        TracerCerclesKML(FileStreamAI, FicImport, True, True,
                        "CarteCercles", "", "")

        ' Closes the document for both the standalone and the combined map. After this, the caller
        ' must not write to the stream.
        EcrireFermerKML(FileStreamAI)
        FileStreamAI.Close()

        ' In the combined map CheminFichierKmz was never assigned here, and VB compares Nothing
        ' equal to "", so the KMZ step is left to C1aChoroRapportKML.
        If CheminFichierKmz <> "" Then
            ConvertKmlToKmz(NomFichier, CheminFichierKmz)
            Try
                System.IO.File.Delete(NomFichier)
            Catch

            End Try
        End If
        JouerSonKML()
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Writes every checked dressing layer of Panel4 whose name ends in ".S". Each control there is
    ''' read late-bound, so it must expose CheckState, Text and BackColor.
    ''' </summary>
    Private Sub TracerCalqueHabillageKML(ByVal FileStreamAI As StreamWriter)

        Dim RgbHabillage, Rouge, Vert, Bleu As String
        Dim NomCalqueHabillage, Couleur As String
        Dim ScaleLayer, PositionCalque As Long
        Dim Couleur3 As Color

        For Each ctrl In Fform1.Panel4.Controls
            If ctrl.checkstate = CheckState.Checked Then

                NomCalqueHabillage = ctrl.text

                Couleur3 = ctrl.backcolor
                Couleur = ""
                ' KML colours are aabbggrr hex. For example, R=255, G=128, B=0 gives "00", "80",
                ' "FF", and so "FF0080FF", which is opaque.
                Couleur = Couleur3.B.ToString + Couleur3.G.ToString + Couleur3.R.ToString

                Bleu = Hex(Couleur3.B)
                ' Hex drops leading zeros, so single digits are padded: 5 gives "5", which becomes
                ' "05".
                If Len(Bleu) = 1 Then Bleu = "0" + Bleu
                Vert = Hex(Couleur3.G)
                If Len(Vert) = 1 Then Vert = "0" + Vert
                Rouge = Hex(Couleur3.R)
                If Len(Rouge) = 1 Then Rouge = "0" + Rouge
                RgbHabillage = "FF" + Bleu + Vert + Rouge

                ' InStr gives the 1-based position of the first ".S". For "Routes.S" (8
                ' characters) it is 7, which equals 8-1, so the layer is drawn. Names without the
                ' suffix give 0 or another position and are skipped.
                ScaleLayer = InStr(1, NomCalqueHabillage, ".S", CompareMethod.Binary)
                Select Case TypeCarteEnCours

                    ' For choropleth maps TracerPolygonesKML looks up the layer position itself,
                    ' through its ByRef argument.
                    Case "Choro_VariableRapport", "Choro_VariableNominale"

                        If ScaleLayer = Len(NomCalqueHabillage) - 1 Then
                            TracerPolygonesKML(FileStreamAI, PositionCalque, True, True, "Habillage", NomCalqueHabillage, RgbHabillage)
                        End If

                    ' Circle maps, including the combined one, resolve the position first, and
                    ' TracerHabillageCerclesKML skips a layer whose position is 0.
                    Case "Cercles", "CerclesColores", "Choro+Cercles"

                        PositionCalque = RecherchePositionCalqueKML("Habillage", NomCalqueHabillage)
                        If ScaleLayer = Len(NomCalqueHabillage) - 1 Then
                            TracerHabillageCerclesKML(FileStreamAI, PositionCalque, NomCalqueHabillage, RgbHabillage)
                        End If
                End Select
            End If
        Next

    End Sub


    ''' <summary>
    ''' Fills the ByRef outputs from the first CarteChoro entry whose IdenChoro equals Iden. If
    ''' nothing matches, the outputs are left unchanged, which is why the caller resets them to ""
    ''' beforehand.
    ''' </summary>
    Private Sub RechercherCouleurChoroKML(ByVal Iden As String,
        ByRef CouleurSurface As String, ByRef CouleurContour As String, ByRef IdenCarteKML As String,
        ByRef NomKML As String, ByRef ValeurKML As String,
        ByRef ClasseKML As String, ByRef ModaliteKML As String)
        'recherche le Iden du polygone
        Dim i As Int64

        ' The search starts at 1, so entry 0 of CarteChoro is never considered.
        For i = 1 To UBound(CarteChoro)

            With CarteChoro(i)

                If .IdenChoro = Iden Then
                    ' Ok on a trouvé
                    'identifiant de la carte
                    IdenCarteKML = .IdenChoro
                    NomKML = .NomChoro
                    ' Rounded to 3 decimals. The missing-value marker -1E+99 stays unchanged and
                    ' prints as "-1E+99", the text the balloon writers look for.
                    ValeurKML = Math.Round(.ValeurStatChoro, 3).ToString
                    ClasseKML = .ClasseStatCouleur.ToString
                    ModaliteKML = .ValeurModalChoro
                    CouleurSurface = .CouleurChoroSurfacePost

                    CouleurSurface = CouleurHexaSVG(CouleurSurface)
                    ' Swaps the first and third character pairs of the six-character hex string,
                    ' so "A1B2C3" becomes "C3B2A1". This produces the blue-green-red order KML
                    ' expects, without alpha.
                    CouleurSurface = Mid(CouleurSurface, 5, 2) + Mid(CouleurSurface, 3, 2) + Mid(CouleurSurface, 1, 2)

                    CouleurContour = .CouleurChoroContourPost
                    CouleurContour = CouleurHexaSVG(CouleurContour)
                    CouleurContour = Mid(CouleurContour, 5, 2) + Mid(CouleurContour, 3, 2) + Mid(CouleurContour, 1, 2)
                    ' When CheckBox3 is unchecked the outline is "none", and TracerPolygonesKML
                    ' then writes the area without outline.
                    If Fform1.CheckBox3.Checked = True Then
                        CouleurContour = .CouleurChoroContourPost
                        CouleurContour = CouleurHexaSVG(CouleurContour)
                        CouleurContour = Mid(CouleurContour, 5, 2) + Mid(CouleurContour, 3, 2) + Mid(CouleurContour, 1, 2)
                    Else
                        CouleurContour = "none"
                    End If
                    Exit Sub
                End If
            End With
        Next

    End Sub

    ''' <summary>
    ''' Returns the 1-based index in FondCoordGeo of the layer that FonctionCalque designates, or 0
    ''' if there is none. The match ignores case and the first hit wins.
    ''' </summary>
    Private Function RecherchePositionCalqueKML(ByVal FonctionCalque As String, NomCalqueHabillage As String) As Long

        Dim NomCalque As String
        NomCalque = ""
        ' "CarteChoro" and the circle functions take the layer name from FondAI. "Habillage" uses
        ' the name passed in. Any other value keeps NomCalque as "".
        Select Case FonctionCalque

            Case "CarteChoro"
                NomCalque = FondAI(CalqueCarteSurface).NomCalqueAI
            Case "Habillage"
                NomCalque = NomCalqueHabillage
            Case "CarteCercles", "CarteCerclesColores"
                NomCalque = FondAI(CalqueCarteCercle).NomCalqueAI
        End Select

        Dim j As Int64
        j = 0

        For i As Int64 = 1 To UBound(FondCoordGeo)
            If UCase(NomCalque) = UCase(FondCoordGeo(i).NomCalque) Then
                j = i
                Exit For
            End If
        Next

        RecherchePositionCalqueKML = j

    End Function

    ''' <summary>
    ''' Writes the XML declaration, the root kml element with its document name, and opens the
    ''' top-level Folder. EcrireFermerKML must be called later to close both.
    ''' </summary>
    Private Sub EcrireOuvrirKML(FileStreamAI As StreamWriter)

        Dim chaineKML As String
        'Ouverture fichier kml
        chaineKML = "<?xml version=" + Chr(34) + "1.0" + Chr(34) + " encoding=" + Chr(34) + "UTF-8" + Chr(34) + "?>"
        ' The 2.2 namespace makes BalloonStyle, ExtendedData and the $[...] substitutions
        ' available to the viewer.
        chaineKML = chaineKML + vbCrLf + "<kml xmlns = " + Chr(34) + "http://earth.google.com/kml/2.2" + Chr(34) + " >"
        chaineKML = chaineKML + vbCrLf + "<name>Rennodex</name>"
        chaineKML = chaineKML + vbCrLf + "<Folder>" + vbCrLf
        FileStreamAI.Write(chaineKML)

    End Sub


    ''' <summary>
    ''' Closes the top-level Folder and the kml root opened by EcrireOuvrirKML; every folder written
    ''' in between must already be closed.
    ''' </summary>
    Private Sub EcrireFermerKML(FileStreamAI As StreamWriter)

        ' Fermer fichier kml
        Dim chaineKML As String
        chaineKML = "</Folder>"
        chaineKML = chaineKML + vbCrLf + "</kml>"
        FileStreamAI.Write(chaineKML)

    End Sub

    ''' <summary>
    ''' Defines the balloon template shared by all choropleth placemarks. Each $[name] is replaced
    ''' by the viewer with the Data element of the same name. The resource strings used here must
    ''' therefore be the same as those used as Data names in EcrireValeursBulleChoroKML.
    ''' </summary>
    Private Sub DecrireBalloonChoroKML(FileStreamAI As StreamWriter)
        Dim ChaineKML As String

        ChaineKML = "    <Style id=" + Chr(34) + "style" + Chr(34) + ">"
        ChaineKML = ChaineKML + vbCrLf + "      <BalloonStyle>"
        ChaineKML = ChaineKML + vbCrLf + "      <bgColor>fff9f5e3</bgColor>"
        ChaineKML = ChaineKML + vbCrLf + "        <text>"
        ChaineKML = ChaineKML + vbCrLf + "          <![CDATA["
        ChaineKML = ChaineKML + vbCrLf + "          <div style=" + Chr(34) + "max-height:150px" + Chr(34) + ">"
        ChaineKML = ChaineKML + vbCrLf + "          <font size=" + Chr(34) + "2" + Chr(34) + "</font>"
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + "><b>$[" + RechercheResource("T0833") + "]</b></font>"
        ChaineKML = ChaineKML + vbCrLf + "          <br/>"
        ' The resource text appears twice: once as the visible label and once inside $[...] as the
        ' key of the Data element.
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">" + RechercheResource("T0832") + " : $[" + RechercheResource("T0832") + "]</font><br/>"
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">" + RechercheResource("T0043") + " : <b>$[" + RechercheResource("T0043") + "]</b></font><br/>"

        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">" + RechercheResource("T0827") + " : <b>$[" + RechercheResource("T0827") + "]</b></font><br/>"
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">" + RechercheResource("T0826") + " : <b>$[" + RechercheResource("T0826") + "]</b></font><br/>"
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">" + RechercheResource("T0828") + " : <b>$[" + RechercheResource("T0828") + "]</b></font><br/>"
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">" + RechercheResource("T0829") + " : <b>$[" + RechercheResource("T0829") + "]</b></font><br/>"
        ' URL is a literal key here and in the value writers, so it does not depend on the
        ' resource language.
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">URL" + " : <b>$[URL]</b></font><br/>"
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">" + RechercheResource("T0830") + " : <b>$[" + RechercheResource("T0830") + "]</b></font><br/>"
        ChaineKML = ChaineKML + vbCrLf + "            ]]>"
        ChaineKML = ChaineKML + vbCrLf + "        </text>"
        ChaineKML = ChaineKML + vbCrLf + "      </BalloonStyle>"
        ChaineKML = ChaineKML + vbCrLf + "    </Style>" + vbCrLf

        FileStreamAI.Write(ChaineKML)

    End Sub

    ''' <summary>
    ''' Balloon template for circle placemarks. It uses the same layout as the choropleth one, but
    ''' two rows use T1118 and T1117, matching the keys written by EcrireValeursBulleCerclesKML.
    ''' </summary>
    Private Sub DecrireBalloonCerclesKML(FileStreamAI As StreamWriter)

        ' Rédaction Balloon pour POIs
        Dim ChaineKML As String

        ChaineKML = "    <Style id=" + Chr(34) + "style" + Chr(34) + ">"
        ChaineKML = ChaineKML + vbCrLf + "      <BalloonStyle>"
        ChaineKML = ChaineKML + vbCrLf + "      <bgColor>fff9f5e3</bgColor>"
        ChaineKML = ChaineKML + vbCrLf + "        <text>"
        ChaineKML = ChaineKML + vbCrLf + "          <![CDATA["
        ChaineKML = ChaineKML + vbCrLf + "          <div style=" + Chr(34) + "max-height:150px" + Chr(34) + ">"
        ChaineKML = ChaineKML + vbCrLf + "          <font size=" + Chr(34) + "2" + Chr(34) + "</font>"
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + "><b>$[" + RechercheResource("T0833") + "]</b></font>"
        ChaineKML = ChaineKML + vbCrLf + "          <br/>"
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">" + RechercheResource("T0832") + " : $[" + RechercheResource("T0832") + "]</font><br/>"
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">" + RechercheResource("T0043") + " : <b>$[" + RechercheResource("T0043") + "]</b></font><br/>"

        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">" + RechercheResource("T1118") + " : <b>$[" + RechercheResource("T1118") + "]</b></font><br/>"
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">" + RechercheResource("T0826") + " : <b>$[" + RechercheResource("T0826") + "]</b></font><br/>"
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">" + RechercheResource("T1117") + " : <b>$[" + RechercheResource("T1117") + "]</b></font><br/>"
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">" + RechercheResource("T0829") + " : <b>$[" + RechercheResource("T0829") + "]</b></font><br/>"
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">URL" + " : <b>$[URL]</b></font><br/>"
        ChaineKML = ChaineKML + vbCrLf + "          <font face=" + Chr(34) + "Arial" + Chr(34) + ">" + RechercheResource("T0830") + " : <b>$[" + RechercheResource("T0830") + "]</b></font><br/>"
        ChaineKML = ChaineKML + vbCrLf + "            ]]>"
        ChaineKML = ChaineKML + vbCrLf + "        </text>"
        ChaineKML = ChaineKML + vbCrLf + "      </BalloonStyle>"
        ChaineKML = ChaineKML + vbCrLf + "    </Style>" + vbCrLf

        FileStreamAI.Write(ChaineKML)

    End Sub

    ''' <summary>
    ''' Writes the styleUrl and the ExtendedData block of one choropleth placemark. Each Data name
    ''' must match a $[...] key in DecrireBalloonChoroKML.
    ''' </summary>
    Private Sub EcrireValeursBulleChoroKML(FileStreamAI As StreamWriter, IdenCarteKML As String, NomKML As String, ValeurKML As String, ClasseKML As String, ModaliteKML As String)

        'Style des étiquettes
        Dim ChaineKML As String

        If ValeurKML = "-1E+99" Then
            ValeurKML = RechercheResource("T0831") ' N.D.
        End If

        ChaineKML = "      <styleUrl>#style</styleUrl>"
        ChaineKML = ChaineKML + vbCrLf + "      <ExtendedData>"
        ' Requires an item selected in ListBox1, since SelectedItem.ToString is called on it
        ' directly. Free text is passed through SecurityElement.Escape so characters such as & and
        ' < do not break the XML.
        ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0833") + Chr(34) + ">" + System.Security.SecurityElement.Escape(Fform1.ListBox1.SelectedItem.ToString) + "</Data>"
        ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0832") + Chr(34) + ">" + System.Security.SecurityElement.Escape(IdenCarteKML) + "</Data>"
        ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0043") + Chr(34) + ">" + System.Security.SecurityElement.Escape(NomKML) + "</Data>"

        ' Nominal variables show only the category, and the value and class rows are written
        ' empty. Quantitative variables show the value and class, and the category row is empty.
        If TypeStat(NumVarSelectCouleur) = "TypeNominal" Then
            ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0827") + Chr(34) + "></Data>"
            ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0826") + Chr(34) + "></Data>"
            ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0828") + Chr(34) + ">" + System.Security.SecurityElement.Escape(ModaliteKML) + "</Data>"
        Else
            ' Variable quantitative
            ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0827") + Chr(34) + ">" + ValeurKML + "</Data>"

            ' A class number above 0 is shown with its bounds from Born. For example, ClasseKML
            ' "3" with Born(2)=10.5 and Born(3)=20 gives "3 (10.5 - 20)". Class 0, or text that
            ' Val reads as 0, leaves the row empty.
            If Val(ClasseKML) > 0 Then
                ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0826") + Chr(34) + ">" + ClasseKML + " (" + Math.Round(Born(Val(ClasseKML) - 1), 3).ToString + " - " + Math.Round(Born(Val(ClasseKML)), 3).ToString + ")</Data>"
            Else
                ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0826") + Chr(34) + "></Data>"
            End If
            ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0828") + Chr(34) + "></Data>"
        End If
        ' Keeps the text before the first space of the current date and time, which is the date
        ' part in the current culture, and replaces slashes with dots. Without a space the row is
        ' left empty.
        Dim Laportion As String = Date.Now.ToString
        Dim pos As Int64 = InStr(1, Laportion, " ")
        If pos > 0 Then
            Laportion = Mid(Laportion, 1, pos - 1)
        Else
            Laportion = ""
        End If
        Laportion = Replace(Laportion, "/", ".")
        ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0829") + Chr(34) + "> Rennodex V.2026.A</Data>"
        ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + "URL" + Chr(34) + ">" + "https://mapsoft.example" + "</Data>"
        ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0830") + Chr(34) + ">" + Laportion + "</Data>"
        ChaineKML = ChaineKML + vbCrLf + "      </ExtendedData>" + vbCrLf
        FileStreamAI.Write(ChaineKML)

    End Sub


    ''' <summary>
    ''' Shows a save dialog offering .kml and .kmz, opening on the desktop with a default name from
    ''' NomFichierEnregistrer. Returns the chosen path, or "" if the dialog is cancelled.
    ''' </summary>
    Private Function NommerFichierKML() As String

        NommerFichierKML = ""

        Dim Vform, Vtitre2 As String
        ' ----------------------------------
        ' Demande nom du fichier Kml
        '------------------------------------
        Vform = "Keyhole Markup Language (*.kml)|*.kml|Zipped Keyhole Markup Language (*.kmz)|*.kmz"

        Vtitre2 = RechercheResource("T0284") 'enregistrer la carte sous
        RechercheResource("T0101") ' Enregistrer
        Dim FichierSave As SaveFileDialog = New SaveFileDialog()
        FichierSave.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        FichierSave.FileName = NomFichierEnregistrer()
        FichierSave.Filter = Vform
        FichierSave.Title = Vtitre2
        If (FichierSave.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            NommerFichierKML = FichierSave.FileName
        Else
            NommerFichierKML = ""
        End If


        ' Lets the form repaint the area that the closed dialog covered before writing starts.
        Application.DoEvents()

    End Function

    ''' <summary>
    ''' Plays the completion sound from the Sons folder under the start folder, if the file exists.
    ''' Background mode returns immediately without waiting for playback.
    ''' </summary>
    Private Sub JouerSonKML()

        Dim Chemin As String = DossierDemarrageRennodex + "\Sons\Oiseaux.wav"

        If File.Exists(Chemin) Then My.Computer.Audio.Play(Chemin, AudioPlayMode.Background)


    End Sub

    ''' <summary>
    ''' Writes the styleUrl and ExtendedData of one circle placemark. The keys must match
    ''' DecrireBalloonCerclesKML. Unlike the choropleth writer, it always fills the value, class and
    ''' category rows.
    ''' </summary>
    Private Sub EcrireValeursBulleCerclesKML(FileStreamAI As StreamWriter,
                                             IdenCarteKML As String, NomKML As String,
                                             ValeurKML As String, ClasseKML As String,
                                             ModaliteKML As String)

        ' Ecriture des données dans fichier Kml pour bulles 
        Dim ChaineKML As String

        If ValeurKML = "-1E+99" Then
            ValeurKML = RechercheResource("T0831") ' N.D.
        End If

        ChaineKML = "      <styleUrl>#style</styleUrl>"
        ChaineKML = ChaineKML + vbCrLf + "      <ExtendedData>"
        ' Takes the title from ListBox4, so an item must be selected there.
        ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0833") + Chr(34) + ">" + System.Security.SecurityElement.Escape(Fform1.ListBox4.SelectedItem.ToString) + "</Data>"
        ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0832") + Chr(34) + ">" + System.Security.SecurityElement.Escape(IdenCarteKML) + "</Data>"
        ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0043") + Chr(34) + ">" + System.Security.SecurityElement.Escape(NomKML) + "</Data>"

        ' The value is written without escaping, because TracerCerclesKML passes the number
        ' already rounded to 3 decimals.
        ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T1118") + Chr(34) + ">" + ValeurKML + "</Data>"

        If Val(ClasseKML) > 0 Then
            ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0826") + Chr(34) + ">" + ClasseKML + " (" + Math.Round(Born(Val(ClasseKML) - 1), 3).ToString + " - " + Math.Round(Born(Val(ClasseKML)), 3).ToString + ")</Data>"
        Else
            ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0826") + Chr(34) + "></Data>"
        End If
        ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T1117") + Chr(34) + ">" + System.Security.SecurityElement.Escape(ModaliteKML) + "</Data>"
        Dim Laportion As String = Date.Now.ToString
        Dim pos As Int64 = InStr(1, Laportion, " ")
        If pos > 0 Then
            Laportion = Mid(Laportion, 1, pos - 1)
        Else
            Laportion = ""
        End If
        Laportion = Replace(Laportion, "/", ".")

        ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0829") + Chr(34) + "> Rennodex V.2026.A</Data>"
        ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + "URL" + Chr(34) + ">" + "https://mapsoft.example" + "</Data>"
        ChaineKML = ChaineKML + vbCrLf + "           <Data name = " + Chr(34) + RechercheResource("T0830") + Chr(34) + ">" + Laportion + "</Data>"
        ChaineKML = ChaineKML + vbCrLf + "      </ExtendedData>" + vbCrLf
        FileStreamAI.Write(ChaineKML)

    End Sub

    ''' <summary>
    ''' Scans Panel4 in order. Because each checked control overwrites the outputs, the result
    ''' describes the last checked one. PositionCalque is its 1-based index in the panel, or 0 if
    ''' none is checked, in which case the name and colour are left untouched.
    ''' </summary>
    Private Sub RechercherCalquesHabillageCerclesKML(ByRef NomCalqueHabillage As String, ByRef CouleurHabillage As String, ByRef PositionCalque As Long)

        ' Recherche nom et couleur et position des calques d'habillage à tracer
        Dim i As Int64, Couleur As String
        Dim Bleu, Vert, Rouge As String
        Dim Couleur3 As Color
        i = 0
        PositionCalque = 0

        For Each ctrl In Fform1.Panel4.Controls

            i += 1

            If ctrl.checkstate = CheckState.Checked Then
                PositionCalque = i
                NomCalqueHabillage = ctrl.text

                Couleur3 = ctrl.backcolor
                Couleur = ""
                Couleur = Couleur3.B.ToString + Couleur3.G.ToString + Couleur3.R.ToString

                Bleu = Hex(Couleur3.B)
                If Len(Bleu) = 1 Then Bleu = "0" + Bleu
                Vert = Hex(Couleur3.G)
                If Len(Vert) = 1 Then Vert = "0" + Vert
                Rouge = Hex(Couleur3.R)
                If Len(Rouge) = 1 Then Rouge = "0" + Rouge
                ' Same aabbggrr build as in TracerCalqueHabillageKML: opaque alpha, then blue,
                ' green and red as two hex digits each.
                CouleurHabillage = "FF" + Bleu + Vert + Rouge

            End If

        Next

    End Sub

    ''' <summary>
    ''' Maps an absolute latitude in degrees to the factor by which TracerCerclesKML divides the
    ''' east-west radius. Ranges share their endpoints, and Select Case takes the first matching
    ''' one, so 7 falls in "5 To 7" and returns 1. A latitude of 48.3 returns 0.63. Values below 0,
    ''' above 90, or NaN return 0.1.
    ''' </summary>
    Private Function CalculerCorrectionLatitude(ByVal Latitude As Double) As Double
        Select Case Latitude
            Case 0 To 1 : Return 1
            Case 1 To 3 : Return 1
            Case 3 To 5 : Return 1
            Case 5 To 7 : Return 1
            Case 7 To 9 : Return 0.99
            Case 9 To 11 : Return 0.97
            Case 11 To 13 : Return 0.95
            Case 13 To 15 : Return 0.93
            Case 15 To 17 : Return 0.91
            Case 17 To 19 : Return 0.89
            Case 19 To 21 : Return 0.87
            Case 21 To 23 : Return 0.85
            Case 23 To 25 : Return 0.83
            Case 25 To 27 : Return 0.81
            Case 27 To 29 : Return 0.83
            Case 29 To 31 : Return 0.81
            Case 31 To 33 : Return 0.79
            Case 33 To 35 : Return 0.77
            Case 35 To 37 : Return 0.75
            Case 37 To 39 : Return 0.73
            Case 39 To 41 : Return 0.71
            Case 41 To 43 : Return 0.69
            Case 43 To 45 : Return 0.67
            Case 45 To 47 : Return 0.65
            Case 47 To 49 : Return 0.63
            Case 49 To 51 : Return 0.61
            Case 51 To 53 : Return 0.59
            Case 53 To 55 : Return 0.57
            Case 55 To 57 : Return 0.55
            Case 57 To 59 : Return 0.53
            Case 59 To 61 : Return 0.51
            Case 61 To 63 : Return 0.49
            Case 63 To 65 : Return 0.47
            Case 65 To 67 : Return 0.45
            Case 67 To 69 : Return 0.43
            Case 69 To 71 : Return 0.41
            Case 71 To 73 : Return 0.39
            Case 73 To 75 : Return 0.37
            Case 75 To 77 : Return 0.35
            Case 77 To 79 : Return 0.33
            Case 79 To 81 : Return 0.31
            Case 81 To 83 : Return 0.29
            Case 83 To 85 : Return 0.27
            Case 85 To 87 : Return 0.25
            Case 87 To 89 : Return 0.23
            Case 89 To 90 : Return 0.21
            Case Else : Return 0.1
        End Select
    End Function

    ''' <summary>
    ''' Exports the map to Temp.kml, zips it into Temp.kmz and starts the program registered to open
    ''' KML files with it. The registry is used to find that program.
    ''' </summary>
    Public Sub AfficherCarteDansGoogleEarthPro()

        ' Ouvre Google Earth Pro
        Dim pathGEPro, path, pathkmz As String
        pathGEPro = ""
        ' GetValue returns Nothing when the key is missing, and VB compares Nothing equal to "",
        ' so both lookups are needed. The KMZ file class is tried only if the KML one is absent.
        pathGEPro = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\GoogleEarth.kmlfile\shell\open\command\", "", Nothing)

        If pathGEPro = "" Then
            pathGEPro = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\GoogleEarth.kmzfile\shell\open\command\", "", Nothing)
        End If

        ' With no registered viewer, the menu entry is disabled and the flag is cleared, so later
        ' exports use the save dialog.
        If pathGEPro = "" Then
            MsgBox(RechercheResource("T1120") +
                            vbCrLf + vbCrLf + RechercheResource("T1121") + vbCrLf +
                            "https://maps.google.com/intl/fr/earth/download/gep/agree.html", MsgBoxStyle.Exclamation, "Rennodex")
            Fform1.ToolStripMenuItem31.Enabled = False
            YaGoogleEarthPro = False
            Application.DoEvents()
            Exit Sub
        End If

        Try
            ' Setting the flag before exporting makes both writers use the fixed Temp.kml path
            ' without a dialog.
            YaGoogleEarthPro = True
            ' With YaGoogleEarthPro set, the export skips the save dialog and writes Temp.kml to
            ' the Rennodex alias folder.
            EnregistrerCarteKML()

            Dim MonDocumentDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            path = MonDocumentDirectory + "\Rennodex alias\Temp.kml"

            'Verify file existence
            If Not IO.File.Exists(path) Then
                MsgBox(RechercheResource("T1028") +
                vbCrLf + vbCrLf + path + vbCrLf + vbCrLf + RechercheResource("T1029"), MsgBoxStyle.Critical, "Rennodex")
                ' A missing file means the export wrote nothing, for example for a map type that
                ' EnregistrerCarteKML does not handle.
                YaGoogleEarthPro = False
                Application.DoEvents()
                Exit Sub
            End If

            ' The KML is always packed into Temp.kmz, which ConvertKmlToKmz replaces if it is
            ' already there.
            pathkmz = MonDocumentDirectory + "\Rennodex alias\Temp.kmz"

            ' Convertir kml to kmz
            ConvertKmlToKmz(MonDocumentDirectory + "\Rennodex alias\Temp.kml", pathkmz)
            Try
                System.IO.File.Delete(MonDocumentDirectory + "\Rennodex alias\Temp.kml")
            Catch
            End Try


            'Ouvrir kmz dans GEPro
            Dim fich As String = """" + pathkmz + """"
            ' The quotes keep a path containing spaces as a single argument. Any exception from
            ' Process.Start is caught below and shown to the user.
            System.Diagnostics.Process.Start(pathGEPro, fich)
        Catch ex As Exception
            ' Gestion des erreurs lorsque la commande "start" échoue
            MsgBox(RechercheResource("T1122") +
                           vbCrLf + vbCrLf + RechercheResource("T1106") + vbCrLf + ex.Message, MsgBoxStyle.Exclamation, "Rennodex")
        End Try
        ' The flag is reset, after a failure too, so that later exports ask for a file name again.
        YaGoogleEarthPro = False


        ' Lets the message queue run after the viewer has been started or an error has been shown.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Writes the areas of one layer in geographic coordinates (FondCoordGeo) as KML placemarks.
    ''' "CarteChoro" writes the choropleth areas filled with their colour and with their balloon
    ''' data, "Habillage" the outlines of a dressing layer in the colour RgbHabillage (KML
    ''' aabbggrr), as the AI export strokes them. Tessellate drapes the areas over the relief.
    ''' PositionCalque returns the layer's index in FondCoordGeo, 0 when the layer is not in it.
    ''' </summary>
    Public Sub TracerPolygonesKML(ByVal FileStreamAI As StreamWriter, ByRef PositionCalque As Long,
                                  ByVal Tessellate As Boolean, ByVal TracerContours As Boolean,
                                  ByVal FonctionCalque As String, ByVal NomCalqueHabillage As String,
                                  ByVal RgbHabillage As String)

        Dim CouleurSurface, CouleurContour, IdenCarteKML, NomKML, ValeurKML, ClasseKML, ModaliteKML As String
        Dim NomDossier As String

        ' The ByRef position is set even when the method exits early, so callers can see that the
        ' layer was not found (0).
        PositionCalque = RecherchePositionCalqueKML(FonctionCalque, NomCalqueHabillage)
        If PositionCalque = 0 Then Exit Sub

        NomDossier = FondCoordGeo(PositionCalque).NomCalque
        ' Each layer gets its own Folder named after the layer, nested in the top-level Folder of
        ' EcrireOuvrirKML.
        FileStreamAI.Write("<Folder>" + vbCrLf + "  <name>" + System.Security.SecurityElement.Escape(NomDossier) + "</name>" + vbCrLf)

        For p As Long = 1 To FondCoordGeo(PositionCalque).nPolygones
            With FondCoordGeo(PositionCalque).FondPolygone(p)
                If FonctionCalque = "CarteChoro" Then
                    ' Reset for each area, because RechercherCouleurChoroKML leaves its outputs
                    ' unchanged when the area has no CarteChoro entry.
                    CouleurSurface = "" : CouleurContour = "" : IdenCarteKML = "" : NomKML = ""
                    ValeurKML = "" : ClasseKML = "" : ModaliteKML = ""
                    RechercherCouleurChoroKML(.Iden, CouleurSurface, CouleurContour, IdenCarteKML, NomKML, ValeurKML, ClasseKML, ModaliteKML)
                    ' An area that is not on the map has no entry in CarteChoro.
                    If IdenCarteKML = "" Then Continue For
                    FileStreamAI.Write("  <Placemark>" + vbCrLf + "      <name>" + System.Security.SecurityElement.Escape(NomKML) + "</name>" + vbCrLf)
                    EcrireValeursBulleChoroKML(FileStreamAI, IdenCarteKML, NomKML, ValeurKML, ClasseKML, ModaliteKML)
                    ' "none" means the areas are drawn without outline.
                    If CouleurContour = "none" Then
                        ' The black outline colour is written only to give a valid value; the
                        ' outline flag False keeps it from being drawn.
                        EcrireStylePolygoneKML(FileStreamAI, TransparenceKMLSurface() + CouleurSurface, "FF000000", True, False)
                    Else
                        EcrireStylePolygoneKML(FileStreamAI, TransparenceKMLSurface() + CouleurSurface, "FF" + CouleurContour, True, TracerContours)
                    End If
                Else
                    ' Dressing areas use the polygon Iden as their name and carry no balloon data.
                    ' Fill is off, so only the outline is drawn.
                    FileStreamAI.Write("  <Placemark>" + vbCrLf + "      <name>" + System.Security.SecurityElement.Escape(.Iden) + "</name>" + vbCrLf)
                    EcrireStylePolygoneKML(FileStreamAI, RgbHabillage, RgbHabillage, False, TracerContours)
                End If
                ' Polygon coordinates are read from index 1 to nPointsPoly of Coord.
                EcrirePolygoneKML(FileStreamAI, .Coord, .nPointsPoly, Tessellate)
                FileStreamAI.Write("  </Placemark>" + vbCrLf)
            End With
        Next

        FileStreamAI.Write("</Folder>" + vbCrLf)

    End Sub

    ''' <summary>
    ''' Writes the areas of a dressing layer under a circle map: outlines only, in the colour
    ''' RgbHabillage, so that the circles stay visible.
    ''' </summary>
    Public Sub TracerHabillageCerclesKML(ByVal FileStreamAI As StreamWriter, ByVal PositionCalque As Long,
                                         ByVal NomCalqueHabillage As String, ByVal RgbHabillage As String)

        ' Position 0 means RecherchePositionCalqueKML found no such layer, so nothing is written.
        If PositionCalque = 0 Then Exit Sub
        TracerPolygonesKML(FileStreamAI, PositionCalque, True, True, "Habillage", NomCalqueHabillage, RgbHabillage)

    End Sub

    ''' <summary>
    ''' Writes the circles of CarteEnCercles as round polygons with their balloon data. The centre
    ''' of each circle is the mean of its unit's points in FondCoordGeo; its radius goes from map
    ''' units to degrees by the ratio of the latitude span of FondCoordGeo to the Y span of all
    ''' layers, and is widened east-west by CalculerCorrectionLatitude.
    ''' </summary>
    Public Sub TracerCerclesKML(ByVal FileStreamAI As StreamWriter, ByRef PositionCalque As Long,
                                ByVal Tessellate As Boolean, ByVal TracerContours As Boolean,
                                ByVal FonctionCalque As String, ByVal NomCalqueHabillage As String,
                                ByVal RgbHabillage As String)

        ' Each circle is approximated by a 36-sided polygon. Contour is dimensioned 0 to 36, and
        ' only indices 1 to 36 are filled, because EcrirePolygoneKML reads from 1.
        Const nCotes As Integer = 36
        ' The extreme starting values let the first point found set both bounds. If no point
        ' exists they stay crossed, and the scale below stays 0.
        Dim LatMin As Double = 1.0E+99, LatMax As Double = -1.0E+99
        Dim DegresParUnite, Lon0, Lat0, Rayon, Correction As Double
        Dim CouleurSurface, CouleurContour, ValeurKML As String
        Dim Contour(nCotes) As PointF

        PositionCalque = RecherchePositionCalqueKML(FonctionCalque, NomCalqueHabillage)
        If PositionCalque = 0 Then Exit Sub

        ' Latitude span of the geographic layers, against the Y span of the map.
        For c As Long = 1 To UBound(FondCoordGeo)
            For p As Long = 1 To FondCoordGeo(c).nPolygones
                With FondCoordGeo(c).FondPolygone(p)
                    For k As Long = 1 To .nPointsPoly
                        LatMin = Math.Min(LatMin, .Coord(k).Y)
                        LatMax = Math.Max(LatMax, .Coord(k).Y)
                    Next
                End With
            Next
        Next
        DegresParUnite = 0
        ' Degrees per map unit. For example, 10 degrees of latitude over a Y span of 500 units
        ' gives 0.02, so a radius of 25 units becomes 0.5 degrees. If either span is zero, the
        ' scale is 0 and every circle shrinks to its centre.
        If YmaxTousCalques > YminTousCalques And LatMax > LatMin Then DegresParUnite = (LatMax - LatMin) / (YmaxTousCalques - YminTousCalques)

        FileStreamAI.Write("<Folder>" + vbCrLf + "  <name>" + System.Security.SecurityElement.Escape(FondCoordGeo(PositionCalque).NomCalque) + "</name>" + vbCrLf)

        ' Circles are matched to areas by Iden, and only the first area with that Iden is used.
        For i As Long = 1 To UBound(CarteEnCercles)
            With CarteEnCercles(i)
                ' Centre of the unit in geographic coordinates.
                Dim Trouve As Boolean = False
                For p As Long = 1 To FondCoordGeo(PositionCalque).nPolygones
                    If FondCoordGeo(PositionCalque).FondPolygone(p).Iden = .IdenCercle Then
                        Dim Poly As Polygone = FondCoordGeo(PositionCalque).FondPolygone(p)
                        ' An area without points leaves Trouve False, so its circle is skipped
                        ' rather than divided by zero.
                        If Poly.nPointsPoly < 1 Then Exit For
                        Lon0 = 0 : Lat0 = 0
                        For k As Long = 1 To Poly.nPointsPoly
                            Lon0 += Poly.Coord(k).X
                            Lat0 += Poly.Coord(k).Y
                        Next
                        Lon0 /= Poly.nPointsPoly
                        Lat0 /= Poly.nPointsPoly
                        Trouve = True
                        Exit For
                    End If
                Next
                ' Circles whose unit has no area in the layer are not written.
                If Not Trouve Then Continue For

                Rayon = .RayonCercleAI * DegresParUnite
                ' The absolute value lets southern latitudes use the same table.
                Correction = CalculerCorrectionLatitude(Math.Abs(Lat0))
                For k As Integer = 0 To nCotes - 1
                    ' Point k lies at the angle k·10°. k=0 gives (Lon0 + Rayon/Correction, Lat0)
                    ' and k=9 gives (Lon0, Lat0 + Rayon). Dividing by a Correction below 1 widens
                    ' the east-west half-axis, for example by a factor of about 1.59 at 0.63.
                    Contour(k + 1) = New PointF(CSng(Lon0 + Rayon * Math.Cos(2 * Math.PI * k / nCotes) / Correction),
                                                CSng(Lat0 + Rayon * Math.Sin(2 * Math.PI * k / nCotes)))
                Next

                ' Post colours are "r g b" fractions; KML wants aabbggrr.
                CouleurSurface = CouleurHexaSVG(.CouleurDisquePost)
                ' Pair swap to blue-green-red order, as in RechercherCouleurChoroKML; alpha is
                ' added when the style is written.
                CouleurSurface = Mid(CouleurSurface, 5, 2) + Mid(CouleurSurface, 3, 2) + Mid(CouleurSurface, 1, 2)
                CouleurContour = CouleurHexaSVG(.CouleurCirconferencePost)
                CouleurContour = Mid(CouleurContour, 5, 2) + Mid(CouleurContour, 3, 2) + Mid(CouleurContour, 1, 2)

                ' The signed value is rounded to 3 decimals. The category row takes
                ' ValeurStatCouleur.
                ValeurKML = Math.Round(.ValeurStatCercleSignee, 3).ToString
                FileStreamAI.Write("  <Placemark>" + vbCrLf + "      <name>" + System.Security.SecurityElement.Escape(.NomCercle) + "</name>" + vbCrLf)
                EcrireValeursBulleCerclesKML(FileStreamAI, .IdenCercle, .NomCercle, ValeurKML, .ClasseStatCouleur.ToString, .ValeurStatCouleur)
                ' The Disque flag decides whether the circle is filled or drawn as a ring only.
                EcrireStylePolygoneKML(FileStreamAI, TransparenceKMLSurface() + CouleurSurface, "FF" + CouleurContour, .Disque, TracerContours)
                ' The last point (angle 350°) differs from the first, so EcrirePolygoneKML closes
                ' the ring by repeating point 1.
                EcrirePolygoneKML(FileStreamAI, Contour, nCotes, Tessellate)
                FileStreamAI.Write("  </Placemark>" + vbCrLf)
            End With
        Next

        FileStreamAI.Write("</Folder>" + vbCrLf)

    End Sub

    ''' <summary>
    ''' Alpha of the area colours: TransparenceKML when it is set, else opaque.
    ''' </summary>
    Private Function TransparenceKMLSurface() As String
        ' A two-character TransparenceKML is used as the alpha byte, for example "80" with
        ' "0080FF" gives "800080FF". Any other length gives opaque "FF".
        If Len(TransparenceKML) = 2 Then Return TransparenceKML
        Return "FF"
    End Function

    ''' <summary>
    ''' Writes an inline Style inside the current Placemark. Colours must already be in aabbggrr
    ''' order. fill and outline are written as 1 or 0.
    ''' </summary>
    Private Sub EcrireStylePolygoneKML(ByVal FileStreamAI As StreamWriter, ByVal CouleurSurface As String, ByVal CouleurContour As String,
                                       ByVal Remplir As Boolean, ByVal Contourner As Boolean)
        Dim ChaineKML As String
        ChaineKML = "      <Style>"
        ChaineKML = ChaineKML + vbCrLf + "        <LineStyle><color>" + CouleurContour + "</color><width>1</width></LineStyle>"
        ChaineKML = ChaineKML + vbCrLf + "        <PolyStyle><color>" + CouleurSurface + "</color><fill>" + IIf(Remplir, "1", "0") + "</fill><outline>" + IIf(Contourner, "1", "0") + "</outline></PolyStyle>"
        ChaineKML = ChaineKML + vbCrLf + "      </Style>" + vbCrLf
        FileStreamAI.Write(ChaineKML)
    End Sub

    ''' <summary>
    ''' Writes one closed ring of points 1 to nPoints (longitude, latitude) as a KML Polygon.
    ''' </summary>
    Private Sub EcrirePolygoneKML(ByVal FileStreamAI As StreamWriter, ByVal Coord() As PointF, ByVal nPoints As Long, ByVal Tessellate As Boolean)
        ' Zero or negative counts write no geometry, which leaves the Placemark without a Polygon.
        If nPoints < 1 Then Exit Sub
        Dim Sb As New System.Text.StringBuilder
        ' Coordinate tuples are separated by spaces inside the coordinates element.
        Sb.Append("      <Polygon><tessellate>" + IIf(Tessellate, "1", "0") + "</tessellate><outerBoundaryIs><LinearRing><coordinates>")
        For k As Long = 1 To nPoints
            Sb.Append(CoordonneeKML(Coord(k)) + " ")
        Next
        ' A KML ring ends on its first point.
        If Coord(nPoints) <> Coord(1) Then Sb.Append(CoordonneeKML(Coord(1)))
        Sb.Append("</coordinates></LinearRing></outerBoundaryIs></Polygon>" + vbCrLf)
        FileStreamAI.Write(Sb.ToString)
    End Sub

    ''' <summary>
    ''' Formats one point as "longitude,latitude,0". For example, PointF(-1.5, 45.25) gives
    ''' "-1.5,45.25,0". Rounding to 6 decimals removes the extra digits that appear when a Single is
    ''' widened to Double. Trim removes the leading space that Str puts before positive numbers.
    ''' </summary>
    Private Function CoordonneeKML(ByVal Point As PointF) As String
        ' Str always writes a dot; KML wants "longitude,latitude,altitude" without spaces.
        Return Trim(Str(Math.Round(Point.X, 6))) + "," + Trim(Str(Math.Round(Point.Y, 6))) + ",0"
    End Function

    ''' <summary>
    ''' Packs the KML file into a KMZ archive as its single entry, doc.kml. Errors are shown in a
    ''' message box and are not passed on to the caller.
    ''' </summary>
    Sub ConvertKmlToKmz(kmlFilePath As String, kmzFilePath As String)
        'Convertir Kml to Kmz
        Try
            ' Créer une archive zip
            If File.Exists(kmzFilePath) Then File.Delete(kmzFilePath)
            ' Create mode fails if the archive file already exists, so any old KMZ is deleted
            ' first, just above. The Using block closes the archive, which writes the zip
            ' directory.
            Using zip As ZipArchive = ZipFile.Open(kmzFilePath, ZipArchiveMode.Create)
                ' Ajouter le fichier KML à l'archive
                zip.CreateEntryFromFile(kmlFilePath, "doc.kml")

            End Using

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, RechercheResource("T0137")) ' N'a pas pu être ouvert
        End Try
    End Sub

End Module
