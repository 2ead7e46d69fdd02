' Turns the variable selected in FormMGO.ListBox8 into per-polygon colours and a sorted list of
' its distinct values, and can then reorder the grid's rows by that list.
' ColorierAvecVariableNominaleMGO reads TabloStat and fills IdenCouleursMGO (identifier, colour or
' raw value, raw value) and ModalitesTrieesMGO. OrdonnerAvecVariableNominaleMGO reads
' ModalitesTrieesMGO and regroups the rows of IdenMGO, NnomsMGO and MatInitialeMGO by matching
' each value against ModalJointureMGO. After reordering, UndoEnregistrer stores the new state in
' the next undo slot and ReCalculerReAfficherMGO recomputes and redraws.
Option Strict Off
Option Explicit On

Imports System.Math
Partial Module ModuleMGO

    ''' <summary>
    ''' Works in two modes. Variables whose name contains "MGO_" or "OGM_" keep their raw values as
    ''' colours. Every other variable is mapped through a three-digit code to a colour name. In
    ''' IdenCouleursMGO, column 1 gets the identifier, column 2 the colour (or raw value) and column
    ''' 3 the raw value.
    ''' </summary>
    Public Sub ColorierAvecVariableNominaleMGO()

        Dim j As Long
        Dim VarNomColor As String = ""
        Dim Modalite As String = ""
        Dim Modalite2 As String = ""
        Dim i As Long
        Dim ii As Long
        Dim nm As Long
        Dim J2 As Long
        Dim kk As Long
        Dim LongueurModalite As Long
        Dim Lettre As String
        Dim CodeModalite As String
        Dim i1 As Long
        Dim i2 As Long
        Dim nbmnv As Long
        Dim NumeriqueDouble() As Double
        Dim NumeriqueString() As String


        ' An empty TypeTraitementMGO only deselects item 0 and leaves. Any other unlisted type
        ' skips the list box and continues with j = 0, which later gives every polygon the input
        ' "000".
        Select Case TypeTraitementMGO
            Case "colorier", "ordonner"
                j = FormMGO.ListBox8.SelectedIndex
                VarNomColor = FormMGO.ListBox8.SelectedItem
            Case Else
                If TypeTraitementMGO <> "" Then GoTo PasDeR
                j = 0
                FormMGO.ListBox8.SetSelected(0, False)
                VarNomColor = FormMGO.ListBox8.SelectedItem
                Exit Sub
PasDeR:
        End Select

        'calcul de npolygones
        npolygones = UBound(TabloStat)

        ' Rows run from 0 to npolygones so that row i matches TabloStat(i); row 0 and column 0
        ' stay unused.
        ReDim IdenCouleursMGO(0 To npolygones, 3)

        Select Case TypeTraitementMGO
            Case "colorier", "ordonner"
                If InStr(1, VarNomColor, "MGO_") > 0 Or InStr(1, VarNomColor, "OGM_") > 0 Then
                    For i = 1 To npolygones
                        With TabloStat(i)
                            Modalite = .ValeurStat(RangVariablesColoriageMGO(FormMGO.ListBox8.SelectedIndex))
                            IdenCouleursMGO(i, 1) = .Iden
                            IdenCouleursMGO(i, 2) = Modalite
                            IdenCouleursMGO(i, 3) = Modalite
                        End With
                    Next i
                    ' Distinct values are collected in first-seen order, not sorted: values B, A,
                    ' B give ModalitesTrieesMGO = B, A.
                    Modalite = TabloStat(1).ValeurStat(RangVariablesColoriageMGO(FormMGO.ListBox8.SelectedIndex))
                    nm = 1
                    ReDim Preserve ModalitesTrieesMGO(0 To nm)
                    ModalitesTrieesMGO(nm) = Modalite
                    For i = 1 To npolygones
                        Modalite = TabloStat(i).ValeurStat(RangVariablesColoriageMGO(FormMGO.ListBox8.SelectedIndex))
                        For ii = 1 To nm
                            If ModalitesTrieesMGO(ii) = IdenCouleursMGO(i, 2) Then GoTo SuivI
                        Next ii
                        nm = nm + 1
                        ReDim Preserve ModalitesTrieesMGO(0 To nm)
                        ModalitesTrieesMGO(nm) = Modalite
