''' <summary>
''' Loads a tab-separated statistics text file into shared tables. StatLireFichierTexte opens the
''' file and passes the header to StatLireNomVariablesFichierTexte, which sets the column names and
''' the PointA/PointB link flag. It then sends each data line to StatLireLigne, which splits the
''' fields with StatRechercherChamps and writes the identifier, an optional name and the numeric
''' values into TabloStat. StatAllouerMemoire grows TabloStat in blocks of 10 000 rows as needed.
''' The header must be read first, because NumVarStat, NomVarStat, PosPointB and YaLienNouveau, all
''' set there, control how every data line is handled.
''' </summary>
Module FICHIER_LIRE_TEXTE

    Public Sub StatLireFichierTexte(FichierStat As String)

        Dim FinEtablirSanAudela As Boolean = True
        Dim FichierVariableNom As Boolean

        Dim DebutAccolade As Long
        Dim FinAccolade As Long
        Dim reader As Object
        Dim txt As String
        Dim txtpos As Long
        Dim codepage As String
        Dim PosPara As Long

        FichierVariableNom = False

        codepage = ""

        ' An encoding name may sit in the file name between the first "{" and the first "}": for
        ' "stats{utf-8}.txt", codepage becomes "utf-8". If "}" comes before "{", Mid gets a
        ' negative length and throws, and the empty Catch leaves the default encoding in use.
        DebutAccolade = InStr(1, FichierStat, "{")
        FinAccolade = InStr(1, FichierStat, "}")

        Try
            If DebutAccolade > 0 And FinAccolade > 0 Then
                codepage = Mid(FichierStat, DebutAccolade + 1, FinAccolade - DebutAccolade - 1)
                FichierVariableNom = True
            End If
        Catch ex As Exception
        End Try

        Form8.Label5.Text = RechercheResource("T0601")

        ' The bar is sized in bytes but advanced by the character counts of lines without their
        ' line breaks, so its position is only approximate.
        Dim TailleFichier As Long = FileSystem.FileLen(FichierStat)

        Fform1.GroupBox2.Text = RechercheResource("T0485") + " : " + IO.Path.GetFileName(FichierStat)

        BarreInitialiser_Form1(TailleFichier)

        If FichierVariableNom = False Then
            reader = New IO.StreamReader(FichierStat, System.Text.Encoding.Default)
        Else
            Try
                ' An unknown encoding name falls back to the system default encoding and warns the
                ' user, and reading continues.
                reader = New IO.StreamReader(FichierStat, System.Text.Encoding.GetEncoding(codepage))
            Catch
                reader = New IO.StreamReader(FichierStat, System.Text.Encoding.Default)
                ErreurEncodage(codepage)
            End Try
        End If

        Try
            txt = reader.ReadLine()

            txtpos = Len(txt)

            StatLireNomVariablesFichierTexte(txt)

            Dim OffsetDebutStat As Integer

            NomsDansStats = False
            okVariableNom = False

            ' If RechercheVariableNom recognises the second header column as a name column,
            ' columns 1 and 2 (identifier and name) are kept out of the values and OffsetDebutStat
            ' is 2; otherwise only column 1 is kept out.
            okVariableNom = RechercheVariableNom(UCase(NomColFichierStat(2)))

            If okVariableNom = True Then
                OffsetDebutStat = 2
                NomsDansStats = True
                NomVariableNom = NomColFichierStat(2)
            Else
                OffsetDebutStat = 1
                NomsDansStats = False
                NomVariableNom = ""
            End If

            ' FinEtablirSanAudela is always True, so this case is simply the True branch.
            Select Case NomsDansStats
                Case False
                    Form8.Label8.Text = RechercheResource("T0600")
                Case FinEtablirSanAudela
                    Form8.Label8.Text = RechercheResource("T0599") + " (" + NomVariableNom + ")"
            End Select

            Form8.Label7.Text = RechercheResource("T0598") + NumColFichierStat.ToString

            Dim nom As String

            For i As Long = 1 To NumColFichierStat

                nom = NomColFichierStat(CInt(i))
                nom = Trim(nom)

                ' Removes the spaces just before the first "_R_", "_Q_" or "_N_" marker (tested in
                ' that order), plus any leading spaces: "Age _R_x" becomes "Age_R_x". Names
                ' without a marker are not written back, so they are not trimmed either.
                PosPara = InStr(1, nom, "_R_")
                If PosPara = 0 Then PosPara = InStr(1, nom, "_Q_")
                If PosPara = 0 Then PosPara = InStr(1, nom, "_N_")
                If PosPara > 0 Then
                    Dim n1 As String = Mid(nom, 1, PosPara - 1)
                    n1 = Trim(n1)
                    n1 = n1 + Mid(nom, PosPara)
                    NomColFichierStat(CInt(i)) = n1
                End If
            Next

            ' Value slots are numbered from 1. With 6 columns and an offset of 2, NumVarStat is 4
            ' and slot j holds column j + 2.
            NumVarStat = NumColFichierStat - OffsetDebutStat
            ReDim Preserve TypeStat(NumVarStat)
            ReDim NomVarStat(NumVarStat)


            For i As Long = 1 To NumVarStat
                NomVarStat(CInt(i)) = NomColFichierStat(CInt(i + OffsetDebutStat))
            Next

            ' Starts from a single element. Rows are added by StatAllouerMemoire when
            ' StatLireLigne first writes past the upper bound.
            ReDim TabloStat(0)
            ReDim TabloStat(0).ValeurStat(0)


            'Cette variable est remise a vide/0 pour remplissage de TabloStat
            NumLignesFichierStat = 0

            Do
                txt = reader.ReadLine()

                ' Len of Nothing is 0, so the final read adds nothing to the progress position.
                txtpos += Len(txt)
                BarreMAJ_Form1(txtpos)

                ' VB treats an empty string as equal to Nothing, so reading stops at the end of
                ' the file and also at the first blank line.
                If txt = Nothing Then Exit Do

                NumLignesFichierStat = NumLignesFichierStat + 1
                StatLireLigne(txt, NumLignesFichierStat, OffsetDebutStat)
            Loop While txt <> Nothing
            BarreFermer_Form1()

            ' In the PointA/PointB layout, value slot 1 is removed by shifting every later slot
            ' and name one place left, and the count drops by one. When PointB directly follows
            ' the skipped columns, that slot is the PointB column, whose text went into Iden
            ' instead of a value.
            If YaLienNouveau Then
                For i As Long = 1 To NumLignesFichierStat ' Attention : lors du passage à 200 000 co ça met un sacré p...

                    For j As Long = 1 To NumVarStat - 1

                        TabloStat(i).ValeurStat(CInt(j)) = TabloStat(i).ValeurStat(CInt(j + 1))

                    Next j

                Next i

                For j As Long = 1 To NumVarStat - 1

                    NomVarStat(CInt(j)) = NomVarStat(CInt(j + 1))

                Next

                NumVarStat = NumVarStat - 1
            End If

            ' Cuts off the unused capacity left by block allocation, so the upper bound equals the
            ' number of rows read.
            ReDim Preserve TabloStat(NumLignesFichierStat)

            reader.Close()

        Catch ex As Exception

            ' Any failure while reading shows the file name and the error message, then ends the
            ' whole application with End.
            Dim err_msg As String = RechercheResource("T0158") + vbCrLf
            err_msg = err_msg + vbCrLf + FichierStat + vbCrLf + vbCrLf + ex.Message + vbCrLf + vbCrLf
            err_msg = err_msg + RechercheResource("T0148")

            MsgBox(err_msg, MsgBoxStyle.Critical, "Rennodex")
            End
        End Try

        Form8.Label6.Text = RechercheResource("T0597") + NumLignesFichierStat.ToString

    End Sub
    ''' <summary>
    ''' Grows TabloStat by 10 000 elements past its current upper bound. It gives each element from
    ''' the current row to the new end a ValeurStat array with slots 0 to NumVarStat. On the first
    ''' call, bound 0 becomes 10 000 and elements 1 to 10 000 are sized; row 10 001 triggers the
    ''' next call, which grows it to 20 000.
    ''' </summary>
    Private Sub StatAllouerMemoire()

        ' Allocation de mémoire par blocs. 1 bloc : 10 000 Ca permet d'observer les choses d'un coup d'oeil.

        Const bloc As Integer = 10000

        Dim TailleMemoire As Long = UBound(TabloStat) + bloc

        ReDim Preserve TabloStat(TailleMemoire)

        For i As Long = NumLignesFichierStat To TailleMemoire

            ReDim Preserve TabloStat(i).ValeurStat(NumVarStat)

        Next

    End Sub
    ''' <summary>
    ''' Splits the header line into column names, cleans each one and detects the PointA/PointB link
    ''' layout. It resets YaLienNouveau, PosPointA and PosPointB first, so a previous file leaves no
    ''' trace.
    ''' </summary>
    Private Sub StatLireNomVariablesFichierTexte(txt As String)

        Dim NbPointA As Integer = 0
        Dim NumChamp As Integer
        Dim Champs() As String

        YaLienNouveau = False

        PosPointA = 0
        PosPointB = 0
        StatRechercherChamps(txt, Champs, NumChamp)

        NumColFichierStat = NumChamp

        ReDim NomColFichierStat(NumChamp)

        For i As Long = 1 To NumColFichierStat

            Dim s As String = Champs(CInt(i))

            ' "&" is dropped, and "#" and apostrophes become "_". NomColFichierStat keeps each
            ' name's case, and only the upper-cased copy is used for the PointA/PointB tests.
            s = Replace(s, "&", "")
            ' MIS DEBUT janvier 2023 car caractère illégal dans DBF
            s = Replace(s, "#", "_")
            ' MIS FIN janvier 2023

            s = Replace(s, "(((((", "[")
            ' Runs of up to five parentheses become one bracket. Longer runs leave several
            ' brackets, which the passes below merge: "Pop((2010))" gives "Pop[2010]".
            s = Replace(s, "((((", "[")
            s = Replace(s, "(((", "[")
            s = Replace(s, "((", "[")
            s = Replace(s, "(", "[")

            s = Replace(s, ")))))", "]")
            s = Replace(s, "))))", "]")
            s = Replace(s, ")))", "]")
            s = Replace(s, "))", "]")
            s = Replace(s, ")", "]")

            ' Collapses bracket runs, including brackets that were already in the name, into
            ' single brackets.
            s = Replace(s, "[[[[[", "[")
            s = Replace(s, "[[[[", "[")
            s = Replace(s, "[[[", "[")
            s = Replace(s, "[[", "[")

            s = Replace(s, "]]]]]", "]")
            s = Replace(s, "]]]]", "]")
            s = Replace(s, "]]]", "]")
            s = Replace(s, "]]", "]")

            s = Replace(s, "'", "_")

            s = Trim(s)

            NomColFichierStat(CInt(i)) = s

            s = UCase(s)

            ' PointA is recognised only in column 1 and PointB only in column 2 or 3, under any of
            ' five spellings. PosPointB keeps the last matching column.
            Select Case i
                Case 1
                    If s = "POINTA" Or s = "PONTOA" Or s = "PUNTOA" Or s = "PUNCTA" Or s = "PUNKTA" Then
                        NbPointA = NbPointA + 1
                        PosPointA = 1
                    End If
                Case 2,
                     3
                    If s = "POINTB" Or s = "PONTOB" Or s = "PUNTOB" Or s = "PUNCTB" Or s = "PUNKTB" Then
                        NbPointA = NbPointA + 1
                        PosPointB = i
                    End If
            End Select

        Next

        ' Two counted matches, normally PointA plus PointB, switch on the link layout.
        If NbPointA = 2 Then YaLienNouveau = True 'pour ceux qui ont un PointB avec les deux coords

    End Sub
    ''' <summary>
    ''' Parses one data line into TabloStat(NumLignesFichierStat). The parameter shadows the module
    ''' counter of the same name and carries the same row number.
    ''' </summary>
    Private Sub StatLireLigne(txt As String, NumLignesFichierStat As Long, OffsetDebutStat As Integer)

        Dim NumChamp As Integer
        Dim Champs() As String

        StatRechercherChamps(txt, Champs, NumChamp)

        ' Writing Matched doubles as a bounds check: an out-of-range index throws,
        ' StatAllouerMemoire adds a block, and the write is retried.
        Try
            TabloStat(NumLignesFichierStat).Matched = 0
        Catch ex As Exception
            StatAllouerMemoire()
            TabloStat(NumLignesFichierStat).Matched = 0
        End Try

        For i As Long = 1 To NumChamp

            Champs(CInt(i)) = LTrim(Champs(CInt(i)))
            Champs(CInt(i)) = RTrim(Champs(CInt(i)))

            Dim s As String = Champs(CInt(i))

            Select Case i

                ' Column 1 is the identifier. Single parentheses become brackets here, without the
                ' run merging used for header names.
                Case 1

                    s = Replace(s, "&", "")
                    ' MIS DEBUT janvier 2023 car caractère illégal dans DBF
                    s = Replace(s, "#", "_")
                    ' MIS FIN janvier 2023
                    s = Replace(s, "(", "[")
                    s = Replace(s, ")", "]")
                    TabloStat(NumLignesFichierStat).Iden = s

                Case 2

                    ' The name-column test is repeated for every row on the same header value, so
                    ' it gives the same answer as in StatLireFichierTexte.
                    okVariableNom = False
                    okVariableNom = RechercheVariableNom(UCase(NomColFichierStat(2)))

                    Select Case okVariableNom
                        Case True
                            s = Replace(s, "&", "")
                            s = Replace(s, "(", "")
                            s = Replace(s, ")", "")
                            TabloStat(NumLignesFichierStat).Nom = s
                        Case False ' on ne cherche les num que si la deuxieme colonne n'est pas Nom

                            If YaLienNouveau = False Then

                                s = StatVerifierValeurLue(s)
                                If s <> StringManquant Then

                                    Dim nom As String = NomVarStat(CInt(i - OffsetDebutStat))

                                    Dim idx As Long
                                    ' Columns whose name contains DENSI or DICHT, in any case, are
                                    ' stored as natural logarithms: 100 gives about 4.605. Zero or
                                    ' negative values get -1E+99.
                                    idx = InStr(1, UCase(nom), "DENSI")
                                    If idx = 0 Then
                                        idx = InStr(1, UCase(nom), "DICHT")
                                    End If
                                    If idx > 0 Then
                                        ' Val reads only a point as the decimal separator,
                                        ' whatever the culture.
                                        Dim dVal As Double = Val(s)

                                        If dVal > 0 Then
                                            ' ToString follows the current culture and may write a
                                            ' comma as the decimal separator. The comma is changed
                                            ' to a point before StatVerifierValeurLue checks the
                                            ' text again.
                                            dVal = Math.Log(dVal)
                                            s = dVal.ToString
                                            s = Replace(s, ",", ".")
                                            TabloStat(NumLignesFichierStat).ValeurStat(CInt(i - OffsetDebutStat)) = StatVerifierValeurLue(s)
                                        Else
                                            TabloStat(NumLignesFichierStat).ValeurStat(CInt(i - OffsetDebutStat)) = -1E+99
                                        End If
                                    Else
                                        TabloStat(NumLignesFichierStat).ValeurStat(CInt(i - OffsetDebutStat)) = StatVerifierValeurLue(s)
                                    End If
                                Else
                                    ' A value that StatVerifierValeurLue marks as missing is
                                    ' stored as the StringManquant marker itself.
                                    TabloStat(NumLignesFichierStat).ValeurStat(CInt(i - OffsetDebutStat)) = s
                                End If
                            Else
                                ' In the link layout, column 2 is not a value. If it is PointB,
                                ' its text is appended to the identifier, so "A" and "B" give
                                ' "A:B".
                                If PosPointB = i Then
                                    TabloStat(NumLignesFichierStat).Iden = TabloStat(NumLignesFichierStat).Iden + ":" + s
                                End If
                            End If

                    End Select

                Case Else

                    ' Columns 3 and beyond follow the same rules as column 2, except that in the
                    ' link layout the PointB column is joined to Iden instead.
                    If YaLienNouveau = True And PosPointB = i Then
                        TabloStat(NumLignesFichierStat).Iden = TabloStat(NumLignesFichierStat).Iden + ":" + s
                    Else
                        s = StatVerifierValeurLue(s)
                        If s <> StringManquant Then

                            Dim nom As String = NomVarStat(CInt(i - OffsetDebutStat))

                            Dim idx As Long
                            idx = InStr(1, UCase(nom), "DENSI")
                            If idx = 0 Then
                                idx = InStr(1, UCase(nom), "DICHT")
                            End If
                            If idx > 0 Then
                                Dim dVal As Double = Val(s)

                                If dVal > 0 Then
                                    dVal = Math.Log(dVal)
                                    s = dVal.ToString
                                    s = Replace(s, ",", ".")
                                    TabloStat(NumLignesFichierStat).ValeurStat(CInt(i - OffsetDebutStat)) = StatVerifierValeurLue(s)
                                Else
                                    TabloStat(NumLignesFichierStat).ValeurStat(CInt(i - OffsetDebutStat)) = -1E+99
                                End If
                            Else
                                TabloStat(NumLignesFichierStat).ValeurStat(CInt(i - OffsetDebutStat)) = StatVerifierValeurLue(s)
                            End If
                        Else
                            TabloStat(NumLignesFichierStat).ValeurStat(CInt(i - OffsetDebutStat)) = s
                        End If
                    End If

            End Select

        Next

    End Sub
    ''' <summary>
    ''' Splits a line on tabs into Champs, indexed from 1. NumChamp is the number of pieces, so an
    ''' empty line gives one empty field and a trailing tab gives an empty last field.
    ''' </summary>
    Public Sub StatRechercherChamps(txt As String, ByRef Champs() As String, ByRef NumChamp As Integer)

        Dim nb As Long

        Dim sTable() As String = txt.Split(ControlChars.Tab)
        ' bug corrigé le 03-05-2007 ' le col3 stat601 suivi de 75 recupère le vbtab ...

        nb = UBound(sTable)
        NumChamp = nb + 1

        ReDim Champs(NumChamp)

        For i As Long = 0 To nb
            Champs(CInt(i + 1)) = sTable(CInt(i))
        Next

    End Sub
    ''' <summary>
    ''' Only informs the user; the caller has already opened the file with the default encoding.
    ''' </summary>
    Public Sub ErreurEncodage(Encodage As String)
        MsgBox(RechercheResource("T0904") + " : " + Encodage + vbCrLf + vbCrLf + RechercheResource("T0905") + vbCrLf + vbCrLf + RechercheResource("T0906"), MsgBoxStyle.Information, "Rennodex")
    End Sub
End Module
