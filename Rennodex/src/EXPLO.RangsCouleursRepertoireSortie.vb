' Holds helpers for an exploration view built on the form Fform1 and the module-level triangle
' data. Colour ranks are the 1-based position of a control in Panel43, padded to three digits,
' with "000" when nothing matches. The lasso routine rescales each ternary point, tests it against
' a selection region and hands the point's key and the current rank to MettreAJourVariableExplo.
' The export routine draws the plot to an EMF file, gathers text through ExploProfilsSelections
' and writes it beside the image. The last two subs build fixed-width text tables.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.GC
Imports System.IO


Partial Module EXPLO
    ''' <summary>
    ''' Returns the position of the first Panel43 control whose BackColor name starts with Couleur,
    ''' so the 7th control gives "007".
    ''' </summary>
    Function DiagTriRenvoyerRangCouleursExploPartition(ByVal Couleur As String) As String
        With Fform1

            Dim Compteur As Long
            For Each c In .Panel43.Controls
                Compteur = Compteur + 1
                If InStr(1, c.backcolor.name, Couleur) = 1 Then
                    Dim RangCouleur As String
                    ' Str puts a leading space before positive numbers, so both trims are needed
                    ' before the length test below.
                    RangCouleur = Str(Compteur)
                    RangCouleur = RTrim(RangCouleur)
                    RangCouleur = LTrim(RangCouleur)

                    ' Pads to three digits; ranks of 100 or more fall through unchanged.
                    Select Case Len(RangCouleur)

                        Case 1
                            RangCouleur = "00" & RangCouleur

                        Case 2
                            RangCouleur = "0" & RangCouleur

                    End Select
                    Return RangCouleur
                End If

            Next

        End With

        Return "000"

    End Function

    ''' <summary>
    ''' Assigns the current lasso colour rank to every data point whose rescaled screen position
    ''' falls inside RegionSelection.
    ''' </summary>
    Sub DiagTriExploRechercherPointsDansRegionSelection(ByVal RegionSelection As Region)
        With Fform1

            Dim FacteurMultCoordTriangle As Double
            FacteurMultCoordTriangle = (XtriangleMax - XtriangleMin)

            ' The factor ends up as 100 / (XtriangleMax - XtriangleMin), for example a width of 50
            ' gives (100 - 50) / 50 + 1 = 2. Points from the zoomed sub-triangle are stretched to
            ' the full 0 to 100 range this way.
            FacteurMultCoordTriangle = (100 - FacteurMultCoordTriangle) / FacteurMultCoordTriangle

            FacteurMultCoordTriangle += 1

            Dim X As Long
            For X = 1 To UBound(TabloStat)

                Dim _X As Double
                Dim _Y As Double
                Dim _Z As Double
                _X = X_DiagTri(X)
                _Y = Y_DiagTri(X)
                _Z = Z_DiagTri(X)

                ' A coordinate of -1.0E+99 marks a point with no position, and that point is
                ' skipped.
                If _X = -1.0E+99 Or _Y = -1.0E+99 Or _Z = -1.0E+99 Then GoTo SuivantRegionSelection

                _X -= XtriangleMin
                _Y -= YtriangleMin
                _Z = 100 - (_X + _Y)

                _X = _X * FacteurMultCoordTriangle
                _Y = _Y * FacteurMultCoordTriangle
                ' Z is taken again from the scaled X and Y so that the three coordinates still sum
                ' to 100.
                _Z = 100 - (_X + _Y)

                Dim XEcran As Double
                XEcran = DiagTriExploCoordXTriangle(_X, _Z)
                Dim YEcran As Double
                YEcran = DiagTriExploCoordYTriangle(_Y)

                Dim PointCercleR As PointF
                With PointCercleR
                    .X = XEcran
                    .Y = YEcran
                End With

                Dim PointEstDansRegion As Boolean
                PointEstDansRegion = False
                With RegionSelection
                    ' IsVisible is the actual hit test against the lasso shape, and it uses screen
                    ' coordinates.
                    If RegionSelection.IsVisible(PointCercleR) = True Then PointEstDansRegion = True

                End With

                If PointEstDansRegion = True Then
                    Dim KeyIde As String
                    KeyIde = IdenDiagTri(X)
                    Dim RangCouleur As String
                    RangCouleur = RenvoyerRangCouleursExploSelectionLasso()

                    Dim Ide As String
                    Ide = CopieTabloStat(X)

                    ' A point stays selected only if its Panel44 control, matched by name, is
                    ' checked. A point with no matching control remains selected.
                    For Each c In .Panel44.Controls
                        If c.Name = Ide Then
                            If c.checked = False Then
                                PointEstDansRegion = False
                            End If
                        End If
                    Next
                    If PointEstDansRegion = True Then
                        MettreAJourVariableExplo(KeyIde, RangCouleur)

                    End If

                End If
