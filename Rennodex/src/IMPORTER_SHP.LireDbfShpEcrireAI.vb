' Imports a shapefile set into in-memory layers and an Illustrator-format map. LireDBF2 parses the
' .dbf attribute table into the module array TabDbf and adds SEQUENCE and PREFIXE/SEQUENCE
' columns. FormerIdentifiantDBF then builds one cleaned identifier per record in IdenDBF from the
' variables listed in Form7.ListBox2. LireSHP walks the .shx index in record order and, through
' LireElementSHP, turns each shape's parts into Polygone entries stored twice, in FondAI and
' FondCoordGeo, for one new layer per accepted file. Projeter converts degree coordinates to
' Mercator in the working copy while widening the global extents reset by
' InitialiserMinMaxTousCalques, AffecterSegment counts polygons per identifier, and the writers
' save the table, segment counts and AI map. Each step reads module state
' (NombreEnregistrementsDBF, TabDbf, IdenDBF, the Min/Max totals) left by the one before, so the
' calls must follow that order.
Option Strict Off
Option Explicit On
Imports Rennodex.FICHIER_UTILITAIRES

Partial Module IMPORTER_SHP

    '==============================================================
    Private Sub LireDBF2(FichierDbf As String, EncodageDBF As String)

        ' Only two header fields are needed here: the record count, an Int32 at byte 4, and the
        ' header length, an Int16 at byte 8. The stream is closed before the file is reopened as
        ' text.
        Dim Stream As New IO.FileStream(FichierDbf, IO.FileMode.Open, IO.FileAccess.Read)
        Dim Reader As New IO.BinaryReader(Stream)
        Reader.BaseStream.Seek(4, System.IO.SeekOrigin.Begin)
        NombreEnregistrementsDBF = Reader.ReadInt32

        Reader.BaseStream.Seek(8, System.IO.SeekOrigin.Begin)
        Dim Longueur As Long = Reader.ReadInt16

        Reader.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)

        Reader.ReadBytes(Longueur)
        Stream.Close()

        ' Latin-1 (code page 28591) maps each byte to one character, so a Mid position in Buffer
        ' is the byte offset plus one. The real text encoding is applied to each value later.
        Dim LecteurDbf As New IO.StreamReader(FichierDbf, System.Text.Encoding.GetEncoding(28591))
        Dim Buffer As String = LecteurDbf.ReadToEnd
        LecteurDbf.Close()
        Dim valeur2 As String
        ' Field descriptors are 32 bytes each and start at byte 32, which is character 33 of
        ' Buffer.
        Dim positiongdbf As Long = 33
        NombreDeVariablesDbf = 0

        'Recherche des variables
        Dim PremierOctet, longueureffective As Long
        Dim NomsChamps() As String
        Dim NomVariable As String
        Dim LargeursChamps() As Long = {0, 0}
        Dim LongueurEnregistrement As Long
        ' Each pass reads one descriptor: 16 characters holding the name, then the width byte at
        ' descriptor offset 16, advancing 32 characters in all. A first byte of 13 (carriage
        ' return) ends the descriptor list.
        Do
            NomVariable = Mid(Buffer, positiongdbf, 16)
            positiongdbf = positiongdbf + 16
            PremierOctet = AscW(Mid(NomVariable, 1, 1))
            If PremierOctet = 13 Then Exit Do
            NombreDeVariablesDbf = NombreDeVariablesDbf + 1
            ' The name is the descriptor's first 11 bytes. NomsChamps and LargeursChamps are used
            ' from index 1; slot 0 stays unused.
            NomVariable = Mid(NomVariable, 1, 11)
            NomVariable = NettoyerVarNomShp(NomVariable)
            ReDim Preserve NomsChamps(NombreDeVariablesDbf)
            NomsChamps(NombreDeVariablesDbf) = NomVariable
            NomVariable = Mid(Buffer, positiongdbf, 1)
            positiongdbf = positiongdbf + 16
            ' The width comes from a single byte, so a field here is at most 255 characters wide.
            longueureffective = AscW(Mid(NomVariable, 1, 1))

            ReDim Preserve LargeursChamps(NombreDeVariablesDbf)
            LargeursChamps(NombreDeVariablesDbf) = longueureffective

            ' Each record begins with a one-byte deletion flag, counted once together with the
            ' first field. With widths 10 and 5, the record length is 16.
            If NombreDeVariablesDbf = 1 Then longueureffective = longueureffective + 1
            LongueurEnregistrement = LongueurEnregistrement + longueureffective

        Loop Until PremierOctet = 13

        ' After reading the terminator, the position is 16 past it. Going back 15 lands on the
        ' byte right after the terminator, where the first record starts.
        positiongdbf = positiongdbf - 15

        ' This only checks that the encoding name exists. On failure, the message is shown only
        ' while AfficherErreurEncodageSHP is False, which is then set, and reading continues.
        Try
            System.Text.Encoding.GetEncoding(EncodageDBF)
        Catch
            If Not AfficherErreurEncodageSHP Then
                ErreurEncodageSHP()
                AfficherErreurEncodageSHP = True
            End If
        End Try

        ' Row 0 holds column names and rows 1 to N hold the records. The two spare columns receive
        ' SEQUENCE and PREFIXE/SEQUENCE below.
        ReDim TabDbf(NombreDeVariablesDbf + 2, NombreEnregistrementsDBF)

        For v As Long = 1 To NombreDeVariablesDbf
            TabDbf(v, 0) = NomsChamps(v)
        Next v

        Fform1.GroupBox2.Text = RechercheResource("T1087") & " : " & IO.Path.GetFileName(FichierDbf)
        BarreInitialiser_Form1(NombreEnregistrementsDBF)

        For f As Long = 1 To NombreEnregistrementsDBF
            BarreMAJ_Form1(f)
            ' Records are fixed-length and consecutive, so each is cut from Buffer by position. sp
            ' starts at 2 to step over the flag byte.
            Dim Ligne As String = Mid(Buffer, positiongdbf, LongueurEnregistrement)
            positiongdbf = positiongdbf + LongueurEnregistrement
            Dim sp As Long = 2
            For cpt As Long = 1 To NombreDeVariablesDbf
                Dim V1 As String = Mid(Ligne, sp, LargeursChamps(cpt))
                ' Each raw value is passed through ChaineEncoding with the requested encoding name
                ' before it is stored.
                V1 = ChaineEncoding(V1, EncodageDBF)
                TabDbf(cpt, f) = V1
                sp = sp + LargeursChamps(cpt)
            Next cpt

        Next f
        BarreFermer_Form1()

        ' Every value is trimmed on both sides and upper-cased, so identifier building and exports
        ' see the same normalised text.
        For X As Long = 1 To NombreDeVariablesDbf
            For cpt As Long = 1 To NombreEnregistrementsDBF
                valeur2 = TabDbf(X, cpt)
                valeur2 = RTrim(valeur2)
                valeur2 = LTrim(valeur2)
                TabDbf(X, cpt) = UCase(valeur2)
            Next cpt
        Next X

        ' The counter grows to include the added columns, so every later loop over
        ' NombreDeVariablesDbf treats them as ordinary variables.
        NombreDeVariablesDbf = NombreDeVariablesDbf + 1

        TabDbf(NombreDeVariablesDbf, 0) = "SEQUENCE"
        ' Str puts a leading space before a non-negative number, so this is the digit count of the
        ' record count. With 250 records NbChiffres is 3, and record 7 becomes "007".
        Dim NbChiffres As Long = Len(Str(NombreEnregistrementsDBF)) - 1
        For tt As Long = 1 To NombreEnregistrementsDBF
            ' Str(7) gives " 7". Mid from 2 drops the sign space, then zeros are prepended up to
            ' NbChiffres.
            valeur2 = Str(tt)
            valeur2 = Mid(valeur2, 2)
            Dim tamp1 As Long = Len(valeur2)
            Dim tamp2 As Long = NbChiffres - tamp1
            Dim Numeros As String = ""
            For pp As Long = 1 To tamp2
                Numeros = Numeros & "0"
            Next pp
            TabDbf(NombreDeVariablesDbf, tt) = Numeros & valeur2
        Next tt

        ' The prefix is the file name up to its extension, upper-cased. With communes.dbf, the
        ' extension .dbf is found at 9 and the prefix becomes COMMUNES.
        Prefixe = IO.Path.GetFileName(FichierDbf)
        Dim Extension As String = IO.Path.GetExtension(FichierDbf)
        Dim l9 As Long = InStr(1, Prefixe, Extension, vbBinaryCompare)
        Prefixe = UCase(Mid(Prefixe, 1, l9 - 1))

        NombreDeVariablesDbf = NombreDeVariablesDbf + 1

        ' This last column joins prefix and sequence, for example COMMUNES007.
        ' ModifierPrefixSequence rewrites it when the prefix changes.
        TabDbf(NombreDeVariablesDbf, 0) = "PREFIXE/SEQUENCE"
        For tt As Long = 1 To NombreEnregistrementsDBF
            TabDbf(NombreDeVariablesDbf, tt) = Prefixe & TabDbf(NombreDeVariablesDbf - 1, tt)
        Next tt


    End Sub
    '==============================================================
    Private Sub FormerIdentifiantDBF()

        ' ListBox2 holds the chosen variable names, in the order their values are concatenated.
        Dim nVariables As Long = Form7.ListBox2.Items.Count
        Dim identifiant As String
        Dim Ident As String
        Dim numvars(nVariables) As Long

        ' Each chosen name is mapped to its TabDbf column by exact match with row 0. A name with
        ' no match leaves its index at 0, a column LireDBF2 never fills.
        For qq As Long = 1 To nVariables
            identifiant = Form7.ListBox2.Items.Item(qq - 1)
            For rr As Long = 1 To NombreDeVariablesDbf
                If TabDbf(rr, 0) = identifiant Then
                    numvars(qq) = rr
                    Exit For
                End If
            Next rr
        Next qq

        ReDim IdenDBF(NombreEnregistrementsDBF)

        For r As Long = 1 To NombreEnregistrementsDBF

            Ident = ""
            For qq As Long = 1 To nVariables
                ' With variables DEP and COM holding 35 and 238, the raw identifier is 35238
                ' before cleaning.
                Ident = Ident & TabDbf(numvars(qq), r)
            Next qq
            Ident = VerifierIdentifiantsDBF(Ident)
            ' An identifier emptied by cleaning becomes XIDEN, so no record from 1 to N is left
            ' with an empty IdenDBF entry. LireSHP therefore reads an index entry for each of
            ' them.
            If Ident = "" Then Ident = "XIDEN"
            IdenDBF(r) = Ident

        Next r

        ' The selection controls on Form7 are emptied once identifiers exist. DoEvents lets the
        ' form repaint before the import goes on.
        Form7.GroupBox1.Hide()
        Form7.ListBox1.Items.Clear()
        Form7.ListBox2.Items.Clear()
        Form7.DataGridView1.Rows.Clear()
        Form7.DataGridView1.Columns.Clear()
        System.Windows.Forms.Application.DoEvents()

    End Sub
    '==============================================================
    Private Function VerifierIdentifiantsDBF(Texte As String) As String
        ' Upper-cases the text and removes spaces first, then keeps only codes 48-57 and 65-90
        ' (ASCII digits and capitals), cut to 20 characters. For example, "Sect. 12-b" gives
        ' SECT12B.
        Texte = UCase(Texte)
        Texte = Replace(Texte, " ", "")
        Dim ll As Long = Len(Texte)
        Dim Letratrav As String = ""
        Dim laTa As String = ""
        Dim letraAsc As Long

        For a As Long = 1 To ll
            Letratrav = Mid(Texte, a, 1)
            ' FrameworkEnCours chooses between Asc and AscW. For ASCII characters, both return the
            ' same code.
            If FrameworkEnCours <> ".NET" Then
                letraAsc = Asc(Letratrav)
            Else
                letraAsc = AscW(Letratrav)
            End If
            Select Case letraAsc
                Case 48 To 57, 65 To 90
                    laTa = laTa & Letratrav
                Case Else
            End Select
        Next a

        If Len(laTa) > 20 Then laTa = Mid(laTa, 1, 20)
        VerifierIdentifiantsDBF = laTa
    End Function
    '==============================================================
    ' Ouverture des Streams SHX et SHP
    Private Sub OuvrirStreamSHX(FichierSHX As String, ByRef FileStreamSHX As IO.FileStream, ByRef BinaryReaderSHX As IO.BinaryReader)
        ' The stream and reader go back through ByRef, so the caller owns them and must release
        ' them with FermerStreamsSHX.
        FileStreamSHX = System.IO.File.Open(FichierSHX, IO.FileMode.Open, IO.FileAccess.Read)
        BinaryReaderSHX = New IO.BinaryReader(FileStreamSHX)
    End Sub
    '==============================================================
    Private Sub FermerStreamsSHX(FileStreamSHX As IO.FileStream, BinaryReaderSHX As IO.BinaryReader)
        ' Closing the BinaryReader also closes its stream by default. The second Close on the
        ' already closed FileStream has no effect.
        BinaryReaderSHX.Close()
        FileStreamSHX.Close()
    End Sub
    '==============================================================
    Private Sub OuvrirStreamSHP(FichierSHP As String, ByRef FileStreamSHP As IO.FileStream, ByRef BinaryReaderSHP As IO.BinaryReader)
        ' As with the index, the caller receives these through ByRef and must close them with
        ' FermerStreamsSHP.
        FileStreamSHP = System.IO.File.Open(FichierSHP, IO.FileMode.Open, IO.FileAccess.Read)
        BinaryReaderSHP = New IO.BinaryReader(FileStreamSHP)
    End Sub
    '==============================================================
    Private Sub FermerStreamsSHP(FileStreamSHP As IO.FileStream, BinaryReaderSHP As IO.BinaryReader)
        BinaryReaderSHP.Close()
        FileStreamSHP.Close()
    End Sub
    '==============================================================
    Private Function BigEndian32(ChaineBytes() As Byte) As Long
        ' Shapefile length and offset fields are big-endian, while BitConverter on a little-endian
        ' machine reads low byte first, so the bytes are reversed. The reversal is in place, so
        ' the caller's array changes. For example, bytes 00 00 00 32 give 50.
        Array.Reverse(ChaineBytes)
        BigEndian32 = BitConverter.ToInt32(ChaineBytes, 0)
    End Function
    '==============================================================
    Private Sub InitialiserSHX_SHP(FichierSHP As String, ByRef FileStreamSHP As IO.FileStream, FichierSHX As String, ByRef FileStreamSHX As IO.FileStream, ByRef BinaryReaderSHX As IO.BinaryReader, ByRef BinaryReaderSHP As IO.BinaryReader, ByRef ShapeType As Long, ByRef LongueurFichierSHP As Long)

        ' The index is opened first. If the main file cannot be opened, the index streams are
        ' closed before the exception is rethrown, so no index handle is left open.
        OuvrirStreamSHX(FichierSHX, FileStreamSHX, BinaryReaderSHX)

        'Rejet de l'en-tête
        BinaryReaderSHX.ReadBytes(100)

        'Ouvrir les streams et rejeter le 1er enregistrement
        Try
            OuvrirStreamSHP(FichierSHP, FileStreamSHP, BinaryReaderSHP)
        Catch
            FermerStreamsSHX(FileStreamSHX, BinaryReaderSHX)
            Throw
        End Try
        'Rejet de l'en-tête
        BinaryReaderSHP.ReadBytes(24)
        ' Bytes 0-23 of the .shp header are skipped. Bytes 24-27 hold the file length in 16-bit
        ' words, big-endian; Object is converted to Byte() late-bound under Option Strict Off.
        Dim tamponobj As Object
        tamponobj = BinaryReaderSHP.ReadBytes(4)
        LongueurFichierSHP = BigEndian32(tamponobj)

        'Longueur convertie en octets
        LongueurFichierSHP = LongueurFichierSHP * 2

        'Rejet numero et longeur enregistrement, ainsi que de ShapeType
        Dim nenreg As Long = BinaryReaderSHP.ReadInt32()
        ' The Int32 at byte 28, the format version, is discarded. Byte 32 holds the little-endian
        ' shape type, which decides how every record is parsed.
        ShapeType = BinaryReaderSHP.ReadInt32()

        ' The 64 bytes of bounding box (eight doubles) bring the reader to byte 100, the end of
        ' the header. LireSHP then seeks each record by its offset.
        BinaryReaderSHP.ReadBytes(64)

    End Sub
    '==============================================================
    Private Sub LireSHP(NomFichierShp As String, NomFichierShx As String, ByRef FondAI() As Calque, ByRef FondCoordGeo() As Calque, ByRef NumCalquesAI As Integer)

        Dim SHP_ShapeType, SHP_Longueur As Long
        '------------------------------------------------------------------------
        '--- Entête .SHX
        Dim FileStreamSHX As IO.FileStream
        Dim BinaryReaderSHX As IO.BinaryReader
        '------------------------------------------------------------------------
        '--- Entête .SHP
        Dim FileStreamSHP As IO.FileStream
        Dim BinaryReaderSHP As IO.BinaryReader
        '------------------------------------------------------------------------
        InitialiserSHX_SHP(NomFichierShp, FileStreamSHP, NomFichierShx, FileStreamSHX, BinaryReaderSHX, BinaryReaderSHP, SHP_ShapeType, SHP_Longueur)
        Dim Typeenregis As String = ""
        ' Accepted types add one layer, enlarging both layer arrays by one slot with Preserve. Any
        ' of the listed unsupported types shows a message, and End then terminates the whole
        ' application.
        Select Case SHP_ShapeType
            Case 1, 3, 5, 13, 15, 25 'ShapeTypePoint, ShapeTypePolyLine, ShapeTypePolygon, ShapeTypePolyLineZ, ShapeTypePolygonZ, ShapeTypePolygonM
                NumCalquesAI += 1
                ReDim Preserve FondAI(NumCalquesAI), FondCoordGeo(NumCalquesAI)
                FondAI(NumCalquesAI).nPolygones = 0
                FondCoordGeo(NumCalquesAI).nPolygones = 0
            Case 8 ' ShapeTypeMultiPoint
                Typeenregis = "8 MultiPoint"
            Case 11 'ShapeTypePointZ
                Typeenregis = "11 PointZ"
            Case 18 'ShapeTypeMultiPointZ
                Typeenregis = "18 MultiPointZ"
            Case 21 'ShapeTypePointM
                Typeenregis = "21 PointM"
            Case 23 ' ShapeTypePolyLineM,
                Typeenregis = "23 PolyLineM"
            Case 28 'ShapeTypeMultiPointM
                Typeenregis = "28 MultiPointM"
            Case 31 'ShapeTypeMultiPatch
                Typeenregis = "31 MultiPatch"

        End Select

        If Typeenregis <> "" Then
            MsgBox(RechercheResource("T0155") & Typeenregis & vbCrLf & vbCrLf &
                      RechercheResource("T1027"), MsgBoxStyle.Critical, "Rennodex")
            End
        End If
        '------------------------------------------------------------------------
        'lecture des polygones
        Dim NomCalque As String = IO.Path.GetFileNameWithoutExtension(NomFichierShp)

        ' The suffix .P, .L or .S marks the layer's geometry. AffecterSegment and
        ' CreerFichierAIApresImportation read it back to set minimum vertex counts and path
        ' closing.
        Select Case SHP_ShapeType
            Case 1 'ShapeTypePoint
                NomCalque = NomCalque & ".P"
                FondAI(NumCalquesAI).NomCalque = NomCalque
                FondCoordGeo(NumCalquesAI).NomCalque = NomCalque
            Case 3, 13 'ShapeTypePolyLine
                NomCalque = NomCalque & ".L"
                FondAI(NumCalquesAI).NomCalque = NomCalque
                FondCoordGeo(NumCalquesAI).NomCalque = NomCalque
            Case 5, 15, 25 'ShapeTypePolygon

                NomCalque = NomCalque & ".S"
                FondAI(NumCalquesAI).NomCalque = NomCalque
                FondCoordGeo(NumCalquesAI).NomCalque = NomCalque
        End Select

        ' np counts polygons in the new layer. Both arrays start at 1000 slots, are doubled by
        ' LireElementSHP when full, and are trimmed to np after the loop.
        Dim np As Long = 0
        Dim nptsPolygone As Long = 1000
        ReDim FondAI(NumCalquesAI).FondPolygone(nptsPolygone)
        ReDim Preserve FondCoordGeo(NumCalquesAI).FondPolygone(nptsPolygone)
        Fform1.GroupBox2.Text = RechercheResource("T1082") & " : " & IO.Path.GetFileName(NomFichierShp)
        ' The loop runs over DBF records, taking the .shx entries in the same order as the .dbf
        ' rows. One 8-byte index entry is consumed for each record with a non-empty identifier.
        BarreInitialiser_Form1(NombreEnregistrementsDBF)
        Dim identifiant As String
        For r As Long = 1 To NombreEnregistrementsDBF
            BarreMAJ_Form1(r)
            ' Any error inside a record is swallowed, so one bad shape does not stop the import,
            ' and polygons already added stay in place.
            Try
                identifiant = IdenDBF(r)
                If identifiant <> "" Then

                    ' Index entries give the record offset and content length in 16-bit words, and
                    ' doubling turns them into bytes. An offset of 50 therefore points to byte
                    ' 100, the first record.
                    Dim OffsetRecord As Long = BigEndian32(BinaryReaderSHX.ReadBytes(4))
                    OffsetRecord = OffsetRecord * 2

                    ' Only the offset is used. This second field is read so the reader moves on to
                    ' the next index entry.
                    Dim NumeroEnregisgtrement As Long = BigEndian32(BinaryReaderSHX.ReadBytes(4))
                    NumeroEnregisgtrement = NumeroEnregisgtrement * 2

                    BinaryReaderSHP.BaseStream.Seek(OffsetRecord, IO.SeekOrigin.Begin)

                    ' Each record starts with its number and content length, both big-endian.
                    ' Reading them leaves the reader on the shape type that LireElementSHP reads
                    ' first.
                    Dim NumeroDEnregistrement As Long = BigEndian32(BinaryReaderSHP.ReadBytes(4))
                    Dim LongueurContenu As Long = BigEndian32(BinaryReaderSHP.ReadBytes(4)) * 2

                    LireElementSHP(BinaryReaderSHP, SHP_ShapeType, np, identifiant, NumCalquesAI, FondAI, FondCoordGeo, nptsPolygone)

                End If
            Catch
            End Try

        Next r
        BarreFermer_Form1()
        Fform1.GroupBox2.Text = ""
        ' Trims both polygon arrays to the np entries actually filled, and stores that count for
        ' every later loop over the layer.
        ReDim Preserve FondAI(NumCalquesAI).FondPolygone(np), FondCoordGeo(NumCalquesAI).FondPolygone(np)
        FondAI(NumCalquesAI).nPolygones = np
        FondCoordGeo(NumCalquesAI).nPolygones = np
        FermerStreamsSHX(FileStreamSHX, BinaryReaderSHX)
        FermerStreamsSHP(FileStreamSHP, BinaryReaderSHP)

    End Sub
    '==============================================================
    Private Sub InitialiserMinMaxTousCalques()
        ' The extremes start inverted, so the first point given to MinMaxTousCalques sets both the
        ' minimum and the maximum.
        XminTousCalques = 1.0E+99
        YminTousCalques = 1.0E+99
        XmaxTousCalques = -1.0E+99
        YmaxTousCalques = -1.0E+99
    End Sub
    '==============================================================
    Public Sub ModifierPrefixSequence()

        ' As left by LireDBF2, column NombreDeVariablesDbf is PREFIXE/SEQUENCE and the column
        ' before it is SEQUENCE. Every record gets the new upper-cased prefix.
        Prefixe = UCase(Form7.TextBox1.Text)

        For tt As Long = 1 To NombreEnregistrementsDBF
            TabDbf(NombreDeVariablesDbf, tt) = Prefixe & TabDbf(NombreDeVariablesDbf - 1, tt)
        Next tt

        ' Only the first 50 grid rows are refreshed. With fewer rows, the Item call throws and the
        ' empty Catch ends the loop early.
        Dim NbLignesGrille As Long = 50
        Dim Co As Integer

        Try
            Co = NombreDeVariablesDbf
            ' The grid stays hidden while cells are changed and is shown again at the end.
            Form7.DataGridView1.Hide()
            Application.DoEvents()

            For ww As Integer = 1 To NbLignesGrille
                ' Each visited cell of grid column Co - 1 gets the SEQUENCE value with the new
                ' prefix and is locked against editing.
                Form7.DataGridView1.CurrentCell = Form7.DataGridView1.Item(Co - 1, ww - 1)
                Form7.DataGridView1.CurrentCell.Value = Prefixe & TabDbf(Co - 1, ww)
                Form7.DataGridView1.CurrentCell.ReadOnly = True
            Next ww

        Catch
        End Try

        Try
            ' Scrolls so the updated column is the first visible one. The Catch covers a grid with
            ' no such column.
            Form7.DataGridView1.FirstDisplayedScrollingColumnIndex = Co - 1
            Application.DoEvents()
        Catch
        End Try

        Form7.DataGridView1.Show()
        Application.DoEvents()

    End Sub
    '==============================================================
    Private Sub EnregistrerDbfTexte(NomFichierTexte As String)

        ' Writes a tab-separated table: a header of Iden plus the column names, then one row per
        ' record starting with its identifier. StreamWriter uses its default UTF-8 encoding here.
        Dim FichierTexte As System.IO.StreamWriter = New IO.StreamWriter(NomFichierTexte)
        Dim LigneEnTete As String = "Iden"

        For V As Long = 1 To NombreDeVariablesDbf
            LigneEnTete = LigneEnTete & vbTab & TabDbf(V, 0)
        Next V
        FichierTexte.WriteLine(LigneEnTete)

        Dim Valeur1, Valeur2 As String
        Fform1.GroupBox2.Text = RechercheResource("T1088") & " : " & IO.Path.GetFileName(NomFichierTexte)
        BarreInitialiser_Form1(NombreEnregistrementsDBF)
        For Ligne As Long = 1 To NombreEnregistrementsDBF
            BarreMAJ_Form1(Ligne)

            Valeur1 = IdenDBF(Ligne)
            ' Tabs inside values are removed and empty values are written as X, so every row keeps
            ' one field per header column.
            Valeur1 = Replace(Valeur1, vbTab, "")
            If Valeur1 = "" Then Valeur1 = "X"

            Valeur2 = Valeur1
            For colonne As Long = 1 To NombreDeVariablesDbf
                Valeur1 = TabDbf(colonne, Ligne)
                Valeur1 = Replace(Valeur1, vbTab, "")
                If Valeur1 = "" Then Valeur1 = "X"
                Valeur2 = Valeur2 & vbTab & Valeur1
            Next colonne

            FichierTexte.WriteLine(Valeur2)

        Next Ligne

        BarreFermer_Form1()

        FichierTexte.Close()

    End Sub
    '==============================================================
    Private Sub MinMaxTousCalques(CoordX As String, CoordY As String, ByRef ValCoordX As Double, ByRef ValCoordY As Double)

        ' Val parses with a period as decimal separator whatever the culture, matching the text
        ' from ChaineNombre. The parsed values go back through ByRef and widen the global extents.
        ValCoordX = Val(CoordX)
        If XminTousCalques > ValCoordX Then XminTousCalques = ValCoordX
        If XmaxTousCalques < ValCoordX Then XmaxTousCalques = ValCoordX

        ValCoordY = Val(CoordY)
        If YminTousCalques > ValCoordY Then YminTousCalques = ValCoordY
        If YmaxTousCalques < ValCoordY Then YmaxTousCalques = ValCoordY

    End Sub
    '==============================================================
    Public Function ChaineNombre(Coordonnee As Double) As String

        ' Rounds to 4 decimals and uses Str, which always writes a period; positive numbers lose
        ' Str's leading space. For example, 12.345678 gives "12.3457", -3.5 gives "-3.5", and 0
        ' keeps the space as " 0".
        If Coordonnee > 0 Then
            ChaineNombre = Mid(Str(Math.Round(Coordonnee, 4)), 2)
        Else
            ChaineNombre = Str(Math.Round(Coordonnee, 4))
        End If

    End Function
    '=========================================================
    Private Sub EcrirePrologueAI(ByVal FileStreamAI As System.IO.StreamWriter, ByVal Type As String)

        ' Writes a fixed PostScript header whose page and box values do not depend on the data.
        ' Type "Digit" adds one extra comment line; any other value adds nothing.
        FileStreamAI.WriteLine("%!PS-Adobe-3.0")
        FileStreamAI.WriteLine("%%Creator: Adobe Illustrator(TM) for Windows, version 6.0")

        Select Case Type
            Case "Digit" : FileStreamAI.WriteLine("%Creation:LanleRo")
            Case Else
        End Select

        FileStreamAI.WriteLine("%%DocumentProcessColors: Black")
        FileStreamAI.WriteLine("%%DocumentNeededResources: procset Adobe_level2_AI5 1.2 0")
        FileStreamAI.WriteLine("%%+ procset Adobe_Illustrator_AI5 1.0 0")
        FileStreamAI.WriteLine("%%BoundingBox: 9 30 587 836")
        FileStreamAI.WriteLine("%%HiResBoundingBox: 9.5 30.5 586.5 835.5")
        FileStreamAI.WriteLine("%AI3_TemplateBox: 298.5 420.3896 298.5 420.3896")
        FileStreamAI.WriteLine("%AI3_TileBox: 10 31 586 835")
        FileStreamAI.WriteLine("%AI5_ArtSize: 10000 10000")
        FileStreamAI.WriteLine("%AI5_OpenToView: -356 853.8896 1 1586 1056 26 0 1 12 90 0 0")
        FileStreamAI.WriteLine("%%PageOrigin:10 31")
        FileStreamAI.WriteLine("%%AI3_PaperRect:-10 837 585 -5")
        FileStreamAI.WriteLine("%%AI3_Margin:10 -33 -9 5")
        FileStreamAI.WriteLine("%AI5_NumLayers: 2")
        FileStreamAI.WriteLine("%AI5_OpenViewLayers: 55")
        FileStreamAI.WriteLine("%%EndComments")
        FileStreamAI.WriteLine("%%BeginProlog")
        FileStreamAI.WriteLine("%%IncludeResource: procset Adobe_level2_AI5 1.2 0")
        FileStreamAI.WriteLine("%%IncludeResource: procset Adobe_Illustrator_AI5 1.0 0")
        FileStreamAI.WriteLine("%%EndProlog")
        FileStreamAI.WriteLine("%%BeginSetup")
        FileStreamAI.WriteLine("Adobe_level2_AI5 /initialize get exec")
        FileStreamAI.WriteLine("Adobe_Illustrator_AI5_vars Adobe_Illustrator_AI5 /initialize get exec")
        FileStreamAI.WriteLine("Adobe_Illustrator_AI5 /initialize get exec")
        FileStreamAI.WriteLine("%%EndSetup")

    End Sub
    '==============================================================
    Private Sub EcrireTrailerAI(ByVal FileStreamAI As System.IO.StreamWriter)

        ' Must follow the last layer: it ends the page and runs the terminate procedures of the
        ' two procsets initialised in the prologue.
        FileStreamAI.WriteLine("%%PageTrailer")
        FileStreamAI.WriteLine("gsave annotatepage grestore showpage")
        FileStreamAI.WriteLine("%%Trailer")
        FileStreamAI.WriteLine("Adobe_Illustrator_AI5 /terminate get exec")
        FileStreamAI.WriteLine("Adobe_level2_AI5 /terminate get exec")
        FileStreamAI.WriteLine("%%EOF")

    End Sub
    '==============================================================
    ' Lit le contenu d'un enregistrement .shp (le lecteur est placé après son en-tête de 8 octets) :
    ' chaque partie (anneau, ligne) ou le point devient un polygone d'identifiant "identifiant",
    ' copié dans FondAI (coordonnées à projeter) et dans FondCoordGeo (coordonnées lues).
    Private Sub LireElementSHP(BinaryReaderSHP As IO.BinaryReader, SHP_ShapeType As Long, ByRef np As Long, identifiant As String, NumCalquesAI As Integer, ByRef FondAI() As Calque, ByRef FondCoordGeo() As Calque, ByRef nptsPolygone As Long)

        ' Forme nulle (type 0) : pas de géométrie.
        If BinaryReaderSHP.ReadInt32() = 0 Then Exit Sub

        Dim nParties, nPoints As Long
        Dim Parties() As Long
        ' A point record holds only X and Y after its type, so it becomes one part of one point.
        ' Other types carry a box, two counts and a table of part starts.
        If SHP_ShapeType = 1 Then
            nParties = 1
            nPoints = 1
            Parties = New Long() {0, 1}
        Else
            ' Rectangle englobant (4 doubles), nombre de parties, nombre de points, index de début des parties.
            BinaryReaderSHP.ReadBytes(32)
            nParties = BinaryReaderSHP.ReadInt32()
            nPoints = BinaryReaderSHP.ReadInt32()
            ' Parties gets one extra slot set to nPoints, so part p spans Parties(p) to Parties(p
            ' + 1) - 1. With 9 points and starts 0 and 5, the parts have 5 and 4 points.
            ReDim Parties(nParties)
            For p As Long = 0 To nParties - 1
                Parties(p) = BinaryReaderSHP.ReadInt32()
            Next p
            Parties(nParties) = nPoints
        End If

        ' Only the X,Y array is read. Z or M values that follow in those types are left unread,
        ' and LireSHP seeks each record from its offset anyway.
        Dim Points(nPoints) As PointF
        For k As Long = 0 To nPoints - 1
            ' Doubles are narrowed to Single, which keeps about seven significant digits.
            Points(k).X = CSng(BinaryReaderSHP.ReadDouble())
            Points(k).Y = CSng(BinaryReaderSHP.ReadDouble())
        Next k

        For p As Long = 0 To nParties - 1
            Dim nPointsPoly As Long = Parties(p + 1) - Parties(p)
            ' Un anneau de polygone se referme sur son premier sommet : la répétition n'est pas gardée.
            Select Case SHP_ShapeType
                Case 5, 15, 25
                    ' A ring of 5 points ending on its start vertex keeps 4.
                    If nPointsPoly > 1 AndAlso Points(Parties(p + 1) - 1) = Points(Parties(p)) Then nPointsPoly -= 1
            End Select
            If nPointsPoly <= 0 Then Continue For

            np += 1
            ' Capacity doubles when np passes it, from 1000 to 2000 at the 1001st polygon, keeping
            ' both layers' arrays the same size.
            If np > nptsPolygone Then
                nptsPolygone = nptsPolygone * 2
                ReDim Preserve FondAI(NumCalquesAI).FondPolygone(nptsPolygone), FondCoordGeo(NumCalquesAI).FondPolygone(nptsPolygone)
            End If

            ' Polygone is a value type, so storing it copies its fields, but Coord is a shared
            ' array reference. Without the Clone below, Projeter's changes would also reach
            ' FondCoordGeo. Coord is used from index 1.
            Dim Poly As Polygone = Nothing
            Poly.Iden = identifiant
            Poly.nPointsPoly = nPointsPoly
            ReDim Poly.Coord(nPointsPoly)
            For k As Long = 1 To nPointsPoly
                Poly.Coord(k) = Points(Parties(p) + k - 1)
            Next k
            FondAI(NumCalquesAI).FondPolygone(np) = Poly
            ' Copie des coordonnées, que Projeter ne modifie pas.
            Poly.Coord = CType(Poly.Coord.Clone(), PointF())
            FondCoordGeo(NumCalquesAI).FondPolygone(np) = Poly
        Next p

    End Sub
    '==============================================================
    ' Des longitudes et latitudes en degrés (toutes dans [-180, 180] x [-90, 90]) font un fond en
    ' coordonnées géographiques (YaFondCoordGeo) : CalqueTemp passe alors en projection de Mercator,
    ' FondCoordGeo garde les degrés. Les autres coordonnées (déjà projetées) restent telles quelles.
    Private Sub Projeter(NumCalquesAI As Integer, ByRef CalqueTemp() As Calque, ByRef FondCoordGeo() As Calque)

        ' With no layer, YaFondCoordGeo is False. One point outside the degree ranges in any layer
        ' clears it for all layers, and GoTo leaves the three nested loops at once.
        YaFondCoordGeo = (NumCalquesAI > 0)
        For k As Long = 1 To NumCalquesAI
            For i As Long = 1 To CalqueTemp(k).nPolygones
                With CalqueTemp(k).FondPolygone(i)
                    For m As Long = 1 To .nPointsPoly
                        If Math.Abs(.Coord(m).X) > 180 Or Math.Abs(.Coord(m).Y) > 90 Then
                            YaFondCoordGeo = False
                            GoTo FinTest
                        End If
                    Next m
                End With
            Next i
        Next k
