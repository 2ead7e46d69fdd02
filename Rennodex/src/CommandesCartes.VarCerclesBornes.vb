' Parses the macros that list the variables a series of circle maps iterates over, and the class
' bounds of a theme. IntervalVarCercles takes every ListBox4 item from one name to another, while
' SerieVarCercles takes names joined by "&". On the first call (kIterCartesCercles = 0) both build
' a queue of names in ListeVarCercles, each ending in "§", and on every call they move its head
' into Param and NomVariableIterationCercles. AffecterBornesMacro reads "#"-separated bounds into
' Born and makes Nclas match their count. A malformed macro shows a message, then End stops the
' whole application.
Option Strict Off
Option Explicit On

Imports IWshRuntimeLibrary
Imports System.Math
Imports System.Windows.Forms.ComboBox
Imports System.Runtime
Imports Microsoft.Win32
Imports System.Drawing.Text
Imports System.IO.File


Partial Module CommandesCartes

#Region "macro"

    ''' <summary>
    ''' kPos is the position of the character that splits Param into the first name X and the last
    ''' name Y of the range.
    ''' </summary>
    Private Sub IntervalVarCercles(ByVal kPos As Long, ByRef Param As String, ByRef kIterCartesCercles As Long, ByRef ListeVarCercles As String, ByRef NomVariableIterationCercles As String, ByRef YaCartesIteration As Boolean)
        Dim X As String, Y As String
        If kPos > 0 Then
            ' kPos > 2 and kPos + 1 < Len(Param) mean each of X and Y is at least two characters
            ' long.
            If kPos > 2 And kPos + 1 < Len(Param) Then 'on vérifie que la macro de définit ques les bornes de l'intervalle
                X = Mid(Param, 1, kPos - 1)
                NettoyerVarInterval(X)
                Y = Mid(Param, kPos + 1)
                NettoyerVarInterval(Y)
            Else
                MsgBox(RechercheResource("R564") & vbCrLf & vbCrLf & RechercheResource("R738") & vbCrLf & RechercheResource("R739") & vbCrLf & vbCrLf & RechercheResource("R558"), MsgBoxStyle.Critical) 'macro non conforme
                End
            End If
            Dim b As Object, c As Object, i As Long

            b = False : c = False : i = 0
            ' b stays True once X is seen, so c is set only when Y appears at or after X in
            ' ListBox4.
            For i = 0 To Fform1.ListBox4.Items.Count - 1
                Dim Element As String = Fform1.ListBox4.Items(i).ToString
                If Element = X Then
                    b = True
                End If
                If Element = Y And b = True Then
                    c = True
                End If
            Next
            If b = True And c = True Then
                If kIterCartesCercles = 0 Then
                    ListeVarCercles = ""
                    b = False
                    ' Example: ListBox4 holds P1, P2, P3, P4, with X = P2 and Y = P3. This gives
                    ' ListeVarCercles = "P2§P3§" and kIterCartesCercles = 2.
                    For i = 0 To Fform1.ListBox4.Items.Count - 1
                        Select Case Fform1.ListBox4.Items(i).ToString
                            Case X
                                b = True
                        End Select
                        If b = True Then
                            ListeVarCercles = ListeVarCercles & Fform1.ListBox4.Items(i).ToString & "§"
                            kIterCartesCercles = kIterCartesCercles + 1
                        End If
                        ' b is reset after Y, so copying stops at the first Y after X. It starts
                        ' again only if X occurs again later.
                        If Fform1.ListBox4.Items(i).ToString = Y Then b = False
                    Next
                End If
            Else
                MsgBox(RechercheResource("R564") & vbCrLf & vbCrLf & RechercheResource("R738") & vbCrLf & RechercheResource("R739") & vbCrLf & vbCrLf & RechercheResource("R558"), MsgBoxStyle.Critical) 'macro non conforme
                End
            End If
            ' Moves the head of the queue out: "P2§P3§" gives Param = "P2" and leaves "P3§". When
            ' only one entry is left, the list is kept as it is and YaCartesIteration is not
            ' touched.
            kPos = InStr(1, ListeVarCercles, "§")
            If kPos > 1 Then
                Param = Mid(ListeVarCercles, 1, kPos - 1)
                NomVariableIterationCercles = Param
                If kPos + 1 < Len(ListeVarCercles) Then
                    ListeVarCercles = Mid(ListeVarCercles, kPos + 1)
                    YaCartesIteration = True
                End If
            End If
        End If
    End Sub
    Private Sub SerieVarCercles(ByVal kDiese As Long, ByRef Param As String, ByRef kIterCartesCercles As Long, ByRef ListeVarCercles As String, ByRef NomVariableIterationCercles As String, ByRef YaCartesIteration As Boolean)
        Dim i As Long, Texte As String, j As Long
        Dim parametreChaine As String, Bb As String, pos As Long, l As Long
        ' l starts at -1, so after kDiese + 1 matched names it equals kDiese, which the check
        ' below requires.
        l = -1
        If kDiese >= 1 Then
            If kIterCartesCercles = 0 Then
                ListeVarCercles = ""
                Dim b As Object
                b = False
                parametreChaine = Param
                ' The trailing "&" ensures the last name is also followed by a delimiter.
                parametreChaine = parametreChaine & "&"
                Bb = ""

                ' Example: Param "A&B&C" with kDiese = 2 becomes "A&B&C&". Three matches give
                ' "A§B§C§" and l = 2.
                For j = 1 To kDiese + 1
                    pos = InStr(1, parametreChaine, "&")
                    If pos > 0 Then
                        Bb = Mid(parametreChaine, 1, pos - 1)
                        For i = 0 To Fform1.ListBox4.Items.Count - 1
                            If Bb = Fform1.ListBox4.Items(i).ToString Then
                                ListeVarCercles = ListeVarCercles & Bb & "§"
                                kIterCartesCercles = kIterCartesCercles + 1
                                l = l + 1
                                If pos <= 1 Then
                                    Exit For
                                Else
                                    ' Only a matched name is cut off. An unknown name stays at the
                                    ' head for every later pass, so l ends below kDiese and the
                                    ' macro is rejected.
                                    parametreChaine = Mid(parametreChaine, pos + 1)
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                Next
                ' The macro is rejected when no name matched or when fewer names matched than
                ' expected.
                If Len(ListeVarCercles) = 0 Or l <> kDiese Then
                    Texte = RechercheResource("R564") & vbCrLf & vbCrLf
                    Texte = Texte & RechercheResource("R738") & vbCrLf
                    Texte = Texte & RechercheResource("R739") & vbCrLf & vbCrLf
                    Texte = Texte & RechercheResource("R558")
                    'macro non conforme
                    MsgBox(Texte, MsgBoxStyle.Critical)
                    End
                End If
            End If
            pos = InStr(1, ListeVarCercles, "§")
            If pos > 1 Then
                Param = Mid(ListeVarCercles, 1, pos - 1)
                NomVariableIterationCercles = Param
                ' The controls of Panel1 are removed each time a new variable is taken from the
                ' queue.
                Fform1.Panel1.Controls.Clear()
                If pos + 1 < Len(ListeVarCercles) Then
                    ListeVarCercles = Mid(ListeVarCercles, pos + 1)
                    YaCartesIteration = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Counts the "#" characters in Param.
    ''' </summary>
    Private Function CompterDieseMacro(ByVal Param As String) As Long
        Dim i As Long
        CompterDieseMacro = 0
        For i = 1 To Len(Param)
            If Mid(Param, i, 1) = "#" Then
                CompterDieseMacro = CompterDieseMacro + 1
            End If
        Next i
    End Function
    ''' <summary>
    ''' Counts the "&amp;" characters in Param.
    ''' </summary>
    Private Function CompterETmacro(ByVal Param As String) As Long
        Dim i As Long
        CompterETmacro = 0
        For i = 1 To Len(Param)
            If Mid(Param, i, 1) = "&" Then
                CompterETmacro = CompterETmacro + 1
            End If
        Next i
    End Function
    Public Sub AffecterBornesMacro(ByVal Param As String)
        Dim c As String, a As String, i As Long, j As Long, k As Long
        c = ""
        ' With the extra "#", every bound ends in "#". N separators in Param give N + 1 bounds,
        ' which is the number of bounds for N classes.
        a = Param & "#"
        j = Len(a)
        For i = 1 To j
            Select Case Mid(a, i, 1)
                Case "#"
                    c = c & "#"
            End Select
        Next
        j = Len(c) - 1
        ' When the macro's bound count disagrees with Nclas, the macro wins. Both Nclas and
        ' NumericUpDown1 are changed to match it.
        If j <> Nclas Then
            MsgBox(Strings.Replace(Strings.Replace(Strings.Replace(RechercheResource("R569") & vbCrLf & vbCrLf, "XYXYXY", j + 1.ToString), "YZYZYZ", Nclas.ToString), "AZAZAZ", Nclas + 1.ToString) & RechercheResource("R570") & " " & j.ToString, MsgBoxStyle.Exclamation) ' "le thème comporte " & Nclas.ToString & " classes alors que vous avez défini les bornes de " & j + 1.ToString & " classes. Le thème sera recalculé en fonction des nouvelles valeurs."
            Nclas = j
            Fform1.NumericUpDown1.Value = Nclas
        End If
        ' Born is sized Nclas + 2, but this loop fills only indices 0 to Nclas.
        c = "" : ReDim Born(Nclas + 1)
        For j = 0 To Nclas
            k = InStr(1, a, "#")
            ' An empty bound (k = 1) is not stored and a is not advanced. In that case the
            ' remaining entries of Born keep the value 0.
            If k > 1 Then
                c = Mid(a, 1, k - 1)
                ' Val reads only "." as a decimal point, so "10,5" becomes "10.5" and Born gets
                ' 10.5. Example: "0#10,5#20" gives Nclas = 2 and Born = 0, 10.5, 20.
                c = Strings.Replace(c, ",", ".")
                Born(j) = Val(c)
                a = Mid(a, k + 1)
            End If
        Next j
    End Sub

#End Region

End Module
