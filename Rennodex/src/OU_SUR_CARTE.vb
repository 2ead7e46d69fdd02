' Deletes working files from the "Rennodex alias" folder under the user's Documents, and drives a
' checked list of the entries in TabloStat whose checked items are drawn as triangle markers on
' the map bitmap. RemplirCheckedListBox fills the list, and the search routine checks matching
' items. ListerCheckedItems then passes each checked item's text to
' LocaliserSurCarteCheckedListbox. That routine extracts the Iden and draws a marker on every
' matched unit of the circle layer with the same Iden. The marker colour comes from a row of radio
' buttons built by TriangleLocalisationCouleurFond, and clicking any of them redraws the checked
' items.
Partial Module MACRO_EXECUTER
    ''' <summary>
    ''' Each file is deleted in its own Try with an empty Catch, so a file that cannot be deleted
    ''' does not stop the later deletions. The last three files are also deleted by
    ''' SupprimerMacro22DossierAlias.
    ''' </summary>
    Public Sub SupprimerMacro21DossierAlias()

        Dim dox As String
        dox = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim helpFilePath As String
        Try
            System.IO.File.Delete(dox + "\Rennodex alias\Macro21.txt")
        Catch
        End Try

        helpFilePath = String.Concat(dox, "\Rennodex alias\CarteMetafile3.emf")
        Try
            System.IO.File.Delete(dox + "\Rennodex alias\CarteMetafile3.emf")
        Catch
        End Try

        Try
            System.IO.File.Delete(dox + "\Rennodex alias\MacroGo.txt")
        Catch
        End Try

        Try
            System.IO.File.Delete(dox + "\Rennodex alias\MacroCopy.txt")
        Catch
        End Try
        Try
            System.IO.File.Delete(dox + "\Rennodex alias\Temp.svg")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as SupprimerMacro21DossierAlias, but for Macro22.txt and CarteMetafile4.emf
    ''' plus the three shared files.
    ''' </summary>
    Public Sub SupprimerMacro22DossierAlias()

        Dim dox As String
        dox = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Try
            System.IO.File.Delete(dox + "\Rennodex alias\Macro22.txt")
        Catch
        End Try

        Try
            System.IO.File.Delete(dox + "\Rennodex alias\CarteMetafile4.emf")
        Catch
        End Try

        Try
            System.IO.File.Delete(dox + "\Rennodex alias\MacroGo.txt")
        Catch
        End Try

        Try
            System.IO.File.Delete(dox + "\Rennodex alias\MacroCopy.txt")
        Catch
        End Try
        Try
            System.IO.File.Delete(dox + "\Rennodex alias\Temp.svg")
        Catch
        End Try
    End Sub

End Module

Module OU_SUR_CARTE
    ''' <summary>
    ''' Builds one line per TabloStat entry from index 1 to UBound, so index 0 is never listed.
    ''' </summary>
    Public Sub RemplirCheckedListBox()

        Dim T_liste As New List(Of String)
        Fform1.CheckedListBox2.Items.Clear()
        Dim s As String
        Dim i As Long
        Dim j As Long
        j = UBound(TabloStat)
        s = ""
        For i = 1 To j
            ' With RadioButton72 checked an entry gives "A12 | Paris", otherwise "Paris | A12".
            ' When NomsDansStats is False the second form becomes " | A12".
            s = ""
            If Fform1.RadioButton72.Checked = True Then
                s = s + TabloStat(i).Iden
                If NomsDansStats = True Then
                    s = s + " | " + TabloStat(i).Nom
                End If
            Else
                If NomsDansStats = True Then
                    s = s + TabloStat(i).Nom
                End If
                s = s + " | " + TabloStat(i).Iden
            End If
            T_liste.Add(s)
        Next i
        ' The sort puts the list in order of whichever field comes first in each line.
        T_liste.Sort()
        Fform1.CheckedListBox2.Items.AddRange(T_liste.ToArray())
        ' RadioButton69 checked selects the small marker size in LocaliserSurCarteCheckedListbox.
        Fform1.RadioButton69.Checked = True
    End Sub
    ''' <summary>
    ''' Case-insensitive substring match. Matching items are checked but others are never unchecked,
    ''' and the list scrolls to the last match. An empty search text makes InStr return 1, so every
    ''' item gets checked.
    ''' </summary>
    Public Sub RechercherDansCheckedListBox()

        Dim Texte As String
        Dim Nom As String
        Dim i As Long
        Texte = UCase(Fform1.TextBox10.Text)
        For i = 0 To Fform1.CheckedListBox2.Items.Count - 1
            Nom = UCase(Fform1.CheckedListBox2.Items(i).ToString)
            If InStr(1, Nom, Texte) > 0 Then
                Fform1.CheckedListBox2.SetItemChecked(i, True)
                Fform1.CheckedListBox2.TopIndex = i
            End If
        Next
        ' Redraws markers for all checked items, including ones checked before this search.
        ListerCheckedItems()
    End Sub
    ''' <summary>
    ''' Only clears the checks; markers already drawn on the map stay until it is redrawn elsewhere.
    ''' </summary>
    Public Sub DeselectionnerCheckedListbox()
        Dim i As Long
        For i = 0 To Fform1.CheckedListBox2.Items.Count - 1
            Fform1.CheckedListBox2.SetItemChecked(i, False)
        Next
        Fform1.CheckedListBox2.TopIndex = 0
    End Sub

    ''' <summary>
    ''' Each call to LocaliserSurCarteCheckedListbox draws on the same bitmap, so markers
    ''' accumulate.
    ''' </summary>
    Public Sub ListerCheckedItems()
        Dim i As Long
        For i = 0 To Fform1.CheckedListBox2.CheckedItems.Count - 1
            LocaliserSurCarteCheckedListbox(Fform1.CheckedListBox2.CheckedItems(i).ToString)
        Next
    End Sub
    Public Sub LocaliserSurCarteCheckedListbox(ByVal Texte As String)
        Dim couleur As New SolidBrush(Color.Black)
        Dim crayon As New Pen(Color.Black)
        Dim points(2) As Point
        Dim j As Long
        Dim l1 As Long
        Dim Texte_code As String
        ' Uses the colour of the first checked control in Panel54. If none is checked, the brush
        ' and pen stay black.
        For Each c As Object In Fform1.Panel54.Controls
            If c.Checked = True Then
                couleur.Color = c.BackColor
                crayon.Color = c.BackColor
                Exit For
            End If
        Next
        ' The parsing must mirror the line layout chosen in RemplirCheckedListBox. For example,
        ' "A12 | Paris" gives "A12" here. In the other mode, " | A12" has its separator at 1, and
        ' Mid from 4 gives "A12".
        If Fform1.RadioButton72.Checked = True Then
            l1 = InStr(1, Texte, " | ")
            If l1 > 0 Then
                Texte_code = Mid(Texte, 1, l1 - 1)
            Else
                Texte_code = Texte
            End If
        Else
            l1 = InStr(1, Texte, " | ")
            If l1 > 0 Then
                Texte_code = Mid(Texte, l1 + 3)
            Else
                Texte_code = Texte
            End If
        End If

        With FondAI(CalqueCarteCercle)
            For j = 1 To .NumUnitesCalqueAI
                With .DataCalque(j)
                    ' verification matching
                    If .Stat.Matched = 1 Then
                        ' An exact, case-sensitive comparison, applied only to units whose
                        ' Stat.Matched is 1.
                        If Texte_code = .Iden Then
                            ' The tip sits 2 px below the unit's first screen point, with the base
                            ' above it. The small triangle is 6 px wide and 9 px tall, the large
                            ' one 10 by 14.
                            points(0) = New Point(.CoordEcran(1).X, .CoordEcran(1).Y + 2)
                            If Fform1.RadioButton69.Checked = True Then
                                points(1) = New Point(.CoordEcran(1).X - 3, .CoordEcran(1).Y - 7)
                                points(2) = New Point(.CoordEcran(1).X + 3, .CoordEcran(1).Y - 7)
                            Else
                                points(1) = New Point(.CoordEcran(1).X - 5, .CoordEcran(1).Y - 12)
                                points(2) = New Point(.CoordEcran(1).X + 5, .CoordEcran(1).Y - 12)
                            End If
                            AffichageCarte.FillPolygon(couleur, points)
                            ' The outline is black when CheckBox36 is checked, otherwise the fill
                            ' colour.
                            If Fform1.CheckBox36.Checked = True Then
                                AffichageCarte.DrawPolygon(Pens.Black, points)
                            Else
                                AffichageCarte.DrawPolygon(crayon, points)
                            End If
                        End If
                    End If
                End With
            Next
        End With
        ' The bitmap is pushed to the picture box once per item, after all its markers are drawn.
        TransfererGraphicsVersPictureBox(CarteBitmap)
        couleur.Dispose()
        crayon.Dispose()

    End Sub
    ''' <summary>
    ''' Rebuilds ten 20 px colour buttons spaced 22 px apart. The sixth (blue) is checked by
    ''' default, and radio buttons in the same panel keep only one checked.
    ''' </summary>
    Public Sub TriangleLocalisationCouleurFond()
        Dim p_r As RadioButton
        Dim i As Long
        Fform1.Panel54.Controls.Clear()
        For i = 1 To 10
            p_r = New RadioButton
            Fform1.Panel54.Controls.Add(p_r)
            p_r.Height = 25
            p_r.Width = 20
            p_r.Top = 0
            p_r.Left = (i - 1) * 22
            p_r.Checked = False
            p_r.FlatStyle = FlatStyle.Flat
            Select Case i - 1
                Case 0
                    p_r.BackColor = Color.White
                Case 1
                    p_r.BackColor = Color.Yellow
                Case 2
                    p_r.BackColor = Color.GreenYellow
                Case 3
                    p_r.BackColor = Color.Green
                Case 4
                    p_r.BackColor = Color.Aqua
                Case 5
                    p_r.BackColor = Color.Blue
                    p_r.Checked = True
                Case 6
                    p_r.BackColor = Color.Red
                Case 7
                    p_r.BackColor = Color.LightSalmon
                Case 8
                    p_r.BackColor = Color.Purple
                Case 9
                    p_r.BackColor = Color.Black
            End Select
            AddHandler p_r.Click, AddressOf TriangleLocalisationCouleurFond_Click

        Next
    End Sub

    ''' <summary>
    ''' Redraws every checked item in the newly chosen colour, on top of the markers already drawn.
    ''' </summary>
    Public Sub TriangleLocalisationCouleurFond_Click()

        ListerCheckedItems()

    End Sub

End Module
