' Stateless text and number helpers, plus enums for drive letters, IDE positions and
' hardware-identifier choices. The converters come in pairs that invert each other within their
' ranges: NumToAbc and AbcToNum use base 26 with "A" as zero, DecToBin and BinToDec use a fixed
' 20-bit binary string, and NumToA256 and A256ToNum use base 256 with one character per digit.
' PastDasIntoString inserts separators into a string at group sizes read from a digit pattern. No
' function keeps state, so call order does not matter.
Imports System.Security.Cryptography
Imports System.Timers
Imports System.Runtime.InteropServices
Imports Microsoft.Win32


Namespace ZalviRo
Public Module Main

    ''' <summary>
    ''' Each value is the character code of its letter, so Chr(67) gives "C".
    ''' </summary>
    Public Enum HDD_Drive
        C = 67
        D = 68
        E = 69
        F = 70
        G = 71
        H = 72
        I = 73
        J = 74
        K = 75
        L = 76
        M = 77
        n = 78
        O = 79
        P = 80
        Q = 81
        R = 82
        s = 83
        T = 84
        U = 85
        V = 86
        W = 87
        x = 88
        Y = 89
        Z = 90
    End Enum

    Public Enum IDE_DRIVE_NUMBER
        PRIMARY_MASTER = 0
        PRIMARY_SLAVE = 1
        SECONDARY_MASTER = 2
        SECONDARY_SLAVE = 3
        TERTIARY_MASTER = 4
        TERTIARY_SLAVE = 5
        QUARTIARY_MASTER = 6
        QUARTIARY_SLAVE = 7
    End Enum

    Public Enum AUTO_MANUAL
        E_AUTO_SEEK = 0
        E_MANUAL_AUTO_SEEK = 1
    End Enum
    Public Enum AUTO_BASEBORD_HDD_PROC_MAC
        E_AUTOSEEK = 0
        E_BASEBORDSR = 1
        E_HDDSRNO = 2
        E_PROCESSORSRNO = 3
        E_MACADDRES = 4
    End Enum

    Public Enum BASEBORD_HDD_PROC_MAC_LABEL
        E_NONE = 0
        E_BASEBORDNO = 1
        E_HDDSR = 2
        E_PROCESSORID = 3
        E_MACADDRESS = 4
        E_HDDLABEL = 5
    End Enum

    Public Function PastDasIntoString(ByVal ParaString1 As String, ByVal ParaPastFormat As String, Optional ByVal ParaPadChar As String = "") As String
        Dim Index1 As Int16
        Dim Str1 As String
        Dim Str2 As String

        If ParaPadChar = "" Then ParaPadChar = "-"

        Str1 = ""
        Str2 = ParaString1
        ' Each format character is a group length read with Val. "ABCDEFGHIJ" with "44" gives
        ' "ABCD-EFGH-IJ". A non-digit reads as 0, which adds a separator without taking any
        ' characters.
        For Index1 = 1 To Len(ParaPastFormat)
            Str1 += Mid(Str2, 1, CInt(Val(Mid(ParaPastFormat, Index1, 1)))) + ParaPadChar
            Str2 = Mid(Str2, CInt(Val(Mid(ParaPastFormat, Index1, 1)) + 1))
        Next Index1

        If (Str2 <> "") Then
            Str1 += Str2
        Else
            ' When no characters are left over, this removes the separator added after the last
            ' group, so "ABCDEFGH" with "44" ends as "ABCD-EFGH".
            Str1 = Left(Str1, Len(Str1) - 1)
        End If

        Return Str1

    End Function

    Public Function NumToAbc(ByVal Value1 As Decimal, Optional ByVal PadWidth As Integer = 0) As String
        Dim Bpos As Decimal
        Dim placeValue As Decimal
        Dim Temp As String
        Dim Str1 As String


        Temp = ""
        ' Builds up to 11 base-26 digits from the highest place down. Leading zeros are skipped,
        ' and zero digits become "A" once a nonzero digit is written; 27 gives "BB" (1*26 + 1).
        ' Fractions are truncated, and values of 26^11 or more give a first character past "Z".
        For Bpos = 11 To 1 Step -1
            placeValue = CDec(26 ^ (Bpos - 1))
            If (Value1 >= placeValue) Then
                Dim Digit As Decimal = Int(Value1 / placeValue)
                Value1 = Value1 - (placeValue * Digit)
                Temp += Chr(CInt(65 + Digit))
            Else
                If (Temp <> "") Then
                    Temp += "A"
                End If
            End If
        Next Bpos

        If (PadWidth = 0) Then
            Str1 = Temp
        Else
            ' Pads with "A" zero digits. Right keeps only the last PadWidth characters, so a
            ' longer result loses its leading digits; 0 with width 3 gives "AAA".
            Str1 = Right(New String("A"c, PadWidth) + Temp, PadWidth)
        End If

        Return Str1

    End Function

    Public Function AbcToNum(ByVal String1 As String) As Double
        Dim Index1 As Integer
        Dim total As Decimal


        ' Reversing makes index 1 the lowest place, so "BB" gives 1 + 1*26 = 27. Leading "A"s add
        ' nothing, so padded strings decode the same, and an empty string gives 0.
        String1 = StrReverse(String1)

        For Index1 = 1 To Len(String1)

            total = CDec(total + (Asc(Mid(String1, Index1, 1)) - 65) * (26 ^ (Index1 - 1)))

        Next Index1
        Return total
    End Function

    Public Function DecToBin(ByVal DecVal As Double, ByVal Width As String) As String
        Dim Q(20) As Double
        Dim Temp As String
        Dim DecV As Double
        Dim Index1 As Int16
        Dim Pow2 As Double

        Temp = ""
        DecV = DecVal


        ' Q(1) through Q(20) hold 1 up to 2^19; slot 0 is unused.
        Pow2 = 1
        For Index1 = 1 To 20
            Q(Index1) = Pow2
            Pow2 = Q(Index1) * 2
        Next Index1

        ' Greedy subtraction from the highest bit yields 20 characters and is exact for whole
        ' values from 0 to 2^20-1; 5 with Width "4" gives "0101".
        For Index1 = 20 To 1 Step -1
            If (DecV >= Q(Index1)) Then
                DecV = DecV - Q(Index1)
                Temp += "1"
            Else
                Temp += "0"
            End If
        Next Index1

        Return Microsoft.VisualBasic.Right(Temp, CInt(Width))

    End Function

    Public Function BinToDec(ByVal BinVal As String) As Double
        Dim Q(20) As Double
        Dim DecVal As Double
        Dim Temp As String
        Dim Index1 As Int16
        Dim Pow2 As Double

        DecVal = 0
        ' Input longer than 20 characters loses its leading bits.
        Temp = Microsoft.VisualBasic.Right(New String("0"c, 20) + BinVal, 20)

        Pow2 = 1
        For Index1 = 1 To 20
            Q(Index1) = Pow2
            Pow2 = Q(Index1) * 2
        Next Index1

        ' Pow2 now counts character positions from the left, so position 1 pairs with Q(20) =
        ' 2^19. "101" sets positions 18 and 20, which gives 4 + 1 = 5. Any character other than
        ' "1" counts as 0.
        Pow2 = 1
        For Index1 = 20 To 1 Step -1
            If Mid(Temp, CInt(Pow2), 1) = "1" Then
                DecVal += Q(Index1)
            End If
            Pow2 = Pow2 + 1
        Next Index1

        Return DecVal

    End Function

    Public Function NumToA256(ByVal Value1 As Decimal, Optional ByVal PadWidth As Integer = 0) As String
        Dim Bpos As Decimal
        Dim placeValue As Decimal
        Dim Temp As String
        Dim Str1 As String


        Temp = ""
        ' Uses the NumToAbc scheme in base 256, with each digit stored as the character of that
        ' code and zero digits as null characters; 256 gives Chr(1) followed by Chr(0).
        For Bpos = 11 To 1 Step -1
            placeValue = CDec(256 ^ (Bpos - 1))
            If (Value1 >= placeValue) Then
                Dim Digit As Decimal = Int(Value1 / placeValue)
                Value1 = Value1 - (placeValue * Digit)
                Temp += Chr(CInt(Digit))
            Else
                If (Temp <> "") Then
                    Temp += vbNullChar
                End If
            End If
        Next Bpos

        If (PadWidth = 0) Then
            Str1 = Temp
        Else
            Str1 = Right(New String(CChar(vbNullChar), PadWidth) + Temp, PadWidth)
        End If

        Return Str1

    End Function

    Public Function A256ToNum(ByVal String1 As String) As Double
        Dim Index1 As Integer
        Dim total As Decimal


        ' Each character code is one digit, with the lowest place first after reversal, so
        ' Chr(1)+Chr(0) gives 256.
        String1 = StrReverse(String1)

        For Index1 = 1 To Len(String1)

            total = CDec(total + (Asc(Mid(String1, Index1, 1))) * (256 ^ (Index1 - 1)))

        Next Index1
        Return total
    End Function

End Module

End Namespace