FinTest:
        Dim ValX, ValY As Double
        For k As Long = 1 To NumCalquesAI
            For i As Long = 1 To CalqueTemp(k).nPolygones
                With CalqueTemp(k).FondPolygone(i)
                    For m As Long = 1 To .nPointsPoly
                        If YaFondCoordGeo Then
                            .Coord(m).X = CSng(MERCATOR_merc_x(.Coord(m).X))
                            .Coord(m).Y = CSng(MERCATOR_merc_y(.Coord(m).Y))
                        End If
                        ' Extents are updated for every point, projected or not, through
                        ' ChaineNombre's text, so they hold values rounded to 4 decimals.
                        MinMaxTousCalques(ChaineNombre(.Coord(m).X), ChaineNombre(.Coord(m).Y), ValX, ValY)
                    Next m
                End With
            Next i
        Next k

    End Sub
    '==============================================================
    ' Une unité peut compter plusieurs polygones (segments : îles, parties) de même identifiant.
    ' Chaque polygone reçoit le nombre de segments de son unité (NumSegment) ; un polygone qui a
    ' trop peu de sommets pour son type de calque (.S : 3, .L : 2, .P : 1) est inactif.
    Private Sub AffecterSegment(NumCalquesAI As Integer, ByRef CalqueTemp() As Calque)

        For k As Long = 1 To NumCalquesAI
            With CalqueTemp(k)
                ' Layers ending in neither .S nor .L, such as .P, need one vertex.
                Dim nSommetsMin As Long = 1
                Select Case UCase(Right(.NomCalque, 2))
                    Case ".S" : nSommetsMin = 3
                    Case ".L" : nSommetsMin = 2
                End Select
                Dim Segments As New Dictionary(Of String, Long)
                For i As Long = 1 To .nPolygones
                    ' Inactive polygons are not counted and keep whatever NumSegment they already
                    ' had.
                    .FondPolygone(i).Inactif = (.FondPolygone(i).nPointsPoly < nSommetsMin)
                    If Not .FondPolygone(i).Inactif Then
                        If Segments.ContainsKey(.FondPolygone(i).Iden) Then
                            Segments(.FondPolygone(i).Iden) += 1
                        Else
                            Segments.Add(.FondPolygone(i).Iden, 1)
                        End If
                    End If
                Next i
                For i As Long = 1 To .nPolygones
                    ' If identifier 35238 has three active polygons, each of them gets NumSegment
                    ' 3.
                    If Not .FondPolygone(i).Inactif Then .FondPolygone(i).NumSegment = Segments(.FondPolygone(i).Iden)
                Next i
            End With
        Next k

    End Sub
    '==============================================================
    ' Écrit, pour chaque calque, DataImport\<couche>[NbPolygones].txt (TabNomFichiersSegments) :
    ' un tableau statistique "Iden <tab> NbPolygones", une ligne par unité.
    Private Sub EnregistrerSegmentsTexte(NumCalquesAI As Integer, ByRef CalqueTemp() As Calque)

        For k As Long = 1 To NumCalquesAI
            ' HashSet.Add returns False for a name already present, so each identifier is written
            ' once, in the order of its first active polygon. Trim removes Str's leading space
            ' from the count.
            Dim Ecrits As New HashSet(Of String)
            ' TabNomFichiersSegments must hold one output path for each layer index from 1 to
            ' NumCalquesAI.
            Using Fichier As New IO.StreamWriter(TabNomFichiersSegments(k))
                Fichier.WriteLine("Iden" & vbTab & "NbPolygones")
                For i As Long = 1 To CalqueTemp(k).nPolygones
                    With CalqueTemp(k).FondPolygone(i)
                        If Not .Inactif AndAlso Ecrits.Add(.Iden) Then Fichier.WriteLine(.Iden & vbTab & Trim(Str(.NumSegment)))
                    End With
                Next i
            End Using
        Next k

    End Sub
    '==============================================================
    ' Écrit le fond de carte AI des calques importés, <dossier>\<dossier>_Rennodex.AI (le nom que
    ' reprennent les macros, MACRO_ENREGISTRER.EcrireEnTetesMacro) : un calque "(nom.S|.P|.L) Ln" par
    ' couche, chaque polygone actif en "x y m" / "x y l" suivi de sa note "/AdobeNoteAttribute (Iden) XT".
    ' Ce fichier devient le fond (FichierFond) que lit ensuite AI_LireFichier.
    Private Sub CreerFichierAIApresImportation(NumCalquesAI As Integer, ByRef CalqueTemp() As Calque, RepDateImport As String)

        ' The file is named after the import folder: a folder Lot1 gives Lot1\Lot1_Rennodex.AI. It
        ' is written in Latin-1 with CRLF line ends.
        Dim FichierAI As String = RepDateImport & "\" & IO.Path.GetFileName(RepDateImport) & "_Rennodex.AI"
        Dim FileStreamAI As New IO.StreamWriter(FichierAI, False, System.Text.Encoding.GetEncoding(28591))
        FileStreamAI.NewLine = vbCrLf
        EcrirePrologueAI(FileStreamAI, "Import")

        For k As Long = 1 To NumCalquesAI
            With CalqueTemp(k)
                ' Lowercase s closes each path before stroking, for .S layers. Every other layer
                ' uses S, which strokes the path open.
                Dim Fermeture As String = "s"
                If UCase(Right(.NomCalque, 2)) <> ".S" Then Fermeture = "S"
                FileStreamAI.WriteLine("%AI5_BeginLayer")
                FileStreamAI.WriteLine("1 1 1 1 0 0 1 255 79 79 Lb")
                FileStreamAI.WriteLine("(" & RecoderTexteAI(.NomCalque) & ") Ln")
                FileStreamAI.WriteLine("0 A")
                FileStreamAI.WriteLine("0 G")
                FileStreamAI.WriteLine("0.2 w")
                For i As Long = 1 To .nPolygones
                    With .FondPolygone(i)
                        ' Polygons marked inactive by AffecterSegment are left out of the map.
                        If .Inactif Then Continue For
                        FileStreamAI.WriteLine(ChaineNombre(.Coord(1).X) & " " & ChaineNombre(.Coord(1).Y) & " m")
                        ' Un point est écrit comme un tracé de longueur nulle.
                        For m As Long = Math.Min(2, .nPointsPoly) To .nPointsPoly
                            FileStreamAI.WriteLine(ChaineNombre(.Coord(m).X) & " " & ChaineNombre(.Coord(m).Y) & " l")
                        Next m
                        FileStreamAI.WriteLine(Fermeture)
                        FileStreamAI.WriteLine("/AdobeNoteAttribute (" & RecoderTexteAI(.Iden) & ") XT")
                    End With
                Next i
                FileStreamAI.WriteLine("LB")
                FileStreamAI.WriteLine("%AI5_EndLayer--")
            End With
        Next k

        EcrireTrailerAI(FileStreamAI)
        FileStreamAI.Close()
        ' FichierFond is set only after the file has been fully written and closed.
        FichierFond = FichierAI

    End Sub
    '==============================================================
End Module
