' Keeps the undo/redo history of the matrix view, reports the cell under the mouse, reorders rows
' and columns so that neighbours in the factor-analysis coordinates sit next to each other, and
' lays out the main form. All routines share module-level state: the working matrix MatInitialeMGO
' with its row identifiers, names and column labels, the history arrays indexed by slot, and the
' slot counters nAnnulations and nAnnulationsMax. Row distances look identifiers up in AcpIdenMGO
' and read AcpCoordMGO, and column distances read AcpCoordVarMGO, so those results must be filled
' before either reordering runs. Redo and both reorderings end with ReCalculerReAfficherMGO so the
' display matches the new arrays.
Imports System.Math
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports Extensions.System
Imports WinForms = System.Windows.Forms

Partial Module MULTIV_MGO

    ''' <summary>
    ''' Steps forward one slot in the history and copies that slot's row identifiers, names, class
    ''' colours, column labels and matrix back into the working arrays.
    ''' </summary>
    Public Sub RejouerPermutation()
        Dim i, j As Long

        ' When the step would pass the last recorded slot, the counter is put back and the current
        ' slot is reloaded, so the arrays are never read past nAnnulationsMax.
        nAnnulations += 1
        If nAnnulations > nAnnulationsMax Then
            Beep()
            nAnnulations -= 1
        End If

        FormMGO.Label4.Text = RechercheResource("R959") & nAnnulations.ToString
        For i = 1 To NumVarMGO
            IdenVariablesMGO(i) = UndoIdenVariablesMGO(i, nAnnulations)
        Next
        For i = 1 To NumLignesMGO
            IdenMGO(i) = UndoIdenMGO(i, nAnnulations)
            NnomsMGO(i) = UndoNnomsMGO(i, nAnnulations)
            ' Each class colour is kept as three separate components per row, stored in positions
            ' 1 to 3 of the second dimension.
            IdenCouleurClasse(i, 1) = UndoCouleursClassesMGO(i, 1, nAnnulations)                        'Couleur classe
            IdenCouleurClasse(i, 2) = UndoCouleursClassesMGO(i, 2, nAnnulations)
            IdenCouleurClasse(i, 3) = UndoCouleursClassesMGO(i, 3, nAnnulations)
            For j = 1 To NumVarMGO
                IdenVariablesMGO(j) = UndoIdenVariablesMGO(j, nAnnulations)
                MatInitialeMGO(i, j) = UndoMatInitialeMGO(i, j, nAnnulations)
            Next
        Next

        ReCalculerReAfficherMGO()
    End Sub
    ''' <summary>
    ''' The sound is played only when CheckBox1 is ticked, from the Sons folder under the startup
    ''' path, in background mode so the caller does not wait for it.
    ''' </summary>
    Public Sub JouerSonMGO(SonMGO As String)
        Dim SonNom As String
        If FormMGO.CheckBox1.Checked Then
            SonNom = Application.StartupPath & "\Sons\" & SonMGO & ".WAV"
            My.Computer.Audio.Play(SonNom, AudioPlayMode.Background)
        End If
    End Sub
    ''' <summary>
    ''' Makes the current slot the only history entry: it is copied into slot 1, every later slot up
    ''' to nAnnulationsMax is blanked, and both counters return to 1.
    ''' </summary>
    Public Sub ReinitialiserHistorique()
        Dim i, j As Long

        ' The copy into slot 1 has to come before the blanking loop, because the current slot may
        ' be 2 or higher and would otherwise be cleared first.
        For i = 1 To NumVarMGO
            UndoIdenVariablesMGO(i, 1) = UndoIdenVariablesMGO(i, nAnnulations)
        Next
        For i = 1 To NumLignesMGO
            UndoIdenMGO(i, 1) = UndoIdenMGO(i, nAnnulations)
            UndoNnomsMGO(i, 1) = UndoNnomsMGO(i, nAnnulations)
            For j = 1 To NumVarMGO
                UndoMatInitialeMGO(i, j, 1) = UndoMatInitialeMGO(i, j, nAnnulations)
            Next
        Next

        ' This clears up to the old nAnnulationsMax, so it must run before that counter is reset
        ' to 1 further down.
        For k As Long = 2 To nAnnulationsMax
            For j = 1 To NumVarMGO
                UndoIdenVariablesMGO(j, k) = ""
            Next
            For i = 1 To NumLignesMGO
                UndoIdenMGO(i, k) = ""
                UndoNnomsMGO(i, k) = ""
                For j = 1 To NumVarMGO
                    ' Empty matrix cells receive a very large negative value instead of zero, so a
                    ' cleared slot is not mistaken for real data.
                    UndoMatInitialeMGO(i, j, k) = -1.0E+99
                Next
            Next
        Next

        nAnnulations = 1
        nAnnulationsMax = 1
        ' The labels show counts minus one, so after a reset both read 0.
        FormMGO.Label3.Text = RechercheResource("R958") & (nAnnulationsMax - 1).ToString
        FormMGO.Label4.Text = RechercheResource("R959") & (nAnnulations - 1).ToString
        Application.DoEvents()
        TexteJournal = ""
    End Sub
    ''' <summary>
    ''' Returns True only when the history has reached kUndos slots; in that case it first resets
    ''' the history and shows a message, and otherwise it returns False without touching anything.
    ''' </summary>
    Private Function UndoAnnulerAction() As Boolean
        UndoAnnulerAction = False
        If nAnnulationsMax = kUndos Then
            ReinitialiserHistorique()
            MsgBox(RechercheResource("R965") & vbCrLf & vbCrLf &
                    RechercheResource("R966"), MsgBoxStyle.ApplicationModal, "Rennodex")
            UndoAnnulerAction = True
        End If
    End Function

    ''' <summary>
    ''' Hit-tests the drawn cells in row-major order and returns the first cell whose rectangle in
    ''' PileCarresMGO contains the point; both outputs stay 0 when no cell matches or when any
    ''' exception is swallowed.
    ''' </summary>
    Private Sub RechercheIndexSurvolMatriceMGO(PointClic As PointF, ByRef CelluleLigne As Long, ByRef CelluleColonne As Long)
        Dim TractePinceau As New GraphicsPath
        Dim jx, jy As Long

        CelluleLigne = 0
        CelluleColonne = 0
        Try
            For jy = 1 To NumLignesMGO
                For jx = 1 To NumVarMGO
                    ' The path is reset after each miss, so every region tested holds only one
                    ' rectangle.
                    TractePinceau.AddRectangle(PileCarresMGO(jy, jx))
                    Dim CarreRegion As New Region(TractePinceau)
                    If CarreRegion.IsVisible(PointClic) Then
                        CelluleLigne = jy
                        CelluleColonne = jx
                        GoTo CelluleTrouvee
                    End If
                    CarreRegion.Dispose()
                    TractePinceau.Reset()
                Next
            Next
CelluleTrouvee:
            TractePinceau.Dispose()
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Shows a one-line readout of the hovered cell in Label6, or clears it when the pointer is
    ''' outside the matrix.
    ''' </summary>
    Public Sub PointeurSourisSurMGO(PointClic As PointF)
        Dim CelluleLigne, CelluleColonne As Long
        Dim A0 As String = ""
        Dim ValeurExp As Double
        Dim i As Long

        RechercheIndexSurvolMatriceMGO(PointClic, CelluleLigne, CelluleColonne)

        If CelluleLigne = 0 Or CelluleColonne = 0 Then
            FormMGO.Label6.Text = ""
            FormMGO.Label6.Show()
            Exit Sub
        Else
            ' A column whose label contains DENSI or DICHT, in any letter case, holds logarithms,
            ' so its value is passed through Exp before display; a stored 0 therefore shows as 1.
            i = InStr(1, UCase(IdenVariablesMGO(CelluleColonne)), "DENSI")
            If i = 0 Then
                i = InStr(1, UCase(IdenVariablesMGO(CelluleColonne)), "DICHT")
            End If

            If i > 0 Then
                Try
                    ValeurExp = MatInitialeMGO(CelluleLigne, CelluleColonne)
                    ValeurExp = Math.Exp(ValeurExp)
                    A0 = "(L" & CelluleLigne.ToString & " , C" & CelluleColonne.ToString & ")  "
                    A0 = A0 & IdenMGO(CelluleLigne) & " " & NnomsMGO(CelluleLigne) & " : "
                    ' Only the first 40 characters of the column label are kept, and the value is
                    ' rounded to 3 decimals, as in "(L2 , C4)  id name : label = 1.234".
                    A0 = A0 & Mid(IdenVariablesMGO(CelluleColonne), 1, 40) & " = " & Math.Round(ValeurExp, 3).ToString
                Catch ex As Exception
                End Try
            Else
                A0 = "(L" & CelluleLigne.ToString & " , C" & CelluleColonne.ToString & ")  "
                A0 = A0 & IdenMGO(CelluleLigne) & " " & NnomsMGO(CelluleLigne) & " : "
                A0 = A0 & Mid(IdenVariablesMGO(CelluleColonne), 1, 40) & " = " & Math.Round(MatInitialeMGO(CelluleLigne, CelluleColonne), 3).ToString
            End If
            FormMGO.Label6.Text = A0

            FormMGO.Label6.Show()
        End If

    End Sub
    ''' <summary>
    ''' Reorders the rows as a nearest-neighbour chain in factor space, then writes identifiers,
    ''' names and matrix rows back in that order.
    ''' </summary>
    Public Sub PreOrdonnerLignesMGO()
        Dim n2 As Long
        Dim Ligneplusproche As Long
        Dim DDC1, DDC2 As Double
        Dim DDDDI As Long
        Dim QuelleDistance As Double
        Dim TemponNnomsMGO() As String, TemponMatInitialeMGO(,) As Double
        Dim TempoNumLigneDansAcp() As Long, TempoIdenMGO() As String
        Dim iij, jij, LigneEncoursACP1 As Long
        Dim DDI() As Double, DDDI() As Long


        ReDim TempoNumLigneDansAcp(NumLignesMGO)
        n2 = 0
        DDC2 = 1.0E+99
        ' Every ordered pair is scanned, and ties reassign the start row, so the later row of the
        ' closest pair comes first: if rows 2 and 5 are closest, the scan reaches (5,2) after
        ' (2,5) and the chain starts at row 5.
        For i = 1 To NumLignesMGO
            For j = 1 To NumLignesMGO
                If i <> j Then
                    DDC1 = CalculerDistancesLignesMGO(i, j)
                    DDC2 = Math.Min(DDC2, DDC1)
                    If DDC2 = DDC1 Then Ligneplusproche = i
                End If
            Next
        Next
        n2 += 1
        TempoNumLigneDansAcp(n2) = Ligneplusproche

        ' Each pass extends the chain from its last row: the nearest unplaced row is appended,
        ' then any other unplaced rows closer than 500 in ascending order of distance.
        Do
            QuelleDistance = 1.0E+99
            DDDDI = 0
            ReDim DDI(NumLignesMGO), DDDI(NumLignesMGO)

            For j = 1 To NumLignesMGO
                LigneEncoursACP1 = TempoNumLigneDansAcp(n2)
                For j1 = 1 To n2
                    ' Rows already in the chain are skipped, so only unplaced rows are measured
                    ' and collected.
                    If j = TempoNumLigneDansAcp(j1) Then GoTo DejaNumerote
                Next
                DDC1 = CalculerDistancesLignesMGO(LigneEncoursACP1, j)
                DDDDI += 1
                DDI(DDDDI) = DDC1
                DDDI(DDDDI) = j
                QuelleDistance = Math.Min(QuelleDistance, DDC1)
                ' With equal distances the later row number wins.
                If QuelleDistance = DDC1 Then Ligneplusproche = j
DejaNumerote:
            Next

            n2 += 1
            TempoNumLigneDansAcp(n2) = Ligneplusproche

            ' Only the filled slots 1 to DDDDI are sorted.
            Array.Sort(DDI, DDDI, 1, CInt(DDDDI))
            ' Example with four rows starting at row 2 and distances 0.8 to row 1, 0.3 to row 3
            ' and 600 to row 4: row 3 is appended as nearest, the sorted list adds row 1 but not
            ' row 4, and the next pass starts from row 1 and adds row 4.
            ReDim Preserve DDI(DDDDI), DDDI(DDDDI)
            For j = 1 To DDDDI
                ' A distance of exactly zero is excluded from the batch, although that row can
                ' still be chosen as the nearest.
                If DDI(j) < 500.0 And DDI(j) <> 0 Then
                    For j1 = 1 To n2
                        If DDDI(j) = TempoNumLigneDansAcp(j1) Then GoTo TrouveEltdeLAcp
                    Next
                    n2 += 1
                    TempoNumLigneDansAcp(n2) = DDDI(j)
                End If
TrouveEltdeLAcp:
            Next
        Loop Until n2 >= NumLignesMGO

        ' The new order is copied into temporary arrays first, because reading and writing the
        ' same arrays in place would overwrite rows that have not been moved yet.
        ReDim TemponMatInitialeMGO(NumLignesMGO, NumVarMGO)
        ReDim TempoIdenMGO(NumLignesMGO)
        ReDim TemponNnomsMGO(NumLignesMGO)
        For jij = 1 To NumLignesMGO
            TempoIdenMGO(jij) = IdenMGO(TempoNumLigneDansAcp(jij))
            TemponNnomsMGO(jij) = NnomsMGO(TempoNumLigneDansAcp(jij))
            For iij = 1 To NumVarMGO
                TemponMatInitialeMGO(jij, iij) = MatInitialeMGO(TempoNumLigneDansAcp(jij), iij)
            Next iij
        Next jij

        For jij = 1 To NumLignesMGO
            IdenMGO(jij) = TempoIdenMGO(jij)
            NnomsMGO(jij) = TemponNnomsMGO(jij)
            For iij = 1 To NumVarMGO
                MatInitialeMGO(jij, iij) = TemponMatInitialeMGO(jij, iij)
            Next iij
        Next jij

        ReCalculerReAfficherMGO()
    End Sub
    ''' <summary>
    ''' Applies the same nearest-neighbour chaining to the columns, using their factor coordinates,
    ''' and reorders the column labels and matrix columns to match.
    ''' </summary>
    Public Sub PreOrdonnerColonnesMGO()
        Dim n2 As Long
        Dim Colonneplusproche As Long
        Dim DDC1, DDC2 As Double
        Dim DDDDI As Long
        Dim QuelleDistance As Double
        Dim TemponMatInitialeMGO(,) As Double
        Dim TempoNumColonneDansAcp() As Long, TempoIdenVariablesMGO() As String
        Dim iij, jij, ColonneEncoursACP1 As Long
        Dim DDI() As Double, DDDI() As Long

        ' A single column has no other to be ordered against.
        If NumVarMGO < 2 Then Exit Sub
        ReDim TempoNumColonneDansAcp(NumVarMGO)
        n2 = 0
        DDC2 = 1.0E+99
        ' As with rows, the later column of the closest pair starts the chain.
        For i = 1 To NumVarMGO
            For j = 1 To NumVarMGO
                If i <> j Then
                    DDC1 = CalculerDistancesColonnesMGO(i, j)
                    DDC2 = Math.Min(DDC2, DDC1)
                    If DDC2 = DDC1 Then Colonneplusproche = i
                End If
            Next
        Next
        n2 += 1
        TempoNumColonneDansAcp(n2) = Colonneplusproche

        ' Each pass appends the nearest unplaced column, then the unplaced columns closer than 500
        ' and not at zero distance, in ascending order of distance, until every column is placed.
        Do
            QuelleDistance = 1.0E+99
            DDDDI = 0
            ReDim DDI(NumVarMGO), DDDI(NumVarMGO)

            For j = 1 To NumVarMGO
                ColonneEncoursACP1 = TempoNumColonneDansAcp(n2)
                For j1 = 1 To n2
                    If j = TempoNumColonneDansAcp(j1) Then GoTo DejaNumerote
                Next
                DDC1 = CalculerDistancesColonnesMGO(ColonneEncoursACP1, j)
                DDDDI += 1
                DDI(DDDDI) = DDC1
                DDDI(DDDDI) = j
                QuelleDistance = Math.Min(QuelleDistance, DDC1)
                If QuelleDistance = DDC1 Then Colonneplusproche = j
DejaNumerote:
            Next

            n2 += 1
            TempoNumColonneDansAcp(n2) = Colonneplusproche

            ' Only slots 1 to DDDDI are sorted, carrying the column numbers along with their
            ' distances.
            Array.Sort(DDI, DDDI, 1, CInt(DDDDI))
            ReDim Preserve DDI(DDDDI), DDDI(DDDDI)
            For j = 1 To DDDDI
                If DDI(j) < 500.0 And DDI(j) <> 0 Then
                    For j1 = 1 To n2
                        If DDDI(j) = TempoNumColonneDansAcp(j1) Then GoTo TrouveEltdeLAcp
                    Next
                    n2 += 1
                    TempoNumColonneDansAcp(n2) = DDDI(j)
                End If
TrouveEltdeLAcp:
            Next
        Loop Until n2 >= NumVarMGO

        ReDim TemponMatInitialeMGO(NumLignesMGO, NumVarMGO)
        ReDim TempoIdenVariablesMGO(NumVarMGO)
        ' Slot jij of the new order takes the label and the whole column from original column
        ' TempoNumColonneDansAcp(jij).
        For jij = 1 To NumVarMGO
            TempoIdenVariablesMGO(jij) = IdenVariablesMGO(TempoNumColonneDansAcp(jij))
            For iij = 1 To NumLignesMGO
                TemponMatInitialeMGO(iij, jij) = MatInitialeMGO(iij, TempoNumColonneDansAcp(jij))
            Next iij
        Next jij

        For iij = 1 To NumLignesMGO
            For jij = 1 To NumVarMGO
                IdenVariablesMGO(jij) = TempoIdenVariablesMGO(jij)
                MatInitialeMGO(iij, jij) = TemponMatInitialeMGO(iij, jij)
            Next jij
        Next iij

        ReCalculerReAfficherMGO()
    End Sub
    ''' <summary>
    ''' Works like the row distance below, except that the two row identifiers come from the array
    ''' passed in instead of IdenMGO.
    ''' </summary>
    Private Function CalculerDistancesLignesModalMGO(LigneEncours1 As Long, LigneEncours2 As Long, TempoIdenMGO() As String) As Double
        Dim TempoY1 As Double, NumLigne1, NumLigne2 As Long
        Dim SommeDesCD1 As Double
        Dim IDentiAcp1, IDentiAcp2 As String

        '%% recherche de numéro de ligne dans ACP
        NumLigne1 = LigneEncours1
        NumLigne2 = LigneEncours2

        IDentiAcp1 = TempoIdenMGO(NumLigne1)
        IDentiAcp2 = TempoIdenMGO(NumLigne2)
        NumLigne1 = 0
        NumLigne2 = 0

        ' The first entry in AcpIdenMGO with a matching identifier is used, so duplicate
        ' identifiers always resolve to the earliest one.
        For k1 = 1 To NumLignesAcp
            If AcpIdenMGO(k1) = IDentiAcp1 Then
                NumLigne1 = k1
                Exit For
            End If
        Next k1

        For k1 = 1 To NumLignesAcp
            If AcpIdenMGO(k1) = IDentiAcp2 Then
                NumLigne2 = k1
                Exit For
            End If
        Next

        SommeDesCD1 = 0.0
        ' The distance is Euclidean over factors 1 to NFacteursPossibles.
        For NumColonne As Long = 1 To NFacteursPossibles
            TempoY1 = AcpCoordMGO(NumLigne1, NumColonne) - AcpCoordMGO(NumLigne2, NumColonne)
            TempoY1 = TempoY1 * TempoY1
            SommeDesCD1 = SommeDesCD1 + TempoY1
        Next

        CalculerDistancesLignesModalMGO = Math.Sqrt(SommeDesCD1)
    End Function

    ''' <summary>
    ''' Converts two matrix row numbers into rows of the factor results by matching identifiers,
    ''' then returns the Euclidean distance between their factor coordinates.
    ''' </summary>
    Private Function CalculerDistancesLignesMGO(LigneEncours1 As Long, LigneEncours2 As Long) As Double
        Dim TempoY1 As Double, NumLigne1, NumLigne2 As Long
        Dim SommeDesCD1 As Double

        '%% recherche de numéro de ligne dans ACP
        NumLigne1 = LigneEncours1
        NumLigne2 = LigneEncours2

        Dim IDentiAcp1, IDentiAcp2 As String
        IDentiAcp1 = IdenMGO(NumLigne1)
        IDentiAcp2 = IdenMGO(NumLigne2)
        NumLigne1 = 0
        NumLigne2 = 0

        For k1 = 1 To NumLignesAcp 'Longueur de colonne 3(identifiants) de la matrice résultats ACP
            If AcpIdenMGO(k1) = IDentiAcp1 Then
                NumLigne1 = k1
                Exit For
            End If
        Next k1

        For k1 = 1 To NumLignesAcp 'Longueur de colonne 3(identifiants) de la matrice résultats ACP
            If AcpIdenMGO(k1) = IDentiAcp2 Then
                NumLigne2 = k1
                Exit For
            End If
        Next

        SommeDesCD1 = 0.0
        ' Example with two factors and coordinates (1, 2) and (4, 6): (3² + 4²) = 25, so the
        ' distance is 5.
        For NumColonne As Long = 1 To NFacteursPossibles
            TempoY1 = AcpCoordMGO(NumLigne1, NumColonne) - AcpCoordMGO(NumLigne2, NumColonne)
            TempoY1 = TempoY1 * TempoY1
            SommeDesCD1 = SommeDesCD1 + TempoY1
        Next

        CalculerDistancesLignesMGO = Math.Sqrt(SommeDesCD1)

    End Function                     'Fonction CalcDistancesLignes

    ''' <summary>
    ''' Returns the Euclidean distance between two columns, reading AcpCoordVarMGO directly by
    ''' column number with no identifier lookup, so column order must still match the one used by
    ''' the factor analysis.
    ''' </summary>
    Private Function CalculerDistancesColonnesMGO(ColonneEncours1 As Long, ColonneEncours2 As Long) As Double
        Dim TempoY1 As Double
        Dim SommeDesCD1 As Double

        SommeDesCD1 = 0.0
        ' The loop variable runs over factors 1 to NFacteursPossibles, not over matrix rows.
        For NumLigne As Long = 1 To NFacteursPossibles
            TempoY1 = AcpCoordVarMGO(ColonneEncours1, NumLigne) - AcpCoordVarMGO(ColonneEncours2, NumLigne)
            TempoY1 = TempoY1 * TempoY1
            SommeDesCD1 = SommeDesCD1 + TempoY1
        Next

        CalculerDistancesColonnesMGO = Math.Sqrt(SommeDesCD1)

    End Function                   'Fonction CalcDistancesColonnes


    ''' <summary>
    ''' Restores Fform1's layout: GroupBox3 becomes a 255-pixel full-height strip 10 pixels from the
    ''' right edge, several group boxes are centred, and GroupBox6 sits 80 pixels above the bottom
    ''' edge.
    ''' </summary>
    Public Sub ReAfficherForm1MGO()
        Dim TpLeft, TpTop As Integer

        Fform1.GroupBox3.Top = 0
        Fform1.GroupBox3.Height = Fform1.Height
        Fform1.GroupBox3.Width = 255
        Fform1.GroupBox3.Left = Fform1.Width - Fform1.GroupBox3.Width - 10

        CentrerControleMGO(TpLeft, TpTop, Fform1.GroupBox2.Width, Fform1.GroupBox2.Height)
        Fform1.GroupBox2.Left = TpLeft
        Fform1.GroupBox2.Top = TpTop

        Fform1.GroupBox6.Top = Fform1.Height - Fform1.GroupBox6.Height - 80

        CentrerControleMGO(TpLeft, TpTop, Fform1.GroupBox12.Width, Fform1.GroupBox12.Height)
        Fform1.GroupBox12.Left = TpLeft
        Fform1.GroupBox12.Top = TpTop

        CentrerControleMGO(TpLeft, TpTop, Fform1.GroupBox13.Width, Fform1.GroupBox13.Height)
        Fform1.GroupBox13.Left = TpLeft
        Fform1.GroupBox13.Top = TpTop

        CentrerControleMGO(TpLeft, TpTop, Fform1.GroupBox18.Width, Fform1.GroupBox18.Height)
        Fform1.GroupBox18.Left = TpLeft
        Fform1.GroupBox18.Top = TpTop

        CentrerControleMGO(TpLeft, TpTop, Fform1.GroupBox21.Width, Fform1.GroupBox21.Height)
        Fform1.GroupBox21.Left = TpLeft
        Fform1.GroupBox21.Top = TpTop

        CentrerControleMGO(TpLeft, TpTop, Fform1.GroupBox26.Width, Fform1.GroupBox26.Height)
        Fform1.GroupBox26.Left = TpLeft
        Fform1.GroupBox26.Top = TpTop

        If YaAffichageMultiple Then Fform1.Panel45.Show()
        Fform1.GroupBox3.Show()
        MenuForm1Enabled()
        ' Button1 is enabled before PerformClick because a disabled button does not raise its
        ' Click event.
        Fform1.Button1.Enabled = True
        Fform1.Button1.PerformClick()
        Fform1.GroupBox23.Hide()
        Fform1.Button11.Hide()

    End Sub
    ''' <summary>
    ''' Returns the position that centres a control horizontally and puts it one third of the way
    ''' down Fform1.
    ''' </summary>
    Private Sub CentrerControleMGO(ByRef DecalageLargeur As Int32, ByRef DecalageHauteur As Int32,
                                    LargeurControle As Int32, HauteurControle As Int32)
        Dim LargeurForm As Int32 = Fform1.Width
        Dim HauteurForm As Int32 = Fform1.Height

        ' Example: on a 1200 x 900 form a 400 x 300 control gets left 400 and top 200; CInt rounds
        ' halves to even, so 200.5 becomes 200.
        DecalageLargeur = CInt((LargeurForm - LargeurControle) / 2.0)
        DecalageHauteur = CInt((HauteurForm - HauteurControle) / 3.0)

    End Sub

End Module
