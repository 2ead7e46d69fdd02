' Maps a code-page label (a number, a .NET encoding name or a display description) to a
' System.Text.Encoding and decodes a byte array with it. EncoderDBF is the single entry point: it
' registers the code-page provider, runs one Select Case to pick a canonical name, writes that
' name into the module-level EncodageDBF and then asks GetEncoding for it. Every branch both
' assigns and returns, so each call performs one assignment and at most one decode. Because
' EncodageDBF is shared module state, after a successful call it names the encoding used by that
' call and is overwritten by the next one. The default branch is the single exception to the
' lookup-by-name pattern: it decodes through Encoding.Default directly.
Imports System.Data
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Windows.Forms

Partial Module IMPORTER_SHP

    ''' <summary>
    ''' Decodes the whole octets array with the encoding chosen from Encodage and records that
    ''' encoding's name in the module-level EncodageDBF. No return type is declared, so the String
    ''' comes back as Object. An empty array gives an empty string, and Nothing makes GetString
    ''' throw ArgumentNullException. Nothing is trimmed: 10 input bytes in a single-byte code page
    ''' always give 10 characters, padding included. Bytes that are invalid for the chosen encoding
    ''' become U+FFFD instead of raising an error.
    ''' </summary>
    Public Function EncoderDBF(ByVal Encodage As String, ByVal octets() As Byte)

        ' On .NET only the Unicode encodings, ASCII and ISO-8859-1 are built in. The DOS, EBCDIC,
        ' Mac and Windows code pages below need this provider registered before GetEncoding, or
        ' the lookup throws. It runs on every call, so no call depends on setup done elsewhere.
        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)

        ' Labels are matched as whole strings. A caller must pass the number, the name or the
        ' description exactly as written, in upper case unless Option Compare Text is in effect. A
        ' padded or zero-filled number such as "037" or " 437" matches nothing and falls to Case
        ' Else. Each branch stores its chosen name in EncodageDBF before decoding, and GetEncoding
        ' reads the name from there. If GetEncoding rejects that name, it stays stored.
        Select Case Encodage
            ' A Nothing Encodage compares equal to "" in VB string comparison, so it also lands in
            ' this branch. Only these three exact spellings select the default; "0" or "0000" go
            ' to Case Else.
            Case "DEFAULT", "", "00000"

                ' On .NET, Encoding.Default is UTF-8 rather than the system ANSI code page, so
                ' input with no code page or "00000" is read as UTF-8. BodyName gives the
                ' lower-case "utf-8", which GetEncoding still accepts.
                EncodageDBF = System.Text.Encoding.Default.BodyName()
                ' Unlike every other branch, this one decodes through Encoding.Default itself
                ' instead of looking up EncodageDBF. The stored text is the lower-case "utf-8",
                ' while the 65001 branch stores "UTF-8", so code that compares EncodageDBF
                ' case-sensitively sees two different values for the same decoding.
                Return System.Text.Encoding.Default.GetString(octets)

            ' Stored as "ASCII", while the 20127 branch stores "US-ASCII". EncodageDBF can
            ' therefore hold either spelling depending on which label the caller used.
            Case "ASCII" 'US-ASCII
                ' Bytes 0x00 to 0x7F map to the character with the same number, so the bytes 0x41
                ' 0x42 give "AB".
                EncodageDBF = "ASCII"
                ' GetEncoding compares encoding names without regard to case, so the upper-case
                ' spellings stored throughout this module are accepted as written.
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' Big-endian UTF-16 puts the high byte first, so 0x00 0x41 decodes to "A", whereas a
            ' little-endian branch would read the same pair as U+4100.
            Case "BIGENDIANUNICODE"
                EncodageDBF = "BIGENDIANUNICODE"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' "UNICODE" and "BIGENDIANUNICODE" have no number or description label. "1200" and
            ' "1201" go to their own branches below, which store "UTF-16" and "UNICODEFFFE"
            ' instead.
            Case "UNICODE" 'UTF-16
                ' The name UNICODE gives little-endian UTF-16, the same decoding that the 1200
                ' branch performs, yet the two branches leave different text in EncodageDBF:
                ' "UNICODE" here and "UTF-16" there.
                EncodageDBF = "UNICODE"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' Numbers are written without leading zeros, so "37" selects IBM037 here while "037"
            ' does not.
            Case "37", "IBM037", "IBM EBCDIC (US-CANADA)"
                ' EBCDIC code pages place letters and digits at positions unlike ASCII. Bytes from
                ' an ASCII-based file read through this branch come out garbled, and EBCDIC bytes
                ' sent to an ASCII-family branch are garbled in the same way. Neither case raises
                ' an error.
                EncodageDBF = "IBM037"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' In code page 437 the byte 0x82 is "é", 0x81 is "ü" and 0xC4 is a horizontal
            ' box-drawing line. Each byte is one character.
            Case "437", "IBM437", "OEM UNITED STATES"
                EncodageDBF = "IBM437"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' IBM500 and IBM037 are both EBCDIC Latin-1 pages that differ in a handful of
            ' punctuation positions, such as the square brackets and the exclamation mark. Picking
            ' the wrong one of the two mostly changes symbols, not letters.
            Case "500", "IBM500", "IBM EBCDIC (INTERNATIONAL)"
                EncodageDBF = "IBM500"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "708", "ASMO-708", "ARABIC (ASMO 708)"
                EncodageDBF = "ASMO-708"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "720", "DOS-720", "ARABIC (DOS)"
                EncodageDBF = "DOS-720"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "737", "IBM737", "GREEK (DOS)"
                EncodageDBF = "IBM737"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "775", "IBM775", "BALTIC (DOS)"
                EncodageDBF = "IBM775"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' Code page 850 keeps many accented letters of 437 at the same bytes, so 0x82 is "é"
            ' in both. Much of the upper half differs, so a file is not safely read with either
            ' one interchangeably.
            Case "850", "IBM850", "WESTERN EUROPEAN (DOS)"
                EncodageDBF = "IBM850"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "852", "IBM852", "CENTRAL EUROPEAN (DOS)"
                EncodageDBF = "IBM852"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "855", "IBM855", "OEM CYRILLIC"
                EncodageDBF = "IBM855"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "857", "IBM857", "TURKISH (DOS)"
                EncodageDBF = "IBM857"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' The stored name keeps the zero-padded form "IBM00858", unlike the number label
            ' "858".
            Case "858", "IBM00858", "OEM MULTILINGUAL LATIN I"
                ' Code page 858 is 850 with the euro sign at one position. Every other byte
                ' decodes as in the 850 branch.
                EncodageDBF = "IBM00858"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "860", "IBM860", "PORTUGUESE (DOS)"
                EncodageDBF = "IBM860"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "861", "IBM861", "ICELANDIC (DOS)"
                EncodageDBF = "IBM861"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "862", "DOS-862", "HEBREW (DOS)"
                EncodageDBF = "DOS-862"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "863", "IBM863", "FRENCH CANADIAN (DOS)"
                EncodageDBF = "IBM863"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "864", "IBM864", "ARABIC (864)"
                EncodageDBF = "IBM864"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "865", "IBM865", "NORDIC (DOS)"
                EncodageDBF = "IBM865"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' The Cyrillic capital "А" is byte 0x80 here, 0xC0 in WINDOWS-1251, 0xB0 in ISO-8859-5
            ' and 0xE1 in KOI8-R. Choosing the wrong Cyrillic branch therefore yields other
            ' letters rather than an error.
            Case "866", "CP866", "CYRILLIC (DOS)"
                EncodageDBF = "CP866"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' The comma sits inside the quoted label, so the whole text "GREEK, MODERN (DOS)" must
            ' match. "GREEK" or "MODERN (DOS)" alone select nothing.
            Case "869", "IBM869", "GREEK, MODERN (DOS)"
                EncodageDBF = "IBM869"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "870", "IBM870", "IBM EBCDIC (MULTILINGUAL LATIN-2)"
                EncodageDBF = "IBM870"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "874", "WINDOWS-874", "THAI (WINDOWS)"
                EncodageDBF = "WINDOWS-874"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "875", "CP875", "IBM EBCDIC (GREEK MODERN)"
                EncodageDBF = "CP875"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' Shift_JIS mixes one- and two-byte characters: a lead byte pairs with the next byte
            ' to form one character, so a 4-byte field holding two kanji gives 2 characters. If a
            ' field ends between a lead byte and its trail byte, the last character is not
            ' recovered.
            Case "932", "SHIFT_JIS", "JAPANESE (SHIFT-JIS)"
                EncodageDBF = "SHIFT_JIS"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' GB2312 keeps ASCII bytes as single characters and uses two bytes for each Chinese
            ' character, so the character count ranges from half the byte count up to the full
            ' count.
            Case "936", "GB2312", "CHINESE SIMPLIFIED (GB2312)"
                EncodageDBF = "GB2312"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "949", "KS_C_5601-1987", "KOREAN"
                EncodageDBF = "KS_C_5601-1987"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' Big5 is also a lead-byte/trail-byte code. Each two-byte pair gives one character, so
            ' counting bytes overstates the text length for Chinese content.
            Case "950", "BIG5", "CHINESE TRADITIONAL (BIG5)"
                EncodageDBF = "BIG5"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1026", "IBM1026", "IBM EBCDIC (TURKISH LATIN-5)"
                EncodageDBF = "IBM1026"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1047", "IBM01047", "IBM LATIN-1"
                EncodageDBF = "IBM01047"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' The 1140 to 1149 branches are the euro variants of the EBCDIC pages 37, 273, 277,
            ' 278, 280, 284, 285, 297, 500 and 871, in that order. Each one replaces a single
            ' position of its base page with the euro sign, so the same bytes decode alike except
            ' at that position.
            Case "1140", "IBM01140", "IBM EBCDIC (US-CANADA-EURO)"
                EncodageDBF = "IBM01140"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1141", "IBM01141", "IBM EBCDIC (GERMANY-EURO)"
                EncodageDBF = "IBM01141"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1142", "IBM01142", "IBM EBCDIC (DENMARK-NORWAY-EURO)"
                EncodageDBF = "IBM01142"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1143", "IBM01143", "IBM EBCDIC (FINLAND-SWEDEN-EURO)"
                EncodageDBF = "IBM01143"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1144", "IBM01144", "IBM EBCDIC (ITALY-EURO)"
                EncodageDBF = "IBM01144"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1145", "IBM01145", "IBM EBCDIC (SPAIN-EURO)"
                EncodageDBF = "IBM01145"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1146", "IBM01146", "IBM EBCDIC (UK-EURO)"
                EncodageDBF = "IBM01146"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1147", "IBM01147", "IBM EBCDIC (FRANCE-EURO)"
                EncodageDBF = "IBM01147"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1148", "IBM01148", "IBM EBCDIC (INTERNATIONAL-EURO)"
                EncodageDBF = "IBM01148"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1149", "IBM01149", "IBM EBCDIC (ICELANDIC-EURO)"
                EncodageDBF = "IBM01149"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' UTF-16 reads two bytes per character, little-endian. An odd byte count leaves a
            ' trailing byte that decodes to U+FFFD, so 5 bytes give 2 characters plus one
            ' replacement character.
            Case "1200", "UTF-16", "UTF16"
                ' Little-endian means the low byte comes first, so 0x41 0x00 gives "A".
                EncodageDBF = "UTF-16"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1201", "UNICODEFFFE", "UNICODE (BIG ENDIAN)"
                ' UNICODEFFFE is a name GetEncoding knows for big-endian UTF-16, so 0x00 0x41
                ' gives "A" here.
                EncodageDBF = "UNICODEFFFE"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' In WINDOWS-1250 the byte 0x8A is "Š". The ISO-8859-2 branch places "Š" at 0xA9 and
            ' reads 0x8A as a control character, so the two Central European branches are not
            ' interchangeable.
            Case "1250", "WINDOWS-1250", "CENTRAL EUROPEAN (WINDOWS)"
                EncodageDBF = "WINDOWS-1250"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1251", "WINDOWS-1251", "CYRILLIC (WINDOWS)"
                EncodageDBF = "WINDOWS-1251"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' Only the Windows 1252 to 1258 branches also accept the "CP" and "CP-" spellings.
            ' "CP1250", "CP1251" and "CP874" match nothing and fall to Case Else.
            Case "1252", "WINDOWS-1252", "WESTERN EUROPEAN (WINDOWS)", "CP1252", "CP-1252"
                ' Most bytes from 0x80 to 0x9F are printable here, and 0x80 is the euro sign. The
                ' ISO-8859-1 branch turns those bytes into C1 control characters. The two branches
                ' agree on all other bytes. UTF-8 text read through this branch shows two
                ' characters for one letter: C3 A9 becomes "Ã©" instead of "é".
                EncodageDBF = "WINDOWS-1252"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1253", "WINDOWS-1253", "GREEK (WINDOWS)", "CP1253", "CP-1253"
                EncodageDBF = "WINDOWS-1253"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1254", "WINDOWS-1254", "TURKISH (WINDOWS)", "CP1254", "CP-1254"
                EncodageDBF = "WINDOWS-1254"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1255", "WINDOWS-1255", "HEBREW (WINDOWS)", "CP1255", "CP-1255"
                EncodageDBF = "WINDOWS-1255"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1256", "WINDOWS-1256", "ARABIC (WINDOWS)", "CP1256", "CP-1256"
                EncodageDBF = "WINDOWS-1256"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1257", "WINDOWS-1257", "BALTIC (WINDOWS)", "CP1257", "CP-1257"
                EncodageDBF = "WINDOWS-1257"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' WINDOWS-1258 writes many Vietnamese letters as a base letter followed by a combining
            ' tone-mark byte. The decoded string can therefore hold two characters where a reader
            ' sees one, and GetString applies no normalization.
            Case "1258", "WINDOWS-1258", "VIETNAMESE (WINDOWS)", "CP1258", "CP-1258"
                EncodageDBF = "WINDOWS-1258"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "1361", "JOHAB", "KOREAN (JOHAB)"
                EncodageDBF = "JOHAB"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' MACINTOSH decodes the upper half differently from WINDOWS-1252. Accented letters sit
            ' at other byte values, so a file written under one and read under the other shows
            ' wrong accents rather than an error.
            Case "10000", "MACINTOSH", "WESTERN EUROPEAN (MAC)"
                EncodageDBF = "MACINTOSH"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "10001", "X-MAC-JAPANESE", "JAPANESE (MAC)"
                EncodageDBF = "X-MAC-JAPANESE"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "10002", "X-MAC-CHINESETRAD", "CHINESE TRADITIONAL (MAC)"
                EncodageDBF = "X-MAC-CHINESETRAD"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "10003", "X-MAC-KOREAN", "KOREAN (MAC)"
                EncodageDBF = "X-MAC-KOREAN"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "10004", "X-MAC-ARABIC", "ARABIC (MAC)"
                EncodageDBF = "X-MAC-ARABIC"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "10005", "X-MAC-HEBREW", "HEBREW (MAC)"
                EncodageDBF = "X-MAC-HEBREW"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "10006", "X-MAC-GREEK", "GREEK (MAC)"
                EncodageDBF = "X-MAC-GREEK"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "10007", "X-MAC-CYRILLIC", "CYRILLIC (MAC)"
                EncodageDBF = "X-MAC-CYRILLIC"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "10008", "X-MAC-CHINESESIMP", "CHINESE SIMPLIFIED (MAC)"
                EncodageDBF = "X-MAC-CHINESESIMP"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "10010", "X-MAC-ROMANIAN", "ROMANIAN (MAC)"
                EncodageDBF = "X-MAC-ROMANIAN"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "10017", "X-MAC-UKRAINIAN", "UKRAINIAN (MAC)"
                EncodageDBF = "X-MAC-UKRAINIAN"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "10021", "X-MAC-THAI", "THAI (MAC)"
                EncodageDBF = "X-MAC-THAI"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "10029", "X-MAC-CE", "CENTRAL EUROPEAN (MAC)"
                EncodageDBF = "X-MAC-CE"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "10079", "X-MAC-ICELANDIC", "ICELANDIC (MAC)"
                EncodageDBF = "X-MAC-ICELANDIC"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "10081", "X-MAC-TURKISH", "TURKISH (MAC)"
                EncodageDBF = "X-MAC-TURKISH"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "10082", "X-MAC-CROATIAN", "CROATIAN (MAC)"
                EncodageDBF = "X-MAC-CROATIAN"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' UTF-32 takes four bytes per character, so 12 bytes of valid code points give 3
            ' characters.
            Case "12000", "UTF-32", "UNICODE (UTF-32)", "UTF32"
                ' Little-endian UTF-32: 41 00 00 00 gives "A".
                EncodageDBF = "UTF-32"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "12001", "UTF-32BE", "UNICODE (UTF-32 BIG ENDIAN)"
                ' Big-endian UTF-32: 00 00 00 41 gives "A". Read through the UTF-32 branch above,
                ' those same four bytes form a value beyond the Unicode range and do not give "A".
                EncodageDBF = "UTF-32BE"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20000", "X-CHINESE-CNS", "CHINESE TRADITIONAL (CNS)"
                EncodageDBF = "X-CHINESE-CNS"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20001", "X-CP20001", "TCA TAIWAN"
                EncodageDBF = "X-CP20001"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20002", "X-CHINESE-ETEN", "CHINESE TRADITIONAL (ETEN)"
                EncodageDBF = "X-CHINESE-ETEN"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20003", "X-CP20003", "IBM5550 TAIWAN"
                EncodageDBF = "X-CP20003"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20004", "X-CP20004", "TELETEXT TAIWAN"
                EncodageDBF = "X-CP20004"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20005", "X-CP20005", "WANG TAIWAN"
                EncodageDBF = "X-CP20005"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20105", "X-IA5", "WESTERN EUROPEAN (IA5)"
                EncodageDBF = "X-IA5"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20106", "X-IA5-GERMAN", "GERMAN (IA5)"
                EncodageDBF = "X-IA5-GERMAN"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20107", "X-IA5-SWEDISH", "SWEDISH (IA5)"
                EncodageDBF = "X-IA5-SWEDISH"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20108", "X-IA5-NORWEGIAN", "NORWEGIAN (IA5)"
                EncodageDBF = "X-IA5-NORWEGIAN"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20127", "US-ASCII"
                ' Like the ASCII branch, this one maps bytes below 0x80 to their ASCII characters,
                ' and no byte from 0x80 upward comes back as the character of the same number.
                EncodageDBF = "US-ASCII"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20261", "X-CP20261", "T.61"
                EncodageDBF = "X-CP20261"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20269", "X-CP20269", "ISO-6937"
                EncodageDBF = "X-CP20269"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20273", "IBM273", "IBM EBCDIC (GERMANY)"
                EncodageDBF = "IBM273"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20277", "IBM277", "IBM EBCDIC (DENMARK-NORWAY)"
                EncodageDBF = "IBM277"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20278", "IBM278", "IBM EBCDIC (FINLAND-SWEDEN)"
                EncodageDBF = "IBM278"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20280", "IBM280", "IBM EBCDIC (ITALY)"
                EncodageDBF = "IBM280"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20284", "IBM284", "IBM EBCDIC (SPAIN)"
                EncodageDBF = "IBM284"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20285", "IBM285", "IBM EBCDIC (UK)"
                EncodageDBF = "IBM285"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20290", "IBM290", "IBM EBCDIC (JAPANESE KATAKANA)"
                EncodageDBF = "IBM290"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20297", "IBM297", "IBM EBCDIC (FRANCE)"
                EncodageDBF = "IBM297"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20420", "IBM420", "IBM EBCDIC (ARABIC)"
                EncodageDBF = "IBM420"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20423", "IBM423", "IBM EBCDIC (GREEK)"
                EncodageDBF = "IBM423"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20424", "IBM424", "IBM EBCDIC (HEBREW)"
                EncodageDBF = "IBM424"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20833", "X-EBCDIC-KOREANEXTENDED", "IBM EBCDIC (KOREAN EXTENDED)"
                EncodageDBF = "X-EBCDIC-KOREANEXTENDED"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20838", "IBM-THAI", "IBM EBCDIC (THAI)"
                EncodageDBF = "IBM-THAI"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20866", "KOI8-R", "CYRILLIC (KOI8-R)"
                EncodageDBF = "KOI8-R"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20871", "IBM871", "IBM EBCDIC (ICELANDIC)"
                EncodageDBF = "IBM871"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20880", "IBM880", "IBM EBCDIC (CYRILLIC RUSSIAN)"
                EncodageDBF = "IBM880"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20905", "IBM905", "IBM EBCDIC (TURKISH)"
                EncodageDBF = "IBM905"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' Like 20127, this code page has no description label, so only "20924" or "IBM00924"
            ' select it.
            Case "20924", "IBM00924"
                EncodageDBF = "IBM00924"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20932", "EUC-JP", "JAPANESE (JIS 0208-1990 AND 0212-1990)"
                EncodageDBF = "EUC-JP"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20936", "X-CP20936", "CHINESE SIMPLIFIED (GB2312-80)"
                EncodageDBF = "X-CP20936"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "20949", "X-CP20949", "KOREAN WANSUNG"
                EncodageDBF = "X-CP20949"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "21025", "CP1025", "IBM EBCDIC (CYRILLIC SERBIAN-BULGARIAN)"
                EncodageDBF = "CP1025"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' KOI8-U follows KOI8-R except for a few upper-half positions used for Ukrainian and
            ' Belarusian letters, so most Russian text decodes the same under both branches.
            Case "21866", "KOI8-U", "CYRILLIC (KOI8-U)"
                EncodageDBF = "KOI8-U"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "28591", "ISO-8859-1", "WESTERN EUROPEAN (ISO)"
                ' ISO-8859-1 maps every byte from 0x00 to 0xFF to the code point of the same
                ' number. It therefore never produces U+FFFD, and each byte gives exactly one
                ' character.
                EncodageDBF = "ISO-8859-1"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "28592", "ISO-8859-2", "CENTRAL EUROPEAN (ISO)"
                EncodageDBF = "ISO-8859-2"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "28593", "ISO-8859-3", "LATIN 3 (ISO)"
                EncodageDBF = "ISO-8859-3"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "28594", "ISO-8859-4", "BALTIC (ISO)"
                EncodageDBF = "ISO-8859-4"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "28595", "ISO-8859-5", "CYRILLIC (ISO)"
                EncodageDBF = "ISO-8859-5"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "28596", "ISO-8859-6", "ARABIC (ISO)"
                EncodageDBF = "ISO-8859-6"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "28597", "ISO-8859-7", "GREEK (ISO)"
                EncodageDBF = "ISO-8859-7"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "28598", "ISO-8859-8", "HEBREW (ISO-VISUAL)"
                EncodageDBF = "ISO-8859-8"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "28599", "ISO-8859-9", "TURKISH (ISO)"
                EncodageDBF = "ISO-8859-9"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "28603", "ISO-8859-13", "ESTONIAN (ISO)"
                EncodageDBF = "ISO-8859-13"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "28605", "ISO-8859-15", "LATIN 9 (ISO)"
                ' ISO-8859-15 differs from ISO-8859-1 in eight positions. For example, 0xA4 is the
                ' euro sign here and the currency sign "¤" in the 28591 branch.
                EncodageDBF = "ISO-8859-15"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "29001", "X-EUROPA", "EUROPA"
                EncodageDBF = "X-EUROPA"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "38598", "ISO-8859-8-I", "HEBREW (ISO-LOGICAL)"
                EncodageDBF = "ISO-8859-8-I"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "50220", "ISO-2022-JP", "JAPANESE (JIS)"
                ' ISO-2022-JP switches character sets with escape sequences inside the bytes.
                ' GetString decodes each array from a fresh state, so an escape written in an
                ' earlier field does not carry into this call, and each array must contain its own
                ' switch.
                EncodageDBF = "ISO-2022-JP"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "50221", "CSISO2022JP", "JAPANESE (JIS-ALLOW 1 BYTE KANA)"
                EncodageDBF = "CSISO2022JP"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' Select Case stops at the first matching Case, so the name "ISO-2022-JP" is always
            ' taken by the 50220 branch above. This branch is entered only through "50222" or its
            ' description.
            Case "50222", "ISO-2022-JP", "JAPANESE (JIS-ALLOW 1 BYTE KANA - SO/SI)"
                EncodageDBF = "ISO-2022-JP"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "50225", "ISO-2022-KR", "KOREAN (ISO)"
                EncodageDBF = "ISO-2022-KR"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "50227", "X-CP50227", "CHINESE SIMPLIFIED (ISO-2022)"
                EncodageDBF = "X-CP50227"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' As with ISO-2022-JP, the name "EUC-JP" is taken first by the 20932 branch, so this
            ' branch is reached only through "51932" or "JAPANESE (EUC)". Both branches store the
            ' same name.
            Case "51932", "EUC-JP", "JAPANESE (EUC)"
                EncodageDBF = "EUC-JP"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "51936", "EUC-CN", "CHINESE SIMPLIFIED (EUC)"
                EncodageDBF = "EUC-CN"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "51949", "EUC-KR", "KOREAN (EUC)"
                EncodageDBF = "EUC-KR"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "52936", "HZ-GB-2312", "CHINESE SIMPLIFIED (HZ)"
                ' HZ-GB-2312 is a 7-bit code. The markers "~{" and "~}" switch into and out of
                ' two-byte GB2312 mode, and a literal "~" is written as "~~".
                EncodageDBF = "HZ-GB-2312"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "54936", "GB18030", "CHINESE SIMPLIFIED (GB18030)"
                ' GB18030 uses one, two or four bytes per character, so the character count cannot
                ' be derived from the byte count. A four-byte sequence gives one character, or a
                ' surrogate pair of two UTF-16 chars for code points outside the Basic
                ' Multilingual Plane.
                EncodageDBF = "GB18030"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "57002", "X-ISCII-DE", "ISCII DEVANAGARI"
                EncodageDBF = "X-ISCII-DE"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "57003", "X-ISCII-BE", "ISCII BENGALI"
                EncodageDBF = "X-ISCII-BE"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "57004", "X-ISCII-TA", "ISCII TAMIL"
                EncodageDBF = "X-ISCII-TA"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "57005", "X-ISCII-TE", "ISCII TELUGU"
                EncodageDBF = "X-ISCII-TE"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "57006", "X-ISCII-AS", "ISCII ASSAMESE"
                EncodageDBF = "X-ISCII-AS"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "57007", "X-ISCII-OR", "ISCII ORIYA"
                EncodageDBF = "X-ISCII-OR"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "57008", "X-ISCII-KA", "ISCII KANNADA"
                EncodageDBF = "X-ISCII-KA"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "57009", "X-ISCII-MA", "ISCII MALAYALAM"
                EncodageDBF = "X-ISCII-MA"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "57010", "X-ISCII-GU", "ISCII GUJARATI"
                EncodageDBF = "X-ISCII-GU"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "57011", "X-ISCII-PA", "ISCII PUNJABI"
                EncodageDBF = "X-ISCII-PA"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            Case "65000", "UTF-7", "UNICODE (UTF-7)", "UTF7"
                ' In UTF-7, "+" opens a base64 block for non-ASCII text and "-" closes it, so a
                ' literal plus sign arrives as "+-".
                EncodageDBF = "UTF-7"
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' A leading byte order mark is not stripped by GetString and comes back as U+FEFF at
            ' the start of the text. The hyphenless "UTF8" is accepted here, as "UTF16", "UTF32"
            ' and "UTF7" are in their own branches.
            Case "65001", "UTF-8", "UNICODE (UTF-8)", "UTF8"
                EncodageDBF = "UTF-8"
                ' Characters beyond ASCII take several bytes here: "é" arrives as C3 A9 and the
                ' euro sign as E2 82 AC, and each gives one character. A field cut inside such a
                ' sequence ends with U+FFFD.
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

            ' Other names, such as "LATIN1", are stored in EncodageDBF and looked up by GetEncoding
            ' as given, so the result does not depend on any previous call.
            Case Else
                ' Encodage reaches GetEncoding unchanged, apart from no case mapping being needed.
                ' A name that GetEncoding does not know raises ArgumentException, which reaches
                ' the caller because nothing in this function catches it.
                EncodageDBF = Encodage
                Return System.Text.Encoding.GetEncoding(EncodageDBF).GetString(octets)

        End Select
    End Function

End Module
