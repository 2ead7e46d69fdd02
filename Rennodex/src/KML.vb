' Writes the current choropleth map to a KML file the user picks. EnregistrerCarteKML sends the
' two supported map types to C1aChoroRapportKML. That routine calls its helpers in a fixed order
' on one shared StreamWriter: XML header and opening Folder, a shared balloon style, the map
' polygons, the checked overlay layers, then the closing tags. The other helpers turn stored
' colours into the blue-green-red order KML expects, find a layer's rank in FondCoordGeo, and
' write the per-feature ExtendedData that the balloon template reads through its $[...]
' placeholders.
Imports System.IO

Partial Module KML

#Region "Enregistrement d'une carte au format KML"

  ''' <summary>
  ''' Dispatches on TypeCarteEnCours; for any map type other than the two listed cases, no file
  ''' dialog opens and nothing is written.
  ''' </summary>
  Public Sub EnregistrerCarteKML()

    Const NomModule$ = "KML.EnregistrerCarteKML"
    Dim Fichier$ = ""

    Select Case TypeCarteEnCours
      Case "Choro_VariableRapport", "Choro_VariableNominale"
        C1aChoroRapportKML()
    End Select

  End Sub

  ''' <summary>
  ''' Builds the whole KML document, and the order of the calls matters. The header opens a Folder
  ''' that EcrireFermerKML closes, and the balloon Style has to come before the placemarks that use
  ''' it through #style. Fform1 is disabled with a progress caption while writing and restored
  ''' afterwards.
  ''' </summary>
  Public Sub C1aChoroRapportKML()

#Region "Déclarations"
    Const NomModule$ = "KML.C1aChoroRapportKML"
    Dim Fichier$
#End Region

#Region "Ouverture du fichier de sortie"
    Fichier = FichierKML()
    ' FichierKML returns an empty string when the dialog is cancelled, so nothing is created or
    ' changed.
    If Fichier = "" Then Exit Sub
#End Region

    Fform1.Text = RechercheResource("R844")
    Fform1.Enabled = False
    ' FileStreamAI is shared module state; the helpers below write to it and it is closed only
    ' after the closing tags are written.
    FileStreamAI = New StreamWriter(Fichier)

#Region "Description du fond de carte et du balloon"
    EcrireOuvrirKML(FileStreamAI)
    DecrireBalloonChoroKML(FileStreamAI)
#End Region

#Region "Description de la carte"
    Dim k&
    ' k is passed uninitialised (zero) to TracerPolygonesKML; the "CarteChoro" tag is the one
    ' RecherchePositionCalqueKML resolves to the surface layer of FondAI.
    TracerPolygonesKML(FileStreamAI, k, True, True, "CarteChoro", "", "")
#End Region

#Region "Calques d'habillage"
    ' Overlay layers are written after the choropleth polygons, so they appear later inside the
    ' same Folder.
    RechercherCalquesHabillage(FileStreamAI)
#End Region

#Region "Fin du fichier"
    EcrireFermerKML(FileStreamAI)
    FileStreamAI.Close()
    Fform1.Text = "Rennodex"
    Fform1.Enabled = True
    ' The completion sound plays only after the stream is closed and the form is re-enabled.
    KMLJouerSon()
    Application.DoEvents()
#End Region

  End Sub

  ''' <summary>
  ''' Walks the layer controls in Panel4 late-bound; each checked layer whose caption ends in ".S"
  ''' is drawn in its own back colour.
  ''' </summary>
  Private Sub RechercherCalquesHabillage(FileStreamAI As Object)

#Region "Déclarations"
    Const NomModule$ = "KML.RechercherCalquesHabillage"
    Dim PictureBox As Object, t$, t1$, t2$, t3$, CodeCouleur$, k&
#End Region