SuivI:
                    Next i
                    Exit Sub
                End If
        End Select

        'variable(s) nominale(s)
        If j >= 0 Then

            nModalites = 0
            ReDim Modalites(0)
            Dim TabloModalitesNonVides(0) As String

            npolygones = UBound(TabloStat)
            Dim ModaliteInput(npolygones) As String

            ReDim IdenCouleursMGO(0 To UBound(TabloStat), 3)

            'nombre de modalités non vides de la variable
            nbmnv = 0
            '---ajouté le 25 12 19------------------------------------------------------
            ReDim Preserve TabloModalitesNonVides(npolygones)
            ' When j is 0 every row gets the placeholder input "000". Otherwise the raw value is
            ' read, and only values different from StringManquant enter the list used to build the
            ' distinct modalities.
            For i = 1 To npolygones
                With TabloStat(i)
                    IdenCouleursMGO(i, 1) = .Iden
                    If j > 0 Then
                        Modalite = .ValeurStat(RangVariablesColoriageMGO(FormMGO.ListBox8.SelectedIndex))
                        ModaliteInput(i) = Modalite
                    Else
                        ModaliteInput(i) = "000"
                    End If
                    If Modalite <> StringManquant Then
                        nbmnv = nbmnv + 1
                        TabloModalitesNonVides(nbmnv) = Modalite
                    End If
                End With
            Next i
            '---------------------------------------------

            'liste TRIEE des modalites ACTIVES
            nModalites = 0
            ' Builds Modalites(1..nModalites) as the distinct non-missing values in first-seen
            ' order; Modalites(0) stays as left by ReDim.
            For i1 = 1 To nbmnv
                Modalite = TabloModalitesNonVides(i1)
                For i2 = 1 To nModalites
                    If Modalites(i2) = Modalite Then GoTo Suiv32
                Next i2
                nModalites = nModalites + 1
                ReDim Preserve Modalites(0 To nModalites)
                Modalites(nModalites) = Modalite
