' Lets the user colour the exploratory bivariate graph and the triangular diagram by a nominal
' variable, or split the triangular diagram into coloured triangular zones. Shared module state
' ties the steps together: the rows of TabloStat, the polygon identifiers IdenExplo and
' IdenDiagTri, the colour variable NumVarSelectCouleur and the path PathSelection. Each routine
' writes one three-character code per polygon through MettreAJourVariableExplo, then calls
' DistribuerCartes and, where needed, a tracing routine. The 4- and 16-zone partitions draw their
' triangles first, then redraw the maps and the diagram, then reset PathSelection and show the
' colour selectors.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Imaging

Partial Module EXPLO

    ''' <summary>
    ''' Turns the variable chosen in Form3.ListBox8 into one three-digit class code per polygon. It
    ''' collects the distinct non-missing values, sorts them numerically or alphabetically, and uses
    ''' each value's 1-based rank as its code. It then redraws the maps and the bivariate graph.
    ''' </summary>
    Sub GraphBivarExploColorierAvecVariableNominale()
        Dim Rangi, Rangj, NumVar As Long
        Dim ModaliteEnCours As String
        Dim RangModal, Rangc As Long
        Dim IdentifiantPolygone As String
        Dim ModaliteEnCoursHorsSymboles As String
        Dim RangCaractereModal As Long
        Dim LigneModalites As String
        Dim nCaracModalite As Long
        Dim CaractereModal As String
        Dim X As Long
        Dim Rangk As Long
        Dim nCaracteresSignificatifs As Long
        Dim TabloOrdreRangModalites() As Double
        Dim ValeursModalites() As String

        ' A negative index means nothing is selected, and the routine then does nothing. Index 0
        ' still collects values, but every polygon gets code "000".
        NumVar = Form3.ListBox8.SelectedIndex

        If NumVar >= 0 Then

            nModalites = 0
            ReDim Modalites(0)
            Dim Contenu(0) As String

            nPolygones = UBound(TabloStat)
            RangModal = 0
            ReDim Preserve Contenu(0 To nPolygones)

            'CONSTRUCTION DE LA VARIABLE NOMINALE ATTENDUE (=LIGNE MODALITES) à partir de la variable "carroyage" 
            'Cette variable nominale va ensuite servire à
            '(1) compter le nombre de classes
            '(2) à colorier chacune des deux variables "sources" du Diag tri truand avec des teintes de couleur 
            For Rangj = 1 To nPolygones
                ' The list index is mapped to a column of ValeurStat through
                ' RangVariablesColoriageDiagTriExplo, so list positions and data columns need not
                ' match.
                ModaliteEnCours = TabloStat(Rangj).ValeurStat(RangVariablesColoriageDiagTriExplo(Form3.ListBox8.SelectedIndex))
                If NumVar > 0 Then
                    ModalGraphBivar(Rangj) = ModaliteEnCours
                Else
                    ModalGraphBivar(Rangj) = "000"
                End If

                ' Missing values go into neither Contenu nor the class list, so they never get a
                ' rank of their own.
                If ModaliteEnCours <> StringManquant Then
                    RangModal = RangModal + 1
                    Contenu(RangModal) = ModaliteEnCours
                End If
            Next Rangj
            'CONSTRUCTION DE LA VARIABLE NOMINALE ATTENDUE 
            'à partir de la variable "carroyage" 
            nModalites = 0
            ' Builds the distinct values in first-seen order with a linear search, so the cost
            ' grows with the number of values times the number of classes. Duplicates jump to
            ' Modalite_deja_vue without being added again.
            For Rangj = 1 To RangModal
                ModaliteEnCours = Contenu(Rangj)
                For Rangc = 1 To nModalites
                    If Modalites(Rangc) = ModaliteEnCours Then GoTo Modalite_deja_vue
                Next Rangc
                nModalites = nModalites + 1
                ReDim Preserve Modalites(0 To nModalites)
                Modalites(nModalites) = ModaliteEnCours
Modalite_deja_vue:
            Next Rangj


            '*****************************
            'gestion tres grand nb modalites
            '*****************************
            If nModalites > 138 Then
                Dim RangModal2, RangModal3, RangModal4 As Long
                Dim Message As String
                Message = ""
                ' With more than 138 classes the message is built from resources R320 to R324 and
                ' includes the variable name and the count. The selection is then moved back to
                ' item 0 and the routine stops before any polygon is updated.
                Message = RechercheResource("R320") + vbCrLf + " « " + Form3.ListBox8.SelectedItem + " » "
                Message = Message + RechercheResource("R321") + Str(nModalites) + " " + RechercheResource("R322")
                Message = Message + vbCrLf + RechercheResource("R323") + vbCrLf + vbCrLf + RechercheResource("R324")
                MsgBox(Message, MsgBoxStyle.Exclamation)
                Form3.ListBox8.SetSelected(0, True)
                Exit Sub
            End If
            '*****************************

            'FIN CONSTRUCTION DE LA VARIABLE NOMINALE ATTENDUE 
            'CALCUL DE "nCaracteresPourTri"

            Dim nCaracteresPourTri As Long

            ' Counts the characters in all classes that cannot belong to a number. Digits, E, +,
            ' -, the point and the comma are not counted, so "1E3" and "2,5" still count as
            ' numeric. A single letter in any class makes the whole sort alphabetical.
            nCaracteresPourTri = 0
            For Rangj = 1 To nModalites
                ModaliteEnCours = Modalites(Rangj)
                For RangCaractereModal = 1 To Len(ModaliteEnCours)
                    CaractereModal = Mid(ModaliteEnCours, RangCaractereModal, 1)
                    Select Case CaractereModal
                        Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "E", "+", "-", ".", ","

                        Case Else
                            'Chaque caractere non numerique est compte
                            nCaracteresPourTri = nCaracteresPourTri + 1
                    End Select
                Next RangCaractereModal
            Next Rangj

            'FIN CALCUL DE "nCaracteresPourTri"

            'DEBUT COLORISATION DES IDENTIFIANTS
            ReDim TabloOrdreRangModalites(nModalites)
            ReDim ValeursModalites(nModalites)

            For Rangj = 1 To nModalites
                ModaliteEnCours = Modalites(Rangj)
                Select Case nCaracteresPourTri 'on passe sur les classes et non pas sur les polygones atributaires

                    ' When every class is numeric, the sort key is the value with the comma turned
                    ' into a point, so "2,5" becomes 2.5.
                    Case 0
                        'Cas des identifiants purement numériques
                        TabloOrdreRangModalites(Rangj) = Val(Replace(ModaliteEnCours, ",", "."))

                    Case Is > 0

                        ValeursModalites(Rangj) = ModaliteEnCours

                End Select
            Next Rangj

            ' ************************************************************************************
            ' ********************  TRI DES MODALITES (IDENTIFIANTS) *****************************
            ' ************************************************************************************
            ' Trier dans l'ordre croissant des rangs d'attribution (MODALITES) 

            Select Case nCaracteresPourTri

                ' Both sorts cover only indices 1 to nModalites and move Modalites along with the
                ' keys, so slot 0 stays untouched. With classes "10", "9" and "2", the numeric
                ' sort gives 2, 9, 10 (ranks 1, 2, 3); the string sort would give "10", "2", "9".
                Case 0
                    Array.Sort(Of Double, String)(TabloOrdreRangModalites, Modalites, 1, nModalites)

                Case Is > 0
                    Array.Sort(Of String, String)(ValeursModalites, Modalites, 1, nModalites)

            End Select
            ' ************************************************************************************
            ' ************************************************************************************

            ' FIN TRI DES MODALITES (IDENTIFIANTS) 
            'FIN COLORISATION DES IDENTIFIANTS
            '********************************************************************************************************

            ' nCaracteresPourTri & TabloOrdreRangModalites () ET ValeursModalites & Modalites() SONT OPERATIONNELS

            Dim Controles As Control.ControlCollection
            Dim CouleurBouton As String
            Dim Identifiant As String
            Dim Identifiant2 As String
            Dim ModaliteValeurNew As String
            Dim valide As Double
            Dim Couleur As Long
            Dim Identificateur As String
            Dim Nom As String


            Dim laCollection As Control.ControlCollection
            Dim nElementsDiagTri As Long
            Dim Element As Object
            Dim ElementSelectionne As Object
            nPolygones = UBound(TabloStat)
            laCollection = LireDonnees.Fform1.Panel43.Controls

            ModaliteValeurNew = "000"


            ' ************************************************************************************
            '*************** ON "COLORIE LA VARIABLE TITRE AVEC LES MODALITES *******************
            ' ************************************************************************************
Selection:
            ' Second pass, over the polygons: each stored value is turned into its class code.
            For Rangj = 1 To nPolygones
                '----------------
                'RECUPERE COULEUR SELECTION
                Identifiant2 = IdenExplo(Rangj)
                ModaliteEnCours = ModalGraphBivar(Rangj)
Recommencer:

                ' Values already written as "000" to "030" are kept as codes. Val("007") gives 7,
                ' which Option Strict Off turns back into the string "7", padded again below.
                Select Case ModaliteEnCours
                    Case "000", "001", "002", "003", "004", "005", "006", "007", "008", "009", _
                         "010", "011", "012", "013", "014", "015", "016", "017", "018", "019", _
                         "020", "021", "022", "023", "024", "025", "026", "027", "028", "029", "030"
                        ModaliteValeurNew = Val(ModaliteEnCours)
                    Case Else

                        Dim RankModal As Long
                        Dim LB As Long

                        ' A value not found among the classes, such as the missing marker, keeps
                        ' -1 and gets the missing string.
                        RankModal = -1

                        For LB = 1 To nModalites  ' on ajoute *contrainte de rangmodal différent de -1
                            If Modalites(LB) = ModaliteEnCours Then
                                RankModal = LB
                                Exit For
                            End If
                        Next LB
                        If RankModal = -1 Then
                            ModaliteValeurNew = StringManquant
                        Else
                            ' Str puts a leading space before positive numbers, so rank 5 gives "
                            ' 5". The trims reduce it to "5".
                            ModaliteValeurNew = Str(RankModal)
                            ModaliteValeurNew = RTrim(ModaliteValeurNew)
                            ModaliteValeurNew = LTrim(ModaliteValeurNew)
                        End If

                End Select

                ' Pads to three characters: "5" becomes "005" and "12" becomes "012". Longer
                ' strings are left as they are.
                Select Case Len(ModaliteValeurNew)

                    Case 1
                        ModaliteValeurNew = "00" + ModaliteValeurNew

                    Case 2
                        ModaliteValeurNew = "0" + ModaliteValeurNew

                End Select
                MettreAJourVariableExplo(Identifiant2, ModaliteValeurNew)
            Next Rangj

            DistribuerCartes("Ecran", 1)
            GraphBivarExploTracer("Ecran", 1)

            ' Runs after the codes above and writes the value of column NumVarSelectCouleur for
            ' every polygon, then redistributes the maps again.
            GraphBivarExploManquantSelections()

        End If

    End Sub

    ''' <summary>
    ''' Splits the triangular diagram into four triangles of width 140 and height 122. From (15,256)
    ''' the base runs to x=155 and the apex sits at (85,134). The fourth call reuses the third base
    ''' with a negative height, so its apex points down to y=256 and fills the centre of the large
    ''' triangle.
    ''' </summary>
    Sub DiagTriExploPartition4Classes()
        Dim CentreXPartition As Long
        Dim CentreYPartition As Long
        Dim Crayon As Graphics
        Crayon = Form4.PictureBox17.CreateGraphics
        CentreXPartition = 140
        CentreYPartition = 122

        DiagTriTrianglePartition(15, 256, CentreXPartition, CentreYPartition, Crayon, "Tomato")
        DiagTriTrianglePartition(155, 256, CentreXPartition, CentreYPartition, Crayon, "Blue")
        DiagTriTrianglePartition(85, 134, CentreXPartition, CentreYPartition, Crayon, "GreenYellow")
        DiagTriTrianglePartition(85, 134, CentreXPartition, -CentreYPartition, Crayon, "Moccasin")
        ' All four triangles are drawn on the same Graphics object, which is released only after
        ' the last one.
        Crayon.Dispose()


        ' The maps and the diagram are redrawn only after every zone has been checked for points.
        ' PathSelection is then emptied so no triangle remains as a selection.
        Temporiser(1)
        'ISSUE 07/07
        DistribuerCartes("Ecran", 1)

        DiagTriExploTracer("Ecran", 1)

        'SPECIFIQUE PARTITIONNEMENT AUTOSELOGENE
        'LONGUE ROUTINE QUI EN FAIT GLOBALE (2012)
        PathSelection.Reset()
        AfficherSelecteursCouleurExplo()
    End Sub

    ''' <summary>
    ''' Draws and fills one triangle with its base on y=YY from XX to XX+Largeur and its apex at
    ''' (XX+Largeur/2, YY-Hauteur); a negative Hauteur turns it upside down. It also checks the
    ''' matching colour button and passes the triangle's region on so the diagram points inside it
    ''' get this colour.
    ''' </summary>
    Private Sub DiagTriTrianglePartition(ByVal XX As Long, ByVal YY As Long, ByVal Largeur As Long, ByVal Hauteur As Long, ByRef AffichageDiagTriExplo As System.Drawing.Graphics, ByVal Couleur As String)
        'MODIF 26 02 2008
        Dim PlumeTriangle As Pen
        Dim PinceauTriangle As SolidBrush
        PlumeTriangle = New Pen(Color.Black)
        PinceauTriangle = New SolidBrush(Color.Black)
        ' PathSelection is module-wide and is reset here so each triangle's path holds only its
        ' own three edges.
        PathSelection.Reset()

        PlumeTriangle.Color = Color.FromName(Couleur)
        PinceauTriangle.Color = Color.FromName(Couleur)
        PlumeTriangle.Width = 1
        'FIN MODIF 26 02 2008

        'UNE PARTITION ( TEINTE ET CONTOUR) "02" OU "05"
        Dim px, py, pxfin As Long
        'CONTOUR
        Dim i As Long
        '----------
        'ON PARCOURT X HORIZONTALEMENT
        '-----------
        px = XX
        pxfin = px + Largeur
        py = YY

        AffichageDiagTriExplo.DrawLine(PlumeTriangle, px, py, pxfin, py)
        PathSelection.AddLine(px, py, pxfin, py)
        '-----------
        '-----------
        'ON BASCUTE VERTICALEMENT
        '-----------
        '-----------
        px = pxfin
        ' "/" gives a Double that is rounded back into the Long. The widths used, 140 and 70,
        ' halve exactly.
        pxfin = px - Largeur / 2
        py = YY
        Dim pyfin As Long
        pyfin = YY - Hauteur

        AffichageDiagTriExplo.DrawLine(PlumeTriangle, px, py, pxfin, pyfin)
        PathSelection.AddLine(px, py, pxfin, pyfin)

        px = pxfin
        pxfin = XX

        py = pyfin
        pyfin = YY
        AffichageDiagTriExplo.DrawLine(PlumeTriangle, px, py, pxfin, pyfin)
        PathSelection.AddLine(px, py, pxfin, pyfin)

        'LA REGION SELECTION PEUT ETRE DESSINER AVEC DRAW MAIS PAS REMPLIR
        'D'OU MANOEUVRE

        Dim NPoints As Long
        Dim RangPoint As Long

        ' The path's points are copied into a PointF array for FillPolygon. Drawing the lines
        ' alone gives only the outline.
        NPoints = PathSelection.PointCount - 1

        Dim ListePoints2(0 To NPoints) As PointF

        For RangPoint = 0 To NPoints
            ListePoints2(RangPoint) = PathSelection.PathPoints(RangPoint)
        Next RangPoint

        AffichageDiagTriExplo.FillPolygon(PinceauTriangle, ListePoints2)
        ' The button check and the point search both run before the pen is disposed, and the
        ' Region lives only inside the Using block.
        DiagTriExploActiverBoutonCouleurPartition(PlumeTriangle)
        Using RegionTriangle As New Region(PathSelection)
            DiagTriExploRechercherPointsDansRegionPartition(RegionTriangle, Couleur)
        End Using
        PlumeTriangle.Dispose()
        PinceauTriangle.Dispose()

    End Sub

    ''' <summary>
    ''' Checks every control of Panel43 whose background colour equals the pen colour. The calls are
    ''' late-bound, so each control there must expose backcolor and checked.
    ''' </summary>
    Private Sub DiagTriExploActiverBoutonCouleurPartition(ByVal PlumeTriangle As Pen)

        Dim laCollection, Element As Object
        laCollection = LireDonnees.Fform1.Panel43.Controls

        For Each Element In laCollection
            If Element.backcolor = PlumeTriangle.Color Then
                Element.checked = True
            End If
        Next

    End Sub


    ''' <summary>
    ''' Writes each row's current value of column NumVarSelectCouleur back to its polygon in the
    ''' triangular diagram; missing values stay missing. Only the maps are redistributed and the
    ''' diagram is not retraced.
    ''' </summary>
    Sub DiagTriExploManquantSelections()

        Dim Rangi As Long
        Dim Identifiant As String
        Dim ModaliteValeurNew As String = "000"

        For Rangi = 1 To UBound(TabloStat)

            Identifiant = IdenDiagTri(Rangi)
            If TabloStat(Rangi).ValeurStat(NumVarSelectCouleur) = StringManquant Then

                ModaliteValeurNew = StringManquant

            Else

                ModaliteValeurNew = TabloStat(Rangi).ValeurStat(NumVarSelectCouleur)

            End If

            MettreAJourVariableExplo(Identifiant, ModaliteValeurNew)
        Next Rangi

        DistribuerCartes("Ecran", 1)

    End Sub
    ''' <summary>
    ''' Clears the diagram selection by setting every non-missing polygon to "000". Missing ones
    ''' keep the missing marker, so they stay apart from the unselected ones. The maps and the
    ''' diagram are then redrawn.
    ''' </summary>
    Sub DiagTriExploAnnulerSelections()

        'On attribue la valeur "000" aux polygones non-selectionnés

        Dim Rangi As Long
        Dim Identifiant As String
        Dim ModaliteValeurNew As String = "000"

        For Rangi = 1 To UBound(TabloStat)

            Identifiant = IdenDiagTri(Rangi)
            If TabloStat(Rangi).ValeurStat(NumVarSelectCouleur) = StringManquant Then

                ModaliteValeurNew = StringManquant

            Else

                ModaliteValeurNew = "000"

            End If

            MettreAJourVariableExplo(Identifiant, ModaliteValeurNew)
        Next Rangi

        DistribuerCartes("Ecran", 1)
        DiagTriExploTracer("Ecran", 1)

    End Sub

    ''' <summary>
    ''' Resets the selection colours first, then closes both exploration windows and clears their
    ''' flags so other code sees them as gone.
    ''' </summary>
    Sub ExploFermerFenetres()

        CouleursSelectionInitialiser()

        Form3.Close()
        YaGraphBivarExplo = False
        Form4.Close()
        YaDiagTriExplo = False

        'on cache la zone des statistiques elem / ens
        Fform1.Panel48.Hide()

        If YaExplo = True Then
            ' When the exploration mode is still on, GroupBox6 is moved so its bottom edge sits 80
            ' pixels above the bottom of the main form.
            Fform1.GroupBox6.Top = Fform1.Height - Fform1.GroupBox6.Height - 80
        End If

    End Sub

    ''' <summary>
    ''' Same as DiagTriExploManquantSelections, but for the bivariate graph's identifiers IdenExplo.
    ''' </summary>
    Sub GraphBivarExploManquantSelections()

        Dim Rangi As Long
        Dim Identifiant As String
        Dim ModaliteValeurNew As String = "000"

        For Rangi = 1 To UBound(TabloStat)

            Identifiant = IdenExplo(Rangi)
            If TabloStat(Rangi).ValeurStat(NumVarSelectCouleur) = StringManquant Then

                ModaliteValeurNew = StringManquant

            Else

                ModaliteValeurNew = TabloStat(Rangi).ValeurStat(NumVarSelectCouleur)

            End If

            MettreAJourVariableExplo(Identifiant, ModaliteValeurNew)
        Next Rangi

        DistribuerCartes("Ecran", 1)


    End Sub
    ''' <summary>
    ''' Same as DiagTriExploAnnulerSelections, but for the bivariate graph, which it then retraces.
    ''' </summary>
    Sub GraphBivarExploAnnulerSelections()

        'On attribue la valeur "000" aux polygones non-selectionnés


        Dim Rangi As Long
        Dim Identifiant As String
        Dim ModaliteValeurNew As String = "000"

        For Rangi = 1 To UBound(TabloStat)

            Identifiant = IdenExplo(Rangi)
            If TabloStat(Rangi).ValeurStat(NumVarSelectCouleur) = StringManquant Then

                ModaliteValeurNew = StringManquant

            Else

                ModaliteValeurNew = "000"

            End If

            MettreAJourVariableExplo(Identifiant, ModaliteValeurNew)
        Next Rangi

        DistribuerCartes("Ecran", 1)
        GraphBivarExploTracer("Ecran", 1)

    End Sub
    ''' <summary>
    ''' Builds a lookup from circle identifiers to their positions in CarteEnCercles. After the
    ''' paired sort, TabRangsCerclesIdentifiants(k) holds the original index of the k-th identifier
    ''' in sorted order. Slot 0 is left as Nothing by ReDim and joins the sort.
    ''' </summary>
    Private Sub JointurePreparerCarteEnCercles()

        'Copie des IdenCercles DANS TABLEAU IDENTIFIANTS JOINTURE
        'Copie des Rangs Automatiques dans TableauRangs PAR TRI (/!\REHABILITATION DES AUTRES RANGS)
        Dim nCerclesTotal As Long
        Dim rangs64 As Long
        nCerclesTotal = UBound(CarteEnCercles)
        ReDim TabCerclesIdentifiants(0 To nCerclesTotal)
        ReDim TabRangsCerclesIdentifiants(0 To nCerclesTotal)

        ' Circles are 1-based in CarteEnCercles, so index 0 is skipped.
        For rangs64 = 1 To nCerclesTotal
            With CarteEnCercles(rangs64)
                TabCerclesIdentifiants(rangs64) = .IdenCercle
                TabRangsCerclesIdentifiants(rangs64) = rangs64
            End With
        Next rangs64

        ' The paired sort moves the ranks with their identifiers. The second sort acts on keys
        ' that are already in order.
        Array.Sort(Of String, String)(TabCerclesIdentifiants, TabRangsCerclesIdentifiants)
        Array.Sort(Of String)(TabCerclesIdentifiants)

    End Sub
    ''' <summary>
    ''' Same layout as the 4-zone partition at half scale: sixteen triangles of width 70 and height
    ''' 61, four per corner or centre zone. The calls with a negative height draw the downward
    ''' triangles that fill the gaps between the upward ones.
    ''' </summary>
    Sub DiagTriExploPartition16Classes()
        Dim CentreXPartition As Long
        Dim CentreYPartition As Long
        Dim Crayon As Graphics
        Crayon = Form4.PictureBox17.CreateGraphics
        CentreXPartition = 70
        CentreYPartition = 61

        DiagTriTrianglePartition(15, 256, CentreXPartition, CentreYPartition, Crayon, "Brown")
        DiagTriTrianglePartition(85, 256, CentreXPartition, CentreYPartition, Crayon, "LightPink")
        DiagTriTrianglePartition(50, 194, CentreXPartition, CentreYPartition, Crayon, "SandyBrown")
        DiagTriTrianglePartition(50, 194, CentreXPartition, -CentreYPartition, Crayon, "Tomato")

        DiagTriTrianglePartition(155, 256, CentreXPartition, CentreYPartition, Crayon, "LightSkyBlue")
        DiagTriTrianglePartition(225, 256, CentreXPartition, CentreYPartition, Crayon, "DarkBlue")
        DiagTriTrianglePartition(190, 194, CentreXPartition, CentreYPartition, Crayon, "MediumTurquoise")
        DiagTriTrianglePartition(190, 194, CentreXPartition, -CentreYPartition, Crayon, "Blue")

        DiagTriTrianglePartition(85, 134, CentreXPartition, CentreYPartition, Crayon, "GreenYellow")
        DiagTriTrianglePartition(155, 134, CentreXPartition, CentreYPartition, Crayon, "LightGreen")
        DiagTriTrianglePartition(120, 72, CentreXPartition, CentreYPartition, Crayon, "DarkGreen")
        DiagTriTrianglePartition(120, 72, CentreXPartition, -CentreYPartition, Crayon, "Lime")

        DiagTriTrianglePartition(85, 134, CentreXPartition, -CentreYPartition, Crayon, "Gold")
        DiagTriTrianglePartition(120, 194, CentreXPartition, -CentreYPartition, Crayon, "MistyRose")
        DiagTriTrianglePartition(155, 134, CentreXPartition, -CentreYPartition, Crayon, "LightCyan")
        DiagTriTrianglePartition(120, 194, CentreXPartition, CentreYPartition, Crayon, "Moccasin")
        Crayon.Dispose()

        ' As in the 4-zone case, the redraw waits until all sixteen zones have been drawn and
        ' searched, then PathSelection is emptied before the colour selectors are shown.
        Temporiser(1)
        'ISSUE 07/07
        DistribuerCartes("Ecran", 1)

        DiagTriExploTracer("Ecran", 1)

        'SPECIFIQUE PARTITIONNEMENT AUTOSELOGENE
        'LONGUE ROUTINE QUI EN FAIT GLOBALE (2012)
        PathSelection.Reset()
        AfficherSelecteursCouleurExplo()
    End Sub

End Module