#Region "Scan des calques chargés"
    For Each PictureBox In Fform1.Panel4.Controls
      If PictureBox.checkstate = CheckState.Checked Then
        t = PictureBox.text
        Dim x As Color = PictureBox.backcolor
        ' KML colours are aabbggrr, so the bytes are written as FF, then B, G, R, each padded to
        ' two hex digits. For example R=255, G=128, B=0 gives "FF" & "00" & "80" & "FF" =
        ' "FF0080FF".
        t1 = Hex(x.B)
        If Len(t1) = 1 Then t1 = "0" & t1
        t2 = Hex(x.G)
        If Len(t2) = 1 Then t2 = "0" & t2
        t3 = Hex(x.R)
        If Len(t3) = 1 Then t3 = "0" & t3
        CodeCouleur = "FF" & t1 & t2 & t3

#Region "Calques de la carte de type habillage"
        ' InStr returns the position of the first ".S", and it equals Len-1 when that first match
        ' is the final two characters. For example "Routes.S" has length 8 and the match is at 7.
        If InStr(1, t, ".S") = Len(t) - 1 Then
          TracerPolygonesKML(FileStreamAI, k, True, True, "Habillage", t, CodeCouleur)
        End If
#End Region

      End If
    Next
#End Region

  End Sub

  ''' <summary>
  ''' Fills every ByRef output from the first CarteChoro entry whose IdenChoro equals Iden. If no
  ''' entry matches, the outputs keep whatever the caller passed in.
  ''' </summary>
  Private Sub RechercherCouleurChoroKML(Iden$, ByRef CouleurSurface$, ByRef CouleurContour$, ByRef IdenCarteKML$, ByRef NomKML$, ByRef ValeurKML$, _
    ByRef ClasseKML$, ByRef ModaliteKML$)

#Region "Déclarations"
    Const NomModule$ = "KML.RechercherCouleurChoroKML"
    Dim i&
#End Region

#Region "Extraction de la couleur associée à l'identifiant"
    For i = 1 To UBound(CarteChoro)
      With CarteChoro(i)
        If .IdenChoro = Iden Then         'Le style sera appliquée sur le placemark identifié par son iden
          IdenCarteKML = .IdenChoro
          NomKML = .NomChoro
          ' The statistic is rounded to three decimals before being converted to text for the
          ' balloon.
          ValeurKML = Math.Round(.ValeurStatChoro, 3).ToString   'Valeur de la variable statistique
          ClasseKML = .ClasseStatCouleur.ToString   'Classe choro
          ModaliteKML = .ValeurModalChoro    'Modalité de la variable nominale
          CouleurSurface = .CouleurChoroSurfacePost  'Couleur de la surface
          CouleurSurface = CouleurHexaSVG(CouleurSurface)
          ' The three two-character pairs are reversed, so "112233" becomes "332211". This turns a
          ' six-digit red-green-blue code into KML's blue-green-red order, with no alpha prefix
          ' added here.
          CouleurSurface = Mid(CouleurSurface, 5, 2) & Mid(CouleurSurface, 3, 2) & Mid(CouleurSurface, 1, 2)

          'Choix de la couleur du contour
          CouleurContour = .CouleurChoroContourPost   'Couleur du contour
          CouleurContour = CouleurHexaSVG(CouleurContour)
          CouleurContour = Mid(CouleurContour, 5, 2) & Mid(CouleurContour, 3, 2) & Mid(CouleurContour, 1, 2)   'aabbgg

          ' When CheckBox3 is checked, the outline keeps the stored contour colour; otherwise it
          ' is set to "none".
          If Fform1.CheckBox3.Checked Then
            CouleurContour = .CouleurChoroContourPost   'Couleur du contour
            CouleurContour = CouleurHexaSVG(CouleurContour)
            CouleurContour = Mid(CouleurContour, 5, 2) & Mid(CouleurContour, 3, 2) & Mid(CouleurContour, 1, 2)
            Exit Sub
          End If
          CouleurContour = "none"
          Exit Sub

        End If
      End With
    Next
