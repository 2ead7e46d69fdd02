' Choix_Legende_cercle: the older name of the legend-circle choice panel, which is Panel7 of the main window here.
Module Choix_Legende_cercle

    ''' <summary>
    ''' Panel7 of Fform1 holds the six legend rows (checkbox, NumericUpDown, label) built by
    ''' GESTION_DIALOGUES.InitialiserLegendeCercleAffichageValeurs.
    ''' </summary>
    Public ReadOnly Property Panel7 As Panel
        Get
            Return FICHIER_UTILITAIRES.Fform1.Panel7
        End Get
    End Property

End Module
