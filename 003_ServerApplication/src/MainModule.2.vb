Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports Microsoft.Win32
Imports System.Net.Mail

Imports DevExpress.XtraEditors
Imports System.Security.Cryptography

Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.DirectoryServices
Imports System.Drawing.Printing
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports DevExpress.Utils
Imports System.Management
Partial Module MainModule

#Region "Validate Key"

    ''' <summary>
    ''' Accepts a key given as five groups and returns True only when every check passes. The groups
    ''' must be non-blank and exactly five characters each, three cross-group character matches must
    ''' hold, four range checks must pass, and a 10-character block rebuilt from one part of the key
    ''' must match another part. Any failed check returns False at once.
    ''' </summary>
    Public Function ValidateKey(ByVal strKey1 As String, ByVal strKey2 As String, ByVal strKey3 As String, ByVal strKey4 As String, ByVal strKey5 As String) As Boolean

        Dim intKeyCode As Integer
        Dim strStoredKey As String
        Dim strInput As String
        Dim strOutput As String
        Dim strFullKey As String
        Dim strNumberOfSearches As String
        Dim strNumberOfUsers As String

        ' Trim is used only for the blank test. A group padded with spaces is still measured
        ' untrimmed by the length check below.
        If Trim(strKey1) = "" Or Trim(strKey2) = "" Or Trim(strKey3) = "" Or Trim(strKey4) = "" Or Trim(strKey5) = "" Then
            Return False
        Else

            If Len(strKey1) <> 5 Or Len(strKey2) <> 5 Or Len(strKey3) <> 5 Or Len(strKey4) <> 5 Or Len(strKey5) <> 5 Then
                Return False
            Else
                ' Two groups repeat each other's characters: the second character of group 4 must
                ' equal the first of group 1, and the reverse. The second character of group 3
                ' must equal the last character of group 5.
                If Mid(strKey4, 2, 1) <> Left(strKey1, 1) Then
                    Return False
                Else
                    If Mid(strKey1, 2, 1) <> Left(strKey4, 1) Then
                        Return False
                    Else
                        If Mid(strKey3, 2, 1) <> Right(strKey5, 1) Then
                            Return False
                        End If
                    End If
                End If
            End If


            ' The joined key is always 25 characters here, so every Mid position used below, up to
            ' 24, falls inside it.
            strFullKey = strKey1 & strKey2 & strKey3 & strKey4 & strKey5
            ' Takes 3+1+1+2+1+2 = 10 characters from scattered positions of the joined key to form
            ' the source block for the check.
            strStoredKey = Mid(strFullKey, 3, 3) + Mid(strFullKey, 10, 1) + Mid(strFullKey, 1, 1) + Mid(strFullKey, 19, 2) + Mid(strFullKey, 24, 1) + Mid(strFullKey, 14, 2)
            ' Takes 1+3+3+3 = 10 characters that form the expected result. The loops below must
            ' rebuild exactly this string from strStoredKey.
            strNumberOfSearches = Mid(strFullKey, 18, 1) + Mid(strFullKey, 6, 3) + Mid(strFullKey, 21, 3) + Mid(strFullKey, 11, 3)
            strNumberOfUsers = Mid(strFullKey, 2, 1) + Mid(strFullKey, 9, 1)


            ' Characters 2, 4, 6 and 8 of the source block must have codes between 68 and 78. Each
            ' of these codes has two digits, so these positions can only turn into Chr(71) or
            ' Chr(72) below.
            intKeyCode = Asc(Mid(strStoredKey, 2, 1))
            If intKeyCode < 68 Or intKeyCode > 78 Then
                Return False
            Else
                intKeyCode = Asc(Mid(strStoredKey, 4, 1))
                If intKeyCode < 68 Or intKeyCode > 78 Then
                    Return False
                Else
                    intKeyCode = Asc(Mid(strStoredKey, 6, 1))
                    If intKeyCode < 68 Or intKeyCode > 78 Then
                        Return False
                    Else
                        intKeyCode = Asc(Mid(strStoredKey, 8, 1))
                        If intKeyCode < 68 Or intKeyCode > 78 Then
                            Return False
                        End If
                    End If
                End If
            End If

            ' Keeps only the first digit of each character's code. For example, code 72 gives "7"
            ' and code 104 gives "1", so strInput becomes a 10-digit string. strInput starts as
            ' Nothing, which VB concatenation treats as an empty string.
            For intKeyCode = 1 To Len(strStoredKey)
                strInput = strInput & Left(CStr(Asc(Mid(strStoredKey, intKeyCode, 1))), 1)
            Next

            ' Shifts each digit d to Chr(65 + d), so digits 0 to 9 map to codes 65 to 74. In the
            ' example above, "7" becomes Chr(72) and "1" becomes Chr(66).
            For intKeyCode = 1 To Len(strInput)
                strOutput = strOutput & Chr(65 + CInt(Mid(strInput, intKeyCode, 1)))
            Next

            ' The key is valid only when the rebuilt block matches the expected block character
            ' for character. The comparison is case-sensitive.
            If strNumberOfSearches = strOutput Then
                Return True
            Else
                Return False
            End If

        End If

    End Function

    ''' <summary>
    ''' Uses the same method as ValidateKey but with other positions and constants. The 10-character
    ''' block strNR is checked for ranges, reduced to the first digit of each character code and
    ''' shifted by 80. The result must equal the 10-character strKeyNumber taken from other key
    ''' positions.
    ''' </summary>
    Public Function ValidateKeyMelranexNFR(ByVal strKey1 As String, ByVal strKey2 As String, ByVal strKey3 As String, ByVal strKey4 As String, ByVal strKey5 As String) As Boolean
        Dim intKeyCode As Integer
        Dim strStoredKey As String
        Dim strNR As String
        Dim strDecyptedNR As String
        Dim strKeyNumber As String
        Dim strInput As String

        If Trim(strKey1) = "" Or Trim(strKey2) = "" Or Trim(strKey3) = "" Or Trim(strKey4) = "" Or Trim(strKey5) = "" Then
            Return False
        End If

        ' Validate that the key is in expected format
        If Len(strKey1) <> 5 Or Len(strKey2) <> 5 Or Len(strKey3) <> 5 Or Len(strKey4) <> 5 Or Len(strKey5) <> 5 Then
            Return False
        End If

        ' Validate known key values
        If Mid(strKey1, 4, 1) <> Mid(strKey4, 4, 1) Then
            Return False
        End If
        If Mid(strKey2, 1, 1) <> Mid(strKey5, 1, 1) Then
            Return False
        End If
        If Mid(strKey4, 1, 1) <> Mid(strKey5, 4, 1) Then
            Return False
        End If

        'Create one complete key
        strStoredKey = strKey1 & strKey2 & strKey3 & strKey4 & strKey5

        'Create the strings containing the encrypted Number
        strNR = Mid(strKey2, 5, 1) + Mid(strKey3, 4, 2) + Mid(strKey2, 2, 3) + Mid(strKey4, 3, 1) + Mid(strKey5, 2, 2) + Mid(strKey1, 5, 1)

        'Create the KeyNumber string
        strKeyNumber = Mid(strKey5, 5, 1) + Mid(strKey4, 2, 1) + Mid(strKey4, 5, 1) + Mid(strKey1, 1, 3) + Mid(strKey4, 1, 1) + Mid(strKey3, 1, 3)

        ' Positions 2, 4, 7 and 9 of strNR need codes from 66 to 77. Each first digit is therefore
        ' 6 or 7, so these positions can only decode to Chr(86) or Chr(87).
        intKeyCode = Asc(Mid(strNR, 2, 1))
        If intKeyCode < 66 Or intKeyCode > 77 Then
            Return False
        End If
        intKeyCode = Asc(Mid(strNR, 4, 1))
        If intKeyCode < 66 Or intKeyCode > 77 Then
            Return False
        End If

        intKeyCode = Asc(Mid(strNR, 7, 1))
        If intKeyCode < 66 Or intKeyCode > 77 Then
            Return False
        End If

        intKeyCode = Asc(Mid(strNR, 9, 1))
        If intKeyCode < 66 Or intKeyCode > 77 Then
            Return False
        End If

        ' Keeps the first digit of each code. A digit character (codes 48 to 57) contributes 4 or
        ' 5, and a character with a code of 100 or more contributes 1.
        For intKeyCode = 1 To Len(strNR)
            strInput = strInput & Left(CStr(Asc(Mid(strNR, intKeyCode, 1))), 1)
        Next

        ' Each digit d becomes Chr(80 + d), which gives codes 80 to 89. For example, code 66 gives
        ' "6", which becomes Chr(86).
        For intKeyCode = 1 To Len(strInput)
            strDecyptedNR = strDecyptedNR & Chr(80 + CInt(Mid(strInput, intKeyCode, 1)))
        Next

        'Validate the number against the encrypted Number
        If strKeyNumber <> strDecyptedNR Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Uses the same scheme with one cross-group check. The source and expected blocks are taken by
    ''' position from the joined 25-character key. This variant keeps the last digit of each
    ''' character code, not the first, and shifts it by 68.
    ''' </summary>
    Public Function ValidateKeyMelranexEnterprise(ByVal strKey1 As String, ByVal strKey2 As String, ByVal strKey3 As String, ByVal strKey4 As String, ByVal strKey5 As String) As Boolean
        Dim intKeyCode As Integer
        Dim strStoredKey As String
        Dim strNR As String
        Dim strDecyptedNR As String
        Dim strKeyNumber As String
        Dim strInput As String

        If Trim(strKey1) = "" Or Trim(strKey2) = "" Or Trim(strKey3) = "" Or Trim(strKey4) = "" Or Trim(strKey5) = "" Then
            Return False
        End If

        ' Validate that the key is in expected format
        If Len(strKey1) <> 5 Or Len(strKey2) <> 5 Or Len(strKey3) <> 5 Or Len(strKey4) <> 5 Or Len(strKey5) <> 5 Then
            Return False
        End If

        ' Validate known key values
        If Mid(strKey1, 4, 1) <> Mid(strKey5, 5, 1) Then
            Return False
        End If

        'Create one complete key
        strStoredKey = strKey1 & strKey2 & strKey3 & strKey4 & strKey5

        'Create the strings containing the encrypted Number
        strNR = Mid(strStoredKey, 12, 1) + Mid(strStoredKey, 23, 2) + Mid(strStoredKey, 2, 2) + Mid(strStoredKey, 19, 2) + Mid(strStoredKey, 9, 2) + Mid(strStoredKey, 13, 1)

        'Create the KeyNumber string
        strKeyNumber = Mid(strStoredKey, 1, 1) + Mid(strStoredKey, 21, 2) + Mid(strStoredKey, 7, 2) + Mid(strStoredKey, 17, 1) + Mid(strStoredKey, 14, 2) + Mid(strStoredKey, 5, 2)

        ' The range is 65 to 76 at positions 3, 6 and 8 of strNR, and at the position given by
        ' TRIAL_USER. If that constant falls outside 1 to 10, Mid returns an empty string and Asc
        ' raises an error instead of returning False.
        intKeyCode = Asc(Mid(strNR, 3, 1))
        If intKeyCode < 65 Or intKeyCode > 76 Then
            Return False
        End If
        intKeyCode = Asc(Mid(strNR, 6, 1))
        If intKeyCode < 65 Or intKeyCode > 76 Then
            Return False
        End If

        intKeyCode = Asc(Mid(strNR, 8, 1))
        If intKeyCode < 65 Or intKeyCode > 76 Then
            Return False
        End If

        intKeyCode = Asc(Mid(strNR, TRIAL_USER, 1))
        If intKeyCode < 65 Or intKeyCode > 76 Then
            Return False
        End If

        ' Right takes the last digit of the code. Code 65 gives "5" and code 76 gives "6", so all
        ' ten digits can appear, unlike the first-digit variants.
        For intKeyCode = 1 To Len(strNR)
            strInput = strInput & Right(CStr(Asc(Mid(strNR, intKeyCode, 1))), 1)
        Next

        ' Digit d becomes Chr(68 + d), which gives codes 68 to 77. For example, "5" becomes
        ' Chr(73), and this must equal the matching character of strKeyNumber.
        For intKeyCode = 1 To Len(strInput)
            strDecyptedNR = strDecyptedNR & Chr(68 + CInt(Mid(strInput, intKeyCode, 1)))
        Next

        'Validate the number against the encrypted Number
        If strKeyNumber <> strDecyptedNR Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Uses the same first-digit scheme with a shift of 79. strKeyNumber here has only 2+1+2+2+1 =
    ''' 8 characters, while the decoded block has 10, so only the first five characters of each are
    ''' compared.
    ''' </summary>
    Public Function ValidateKeyMelranexEnterpriseNFR(ByVal strKey1 As String, ByVal strKey2 As String, ByVal strKey3 As String, ByVal strKey4 As String, ByVal strKey5 As String) As Boolean
        Dim intKeyCode As Integer
        Dim strStoredKey As String
        Dim strNR As String
        Dim strDecyptedNR As String
        Dim strKeyNumber As String
        Dim strInput As String

        If Trim(strKey1) = "" Or Trim(strKey2) = "" Or Trim(strKey3) = "" Or Trim(strKey4) = "" Or Trim(strKey5) = "" Then
            Return False
        End If

        ' Validate that the key is in expected format
        If Len(strKey1) <> 5 Or Len(strKey2) <> 5 Or Len(strKey3) <> 5 Or Len(strKey4) <> 5 Or Len(strKey5) <> 5 Then
            Return False
        End If

        ' Validate known key values
        If Mid(strKey2, 3, 1) <> Mid(strKey4, 1, 1) Then
            Return False
        End If
        If Mid(strKey3, 3, 1) <> Mid(strKey5, 3, 1) Then
            Return False
        End If
        If Mid(strKey3, 5, 1) <> Mid(strKey5, 1, 1) Then
            Return False
        End If

        'Create one complete key
        strStoredKey = strKey1 & strKey2 & strKey3 & strKey4 & strKey5

        'Create the strings containing the encrypted Number
        strNR = Mid(strKey3, 4, 1) + Mid(strKey1, 3, 2) + Mid(strKey4, 2, 1) + Mid(strKey4, 4, 2) + Mid(strKey2, 1, 2) + Mid(strKey5, 4, 2)

        'Create the KeyNumber string
        strKeyNumber = Mid(strKey2, 4, 2) + Mid(strKey5, 2, 1) + Mid(strKey1, 1, 2) + Mid(strKey3, 1, 2) + Mid(strKey1, 5, 1)

        ' Positions 2, 7 and 9 of strNR, plus the TRIAL_USER position, need codes from 68 to 79.
        ' Each first digit is 6 or 7, so these positions decode to Chr(85) or Chr(86).
        intKeyCode = Asc(Mid(strNR, 2, 1))
        If intKeyCode < 68 Or intKeyCode > 79 Then
            Return False
        End If
        intKeyCode = Asc(Mid(strNR, 7, 1))
        If intKeyCode < 68 Or intKeyCode > 79 Then
            Return False
        End If

        intKeyCode = Asc(Mid(strNR, 9, 1))
        If intKeyCode < 68 Or intKeyCode > 79 Then
            Return False
        End If

        intKeyCode = Asc(Mid(strNR, TRIAL_USER, 1))
        If intKeyCode < 68 Or intKeyCode > 79 Then
            Return False
        End If

        For intKeyCode = 1 To Len(strNR)
            strInput = strInput & Left(CStr(Asc(Mid(strNR, intKeyCode, 1))), 1)
        Next

        ' Digit d becomes Chr(79 + d). Substring(0, 5) below is safe because both strings are
        ' always at least eight characters long when they reach it. Characters 6 to 10 of the
        ' decoded block never affect the result.
        For intKeyCode = 1 To Len(strInput)
            strDecyptedNR = strDecyptedNR & Chr(79 + CInt(Mid(strInput, intKeyCode, 1)))
        Next

        'Validate the number against the encrypted Number
        If strKeyNumber.Substring(0, 5) <> strDecyptedNR.Substring(0, 5) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Uses the same first-digit scheme with a shift of 69. Four positions of strNR must hold one
    ''' exact character code instead of falling in a range. Both blocks have 10 characters and must
    ''' match fully.
    ''' </summary>
    Public Function ValidateKeyMelranexEnterpriseOCR(ByVal strKey1 As String, ByVal strKey2 As String, ByVal strKey3 As String, ByVal strKey4 As String, ByVal strKey5 As String) As Boolean
        Dim intKeyCode As Integer
        Dim strStoredKey As String
        Dim strNR As String
        Dim strDecyptedNR As String
        Dim strKeyNumber As String
        Dim strInput As String

        If Trim(strKey1) = "" Or Trim(strKey2) = "" Or Trim(strKey3) = "" Or Trim(strKey4) = "" Or Trim(strKey5) = "" Then
            Return False
        End If

        ' Validate that the key is in expected format
        If Len(strKey1) <> 5 Or Len(strKey2) <> 5 Or Len(strKey3) <> 5 Or Len(strKey4) <> 5 Or Len(strKey5) <> 5 Then
            Return False
        End If

        ' Validate known key values
        If Mid(strKey2, 2, 1) <> Mid(strKey5, 1, 1) Then
            Return False
        End If
        If Mid(strKey1, 3, 1) <> Mid(strKey3, 1, 1) Then
            Return False
        End If

        'Create one complete key
        strStoredKey = strKey1 & strKey2 & strKey3 & strKey4 & strKey5

        'Create the strings containing the encrypted Number
        strNR = Mid(strKey3, 2, 2) + Mid(strKey1, 1, 2) + Mid(strKey4, 1, 2) + Mid(strKey2, 1, 1) + Mid(strKey5, 3, 1) + Mid(strKey4, 4, 2)

        'Create the KeyNumber string
        strKeyNumber = Mid(strKey2, 3, 1) + Mid(strKey3, 4, 1) + Mid(strKey2, 4, 2) + Mid(strKey3, 5, 1) + Mid(strKey1, 4, 2) + Mid(strKey5, 2, 1) + Mid(strKey5, 4, 2)

        ' Positions 2, 4 and 7, and the TRIAL_USER position, must hold the exact codes 84, 88, 86
        ' and 80. Each of these has 8 as its first digit, so all four positions decode to Chr(77).
        intKeyCode = Asc(Mid(strNR, 2, 1))
        If intKeyCode <> 84 Then
            Return False
        End If

        intKeyCode = Asc(Mid(strNR, 4, 1))
        If intKeyCode <> 88 Then
            Return False
        End If

        intKeyCode = Asc(Mid(strNR, 7, 1))
        If intKeyCode <> 86 Then
            Return False
        End If

        intKeyCode = Asc(Mid(strNR, TRIAL_USER, 1))
        If intKeyCode <> 80 Then
            Return False
        End If

        ' Keeps the first digit of each code in strNR. For example, code 84 gives "8".
        For intKeyCode = 1 To Len(strNR)
            strInput = strInput & Left(CStr(Asc(Mid(strNR, intKeyCode, 1))), 1)
        Next

        ' Digit d becomes Chr(69 + d), which gives codes 69 to 78. For example, "8" becomes
        ' Chr(77), so strKeyNumber must hold that character wherever a fixed code was required.
        For intKeyCode = 1 To Len(strInput)
            strDecyptedNR = strDecyptedNR & Chr(69 + CInt(Mid(strInput, intKeyCode, 1)))
        Next

        'Validate the number against the encrypted Number
        If strKeyNumber <> strDecyptedNR Then
            Return False
        End If

        Return True
    End Function

#End Region

End Module