#End Region

  End Sub

  ''' <summary>
  ''' Returns the 1-based index in FondCoordGeo of the first layer whose name matches, or 0 when
  ''' none does. "CarteChoro" looks up the name of the active surface layer, and "Habillage" uses
  ''' the overlay name passed in.
  ''' </summary>
  Private Function RecherchePositionCalqueKML&(FonctionCalque$, NomCalqueHabillage$)

#Region "Déclarations"
    Const NomModule$ = "KML.RecherchePositionCalqueKML"
    Dim t$, i&, RangCalqueFond&
#End Region

#Region "Recherche du fond de carte dans le tableau des noms des calques"
    Select Case FonctionCalque
      Case "CarteChoro"
        t = FondAI(CalqueCarteSurface).NomCalqueAI
      Case "Habillage"
        t = NomCalqueHabillage
    End Select

    RangCalqueFond = 0
    For i = 1 To UBound(FondCoordGeo)
      If t = FondCoordGeo(i).NomCalque Then
        RangCalqueFond = i
        Exit For
      End If
    Next
    RecherchePositionCalqueKML = RangCalqueFond
#End Region

  End Function

#Region "Routines de description du KML"

#Region "Ouverture/fermeture du fichier KML"
  ''' <summary>
  ''' Opens the kml element and a Folder that stay open until EcrireFermerKML, so exactly one call
  ''' of each must surround everything else written.
  ''' </summary>
  Private Sub EcrireOuvrirKML(FileStreamAI As StreamWriter)

#Region "Déclarations"
    Const NomModule$ = "KML.EcrireOuvrirKML"
    Dim t$
#End Region

    t = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>"
    t = t & vbCrLf & "<kml xmlns = " & Chr(34) & "http://earth.google.com/kml/2.2" & Chr(34) & " >"
    t = t & vbCrLf & "<name>Rennodex</name>"
    t = t & vbCrLf & "<Folder>" & vbCrLf
    FileStreamAI.Write(t)

  End Sub

  Private Sub EcrireFermerKML(FileStreamAI As StreamWriter)

#Region "Déclarations"
    Const NomModule$ = "KML.EcrireFermerKML"
    Dim t$
#End Region

    t = "</Folder>"
    t = t & vbCrLf & "</kml>"
    FileStreamAI.Write(t)

  End Sub
#End Region

#Region "Fenêtre d'information attachée à un polygone"
  ''' <summary>
  ''' Declares one shared Style with id "style". Each $[name] placeholder in the CDATA is filled by
  ''' Earth viewers from the ExtendedData Data element of the same name, so these names must match
  ''' those written in EcrireValeursBulleChoroKML.
  ''' </summary>
  Private Sub DecrireBalloonChoroKML(FileStreamAI As StreamWriter)

#Region "Déclarations"
    Const NomModule$ = "KML.DecrireBalloonChoroKML"
    Dim t$
