''' <summary>
''' Sets up the dialog for the global/local ratio and extracts the two variables it compares.
''' InitialiserLocalGlobal resets Fform5 and fills the variable lists, recording for each list
''' position the matching variable rank in 0-based arrays. ExtraireDonnéesGlobalLocal then turns the
''' two selected positions back into ranks and copies their values and identifiers from TabloStat
''' into module-level arrays.
''' </summary>
Module LocalGlobal

#Region "Initialiser les variables utilisées par la boîte de dialogue du ratio global/local"

#Region "Initialiser la boîte de dialogue local/global"
  ''' <summary>
  ''' Must run before ExtraireDonnéesGlobalLocal, because it builds the index arrays that turn list
  ''' positions into variable ranks.
  ''' </summary>
  Public Sub InitialiserLocalGlobal()

#Region "Déclarations"
    Const NomModule$ = "LocalGlobal.InitialiserLocalGlobal"
    Dim RangVar&
#End Region

#Region "Propriétés par défaut de la fenêtre"
    RangVoisinMaximum = 1
    Fform5.RadioButton1.Checked = False
    Fform5.RadioButton2.Checked = False
    Fform5.RadioButton5.Checked = False
    Fform5.Panel1.Hide()
    Fform5.ListBox3.Hide()
    Fform5.RadioButton6.Checked = False
    Fform5.ListBox1.Items.Clear()
    Fform5.ListBox2.Items.Clear()
    Fform5.ListBox3.Items.Clear()
    Fform5.Button1.Hide()
    Fform5.GroupBox2.Hide()
    Fform5.NumericUpDown1.Value = 3
    Fform5.RadioButton6.Checked = True
#End Region

#Region "Créer le tableau de recherche des variables de type rapport"
    ' Items are added in step with the array, so list index i maps to
    ' RangVariables_Q_DansLocalGlobal(i). For example, if only variables 2 and 5 are quantities,
    ' the array is {2, 5} and selecting item 1 gives rank 5.
    Dim k& = -1
    For RangVar = 1 To NumVarStat
      Select Case TypeStat(RangVar)
        Case "TypeQuantité"
          Fform5.ListBox1.Items.Add(NomVarStatSansType(RangVar))
          Fform5.ListBox2.Items.Add(NomVarStatSansType(RangVar))
          k += 1
          ReDim Preserve RangVariables_Q_DansLocalGlobal(k)
          RangVariables_Q_DansLocalGlobal(k) = RangVar
      End Select
    Next
#End Region

#Region "Créer le tableau de recherche des variables de type nominal pour la carto des valeurs modales"
    ' ListBox3 accepts quantity and nominal variables alike, and its index array is kept parallel
    ' to it in the same way.
    k = -1
    For RangVar = 1 To NumVarStat
      Select Case TypeStat(RangVar)
        Case "TypeQuantité", "TypeNominal"
          Fform5.ListBox3.Items.Add(NomVarStatSansType(RangVar))
          k += 1
          ReDim Preserve RangVariables_Niveaux_DansLocalGlobal(k)
          RangVariables_Niveaux_DansLocalGlobal(k) = RangVar
      End Select
    Next
#End Region

  End Sub

  ''' <summary>
  ''' Fills the numerator, denominator and identifier arrays, indexed like TabloStat from 1, for the
  ''' two quantity variables selected in ListBox1 and ListBox2.
  ''' </summary>
  Public Sub ExtraireDonnéesGlobalLocal()

#Region "Déclarations"
    Const NomModule$ = "LocalGlobal.ExtraireDonnéesGlobalLocal"
    Dim NumVarA&, NumVarB&, k&, Valeur_NumVarA#, Valeur_NumVarB#, t$, Longueur&
#End Region

#Region "Déterminer le rang des deux variables statistiques"
    NumVarA = RangVariables_Q_DansLocalGlobal(Fform5.ListBox1.SelectedIndex) 'Numéro de la variable statistique
    NumVarB = RangVariables_Q_DansLocalGlobal(Fform5.ListBox2.SelectedIndex) 'Numéro de la variable statistique
    If NumVarA = 0 Or NumVarB = 0 Then Exit Sub

#End Region

#Region "Extraire les valeurs quantitatives de ces deux variables"
    ' The arrays are re-sized to match TabloStat on each call, so their size follows the current
    ' table.
    ReDim NumerateurGlobalLocal(UBound(TabloStat))
    ReDim DenominateurGlobalLocal(UBound(TabloStat))
    ReDim IdenGlobalLocal(UBound(TabloStat))
    LongueurMaxIdenGlobalLocal = 0
    For k = 1 To UBound(TabloStat)
      Valeur_NumVarA = Val(TabloStat(k).ValeurStat(NumVarA))
      Valeur_NumVarB = Val(TabloStat(k).ValeurStat(NumVarB))

      'Remise à vide si absence de valeurs
      If Valeur_NumVarA = -1E+99 Or Valeur_NumVarB = -1E+99 Then
        ' If either value holds the -1E+99 missing marker, both are set to it, so a row is always
        ' complete or entirely missing for the ratio.
        NumerateurGlobalLocal(k) = -1E+99
        DenominateurGlobalLocal(k) = -1E+99
      Else
        NumerateurGlobalLocal(k) = Valeur_NumVarA
        DenominateurGlobalLocal(k) = Valeur_NumVarB
      End If

      'Mise à jour de la longueur maximale des identifiants
      t = TabloStat(k).Iden
      IdenGlobalLocal(k) = t
      Longueur = Len(t)
      ' Keeps the length of the longest identifier seen across all rows.
      LongueurMaxIdenGlobalLocal = Math.Max(LongueurMaxIdenGlobalLocal, Longueur)
    Next
#End Region

  End Sub
#End Region

#End Region

End Module
