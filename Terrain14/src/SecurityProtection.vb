' Checks a product license by deriving two numeric serials from this machine and comparing them
' with a license file or a typed key. SEC_GetSerial1 hashes the network adapter's MAC address and
' SEC_GetSerial2 hashes the machine name. ReadLicenseFile decodes each line with SEC_CryptTO,
' reads the serial pair, and checks it against values from GenerateKey1. It then compares the pair
' with the local serials passed in by the caller and sets the shared LicenseType and
' TrialExpirationDate fields that the rest of the program reads. CheckKey instead compares a
' "serial1-serial2" key directly with the local serials.
Imports System.Management
'
Module SecurityProtection
    'Licensing for DirectTerrain
    Public LicenseType As Integer 'license type 0=free version; 1=trial version 30 days; 2=registered
    ''' <summary>
    ''' Set only in ReadLicenseFile, and only when the license is a trial whose date parses; it is
    ''' one month after the file's date.
    ''' </summary>
    Public TrialExpirationDate As Date

    Public Function GenerateKey1(ByVal serial As Long) As Long
        ' The divisions are floating point, so the sum is rounded to Long on assignment: serial 8
        ' gives 64 + 2.625 + 256 = 322.625, which becomes 323. Serial 0 makes 21/0 infinite, and
        ' the conversion to Long then throws.
        GenerateKey1 = serial * serial + 21 / (serial) + 256 * (serial / 8)
    End Function
    Public Function GenerateKey2(ByVal serial As Long) As Long
        GenerateKey2 = serial * serial + 21 / (serial) + 256 * (serial / 8)
    End Function
    Public Function SEC_CryptTO(ByVal st As String) As String
        Dim lc, i As Integer
        '
        SEC_CryptTO = st
        lc = Len(SEC_CryptTO)
        For i = 1 To lc
            ' XOR with 20 and then 13 equals one XOR with 25, so running the function on its own
            ' output gives back the original text.
            Mid(SEC_CryptTO, (i), 1) = Chr(Asc((Mid(SEC_CryptTO, (i), 1))) Xor 20)
            Mid(SEC_CryptTO, (i), 1) = Chr(Asc((Mid(SEC_CryptTO, (i), 1))) Xor 13)
        Next i
        '
    End Function
    Public Sub ReadLicenseFile(ByVal LocalSerial1 As Long, ByVal LocalSerial2 As Long)
        Dim LicenseFileName As String = "DTlicense.license"
        Dim SerialNumber1, SerialNumber2 As String
        Dim RegistrationKey1, RegistrationKey2 As String
        Dim ExpirationDate As String
        Dim a() As String
        Try
            Dim act As String
            If IO.File.Exists(LicenseFileName) Then
                Using lstFile As IO.StreamReader = IO.File.OpenText(LicenseFileName)
                    act = lstFile.ReadLine
                    While act IsNot Nothing
                        ' Lines of one character or less, and lines beginning with "#", are
                        ' skipped without decoding.
                        If act.Length > 1 AndAlso act.Substring(0, 1) <> "#" Then
                            act = SEC_CryptTO(act)
                            'read lines of text here
                            Dim mLines As String() = act.Split(Environment.NewLine)
                            'get the key and the value
                            For I As Integer = 0 To mLines.Length - 1
                                ' Only lines of the form key=value with exactly one "=" are used;
                                ' a later line with the same key overwrites an earlier one.
                                a = mLines(I).Split("=")
                                If a.Length = 2 Then
                                    Select Case a(0).Trim
                                        Case "Serial"
                                            SerialNumber1 = a(1).Trim
                                        Case "{e5f-986-GB4-112-521-CF0}"
                                            SerialNumber2 = a(1).Trim
                                        Case "Date"
                                            ExpirationDate = a(1).Trim
                                    End Select
                                End If
                            Next
                        End If
                        act = lstFile.ReadLine
                    End While
                End Using
            End If
            ' Without both the serial and the check value, the result is the free version and the
            ' date is ignored.
            If SerialNumber1 Is Nothing Or SerialNumber2 Is Nothing Then
                LicenseType = 0
                Exit Sub
            End If
            'generate the license keys from the serial numbers from the license file
            'if the license key 1 and license key 2 are generated correctly then this complies with registration keys
            'license type = 1 for trial version
            a = SerialNumber1.Split("-")
            Dim sn1 As Long = Val(a(0))
            Dim sn2 As Long = Val(a(1))
            'check the keys from the license file
            Dim Key1, Key2 As Long
            Key1 = GenerateKey1(sn1)
            Key2 = GenerateKey1(sn2)
            ' The check value must equal the two generated keys joined with "-", in order.
            If Key1.ToString & "-" & Key2.ToString = SerialNumber2 Then
                LicenseType = 1 'trial
            End If
            'go to the next step only if serial numbers correspond
            If LicenseType = 1 And LocalSerial1 = sn1 And LocalSerial2 = sn2 Then
                LicenseType = 2 'registered
            End If
            'trial
            If LicenseType = 1 Then
                Dim d1, m1, y1 As Integer
                ' The date is expected as DDMMYYYY; each Mid piece is converted to Integer on
                ' assignment and then rebuilt as dd-MM-yyyy for parsing under the current culture.
                d1 = Mid(ExpirationDate, 1, 2)
                m1 = Mid(ExpirationDate, 3, 2)
                y1 = Mid(ExpirationDate, 5, 4)
                If Date.TryParse(d1.ToString("00") & "-" & m1.ToString("00") & "-" & y1.ToString("0000"), TrialExpirationDate) Then
                    TrialExpirationDate = TrialExpirationDate.AddMonths(1)
                End If
            End If
        Catch ex As Exception
            ' Any failure while reading or parsing drops back to the free version.
            LicenseType = 0 'no license file
        End Try
    End Sub
    ''' <summary>
    ''' Return the Mac address
    ''' </summary>
    ''' <returns>String with Mac address</returns>
    ''' <remarks></remarks>
    Public Function GetMac() As String
        Dim MacAddr As String = ""
        Try
            Dim mc As New ManagementClass("Win32_NetworkAdapterConfiguration")
            Dim moc As ManagementObjectCollection = mc.GetInstances()
            Dim o As ManagementObject
            ' When several adapters are IP-enabled, the last one enumerated supplies the address.
            For Each o In moc
                If CBool(o("IPEnabled")) = True Then
                    MacAddr = o("MacAddress").ToString()
                End If
            Next
            If MacAddr.Length = 0 Then
                ' A fixed fallback keeps the serial computable on machines with no IP-enabled
                ' adapter.
                MacAddr = "AE8CA3F"
            End If
            mc.Dispose()
            moc.Dispose()
            Return MacAddr
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function GetPCName() As String
        Dim result As String = Environment.MachineName
        Try
            If result.Trim.Length = 0 Then
                ' Falls back to the processor identifier when the machine name is blank, and fails
                ' only if both are blank.
                result = Environment.GetEnvironmentVariables.Item("PROCESSOR_IDENTIFIER").ToString
            End If
            If result.Trim.Length = 0 Then
                Throw New Exception("Protection error: Unsupported device")
            End If
            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Generate serial number from Mac Address
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SEC_GetSerial1() As Long
        Try
            Dim MacAddress As String = GetMac()
            Dim r As Long = 0
            Dim multi As Integer = 1
            For Each C As Char In MacAddress
                If Char.IsDigit(C) Then
                    ' Each character doubles the running value and adds its hex digit value times
                    ' 4 times its 1-based position. For "1A", '1' gives 4 and 'A' gives 4 + 4 +
                    ' 10*8 = 88.
                    r = r + r + Integer.Parse(C) * (multi * 4)
                ElseIf Char.IsLetter(C) Then
                    Select Case C.ToString.ToUpper
                        Case "A"
                            r = r + r + 10 * (multi * 4)
                        Case "B"
                            r = r + r + 11 * (multi * 4)
                        Case "C"
                            r = r + r + 12 * (multi * 4)
                        Case "D"
                            r = r + r + 13 * (multi * 4)
                        Case "E"
                            r = r + r + 14 * (multi * 4)
                        Case "F"
                            r = r + r + 15 * (multi * 4)
                    End Select
                End If
                ' The position also advances for characters that are skipped, such as separators
                ' and letters after F, so they still shift the weights of later characters.
                multi = multi + 1
            Next
            Return r
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Generates serial number from PC Name
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SEC_GetSerial2() As Long
        Try
            Dim PCName As String = GetPCName()
            Dim r As Long = 0
            Dim multi As Integer = 1
            For Each C As Char In PCName
                If Char.IsDigit(C) Then
                    r = r + r + Integer.Parse(C) * (multi * 7)
                ElseIf Char.IsLetter(C) Then
                    ' Unlike digits, letters do not double the total; they add their character
                    ' code plus 13*7 times the position. For "A1", 'A' gives 65 + 91 = 156, '1'
                    ' gives 312 + 14 = 326, and the result is 326*133 = 43358.
                    r = r + Asc(C) + 13 * (multi * 7)
                End If
                multi = multi + 1
            Next
            Return r * 133
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' This function checks the validity of the CAD registration key. Returns TRUE if valid.
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function CheckKey(key As String) As Boolean
        Try
            ' Only the first two parts of the key are compared; any further parts are ignored.
            Dim s As String() = key.Split("-")
            If s Is Nothing Then
                Throw New Exception("Invalid registration key")
            End If
            If s.Length < 2 Then
                Throw New Exception("Invalid registration key")
            End If
            Dim serial1 As Long = SEC_GetSerial1()
            Dim serial2 As Long = SEC_GetSerial2()
            ' Each part is converted to a 32-bit integer before comparison, so a part outside that
            ' range or not numeric throws instead of returning False.
            Return Convert.ToInt32(s(0)) = serial1 And Convert.ToInt32(s(1)) = serial2
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Module
