' Turns a cercles-map parameter into a "§"-terminated queue of variable names taken from
' LireDonnees.Fform1.ListBox4, and hands out one name per call. The three Sub procedures cover
' three forms of the parameter: the R612 keyword (every item), a two-name range, or an "&"-joined
' series. They share the same ByRef state: kIterCartesCercles is zero until the queue is built,
' ListeVarCercles holds the queue, and YaCartesIteration is raised while a name is removed from
' it. AffecterBornesMacro separately parses "#"-separated class limits into Born and may overwrite
' Nclas.
Imports System.Windows.Forms
Imports System.Drawing.Printing


Partial Module CommandesCartes

    '---------------------------------------------------------------------
    Private Sub ToutesVarCercles(ByRef Param As String,
                                 ByRef kIterCartesCercles As Long,
                                 ByRef ListeVarCercles As String,
                                 ByRef NomVariableIterationCercles As String,
                                 ByRef YaCartesIteration As Boolean
                                 )
        '---------------------------------------------------------------------
        ' Cartes de cercles ou de prop. cercles ou secteurs : toutes les variables
        '---------------------------------------------------------------------

        If UCase(Param) <> RechercheResource("R612") Then Exit Sub
        ' Recherche des variables candidates pour les cartes en cercles
        'R612=Toutes
        If kIterCartesCercles = 0 Then
            ' The queue is built only while the counter is zero. The counter becomes the item
            ' count, and the queue becomes each item followed by "§", so later calls consume the
            ' same shrinking queue.
            kIterCartesCercles = LireDonnees.Fform1.ListBox4.Items.Count
            ListeVarCercles = ""
            Dim j As Long
            For j = 0 To kIterCartesCercles - 1
                ListeVarCercles &= LireDonnees.Fform1.ListBox4.Items(j).ToString & "§"
            Next
        End If
        ' Prendre la première variable de la liste
        Dim kPos As Long = InStr(1, ListeVarCercles, "§")
        ' InStr returns 0 on an empty queue and 1 when the first name is empty, so Param is left
        ' untouched in both cases.
        If kPos > 1 Then
            Param = Mid(ListeVarCercles, 1, kPos - 1)
            NomVariableIterationCercles = Param
            ' Example: "A§B§" gives kPos 2 and 3 < 4, so the queue becomes "B§". On the next call,
            ' "B§" gives 3 < 2 false, so the last name is returned but not removed. The flag is
            ' only ever set True here, never cleared.
            If (kPos + 1) < Len(ListeVarCercles) Then
                ' Enlever la variable affectée
                ListeVarCercles = Mid(ListeVarCercles, kPos + 1)
                YaCartesIteration = True
            End If
        End If

    End Sub

    '---------------------------------------------------------------------
    Private Sub IntervalVarCercles(ByVal kPos As Long,
                                   ByRef Param As String,
                                   ByRef kIterCartesCercles As Long,
                                   ByRef ListeVarCercles As String,
                                   ByRef NomVariableIterationCercles As String,
                                   ByRef YaCartesIteration As Boolean
                                   )
        '---------------------------------------------------------------------
        ' Cartes de cercles ou de prop. cercles ou secteurs : Intervalle de variables
        '---------------------------------------------------------------------

        If kPos <= 0 Then Exit Sub
        ' Récupérer les noms de variables avant et après le séparateur
        Dim C1, C2 As String
        ' At least two characters are needed before the one-character separator and at least two
        ' after it. Example: "V1:V5" gives kPos 3 and 4 < 5, so C1 is "V1" and C2 is "V5".
        If (kPos > 2) And (kPos + 1 < Len(Param)) Then
            C1 = Mid(Param, 1, kPos - 1)
            NettoyerVarInterval(C1)
            C2 = Mid(Param, kPos + 1)
            NettoyerVarInterval(C2)
        Else
            ' After the message, End stops the whole application immediately rather than returning
            ' to the caller.
            MsgBox(RechercheResource("R564") & String.Concat(vbCrLf, vbCrLf,
                      RechercheResource("R738"), vbCrLf,
                      RechercheResource("R739"), vbCrLf, vbCrLf,
                      RechercheResource("R558")),
                      MsgBoxStyle.Critical)
            End
        End If

        ' Vérifier que les deux variables existent dans la feuille
        Dim OkV1 As Object = False
        Dim Ok2 As Object = False
        Dim i As Long
        ' OkV1 turns on when C1 is met, and Ok2 only when C2 is met at or after that point. A
        ' range whose end comes before its start in ListBox4 is therefore rejected.
        For i = 0 To LireDonnees.Fform1.ListBox4.Items.Count - 1
            Dim v As String = LireDonnees.Fform1.ListBox4.Items(i).ToString
            If v = C1 Then OkV1 = True
            If v = C2 And OkV1 = True Then Ok2 = True
        Next
        If OkV1 = True And Ok2 = True Then
            ' Y compris la première variable de l'intervalle
            If kIterCartesCercles = 0 Then
                ListeVarCercles = ""
                OkV1 = False
                ' Items are copied from C1 through C2 inclusive, in list order. Example: with
                ' items A, B, C, D and range "B:D", the queue is "B§C§D§" and the counter rises to
                ' 3.
                For i = 0 To LireDonnees.Fform1.ListBox4.Items.Count - 1
                    Dim v As String = LireDonnees.Fform1.ListBox4.Items(i).ToString
                    If v = C1 Then OkV1 = True
                    If OkV1 = True Then
                        ListeVarCercles = ListeVarCercles & LireDonnees.Fform1.ListBox4.Items(i).ToString & "§"
                        kIterCartesCercles += 1
                    End If
                    If v = C2 Then OkV1 = False
                Next
            End If
        Else
            MsgBox(RechercheResource("R564") & String.Concat(vbCrLf, vbCrLf,
                      RechercheResource("R738"), vbCrLf,
                      RechercheResource("R739"), vbCrLf, vbCrLf,
                      RechercheResource("R558")),
                      MsgBoxStyle.Critical)
            End
        End If

        ' Prendre la première variable de la liste
        kPos = InStr(1, ListeVarCercles, "§")
        ' Param ends as the first name of the range, and the rest of the queue is kept for later
        ' calls.
        If kPos > 1 Then
            Param = Mid(ListeVarCercles, 1, kPos - 1)
            NomVariableIterationCercles = Param
            If (kPos + 1) < Len(ListeVarCercles) Then
                ' Enlever la variable affectée
                ListeVarCercles = Mid(ListeVarCercles, kPos + 1)
                YaCartesIteration = True
            End If
        End If

    End Sub

    '---------------------------------------------------------------------
    Private Sub SerieVarCercles(ByVal kDiese As Long,
                                ByRef Param As String,
                                ByRef kIterCartesCercles As Long,
                                ByRef ListeVarCercles As String,
                                ByRef NomVariableIterationCercles As String,
                                ByRef YaCartesIteration As Boolean
                                )
        '---------------------------------------------------------------------
        ' Cartes de cercles ou de prop. cercles ou secteurs : série de variables
        '---------------------------------------------------------------------

        If kDiese < 1 Then Exit Sub
        ' kk starts at -1, so it equals kDiese exactly when kDiese+1 names, one per token, have
        ' matched.
        Dim kk As Long = -1

        ' Sélectionner tous les noms de variables de la série
        ' du type V1&V2&V3&V4
        If kIterCartesCercles = 0 Then
            ListeVarCercles = ""
            Dim Ok2 As Object = False
            Dim ParamE As String = Param
            ' The appended "&" terminates the last name too, so every token is followed by a
            ' separator.
            ParamE &= "&"
            Dim Temp As String = ""
            Dim i As Long
            For i = 1 To kDiese + 1
                ' Each pass reads the token in front of the next "&". ParamE is advanced only when
                ' that token matches a ListBox4 item, so an unknown token is re-read on every
                ' remaining pass and stops the count short.
                Dim k As Long = InStr(1, ParamE, "&")
                If k > 0 Then
                    Temp = Mid(ParamE, 1, k - 1)
                    Dim j As Long
                    For j = 0 To LireDonnees.Fform1.ListBox4.Items.Count - 1
                        If Temp = LireDonnees.Fform1.ListBox4.Items(j).ToString Then
                            ListeVarCercles = ListeVarCercles & Temp & "§"
                            kIterCartesCercles += 1
                            kk += 1
                            ' k <= 1 means the token before "&" was empty.
                            If k <= 1 Then Exit For
                            ParamE = Mid(ParamE, k + 1)
                            Exit For
                        End If
                    Next
                End If
            Next
            ' Example: "V1&V2&V3" with kDiese 2 matches three names and leaves kk at 2. If V2 is
            ' unknown, kk stays at 0 and the error path ends the application.
            If Len(ListeVarCercles) = 0 Or (Not kk = kDiese) Then
                Param = RechercheResource("R564") & vbCrLf & vbCrLf
                Param = Param & RechercheResource("R738") & vbCrLf
                Param = Param & RechercheResource("R739") & vbCrLf & vbCrLf
                Param = Param & RechercheResource("R558")
                MsgBox(Param, MsgBoxStyle.Critical)
                End
            End If
        End If

        ' Prendre la première variable de la liste
        Dim kPos As Long = InStr(1, ListeVarCercles, "§")
        If kPos > 1 Then
            Param = Mid(ListeVarCercles, 1, kPos - 1)
            NomVariableIterationCercles = Param
            ' Unlike the other two forms, this one clears Panel1's controls each time a name is
            ' taken.
            LireDonnees.Fform1.Panel1.Controls.Clear()
            If (kPos + 1) < Len(ListeVarCercles) Then
                ' Enlever la variable affectée
                ListeVarCercles = Mid(ListeVarCercles, kPos + 1)
                YaCartesIteration = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts "#" characters one by one with Mid; an empty string returns 0.
    ''' </summary>
    Private Function CompterDieseMacro(ByVal Param As String) As Long
        '---------------------------------------------------------------------
        ' Compter le nombre de diéses d'une macro
        '---------------------------------------------------------------------
        CompterDieseMacro = 0
        Dim i As Long
        For i = 1 To Len(Param)
            If Mid(Param, i, 1) = "#" Then CompterDieseMacro += 1
        Next
    End Function

    ''' <summary>
    ''' Counts "&amp;" characters the same way; an empty string returns 0.
    ''' </summary>
    Private Function CompterETmacro(ByVal Param As String) As Long
        '---------------------------------------------------------------------
        ' Compter le nombre de & d'une macro
        '---------------------------------------------------------------------
        CompterETmacro = 0
        Dim i As Long
        For i = 1 To Len(Param)
            If Mid(Param, i, 1) = "&" Then CompterETmacro += 1
        Next
    End Function

    Public Sub AffecterBornesMacro(ByVal Param As String)
        '---------------------------------------------------------------------
        ' Cas particulier des macros avec valeurs de classes
        '---------------------------------------------------------------------
        Dim s As String = ""
        ' The trailing "#" terminates the last value. s gets one "#" per "#" in t, so LL equals
        ' the number of "#" in Param. Example: "0#10#20" gives LL 2, meaning three limits and two
        ' classes.
        Dim t As String = Param & "#"
        Dim LL As Long = Len(t)
        Dim i As Long
        For i = 1 To LL
            If Mid(t, i, 1) = "#" Then s &= "#"
        Next
        LL = Len(s) - 1
        ' R569=Quantité de classes dans la macro Quantile > Cartes : XYXYXY 
        ' R569&=, quantité de classes dans Cartes de points : YZYZYZ
        ' R570=Veuillez redéfinir la macro avec les AZAZAZ valeurs de limites de classes.
        If LL <> Nclas Then
            ' The placeholders are filled with LL plus one, Nclas, and Nclas plus one. Adding a
            ' Double to a numeric string gives a number here, not joined text.
            MsgBox(Replace(Replace(Replace(RechercheResource("R569") & vbCrLf & vbCrLf,
                                       "XYXYXY", (CDbl(LL) + (1).ToString)), "YZYZYZ", Nclas.ToString),
                       "AZAZAZ", (CDbl(Nclas) + (1).ToString)) &
                RechercheResource("R570") & " " & LL.ToString,
                MsgBoxStyle.Exclamation)
            ' The macro's class count overrides Nclas, and the spinner is updated to match.
            Nclas = LL
            LireDonnees.Fform1.NumericUpDown1.Value = Nclas
        End If
        '--------------------------------------------------------------
        s = ""
        ' ReDim without Preserve discards earlier limits. Born gets indices 0 to Nclas+1, the loop
        ' fills 0 to Nclas, and the last slot stays 0.
        ReDim Born(Nclas + 1)
        Dim j As Long, k As Long
        For j = 0 To Nclas
            k = InStr(1, t, "#")
            ' An empty token leaves t unchanged, so that limit and all later ones stay 0.
            If k > 1 Then
                s = Mid(t, 1, k - 1)
                ' Val reads only a period as the decimal mark and stops at the first non-numeric
                ' character. Example: "2,5" becomes "2.5" and gives 2.5.
                s = Replace(s, ",", ".")
                Born(j) = Val(s)
                t = Mid(t, k + 1)
            End If
        Next
    End Sub

End Module
