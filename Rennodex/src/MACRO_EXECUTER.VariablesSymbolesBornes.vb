' Turns macro parameter text into the names of variables to map, checked against the items of
' Fform1's list boxes, and reads class boundaries into Born. Each selection routine keeps a queue
' of names, each ending in "§", in a ByRef string that lives across calls. A zero counter means
' the queue is built on this call. Each call then takes the first name into Param and the
' iteration name. YaCartesIteration is set True only when more names remain. The two counting
' functions give the separator counts that these routines and their callers use.
Imports Rennodex.CARTO_GENERALE
Imports Rennodex.MODULE_DISCRETISATION
Imports Rennodex.FICHIER_UTILITAIRES
Imports Rennodex.FICHIER_UTILITAIRES_CARTO
Imports Rennodex.FICHIER_FORMULES_PROBABILISTES
Imports Rennodex.CARTO_MACROS
Imports Rennodex.FICHIER_LIBRE_EDITEUR
Imports Rennodex.CARTO_REMPLISSAGE
Imports Rennodex.CARTO_EXPORTER
Imports Terrain14.FICAJOU
Imports Terrain14.SPHERIQUES
Imports System.Globalization.CultureInfo
Imports System.Windows.Forms

Partial Module MACRO_EXECUTER

	Private Sub SelectSerieVariablesCouleursMacro(ByVal kDiese As Long, ByRef Param As String,
									   ByRef kIterCartesCouleurs As Long, ByRef ListeVarCouleurs As String,
									   ByRef NomVariableIterationCouleurs As String, ByRef YaCartesIteration As Boolean)
		Dim kk As Long = -1
		Dim Message As String
		Dim kPos As Long
		Dim Value1 As String
		Dim i As Long
		' kDiese is the number of extra names, so a valid Param holds kDiese + 1 names joined by
		' "&", and each one must be an item of ListBox1.
		If kDiese < 1 Then Exit Sub
		If kIterCartesCouleurs = 0 Then
			' mettre la serie de n noms de variable dans ListeVarcouleurs
			ListeVarCouleurs = ""
			Value1 = Param
			' A trailing "&" lets the last name be cut the same way as the others.
			Value1 = Value1 & "&"
			Dim v As String = ""
			For j = 1 To kDiese + 1
				kPos = InStr(1, Value1, "&")
				If kPos > 0 Then
					v = Mid(Value1, 1, kPos - 1)
					For i = 0 To Fform1.ListBox1.Items.Count - 1
						If v = Fform1.ListBox1.Items(i).ToString() Then
							ListeVarCouleurs = ListeVarCouleurs & v & "§"
							kIterCartesCouleurs = kIterCartesCouleurs + 1
							' kk starts at -1, so it equals kDiese only when all kDiese + 1 names
							' matched. For example, "A&B&C" with kDiese = 2 must match three
							' times.
							kk = kk + 1
							If kPos <= 1 Then Exit For
							Value1 = Mid(Value1, kPos + 1)
							Exit For
						End If
					Next
				End If
			Next
			If Len(ListeVarCouleurs) = 0 Or kk <> kDiese Then
				Message = RechercheResource("T0576") & vbCrLf & RechercheResource("T0184") & vbCrLf
				Message = Message & RechercheResource("T0725") & vbCrLf
				Message = Message & RechercheResource("T0726") & vbCrLf & vbCrLf
				Message = Message & RechercheResource("T0570")
				MsgBox(Message, MsgBoxStyle.Critical, "Rennodex")
			End If
		End If
		' Takes the next name from the queue. "A§B§" gives "A" and leaves "B§". A last entry such
		' as "B§" fails the length test, so the string is kept and YaCartesIteration is not set
		' True.
		i = InStr(1, ListeVarCouleurs, "§")
		If i > 1 Then
			Param$ = Mid(ListeVarCouleurs, 1, i - 1)
			NomVariableIterationCouleurs = Param$
			Fform1.Panel1.Controls.Clear()
			If i + 1 < Len(ListeVarCouleurs) Then
				ListeVarCouleurs = Mid(ListeVarCouleurs, i + 1)
				YaCartesIteration = True
			End If
		End If
	End Sub
	Private Sub SelectToutesVariablesSymbolesMacro(ByRef Param$, ByRef kIterCartesCercles As Long, ByRef ListeVarCercles As String,
									   ByRef NomVariableIterationCercles As String, ByRef YaCartesIteration As Boolean)
		Dim kPos As Long
		' Runs only when the uppercased Param equals the T0613 resource text. The queue then holds
		' every item of ListBox4 in list order.
		If UCase(Param$) <> RechercheResource("T0613") Then Exit Sub
		If kIterCartesCercles = 0 Then
			' mettre toutes les variables (ou attributs) dans ListeVarCercles
			kIterCartesCercles = Fform1.ListBox4.Items.Count
			ListeVarCercles = ""
			For j = 0 To kIterCartesCercles - 1
				ListeVarCercles = ListeVarCercles & Fform1.ListBox4.Items.Item(j).ToString() & "§"
			Next
		End If
		kPos = InStr(1, ListeVarCercles, "§")
		If kPos > 1 Then
			Param$ = Mid(ListeVarCercles, 1, kPos - 1)
			NomVariableIterationCercles = Param$
			If kPos + 1 < Len(ListeVarCercles) Then
				ListeVarCercles = Mid(ListeVarCercles, kPos + 1)
				YaCartesIteration = True
			End If
		End If

	End Sub
	Private Sub SelectIntervalleVariableSymbolesMacro(ByVal kPos As Long, ByRef Param As String, ByRef kIterCartesCercles As Long,
											ByRef ListeVarCercles As String, ByRef NomVariableIterationCercles As String,
											ByRef YaCartesIteration As Boolean)
		If kPos = 0 Then Exit Sub
		Dim kPos1 As Long
		Dim Var0 As String
		Dim Var1 As String
		' kPos is the position of the separator. At least two characters are needed on each side
		' of it. Otherwise the message box is shown and End stops the whole application.
		If kPos > 2 And kPos + 1 < Len(Param) Then
			Var0 = Mid(Param, 1, kPos - 1)
			NettoyerVarIntervalMacro(Var0)
			Var1 = Mid(Param, kPos + 1)
			NettoyerVarIntervalMacro(Var1)
		Else
			MsgBox(RechercheResource("T0576") & vbCrLf & RechercheResource("T0182") & vbCrLf & vbCrLf & RechercheResource("T0725") & vbCrLf & RechercheResource("T0726") & vbCrLf & vbCrLf & RechercheResource("T0570"), MsgBoxStyle.Critical, "Rennodex")
			End
		End If
		Dim Flag1 = False, Flag2 = False
		For j = 0 To Fform1.ListBox4.Items.Count - 1
			Dim Item As String = Fform1.ListBox4.Items(j).ToString
			If Item = Var0 Then
				Flag1 = True
			End If
			' Flag2 is set only when Var1 is found at or after Var0's position, so a reversed
			' interval is refused. Var0 equal to Var1 is accepted.
			If Item = Var1 And Flag1 = True Then
				Flag2 = True
			End If
		Next
		If Flag1 = True And Flag2 = True Then
			If kIterCartesCercles = 0 Then
				' mettre le serie de n noms de variable dans ListeVarcercles
				ListeVarCercles = ""
				Flag1 = False
				' Collects every item from Var0 through Var1, both included. With items VA, VB,
				' VC, VD and Param "VB#VD", the queue becomes "VB§VC§VD§" and the counter becomes
				' 3.
				For j = 0 To Fform1.ListBox4.Items.Count - 1
					Dim Item As String = Fform1.ListBox4.Items(j).ToString()
					If Item = Var0 Then Flag1 = True
					If Flag1 = True Then
						ListeVarCercles = ListeVarCercles & Fform1.ListBox4.Items.Item(j).ToString() & "§"
						kIterCartesCercles = kIterCartesCercles + 1
					End If
					If Item = Var1 Then Flag1 = False
				Next
			End If
		Else
			MsgBox(RechercheResource("T0576") & vbCrLf & "(intervalle de deux noms de variables séparés par #)" & vbCrLf & vbCrLf & RechercheResource("T0725") & vbCrLf & RechercheResource("T0726") & vbCrLf & vbCrLf & RechercheResource("T0570"), MsgBoxStyle.Critical, "Rennodex")
			End
		End If
		kPos1 = InStr(1, ListeVarCercles, "§")
		If kPos1 > 1 Then
			Param = Mid(ListeVarCercles, 1, kPos1 - 1)
			NomVariableIterationCercles = Param
			If kPos1 + 1 < Len(ListeVarCercles) Then
				ListeVarCercles = Mid(ListeVarCercles, kPos1 + 1)
				YaCartesIteration = True
			End If
		End If
	End Sub
	''' <summary>
	''' Works like the colour series routine but checks names against ListBox4 and does not clear
	''' Panel1.
	''' </summary>
	Private Sub SelectSerieVariablesSymbolesMacro(ByVal kDiese As Long, ByRef Param As String, ByRef kIterCartesCercles As Long,
									   ByRef ListeVarCercles As String, ByRef NomVariableIterationCercles As String,
									   ByRef YaCartesIteration As Boolean)
		Dim kk As Long = -1
		Dim Message As String
		Dim kPos As Long
		Dim Value1 As String
		Dim i As Long
		If kDiese < 1 Then Exit Sub
		If kIterCartesCercles = 0 Then
			' mettre la serie de n noms de variable dans ListeVarCercles
			ListeVarCercles = ""
			Value1 = Param
			Value1 = Value1 & "&"
			Dim v As String = ""
			For j = 1 To kDiese + 1
				kPos = InStr(1, Value1, "&")
				If kPos > 0 Then
					v = Mid(Value1, 1, kPos - 1)
					For i = 0 To Fform1.ListBox4.Items.Count - 1
						If v = Fform1.ListBox4.Items(i).ToString() Then
							ListeVarCercles = ListeVarCercles & v & "§"
							kIterCartesCercles = kIterCartesCercles + 1
							kk = kk + 1
							If kPos <= 1 Then Exit For
							Value1 = Mid(Value1, kPos + 1)
							Exit For
						End If
					Next
				End If
			Next
			If Len(ListeVarCercles) = 0 Or kk <> kDiese Then
				Message = RechercheResource("T0576") & vbCrLf & RechercheResource("T0184") & vbCrLf & vbCrLf
				Message = Message & RechercheResource("T0725") & vbCrLf
				Message = Message & RechercheResource("T0726") & vbCrLf & vbCrLf
				Message = Message & RechercheResource("T0570")
				MsgBox(Message, MsgBoxStyle.Critical, "Rennodex")
			End If
		End If
		i = InStr(1, ListeVarCercles, "§")
		If i > 1 Then
			Param$ = Mid(ListeVarCercles, 1, i - 1)
			NomVariableIterationCercles = Param$
			If i + 1 < Len(ListeVarCercles) Then
				ListeVarCercles = Mid(ListeVarCercles, i + 1)
				YaCartesIteration = True
			End If
		End If
	End Sub
	Private Function CompterDieseMacro(ByVal Param As String) As Long
		Dim nd As Long = 0
		For j = 1 To Len(Param)
			If Mid(Param, j, 1) = "#" Then
				nd = nd + 1
			End If
		Next
		Return nd
	End Function
	''' <summary>
	''' The implicit return variable starts at 0 and is increased once for each "&amp;".
	''' </summary>
	Private Function CompterEtCommercialMacro(ByVal Param As String) As Long
		For j = 1 To Len(Param)
			Dim Car$ = Mid(Param, j, 1)
			If Car$ = "&" Then
				CompterEtCommercialMacro += 1
			End If
		Next
	End Function
	''' <summary>
	''' Param holds boundary values separated by "#". N classes need N + 1 values.
	''' </summary>
	Private Sub AffecterBornesMacro(ByVal Param As String)
		Dim nd, kPos As Long
		Dim txt As String = ""
		Dim txt1 As String = ""
		' A "#" is added after the last value, so the count of "#" equals the count of values. nd,
		' the number of classes, is that count minus one.
		txt1 = Param & "#"
		nd = Len(txt1)
		For j = 1 To nd
			If Mid(txt1, j, 1) = "#" Then txt = txt & "#"
		Next
		nd = Len(txt) - 1
		If nd <> Nclas Then
			' The placeholders are filled with the number of values given, the current Nclas and
			' the expected value count Nclas + 1. Nclas and NumericUpDown1 are then changed to
			' follow the macro.
			MsgBox(Replace(Replace(Replace(RechercheResource("T0581") & vbCrLf & vbCrLf, "XYXYXY", (nd + 1).ToString, 1, -1, CompareMethod.Binary), "YZYZYZ", Nclas.ToString, 1, -1, CompareMethod.Binary), "AZAZAZ", (Nclas + 1).ToString, 1, -1, CompareMethod.Binary) & RechercheResource("T0582") & " " & nd.ToString, MsgBoxStyle.Exclamation, "Rennodex")
			Nclas = nd
			Fform1.NumericUpDown1.Value = Nclas
		End If
		txt = ""
		' Born is reallocated with zeros, so any slot not parsed stays at 0.
		ReDim Born(Nclas + 1)
		For j = 0 To Nclas
			kPos = InStr(1, txt1, "#")
			If kPos > 1 Then
				txt = Mid(txt1, 1, kPos - 1)
				' Val reads only "." as the decimal mark, so "0#10,5#20" gives Born(0) = 0,
				' Born(1) = 10.5 and Born(2) = 20 with Nclas = 2.
				txt = Replace(txt, ",", ".")
				Born(j) = Val(txt)
				txt1 = Mid(txt1, kPos + 1)
			End If
		Next
	End Sub
End Module