SuivantRegionSelection:
            Next
        End With
    End Sub

    ''' <summary>
    ''' Gives the 1-based position of the first checked Panel43 control, padded to three digits, or
    ''' "000" if none is checked.
    ''' </summary>
    Function RenvoyerRangCouleursExploSelectionLasso() As String
        With Fform1
            Dim RangCouleur As String
            ' When Form3.CheckBox3 is checked, the missing-value marker is returned in place of
            ' any rank.
            If Form3.CheckBox3.Checked = True Then
                Return StringManquant

            End If

            Dim Compteur As Long

            For Each c In .Panel43.Controls

                Compteur += 1

                If c.checked = True Then

                    RangCouleur = Str(Compteur)
                    RangCouleur = RTrim(RangCouleur)
                    RangCouleur = LTrim(RangCouleur)

                    Select Case Len(RangCouleur)

                        Case 1
                            RangCouleur = "00" & RangCouleur

                        Case 2
                            RangCouleur = "0" & RangCouleur

                    End Select
                    Return RangCouleur

                End If

            Next

        End With

        Return "000"
    End Function

    ''' <summary>
    ''' Plays the named WAV from the startup folder without blocking. An unknown Type leaves the
    ''' path empty, and File.Exists on an empty path returns False, so no sound plays.
    ''' </summary>
    Sub JouerSon(ByVal Type As String)
        Dim Fichier As String
        Fichier = ""
        Select Case Type
            Case "PointNouveau"
                Fichier = DossierDemarrageRennodex & "\PointNouveau.WAV"

            Case "Cloche"
                Fichier = DossierDemarrageRennodex & "\Cloche.WAV"

        End Select
        If File.Exists(Fichier) = True Then
            My.Computer.Audio.Play(Fichier, AudioPlayMode.Background)
        End If

    End Sub

    ''' <summary>
    ''' Asks for a parent folder and creates a subfolder under it. The plot is saved as an EMF file
    ''' in that subfolder, together with a text file.
    ''' </summary>
    Sub ExploRepertoireSortie(ByVal TypeExplo As String)
        With Fform1

            Dim MsgEcr As String
            Dim WhereIsData As String
            WhereIsData = ""
            Dim DefaultFileName As String
            DefaultFileName = ""
            Dim NomFichierTexte As String

            ' The resource strings depend on the plot type, and an unrecognised TypeExplo leaves
            ' them empty.
            Select Case TypeExplo
                Case "DiagTri"
                    WhereIsData = RechercheResource("R325")
                    DefaultFileName = RechercheResource("R326")

                    NomFichierTexte = "\" & RechercheResource("R327") & ".txt"

                Case "GraphBivar"
                    WhereIsData = RechercheResource("R328")
                    DefaultFileName = RechercheResource("R314")
                    NomFichierTexte = "\" & RechercheResource("R329") & ".txt"
            End Select

            Dim FBD As New FolderBrowserDialog
            Dim cheminPilote As String

            With FBD

                .ShowNewFolderButton = True
                .RootFolder = Environment.SpecialFolder.Desktop
                .Description = WhereIsData

                ' A cancelled dialog shows a message and ends the export before anything is
                ' written.
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then

                    cheminPilote = .SelectedPath

                Else
                    cheminPilote = ""

                    MsgEcr = ""
                    MsgEcr = RechercheResource("R330")
                    MsgBox(MsgEcr, MsgBoxStyle.Exclamation)
                    Exit Sub

                End If

            End With


            cheminPilote = cheminPilote & "\" & DefaultFileName
            If Directory.Exists(cheminPilote) = False Then Directory.CreateDirectory(cheminPilote)

            ' The form is repainted before the metafile is drawn.
            .Refresh()

            Dim texte As String
            texte = ""
            Select Case TypeExplo
                Case "DiagTri"
                    MsgEcr = ""
                    MsgEcr = RechercheResource("R326")

                    ' The plot is first drawn into the EMF file, then texte is passed to
                    ' ExploProfilsSelections. The plot is then drawn again with "Ecran" so the
                    ' screen shows it once more.
                    DiagTriExploTracer("MetaFile", cheminPilote & "\" & MsgEcr & ".emf")

                    ExploProfilsSelections(texte)

                    DiagTriExploTracer("Ecran", "")

                Case "GraphBivar"
                    MsgEcr = ""
                    MsgEcr = RechercheResource("R314")

                    GraphBivarExploTracer("MetaFile", cheminPilote & "\" & MsgEcr & ".emf")
                    ExploProfilsSelections(texte)
                    GraphBivarExploTracer("Ecran", "")

            End Select

            MsgEcr = ""
            MsgEcr = RechercheResource("R331")

            Dim w As Object
            ' Any earlier file with the same name is overwritten, using the system's default ANSI
            ' encoding. Dispose flushes the text and closes the file.
            w = New StreamWriter(cheminPilote & "\" & MsgEcr & ".txt", False, System.Text.Encoding.Default)
            w.Write(texte)
            w.Dispose()

        End With

    End Sub
    ''' <summary>
    ''' Appends one row per variable: a label, the name padded to MaxLenNomVar, then one
    ''' right-aligned value for each present class. ClassePresente needs indices 0 to 30.
    ''' </summary>
    Private Sub ExploEcrireValeurs(ByVal CARDJ As Long, ByRef Texte As String, ByVal NomsVariablesSelectionnees() As String, ByVal TableauDeValeurs(,) As Double, ByVal PasAffichage As Integer, ByVal MaxLenNomVar As Integer, ByVal ClassePresente() As Boolean)
        Dim PasTextByVar As Integer
        Dim J As Long
        For J = 1 To CARDJ
            If J < 10 Then
                ' The V is written as a literal, so J = 5 gives "  V05 " and J = 12 gives "  V12
                ' ".
                Texte = Texte + Format(J, "  V0# ")
            Else
                Texte = Texte + Format(J, "  V## ")
            End If
            'Recherche de la longueur du nom
            PasTextByVar = Len(RTrim(NomsVariablesSelectionnees(J)))
            'complément à la taille de nom de variaqble la plus longue:
            PasTextByVar = MaxLenNomVar - PasTextByVar

            ' Names are cut to 40 characters, the same cap ExploEcrireEnTete applies to
            ' MaxLenNomVar.
            Texte = Texte + Mid(RTrim(NomsVariablesSelectionnees(J)), 1, 40) & CAH.RepeterChaine(PasTextByVar, " ") & "  "
            Dim L As Long
            Dim Mid1CalculS As String
            With Fform1
                For L = 0 To 30
                    If ClassePresente(L) = True Then
                        Mid1CalculS = Format(TableauDeValeurs(J, L), "##############0.00")
                        Mid1CalculS = RTrim(Mid1CalculS)
                        ' Left-pads each value to PasAffichage characters. With PasAffichage = 10,
                        ' the value 3.14159 becomes six spaces followed by "3.14".
                        Mid1CalculS = CAH.RepeterChaine(PasAffichage - Len(Mid1CalculS), " ") & Mid1CalculS
                        Texte = Texte & Mid1CalculS
                    End If
                Next
            End With
            Texte = Texte + vbCrLf
        Next


    End Sub
    ''' <summary>
    ''' Writes the column header line for classes 1 to 30. MaxLenNomVar is ByRef, so the
    ''' 40-character cap also applies to the caller's later row padding.
    ''' </summary>
    Private Sub ExploEcrireEnTete(ByRef MaxLenNomVar As Integer, ByRef Texte As String, ByVal PasAffichage As Integer, ByVal ClassePresente() As Boolean)

        'description des colonnes
        If MaxLenNomVar > 40 Then MaxLenNomVar = 40

        Texte = Texte + CAH.RepeterChaine(MaxLenNomVar + PasAffichage + 2, " ") & RechercheResource("R056")

        Dim L As Long
        For L = 1 To 30
            If ClassePresente(L) = True Then
                If L < 10 Then
                    ' Both formats give three digits, for example 7 gives "007" and 12 gives
                    ' "012", right-aligned in a column PasAffichage wide.
                    Texte = Texte + CAH.RepeterChaine(PasAffichage - 3, " ") & Format(L, "00#")
                Else
                    Texte = Texte + CAH.RepeterChaine(PasAffichage - 3, " ") & Format(L, "0##")
                End If
            End If
        Next
        Texte = Texte + vbCrLf
    End Sub
End Module