Suiv32:
            Next i1

            ' More than 138 distinct values stops the colouring with a warning and reselects item
            ' 0 of the list.
            If nModalites > 138 Then
                Modalite = ""
                Modalite = _
                    RechercheResource("R320") + vbCrLf + _
                        " « " + FormMGO.ListBox8.SelectedItem + " » " + RechercheResource("R321") + _
                        Str(nModalites) + " " + RechercheResource("R322") + vbCrLf + _
                        RechercheResource("R323") + vbCrLf + vbCrLf + RechercheResource("R324")

                MsgBox(Modalite, MsgBoxStyle.Exclamation)
                FormMGO.ListBox8.SetSelected(0, True)
                Exit Sub
            End If

            'tri alphabétique
            'cas des variables numériques: les modalités sont ordonnees numeriquement
            'ajouté le 25 12 19------------------------------------------
            i1 = 0
            ' i1 counts characters other than digits, E, +, -, point and comma across all values.
            ' A single such character anywhere makes the whole variable sort as text, so 10, 9,
            ' 2,5 sort as numbers while 10, 9, x sort as strings.
            For i2 = 1 To nModalites
                Modalite = Modalites(i2)
                LongueurModalite = Len(Modalite)
                For kk = 1 To LongueurModalite
                    Lettre = Mid(Modalite, kk, 1)
                    Select Case Lettre
                        Case "0"
                        Case "1"
                        Case "2"
                        Case "3"
                        Case "4"
                        Case "5"
                        Case "6"
                        Case "7"
                        Case "8"
                        Case "9"
                        Case "E"
                        Case "+"
                        Case "-"
                        Case "."
                        Case ","
                        Case Else
                            i1 = i1 + 1
                    End Select
                Next kk
            Next i2
            ReDim NumeriqueDouble(0 To nModalites)
            ReDim NumeriqueString(0 To nModalites)
            For i2 = 1 To nModalites
                Modalite = Modalites(i2)
                Select Case i1
                    Case 0
                        ' The comma is turned into a point before Val, so "2,5" reads as 2.5.
                        NumeriqueDouble(i2) = Val(Modalite.Replace(",", "."))
                    Case Is > 0

                        NumeriqueString(i2) = Modalite

                End Select
            Next i2


            Select Case i1
                Case 0
                    ' Array.Sort with keys and items reorders Modalites together with the keys
                    ' over indexes 1..nModalites, so Modalites(k) stays the original text of the
                    ' k-th sorted value; index 0 is left out of the sort.
                    Array.Sort(NumeriqueDouble, Modalites, 1, nModalites)
                Case Is > 0
                    Array.Sort(NumeriqueString, Modalites, 1, nModalites)
            End Select

            ReDim ModalitesTrieesMGO(0 To nModalites)
            For i2 = 1 To nModalites
                Select Case i1
                    Case 0
                        ' Numeric variables get their sorted values re-rendered by
                        ' Double.ToString, so the text can differ from the source; "05" becomes
                        ' "5".
                        ModalitesTrieesMGO(i2) = NumeriqueDouble(i2).ToString
                    Case Is > 0
                        ModalitesTrieesMGO(i2) = NumeriqueString(i2)
                End Select
            Next i2

            CodeModalite = "000"
            For i = 1 To UBound(TabloStat)
                Modalite = ModaliteInput(i)

                ' Inputs 000 to 030 are used as codes directly: Val("007") gives 7, and the
                ' padding below turns it back into "007". Any other value is coded by its rank in
                ' the sorted Modalites, so the third sorted value gives "3" and then "003".
                Select Case Modalite
                    Case "000", "001", "002", "003", "004", "005", "006", "007", "008", "009", "010", "011", "012", "013", "014", _
                            "015", "016", "017", "018", "019", "020", "021", "022", "023", "024", "025", "026", "027", "028", "029", "030"
                        CodeModalite = Val(Modalite)
                    Case Else
