Module AUTOCORRELATION
    Structure GeometrieAutoCorrChoro
        Dim IdenChoro As String
        Dim NomChoro As String
        Dim NumCoordAI As Long
        Dim CoordChoroEcran As PointF()
    End Structure

    Public ListeVoisins() As _INITIALISATIONS.LigneVoisins
    Private Sub NettoyerListeVoisins()

        'Cette procedure sert à supprimer les doublons dans la liste des voisins
        'Supprimer les doublons en ne gardant que la ligne qui a le plus de voisins
        'Il y avait d'autres moyens, mais j'ai préféré faire simple, plutôt que rapide
        Dim N As Long
        N = UBound(AUTOCORRELATION.ListeVoisins)
        Dim A As Long
        Dim C As Long
        Dim D As Long
        Dim E As Long
        Dim F As Long
        Dim G As Long
        Dim H As Long
        Dim Iden As String
        ' Index 0 is never read as a line; both passes start at 1.
        For A = 1 To N
            Iden = AUTOCORRELATION.ListeVoisins(A).VoisinageCentreIden
            'Somme des voisins de la ligne A
            C = 0
            For D = 1 To _INITIALISATIONS.RangVoisinMaximum
                ' Column 0 of each order holds that order's neighbour count, so lines are compared
                ' by their total across all orders.
                C = C + AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinPosition(D, 0)
            Next
            For E = A + 1 To N
                'Si deux lignes ont le même centre, on garde la plus longue et on nettoie l'autre
                If Iden = AUTOCORRELATION.ListeVoisins(E).VoisinageCentreIden Then
                    'Somme des voisins de la ligne E
                    D = 0
                    For F = 1 To RangVoisinMaximum
                        D = D + AUTOCORRELATION.ListeVoisins(E).VoisinageVoisinPosition(F, 0)
                    Next
                    '------------------------------------
                    'Nettoyage de la ligne contenant le moins de voisins
                    '------------------------------------
                    'C'est la ligne A qui contient le moins de voisins, on nettoie
                    If D >= C Then
                        ' On a tie the earlier line A is cleared, so the later line with the same
                        ' centre is the one kept.
                        AUTOCORRELATION.ListeVoisins(A).VoisinageCentreIden = ""
                        For G = 1 To RangVoisinMaximum
                            AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinPosition(G, 0) = 0
                            AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinIden(G, 0) = ""
                        Next
                    Else
                        'C'est la ligne E qui contient le moins de voisins
                        AUTOCORRELATION.ListeVoisins(E).VoisinageCentreIden = ""
                        For G = 1 To RangVoisinMaximum
                            AUTOCORRELATION.ListeVoisins(E).VoisinageVoisinPosition(G, 0) = 0
                            AUTOCORRELATION.ListeVoisins(E).VoisinageVoisinIden(G, 0) = ""
                        Next
                    End If
                End If
            Next
        Next A
        For A = 1 To N  'Supprimer les doublons dans chaque ligne
            ' Lines emptied by the first pass are skipped here.
            If AUTOCORRELATION.ListeVoisins(A).VoisinageCentreIden <> "" Then
                For G = 1 To RangVoisinMaximum
                    C = AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinPosition(G, 0)
                    H = 0
                    For D = 1 To C
                        Iden = AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinIden(G, D)
                        ' Only the last copy of each identifier is kept. Survivors are packed to
                        ' the front, and H never exceeds D, so no unread entry is overwritten.
                        For E = D + 1 To C
                            If AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinIden(G, E) = Iden Then GoTo SuivantJ
                        Next E
                        H = H + 1
                        AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinIden(G, H) = Iden
SuivantJ:
                    Next D
                    ' Entries past H are left in place, but the count now ignores them.
                    AUTOCORRELATION.ListeVoisins(A).VoisinageVoisinPosition(G, 0) = H
                Next
            End If
        Next
    End Sub
    Public Sub BarreInitialiser_Form5(ByVal MaxBarre As Long)
        ' The maximum is kept in Tag, so this must run before the update and close routines read
        ' it.
        Form5.PictureBox1.Tag = MaxBarre
        Form5.PictureBox1.BackColor = Color.SteelBlue
        Form5.Panel2.Hide()
        Form5.Panel3.Show()
        Form5.Cursor = Cursors.WaitCursor
        ' Repaints the dialog while the caller keeps the UI thread busy.
        Application.DoEvents()
    End Sub
    Public Sub BarreMAJ_Form5(ByVal Maj As Long)
        Dim WLargeur As Double
        Dim Brosse As Object = Nothing
        Dim CadreVert As Rectangle
        Dim Img As Bitmap
        ' The bar is 420 pixels wide at the maximum, e.g. Tag 200 and Maj 50 give 105 pixels.
        WLargeur = (420 / CDbl(Form5.PictureBox1.Tag)) * Maj
        Select Case WLargeur
            Case Is >= 420
                WLargeur = 420
                Brosse = New SolidBrush(Color.SpringGreen)
            Case Is >= 1
                Brosse = New SolidBrush(Color.Turquoise)
            ' Under one pixel nothing is drawn, since a bitmap needs a positive width.
            Case Is <= 1
                Exit Sub
        End Select
        Img = New Bitmap(CInt(WLargeur), 20)
        With System.Drawing.Graphics.FromImage(Img)
            CadreVert.Width = CInt(WLargeur)
            CadreVert.Height = 20
            .FillRectangle(Brosse, CadreVert)
        End With
        Form5.PictureBox1.Image = Img
        Application.DoEvents()
    End Sub
    Public Sub BarreFermer_Form5()
        FICHIER_UTILITAIRES.BarreMAJ_Form1(CLng(CDbl(Form5.PictureBox1.Tag)))
        Threading.Thread.Sleep(300)
        Application.DoEvents()
        Form5.Panel3.Hide()
        Form5.Hide()
        Form5.Cursor = Cursors.Arrow
        Application.DoEvents()
    End Sub

End Module