#End Region

    t = "    <Style id=" & Chr(34) & "style" & Chr(34) & ">"
    t = t & vbCrLf & "      <BalloonStyle>"
    t = t & vbCrLf & "      <bgColor>fff9f5e3</bgColor>"
    t = t & vbCrLf & "        <text>"
    t = t & vbCrLf & "          <![CDATA["
    t = t & vbCrLf & "          <div style=" & Chr(34) & "max-height:150px" & Chr(34) & ">"
    t = t & vbCrLf & "          <font size=" & Chr(34) & "2" & Chr(34) & "</font>"
    t = t & vbCrLf & "          <font face=" & Chr(34) & "Arial" & Chr(34) & "><b>$[" & RechercheResource("R852") & "]</b></font>"
    t = t & vbCrLf & "          <br/>"
    t = t & vbCrLf & "          <font face=" & Chr(34) & "Arial" & Chr(34) & ">" & RechercheResource("R851") & " : $[" & RechercheResource("R851") & "]</font><br/>"
    t = t & vbCrLf & "          <font face=" & Chr(34) & "Arial" & Chr(34) & ">" & RechercheResource("R017") & " : <b>$[" & RechercheResource("R017") & "]</b></font><br/>"
    t = t & vbCrLf & "          <font face=" & Chr(34) & "Arial" & Chr(34) & ">" & RechercheResource("R846") & " : <b>$[" & RechercheResource("R846") & "]</b></font><br/>"
    t = t & vbCrLf & "          <font face=" & Chr(34) & "Arial" & Chr(34) & ">" & RechercheResource("R845") & " : <b>$[" & RechercheResource("R845") & "]</b></font><br/>"
    t = t & vbCrLf & "          <font face=" & Chr(34) & "Arial" & Chr(34) & ">" & RechercheResource("R847") & " : <b>$[" & RechercheResource("R847") & "]</b></font><br/>"
    t = t & vbCrLf & "          <font face=" & Chr(34) & "Arial" & Chr(34) & ">" & RechercheResource("R848") & " : <b>$[" & RechercheResource("R848") & "]</b></font><br/>"
    t = t & vbCrLf & "          <font face=" & Chr(34) & "Arial" & Chr(34) & ">URL : <b>$[URL]</b></font><br/>"
    t = t & vbCrLf & "          <font face=" & Chr(34) & "Arial" & Chr(34) & ">" & RechercheResource("R849") & " : <b>$[" & RechercheResource("R849") & "]</b></font><br/>"
    t = t & vbCrLf & "            ]]>"
    t = t & vbCrLf & "        </text>"
    t = t & vbCrLf & "      </BalloonStyle>"
    t = t & vbCrLf & "    </Style>" & vbCrLf
    FileStreamAI.Write(t)

  End Sub

  ''' <summary>
  ''' Writes a placemark's styleUrl and ExtendedData. The Data names use the same resource strings
  ''' as the balloon placeholders, so each value lands in its slot.
  ''' </summary>
  Private Sub EcrireValeursBulleChoroKML(FileStreamAI As StreamWriter, IdenCarteKML$, NomKML$, ValeurKML$, ClasseKML$, ModaliteKML$)

#Region "Description du nom"

#Region "Déclarations"
    Const NomModule$ = ""
    Dim t$, s$, dt$, j&