RechercherLaModalite:
                        'Recherche du rang
                        nm = -1
                        ' The search starts at index 0, so a value equal to Modalites(0) gets rank
                        ' 0. A value that is not found keeps StringManquant as its code.
                        For J2 = 0 To nModalites
                            If Modalites(J2) = Modalite Then
                                nm = J2
                                Exit For
                            End If
                        Next J2
                        If nm = -1 Then
                            'modalité manquante
                            CodeModalite = StringManquant
                        Else
                            ' Str puts a leading space before positive numbers, hence the trims.
                            CodeModalite = Str(nm)
                            CodeModalite = RTrim(CodeModalite)
                            CodeModalite = LTrim(CodeModalite)
                        End If
                End Select
                ' Pads to three digits, so 7 becomes 007 and 12 becomes 012; codes of any other
                ' length pass unchanged.
                Select Case Len(CodeModalite)
                    Case 1
                        CodeModalite = "00" & CodeModalite
                    Case 2
                        CodeModalite = "0" & CodeModalite
                End Select

                'pour la modalité i2 chercher le nom de sa couleur
                Modalite2 = NomCouleurModalitesDansListeMGO(CodeModalite) 'dans la liste des couleurs COULEURSMODALITES

                'Type texte
                'enlever le _ à la fin
                j = InStr(1, Modalite2, "_")
                ' The colour entry is read up to its first underscore. j is reused here and no
                ' longer holds the list index.
                Modalite = Mid(Modalite2, 1, j - 1)
                IdenCouleursMGO(i, 2) = Modalite
                ' Column 3 keeps the raw input so the original value stays next to its colour.
                IdenCouleursMGO(i, 3) = ModaliteInput(i)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Regroups rows in the order of ModalitesTrieesMGO. For each value in turn, every row whose
    ''' ModalJointureMGO equals it is appended, and rows keep their original relative order. With
    ''' sorted values A, B and rows B, A, B, the new order is rows 2, 1, 3.
    ''' </summary>
    Public Sub OrdonnerAvecVariableNominaleMGO()

        ' The new order is built in temporary copies so that reading MatInitialeMGO, IdenMGO and
        ' NnomsMGO is not disturbed while rows are being placed; index 0 of each copy is unused.
        Dim MatModèle(,) As Double
        ReDim MatModèle(NumLignesMGO, NumVarMGO)
        Dim ModèleOrdonnéNNoms(NumLignesMGO) As String
        Dim ModèleOrdonnéNoms(NumLignesMGO) As String
        Dim iModalite As String
        Dim nm As Long, kk As Long, ii As Long
        Dim i As Long

        nm = 0
        For ii = 1 To UBound(ModalitesTrieesMGO)
            iModalite = ModalitesTrieesMGO(ii)
            For i = 1 To NumLignesMGO
                If ModalJointureMGO(i) = iModalite Then
                    nm = nm + 1
                    ModèleOrdonnéNoms(nm) = IdenMGO(i)
                    ModèleOrdonnéNNoms(nm) = NnomsMGO(i)
                    For kk = 1 To NumVarMGO
                        MatModèle(nm, kk) = MatInitialeMGO(i, kk)
                    Next kk
                End If
            Next i
        Next ii
        'bouclage
        For i = 1 To NumLignesMGO
            ' Copies the regrouped rows back in place, position by position from 1 to
            ' NumLignesMGO.
            IdenMGO(i) = ModèleOrdonnéNoms(i)
            NnomsMGO(i) = ModèleOrdonnéNNoms(i)
            For kk = 1 To NumVarMGO
                MatInitialeMGO(i, kk) = MatModèle(i, kk)
            Next kk
        Next i

        ' The reordered state is recorded as an undo step before recomputing and redrawing.
        UndoEnregistrer()
        ReCalculerReAfficherMGO()
    End Sub

    ''' <summary>
    ''' Each call takes the next undo slot and sets nAnnulationsMax to that same number, so the
    ''' maximum shown never exceeds the slot just written. The Undo arrays must already have room
    ''' for index nAnnulations, because nothing here resizes them.
    ''' </summary>
    Public Sub UndoEnregistrer()
        Dim i As Long, k As Long, j As Long
        nAnnulations = nAnnulations + 1
        nAnnulationsMax = nAnnulations

        FormMGO.Label3.Text = RechercheResource("R958") & nAnnulationsMax.ToString
        FormMGO.Label4.Text = RechercheResource("R959") & nAnnulations.ToString

        For j = 1 To NumVarMGO
            UndoIdenVariablesMGO(j, nAnnulations) = IdenVariablesMGO(j)
        Next j

        For i = 1 To NumLignesMGO
            UndoIdenMGO(i, nAnnulations) = IdenMGO(i)
            UndoNnomsMGO(i, nAnnulations) = NnomsMGO(i)
            For k = 1 To NumVarMGO
                UndoMatInitialeMGO(i, k, nAnnulations) = MatInitialeMGO(i, k)
            Next k
        Next i

        ' Columns 1 to 3 of IdenCouleurClasse are saved for each row along with the data, so a
        ' later restore can bring back the class colours too.
        For i = 1 To NumLignesMGO
            UndoCouleursClassesMGO(i, 1, nAnnulations) = IdenCouleurClasse(i, 1)
            UndoCouleursClassesMGO(i, 2, nAnnulations) = IdenCouleurClasse(i, 2)
            UndoCouleursClassesMGO(i, 3, nAnnulations) = IdenCouleurClasse(i, 3)
        Next i

    End Sub

    ''' <summary>
    ''' All recalculation calls run before the drawing call, which receives HauteurCarreMGO after
    ''' CalculerHauteurCarre has run.
    ''' </summary>
    Public Sub ReCalculerReAfficherMGO()

        MinMaxMGO()

        CalculerPctMGO()

        'réaffichage
        CalculerHauteurCarre()
        TracerMGO(HauteurCarreMGO, "Ecran")
    End Sub


End Module
