' Translates an English color name into a French label, returning the French text or an empty
' string when the name is not listed. One public function does all the work through a single
' Select Case over fixed string literals. The module keeps no state and needs no setup, so calls
' can come in any order and from anywhere. Input is matched as a whole string, not trimmed, split
' or normalized, so callers must pass the English spelling exactly as written in the cases.
Partial Module MULTIV_MGO

    ''' <summary>
    ''' Gets its result by equality lookup only. For example, "DarkBlue" falls on the DarkBlue case
    ''' and returns "Bleu foncé", while "Dark Blue" or " DarkBlue" match nothing and come back as an
    ''' empty string. The function never throws for an unknown name, so callers must test for the
    ''' empty result themselves if they need to tell a miss from a hit.
    ''' </summary>
    Public Function NomCouleurEnFrancaisMGO(ByVal NomCouleurEnAnglais As String) As String
        ' The empty string is the fallback for every unmatched name. Nothing behaves the same way,
        ' because Visual Basic string comparison treats Nothing as equal to "" and no case is the
        ' empty string.
        Dim NomFrancais As String = ""

        ' Matching uses the Option Compare setting in force for this file. Under the default
        ' Binary mode it is case-sensitive, so "black" or "BLACK" return "" and only "Black"
        ' returns "Noir". Only the first matching Case runs, so a label added again lower down
        ' would never be reached.
        Select Case NomCouleurEnAnglais
            Case "Black" : NomFrancais = "Noir"
            Case "Red" : NomFrancais = "Rouge"
            Case "Blue" : NomFrancais = "Bleu"
            ' Some names come back unchanged, as here and for Fuchsia, Cyan and Magenta. A result
            ' equal to the input therefore does not mean the lookup failed.
            Case "Lime" : NomFrancais = "Lime"
            Case "Gold" : NomFrancais = "Or"
            Case "LightPink" : NomFrancais = "Rose clair"
            Case "LightSkyBlue" : NomFrancais = "Bleu ciel clair"
            Case "GreenYellow" : NomFrancais = "Vert jaune"
            Case "LightCyan" : NomFrancais = "Cyan clair"
            Case "Brown" : NomFrancais = "Brun"
            Case "DarkBlue" : NomFrancais = "Bleu foncé"
            Case "DarkGreen" : NomFrancais = "Vert foncé"
            Case "RoyalBlue" : NomFrancais = "Bleu roi"
            Case "SandyBrown" : NomFrancais = "Sable"
            Case "MediumTurquoise" : NomFrancais = "Turquoise moyen"
            Case "LightGreen" : NomFrancais = "Vert clair"
            Case "MistyRose" : NomFrancais = "Rose léger"    ' Couleurs CSS clair
            Case "DodgerBlue" : NomFrancais = "Bleu dodge"
            Case "Peru" : NomFrancais = "Pérou"
            Case "Orchid" : NomFrancais = "Ordchidée"     ' Couleurs CSS moyen
            Case "Moccasin" : NomFrancais = "Mocassin"
            Case "MediumSlateBlue" : NomFrancais = "Bleu ardoise moyen"    ' Couleurs CSS foncé
            Case "Yellow" : NomFrancais = "Jaune"
            Case "SlateGray" : NomFrancais = "Gris ardoise"
            Case "OliveDrab" : NomFrancais = "Olive terne"
            Case "DarkCyan" : NomFrancais = "Cyan foncé"
            Case "Fuchsia" : NomFrancais = "Fuchsia"
            Case "DarkOrchid" : NomFrancais = "Orchidée foncé"
            Case "Tomato" : NomFrancais = "Tomate"     ' Couleurs CSS profond
            Case "DarkSlateBlue" : NomFrancais = "Bleu ardoise foncé"
            Case "HotPink" : NomFrancais = "Rose chaud"
            Case "DarkSlateGray" : NomFrancais = "Gris ardoise foncé"
            Case "DimGray" : NomFrancais = "Gris profond"
            Case "LightSlateGray" : NomFrancais = "Gris ardoise clair"    ' Gris
            ' Only the "Gray" spellings are listed, so "Grey", "DarkGrey" and similar variants get
            ' the empty fallback.
            Case "Gray" : NomFrancais = "Gris"
            Case "DarkGray" : NomFrancais = "Gris foncé"
            Case "Silver" : NomFrancais = "Argent"
            Case "Gainsboro" : NomFrancais = "Gris bore"
            Case "GhostWhite" : NomFrancais = "Blanc fantôme"
            Case "LightGray" : NomFrancais = "Gris clair"
                ' Couleurs CSS bleu
            Case "MidnightBlue" : NomFrancais = "Bleu minuit"
            Case "Navy" : NomFrancais = "Bleu marine"
            Case "MediumBlue" : NomFrancais = "Bleu moyen"
            Case "WhiteSmoke" : NomFrancais = "Blanc cassé"
            Case "CornflowerBlue" : NomFrancais = "Bleu fleur de maïs"
            Case "DeepSkyBlue" : NomFrancais = "Bleu ciel profond"
            Case "SteelBlue" : NomFrancais = "Bleu acier"
            Case "LightSteelBlue" : NomFrancais = "Bleu acier léger"
            Case "SkyBlue" : NomFrancais = "Bleu ciel"
            Case "PowderBlue" : NomFrancais = "Bleu poudre"
            Case "PaleTurquoise" : NomFrancais = "Turquoise clair"
            Case "Aqua" : NomFrancais = "Eau"
            Case "Cyan" : NomFrancais = "Cyan"
            Case "Turquoise" : NomFrancais = "Turquoise"
            Case "Azure" : NomFrancais = "Azur"
            Case "MintCream" : NomFrancais = "Crème de menthe"
            Case "AliceBlue" : NomFrancais = "Bleu Alice"
            Case "Teal" : NomFrancais = "Bleu Sarcelle"
            Case "CadetBlue" : NomFrancais = "Bleu cadet"
            Case "DarkTurquoise" : NomFrancais = "Turquoise foncé"
            Case "MediumAquamarine" : NomFrancais = "Aigue marine moyen"
            Case "Aquamarine" : NomFrancais = "Aigue marine"
            ' The label stays in English, so a caller cannot use "result differs from input" as a
            ' sign that a translation exists.
            Case "HoneyDew" : NomFrancais = "HoneyDew"
            Case "LightSeaGreen" : NomFrancais = "Vert mer léger"
            Case "Green" : NomFrancais = "Vert"
            Case "ForestGreen" : NomFrancais = "Vert forêt"
            Case "SeaGreen" : NomFrancais = "Vert mer"
            Case "MediumSeaGreen" : NomFrancais = "Vert mer moyen"
            Case "LimeGreen" : NomFrancais = "Vert lime"
            Case "MediumSpringGreen" : NomFrancais = "Vert printemps moyen"
            Case "SpringGreen" : NomFrancais = "Vert printemps"
            Case "LawnGreen" : NomFrancais = "Vert jardin"
            Case "Chartreuse" : NomFrancais = "Chartreuse"
            Case "PaleGreen" : NomFrancais = "vert pâle"
            Case "YellowGreen" : NomFrancais = "vert jaune"
            Case "DarkOliveGreen" : NomFrancais = "vert olive foncé"
            Case "DarkSeaGreen" : NomFrancais = "Vert mer foncé"
            Case "Olive" : NomFrancais = "Olive"
            Case "DarkKhaki" : NomFrancais = "Caqui foncé"
            Case "Khaki" : NomFrancais = "Caqui"
            Case "PaleGoldenrod" : NomFrancais = "Lingot d'or clair"
            Case "Beige" : NomFrancais = "Beige"
            Case "Indigo" : NomFrancais = "Indigo"
            Case "SlateBlue" : NomFrancais = "Bleu ardoise"
            Case "Purple" : NomFrancais = "Violet"
            Case "DarkMagenta" : NomFrancais = "Magenta foncé"
            Case "DarkViolet" : NomFrancais = "Violet foncé"
            Case "BlueViolet" : NomFrancais = "Violet bleu"
            Case "MediumPurple" : NomFrancais = "Violet moyen"
            Case "Plum" : NomFrancais = "Prune"
            Case "Lavender" : NomFrancais = "Lavande"
            Case "MediumOrchid" : NomFrancais = "Orchidée moyen"
            Case "Violet" : NomFrancais = "Violet rose"
            Case "Magenta" : NomFrancais = "Magenta"
            Case "MediumVioletRed" : NomFrancais = "Violet-rouge moyen"
            Case "PaleVioletRed" : NomFrancais = "Violet-rouge pâle"
            Case "DeepPink" : NomFrancais = "Rose profond"
            Case "Pink" : NomFrancais = "Rose"
            Case "Thistle" : NomFrancais = "Rose chardon"
            Case "LavenderBlush" : NomFrancais = "Lavande clair"
            Case "SeaShell" : NomFrancais = "Coquille"
            Case "DarkRed" : NomFrancais = "Rouge foncé"
            Case "FireBrick" : NomFrancais = "Rouge brique"
            Case "SaddleBrown" : NomFrancais = "Brun selle"
            Case "Sienna" : NomFrancais = "Sienne"
            Case "IndianRed" : NomFrancais = "Rouge indien"
            Case "Chocolate" : NomFrancais = "Chocolat"
            Case "DarkGoldenrod" : NomFrancais = "Lingot d'or foncé"
            Case "Goldenrod" : NomFrancais = "Lingot d'or"
            Case "Wheat" : NomFrancais = "Blé"
            Case "BurlyWood" : NomFrancais = "Bois clair"
            Case "Tan" : NomFrancais = "Bronze"
            Case "RosyBrown" : NomFrancais = "Brun-rose"
            Case "Coral" : NomFrancais = "Corail"
            Case "DarkOrange" : NomFrancais = "Orange foncé"
            Case "Orange" : NomFrancais = "Orange"
            Case "Crimson" : NomFrancais = "Cramoisi"
            Case "OrangeRed" : NomFrancais = "Orange-rouge"
            Case "LightCoral" : NomFrancais = "Corail léger"
            Case "DarkSalmon" : NomFrancais = "Saumon foncé"
            Case "Salmon" : NomFrancais = "Saumon"
            Case "LightSalmon" : NomFrancais = "Saumon clair"
            Case "PeachPuff" : NomFrancais = "Peau de pêche"
            Case "NavajoWhite" : NomFrancais = "Blanc navaro"
            Case "Bisque" : NomFrancais = "Bisque"
            Case "BlanchedAlmond" : NomFrancais = "Amande blanche"
            Case "PapayaWhip" : NomFrancais = "Papaye"
            Case "AntiqueWhite" : NomFrancais = "Blanc antique"
            Case "Linen" : NomFrancais = "Lin"
            Case "OldLace" : NomFrancais = "Vieille dentelle"
            Case "LemonChiffon" : NomFrancais = "Citron clair"
            Case "Cornsilk" : NomFrancais = "Cocon de maïs"
            Case "LightYellow" : NomFrancais = "Jaune clair"
            Case "Ivory" : NomFrancais = "Ivoire clair"
            Case "FloralWhite" : NomFrancais = "Blanc floral"
            Case "Snow" : NomFrancais = "Neige"
            Case "LightGoldenrodYellow" : NomFrancais = "Jaune lingot clair"
            ' White is the last case. Any name not matched above, including an empty string,
            ' leaves NomFrancais as "".
            Case "White" : NomFrancais = "Blanc"
        End Select

        ' There is a single exit point, so any new name needs only one more Case line inside the
        ' Select; no other code changes.
        Return NomFrancais
    End Function

End Module
