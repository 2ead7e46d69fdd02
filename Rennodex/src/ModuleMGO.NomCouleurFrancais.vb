' Translates an English color name into a French label through one lookup function in the shared
' module ModuleMGO. The function compares its argument with a fixed list of English names, each
' spelled like a .NET named color, and returns the matching French text. Nothing is stored between
' calls, so the function can be called in any order and any number of times. An argument outside
' the list gives back an empty string rather than an error, so callers must handle that empty
' result themselves.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft
Imports System
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports Rennodex.FonctionsDessin

Partial Module ModuleMGO
    ''' <summary>
    ''' Takes the English name and returns its French label, and the result depends only on the
    ''' argument. For example, Color.SteelBlue.Name is "SteelBlue", which comes back as "Bleu
    ''' acier". A Color built from raw ARGB values has a hexadecimal Name, so it matches no case
    ''' here and yields an empty string.
    ''' </summary>
    Public Function NomCouleurEnFrancaisMGO(ByVal NomCouleurEnAnglais As String) As String
        ' Starts empty so that any unmatched name, including an empty string or Nothing, falls
        ' through the Select Case untouched and the function returns "" instead of Nothing.
        Dim NomCouleurFr As String = ""
        ' Each case tests one exact name, and there is no Case Else, so the list below is the
        ' whole vocabulary. Spelling must agree with the key, so adding a color means adding one
        ' more Case line with its English key exactly as callers pass it.
        Select Case NomCouleurEnAnglais
            Case "Black" : NomCouleurFr = "Noir"
            Case "Red" : NomCouleurFr = "Rouge"
            Case "Blue" : NomCouleurFr = "Bleu"
            ' Some labels are the same as their key, such as Lime, Cyan, Fuchsia, Magenta, Orange,
            ' Beige and Indigo. An output equal to the input therefore does not mean the lookup
            ' failed; only the empty string signals a miss.
            Case "Lime" : NomCouleurFr = "Lime"
            Case "Gold" : NomCouleurFr = "Or"
            Case "LightPink" : NomCouleurFr = "Rose clair"
            Case "LightSkyBlue" : NomCouleurFr = "Bleu ciel clair"
            ' GreenYellow gives "Vert jaune" and YellowGreen further down gives "vert jaune". The
            ' two labels differ only in the case of the first letter, so the text shown to a user
            ' barely tells these colors apart.
            Case "GreenYellow" : NomCouleurFr = "Vert jaune"
            Case "LightCyan" : NomCouleurFr = "Cyan clair"
            Case "Brown" : NomCouleurFr = "Brun"
            Case "DarkBlue" : NomCouleurFr = "Bleu foncé"
            Case "DarkGreen" : NomCouleurFr = "Vert foncé"
            Case "RoyalBlue" : NomCouleurFr = "Bleu roi"
            Case "SandyBrown" : NomCouleurFr = "Sable"
            Case "MediumTurquoise" : NomCouleurFr = "Turquoise moyen"
            Case "LightGreen" : NomCouleurFr = "Vert clair"
            Case "MistyRose" : NomCouleurFr = "Rose léger"
            Case "DodgerBlue" : NomCouleurFr = "Bleu dodge"
            Case "Peru" : NomCouleurFr = "Pérou"
            Case "Orchid" : NomCouleurFr = "Ordchidée"
            Case "Moccasin" : NomCouleurFr = "Mocassin"
            Case "MediumSlateBlue" : NomCouleurFr = "Bleu ardoise moyen"
            Case "Yellow" : NomCouleurFr = "Jaune"
            Case "SlateGray" : NomCouleurFr = "Gris ardoise"
            Case "OliveDrab" : NomCouleurFr = "Olive terne"
            Case "DarkCyan" : NomCouleurFr = "Cyan foncé"
            Case "Fuchsia" : NomCouleurFr = "Fuchsia"
            Case "DarkOrchid" : NomCouleurFr = "Orchidée foncé"
            Case "Tomato" : NomCouleurFr = "Tomate"
            Case "DarkSlateBlue" : NomCouleurFr = "Bleu ardoise foncé"
            Case "HotPink" : NomCouleurFr = "Rose chaud"
            Case "DarkSlateGray" : NomCouleurFr = "Gris ardoise foncé"
            Case "DimGray" : NomCouleurFr = "Gris profond"
            Case "LightSlateGray" : NomCouleurFr = "Gris ardoise clair"
            Case "Gray" : NomCouleurFr = "Gris"
            Case "DarkGray" : NomCouleurFr = "Gris foncé"
            Case "Silver" : NomCouleurFr = "Argent"
            Case "Gainsboro" : NomCouleurFr = "Gris bore"
            Case "GhostWhite" : NomCouleurFr = "Blanc fantôme"
            Case "LightGray" : NomCouleurFr = "Gris clair"
            Case "MidnightBlue" : NomCouleurFr = "Bleu minuit"
            Case "Navy" : NomCouleurFr = "Bleu marine"
            Case "MediumBlue" : NomCouleurFr = "Bleu moyen"
            Case "WhiteSmoke" : NomCouleurFr = "Blanc cassé"
            Case "CornflowerBlue" : NomCouleurFr = "Bleu fleur de maïs"
            Case "DeepSkyBlue" : NomCouleurFr = "Bleu ciel profond"
            Case "SteelBlue" : NomCouleurFr = "Bleu acier"
            Case "LightSteelBlue" : NomCouleurFr = "Bleu acier léger"
            Case "SkyBlue" : NomCouleurFr = "Bleu ciel"
            Case "PowderBlue" : NomCouleurFr = "Bleu poudre"
            Case "PaleTurquoise" : NomCouleurFr = "Turquoise clair"
            Case "Aqua" : NomCouleurFr = "Eau"
            Case "Cyan" : NomCouleurFr = "Cyan"
            Case "Turquoise" : NomCouleurFr = "Turquoise"
            Case "Azure" : NomCouleurFr = "Azur"
            Case "MintCream" : NomCouleurFr = "Crème de menthe"
            Case "AliceBlue" : NomCouleurFr = "Bleu Alice"
            Case "Teal" : NomCouleurFr = "Bleu Sarcelle"
            Case "CadetBlue" : NomCouleurFr = "Bleu cadet"
            Case "DarkTurquoise" : NomCouleurFr = "Turquoise foncé"
            Case "MediumAquamarine" : NomCouleurFr = "Aigue marine moyen"
            Case "Aquamarine" : NomCouleurFr = "Aigue marine"
            ' HoneyDew is returned unchanged as its own label, and this key is spelled with a
            ' capital D.
            Case "HoneyDew" : NomCouleurFr = "HoneyDew"
            Case "LightSeaGreen" : NomCouleurFr = "Vert mer léger"
            Case "Green" : NomCouleurFr = "Vert"
            Case "ForestGreen" : NomCouleurFr = "Vert forêt"
            Case "SeaGreen" : NomCouleurFr = "Vert mer"
            Case "MediumSeaGreen" : NomCouleurFr = "Vert mer moyen"
            Case "LimeGreen" : NomCouleurFr = "Vert lime"
            Case "MediumSpringGreen" : NomCouleurFr = "Vert printemps moyen"
            Case "SpringGreen" : NomCouleurFr = "Vert printemps"
            Case "LawnGreen" : NomCouleurFr = "Vert jardin"
            Case "Chartreuse" : NomCouleurFr = "Chartreuse"
            ' This entry and the next two start with a lowercase letter, unlike almost every other
            ' label, so callers that display these strings get mixed capitalization.
            Case "PaleGreen" : NomCouleurFr = "vert pâle"
            Case "YellowGreen" : NomCouleurFr = "vert jaune"
            Case "DarkOliveGreen" : NomCouleurFr = "vert olive foncé"
            Case "DarkSeaGreen" : NomCouleurFr = "Vert mer foncé"
            Case "Olive" : NomCouleurFr = "Olive"
            Case "DarkKhaki" : NomCouleurFr = "Caqui foncé"
            Case "Khaki" : NomCouleurFr = "Caqui"
            Case "PaleGoldenrod" : NomCouleurFr = "Lingot d'or clair"
            Case "Beige" : NomCouleurFr = "Beige"
            Case "Indigo" : NomCouleurFr = "Indigo"
            Case "SlateBlue" : NomCouleurFr = "Bleu ardoise"
            ' Purple maps to plain "Violet", while the key Violet maps to "Violet rose". A reverse
            ' lookup from French text back to a color must therefore not assume that the French
            ' word equals the English key.
            Case "Purple" : NomCouleurFr = "Violet"
            Case "DarkMagenta" : NomCouleurFr = "Magenta foncé"
            Case "DarkViolet" : NomCouleurFr = "Violet foncé"
            Case "BlueViolet" : NomCouleurFr = "Violet bleu"
            Case "MediumPurple" : NomCouleurFr = "Violet moyen"
            Case "Plum" : NomCouleurFr = "Prune"
            Case "Lavender" : NomCouleurFr = "Lavande"
            Case "MediumOrchid" : NomCouleurFr = "Orchidée moyen"
            Case "Violet" : NomCouleurFr = "Violet rose"
            Case "Magenta" : NomCouleurFr = "Magenta"
            Case "MediumVioletRed" : NomCouleurFr = "Violet-rouge moyen"
            Case "PaleVioletRed" : NomCouleurFr = "Violet-rouge pâle"
            Case "DeepPink" : NomCouleurFr = "Rose profond"
            Case "Pink" : NomCouleurFr = "Rose"
            Case "Thistle" : NomCouleurFr = "Rose chardon"
            Case "LavenderBlush" : NomCouleurFr = "Lavande clair"
            Case "SeaShell" : NomCouleurFr = "Coquille"
            Case "DarkRed" : NomCouleurFr = "Rouge foncé"
            Case "FireBrick" : NomCouleurFr = "Rouge brique"
            Case "SaddleBrown" : NomCouleurFr = "Brun selle"
            Case "Sienna" : NomCouleurFr = "Sienne"
            Case "IndianRed" : NomCouleurFr = "Rouge indien"
            Case "Chocolate" : NomCouleurFr = "Chocolat"
            Case "DarkGoldenrod" : NomCouleurFr = "Lingot d'or foncé"
            Case "Goldenrod" : NomCouleurFr = "Lingot d'or"
            Case "Wheat" : NomCouleurFr = "Blé"
            Case "BurlyWood" : NomCouleurFr = "Bois clair"
            Case "Tan" : NomCouleurFr = "Bronze"
            Case "RosyBrown" : NomCouleurFr = "Brun-rose"
            Case "Coral" : NomCouleurFr = "Corail"
            Case "DarkOrange" : NomCouleurFr = "Orange foncé"
            Case "Orange" : NomCouleurFr = "Orange"
            Case "Crimson" : NomCouleurFr = "Cramoisi"
            Case "OrangeRed" : NomCouleurFr = "Orange-rouge"
            Case "LightCoral" : NomCouleurFr = "Corail léger"
            Case "DarkSalmon" : NomCouleurFr = "Saumon foncé"
            Case "Salmon" : NomCouleurFr = "Saumon"
            Case "LightSalmon" : NomCouleurFr = "Saumon clair"
            Case "PeachPuff" : NomCouleurFr = "Peau de pêche"
            Case "NavajoWhite" : NomCouleurFr = "Blanc navaro"
            Case "Bisque" : NomCouleurFr = "Bisque"
            Case "BlanchedAlmond" : NomCouleurFr = "Amande blanche"
            Case "PapayaWhip" : NomCouleurFr = "Papaye"
            Case "AntiqueWhite" : NomCouleurFr = "Blanc antique"
            Case "Linen" : NomCouleurFr = "Lin"
            Case "OldLace" : NomCouleurFr = "Vieille dentelle"
            Case "LemonChiffon" : NomCouleurFr = "Citron clair"
            Case "Cornsilk" : NomCouleurFr = "Cocon de maïs"
            Case "LightYellow" : NomCouleurFr = "Jaune clair"
            Case "Ivory" : NomCouleurFr = "Ivoire clair"
            Case "FloralWhite" : NomCouleurFr = "Blanc floral"
            Case "Snow" : NomCouleurFr = "Neige"
            Case "LightGoldenrodYellow" : NomCouleurFr = "Jaune lingot clair"
            ' White is the final case, so new colors go before End Select. Keys must stay unique
            ' because Select Case runs only the first matching case and would silently ignore a
            ' repeated one.
            Case "White" : NomCouleurFr = "Blanc"
        End Select
        ' Returns the label found above, or the empty string set at the start when no case
        ' matched.
        Return NomCouleurFr
    End Function
End Module