#End Region

    ' -1E+99 is the missing-value marker, which is replaced by a resource text instead of being
    ' shown as a number.
    If ValeurKML = "-1E+99" Then
      ValeurKML = RechercheResource("R850")
    End If

    t = "      <styleUrl>#style</styleUrl>"
    t = t & vbCrLf & "      <ExtendedData>"
    ' Free text from the selected list item, the identifier, the name and the category is
    ' XML-escaped so characters such as & or < do not break the document.
    t = t & vbCrLf & "           <Data name = " & Chr(34) & RechercheResource("R852") & Chr(34) & ">" & System.Security.SecurityElement.Escape(Fform1.ListBox1.SelectedItem.ToString) & "</Data>"
    t = t & vbCrLf & "           <Data name = " & Chr(34) & RechercheResource("R851") & Chr(34) & ">" & System.Security.SecurityElement.Escape(IdenCarteKML) & "</Data>"
    t = t & vbCrLf & "           <Data name = " & Chr(34) & RechercheResource("R017") & Chr(34) & ">" & System.Security.SecurityElement.Escape(NomKML) & "</Data>"
    Select Case TypeCarteEnCours
      Case "Choro_VariableRapport"
        t = t & vbCrLf & "           <Data name = " & Chr(34) & RechercheResource("R846") & Chr(34) & ">" & ValeurKML & "</Data>"

        ' For class n the range shown runs from Born(n-1) to Born(n), each rounded to three
        ' decimals. For example, class 2 shows Born(1) to Born(2). A class of 0 or below writes an
        ' empty value.
        If Val(ClasseKML) > 0 Then
          t = t & vbCrLf & "           <Data name = " & Chr(34) & RechercheResource("R845") & Chr(34) & ">" & ClasseKML _
          & " (" & Math.Round(Born(Val(ClasseKML) - 1), 3).ToString & " - " & Math.Round(Born(Val(ClasseKML)), 3).ToString & ")" & "</Data>"

        Else
          t = t & vbCrLf & "           <Data name = " & Chr(34) & RechercheResource("R845") & Chr(34) & "></Data>"
        End If

        t = t & vbCrLf & "           <Data name = " & Chr(34) & RechercheResource("R847") & Chr(34) & "></Data>"

      ' For nominal maps only the category value is filled in; the value and class slots stay
      ' empty so every placeholder still has a Data element.
      Case "Choro_VariableNominale"
        t = t & vbCrLf & "           <Data name = " & Chr(34) & RechercheResource("R846") & Chr(34) & "></Data>"

        t = t & vbCrLf & "           <Data name = " & Chr(34) & RechercheResource("R845") & Chr(34) & "></Data>"
        t = t & vbCrLf & "           <Data name = " & Chr(34) & RechercheResource("R847") & Chr(34) & ">" & System.Security.SecurityElement.Escape(ModaliteKML) & "</Data>"
    End Select

    ' Keeps the text before the first space of the current date-time string, which is the date
    ' part in the culture format, and swaps "/" for ".".
    s = Date.Now().ToString
    j = InStr(1, s, " ")
    If j > 0 Then
      dt = Mid(s, 1, j - 1)
    Else
      dt = ""
    End If
    dt = Replace(dt, "/", ".")
    t = t & vbCrLf & "           <Data name = " & Chr(34) & RechercheResource("R848") & Chr(34) & "> Rennodex 6.xx</Data>"
    t = t & vbCrLf & "           <Data name = " & Chr(34) & "URL" & Chr(34) & ">http://atlas.example</Data>"
    t = t & vbCrLf & "           <Data name = " & Chr(34) & RechercheResource("R849") & Chr(34) & ">" & dt & "</Data>"
    t = t & vbCrLf & "      </ExtendedData>" & vbCrLf
    FileStreamAI.Write(t)
#End Region

  End Sub
#End Region

#End Region

#Region "Boîte de dialogue d'ouverture/enregistrement du fichier KML"
  ''' <summary>
  ''' Shows a save dialog on the desktop with a default file name and a .kml filter, and returns the
  ''' chosen path, or an empty string on cancel.
  ''' </summary>
  Function FichierKML$()

#Region "Déclarations"
    Const NomModule$ = "KML.FichierKML"
    Dim cdl As SaveFileDialog
    Dim Repertoire$ = ""
    Dim Filtre$ = "KML (*.kml)|*.kml"
    Dim Titre$ = ""
#End Region

#Region "Saisie du fichier"
    Titre = RechercheResource("R216")
    Dim NomFichier$ = RechercheResource("R079")
    cdl = New SaveFileDialog
    cdl.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
    cdl.FileName = NomFichierEnregistrer()
    cdl.Filter = Filtre$
    cdl.Title = Titre$
    If cdl.ShowDialog() = DialogResult.OK Then
      NomFichier = cdl.FileName
    Else
      NomFichier = ""
    End If
    Fform1.Refresh()
    FichierKML = NomFichier
#End Region

  End Function
#End Region

#Region "Jouer un son à la fin d'un traitement"
  ''' <summary>
  ''' Plays the bell sound in the background, so the caller does not wait for it; if the WAV file is
  ''' missing, nothing happens.
  ''' </summary>
  Public Sub KMLJouerSon()

#Region "Déclarations"
    Const NomModule$ = "KML.JouerSon"
    Dim FichierSon$
#End Region

#Region "Son cloche"
    FichierSon = DossierDemarrageRennodex & "\" & "Cloche.WAV"
    If File.Exists(FichierSon) Then
      My.Computer.Audio.Play(FichierSon, AudioPlayMode.Background)
    End If
#End Region

  End Sub
#End Region


#End Region
End Module
