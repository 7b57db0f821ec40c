' Manages the licensing files in the application folder, maps a machine hardware identifier to a
' chosen source, and converts between hex text, numbers and the alphabetic form produced by
' NumToAbc. The three ReadOrWrite functions share one pattern: find the application folder, read
' and check the first field of a fixed file, and delete the file when it fails the length or
' character check. GetHardwareIdentifier takes a mode, usually from DetectSelectionMode, and
' reports the source it used through its ByRef label. AccessAppSetting reads and writes per-user
' registry settings under a fixed application name and section.
Imports ZalviRo.Main

Namespace HardwareLicense
Module LicenseHelper

    ''' <summary>
    ''' GetHardwareIdentifier compares each probe result against this value to decide whether that
    ''' hardware source produced an identifier.
    ''' </summary>
    Public Const NotFoundToken As String = "ABABABABAB"

    Public MacAddress As String
    Public HardwareLabel As BASEBORD_HDD_PROC_MAC_LABEL = BASEBORD_HDD_PROC_MAC_LABEL.E_NONE
    Public DefaultRadix As Double
    Public MessageCaption As String
    Public LastErrorMessage As String = ""
    Public LastWarningMessage As String = ""
    Public DefaultPrecision As Double = 100

#Region "Information files"


    '/******************************************************************/
    '/*               Bilgi dosyaları                                  */
    '/*                                                                */
    '/******************************************************************/

    Public Function ReadOrWriteSystemFile(ByVal isRead As Boolean, ByRef content As String, ByVal forceWrite As Boolean) As String

        Dim appPath As String

        ' Trailing backslash is removed so that appending "\name" never produces a doubled
        ' separator.
        If Right(My.Application.Info.DirectoryPath, 1) = "\" Then
            appPath = Left(My.Application.Info.DirectoryPath, Len(My.Application.Info.DirectoryPath) - 1)
        Else
            appPath = My.Application.Info.DirectoryPath
        End If
        ' FreeFile is called before the branch, so read and write both use this one handle number.
        Dim fileNumber As Short = FreeFile()
        If isRead Then
            ' Dir returns an empty string when the file is absent, so a non-zero length means the
            ' file exists; when it is absent, content keeps whatever the caller passed in and that
            ' is returned.
            If Len(Dir(appPath & "\RCKSYSP.DLL")) Then
                FileOpen(fileNumber, appPath & "\RCKSYSP.DLL", OpenMode.Input)
                ' Input reads only the first comma-delimited or quoted field, which matches the
                ' single quoted string that WriteLine stores in the write branch.
                Input(fileNumber, content)
                FileClose(fileNumber)
                ' A valid file holds exactly 26 characters whose characters from the third onward
                ' are uppercase hex; anything else deletes the file and returns an empty content.
                If Len(content) = 26 Then
                    If IsHexString(Mid(content, 3)) = False Then
                        ' Attributes are reset first so that Kill also succeeds on a read-only or
                        ' hidden file.
                        SetAttr(appPath & "\RCKSYSP.DLL", FileAttribute.Normal)
                        Kill(appPath & "\RCKSYSP.DLL")
                        content = ""
                    End If
                Else
                    SetAttr(appPath & "\RCKSYSP.DLL", FileAttribute.Normal)
                    Kill(appPath & "\RCKSYSP.DLL")
                    content = ""
                End If
            End If
        Else
            Dim isTooSmall As Boolean = False
            If Trim(Dir(appPath & "\RCKSYSP.DLL")) <> "" Then
                If FileLen(appPath & "\RCKSYSP.DLL") < 10 Then
                    isTooSmall = True
                End If
            End If
            ' An existing file of 10 bytes or more is kept unless forceWrite is True; a missing or
            ' smaller file is always rewritten.
            If isTooSmall = True Or Trim(Dir(appPath & "\RCKSYSP.DLL")) = "" Or forceWrite = True Then
                FileOpen(fileNumber, appPath & "\RCKSYSP.DLL", OpenMode.Output)
                WriteLine(fileNumber, content)
                FileClose(fileNumber)
            End If
        End If
        ' Returns content in both modes: the read value, the cleared value after deletion, or the
        ' caller's value when nothing was read.
        ReadOrWriteSystemFile = content
    End Function
    Public Function ReadOrWriteSysSettings(ByVal isRead As Boolean, ByRef content As String, ByVal forceWrite As Boolean) As String
        Dim appPath As String

        If Right(My.Application.Info.DirectoryPath, 1) = "\" Then
            appPath = Left(My.Application.Info.DirectoryPath, Len(My.Application.Info.DirectoryPath) - 1)
        Else
            appPath = My.Application.Info.DirectoryPath
        End If
        Dim fileNumber As Short = FreeFile()
        If isRead Then
            If Len(Dir(appPath & "\RCKSYSS.DLL")) Then
                FileOpen(fileNumber, appPath & "\RCKSYSS.DLL", OpenMode.Input)
                Input(fileNumber, content)
                FileClose(fileNumber)
                ' Settings content must be 28 characters long and, after ScrambleString is applied
                ' with False, ValidateCharacters must return 0; otherwise the file is deleted.
                If Len(content) = 28 Then
                    If LicenseGenerator.LicenseKeys.ValidateCharacters(LicenseGenerator.LicenseKeys.ScrambleString(False, content, "")) <> 0 Then
                        SetAttr(appPath & "\RCKSYSS.DLL", FileAttribute.Normal)
                        Kill(appPath & "\RCKSYSS.DLL")
                        content = ""
                    End If
                Else
                    SetAttr(appPath & "\RCKSYSS.DLL", FileAttribute.Normal)
                    Kill(appPath & "\RCKSYSS.DLL")
                    content = ""
                End If
            End If
        Else
            Dim isTooSmall As Boolean = False
            If Trim(Dir(appPath & "\RCKSYSS.DLL")) <> "" Then
                If FileLen(appPath & "\RCKSYSS.DLL") < 10 Then
                    isTooSmall = True
                End If
            End If
            ' Unlike the other two files, the write branch overwrites this file on every call,
            ' whatever its size or the forceWrite flag.
            FileOpen(fileNumber, appPath & "\RCKSYSS.DLL", OpenMode.Output)
            WriteLine(fileNumber, content)
            FileClose(fileNumber)
        End If
        ReadOrWriteSysSettings = content


    End Function


    ''' <summary>
    ''' content is ByVal here, so a read result reaches the caller only through the return value.
    ''' </summary>
    Public Function ReadOrWriteLicenseFile(ByVal isRead As Boolean, ByVal content As String, ByVal forceWrite As Boolean) As String
        Dim appPath As String

        If Right(My.Application.Info.DirectoryPath, 1) = "\" Then
            appPath = Left(My.Application.Info.DirectoryPath, Len(My.Application.Info.DirectoryPath) - 1)
        Else
            appPath = My.Application.Info.DirectoryPath
        End If
        Dim fileNumber As Short = FreeFile()
        If isRead Then
            If Len(Dir(appPath & "\RCKLIC.TXT")) Then
                FileOpen(fileNumber, appPath & "\RCKLIC.TXT", OpenMode.Input)
                Input(fileNumber, content)
                FileClose(fileNumber)
                ' Only the length is checked for the license file: anything other than 22
                ' characters deletes it and yields an empty result.
                If Len(content) <> 22 Then
                    SetAttr(appPath & "\RCKLIC.TXT", FileAttribute.Normal)
                    Kill(appPath & "\RCKLIC.TXT")
                    content = ""
                End If
            End If
        Else
            Dim isTooSmall As Boolean = False
            If Trim(Dir(appPath & "\RCKLIC.TXT")) <> "" Then
                If FileLen(appPath & "\RCKLIC.TXT") < 10 Then
                    isTooSmall = True
                End If
            End If
            If isTooSmall = True Or Trim(Dir(appPath & "\RCKLIC.TXT")) = "" Or forceWrite = True Then
                FileOpen(fileNumber, appPath & "\RCKLIC.TXT", OpenMode.Output)
                WriteLine(fileNumber, content)
                FileClose(fileNumber)
            End If
        End If
        ReadOrWriteLicenseFile = content

    End Function
#End Region

#Region "Bordu kimlik numarası eğer sayısal değerse onun göstermek için kullanılan değer"


    '/******************************************************************/
    '/*      Bordu kimlik niumarasını sayısal değer olup olmadığını    */
    '/*      test ettiğimiz fonksiyon                                  */
    '/*                                                                */
    '/******************************************************************/

    Public Function IsHexString(ByRef text As String) As Boolean
        Dim charIndex As Short

        For charIndex = 1 To Len(text)
            ' The comparison is binary, so lowercase a-f count as invalid; an empty string skips
            ' the loop and returns True.
            If InStr(1, "0123456789ABCDEF", Mid(text, charIndex, 1), CompareMethod.Binary) = 0 Then
                IsHexString = False
                Exit Function
            End If
        Next
        IsHexString = True
    End Function

#End Region

#Region "12 basamağa kadar olan değerlerin bir birinden farklılının tespitini yapacak fonksiyon"

    ''' <summary>
    ''' Hex text becomes a Double through HexToNum, and that number is then rendered by NumToAbc
    ''' with the given width.
    ''' </summary>
    Public Function ConvertHexToAbc(ByVal hexText As String, Optional ByRef width As Double = 12) As String
        Dim deger02 As Double

        deger02 = HexToNum(hexText)


        ConvertHexToAbc = NumToAbc(deger02, width)

    End Function

    Public Function ConvertAbcToHex(ByRef abcText As String, Optional ByRef width As Double = 12) As String
        Dim deger02 As Decimal

        deger02 = AbcToNum(abcText)


        ' The result is zero-padded or cut to its rightmost width digits.
        ConvertAbcToHex = DecimalToHex(deger02, width)

    End Function

    ''' <summary>
    ''' Handles at most 12 hex places (values below 16^12). Example: 255 emits nothing until the 16s
    ''' place gives F, then the ones place gives F, producing "FF"; with width 4 this becomes
    ''' "00FF". A value of 0 gives "" when width is 0.
    ''' </summary>
    Public Function DecimalToHex(ByVal value As Decimal, Optional ByVal width As Integer = 0) As String
        Dim deger02 As Integer
        Dim katSayi As Decimal
        Dim hexDigits As String
        Dim digitValue As Decimal
        Dim hexText As String

        hexText = ""
        ' The digit list has no "0", so a digit value d from 1 to 15 maps to Mid(hexDigits, d, 1);
        ' zero digits are handled in the Else branch.
        hexDigits = "123456789ABCDEF"
        deger02 = 12

        Do
            katSayi = 16 ^ (deger02 - 1)
            If value >= katSayi Then
                digitValue = Int(value / katSayi)
                value = value - (katSayi * digitValue)
                hexText = hexText & Mid(hexDigits, CInt(digitValue), 1)
            Else
                ' A zero is appended only after the first nonzero digit, which suppresses leading
                ' zeros.
                If hexText <> "" Then hexText = hexText & "0"
            End If
            deger02 = deger02 - 1
        Loop Until deger02 < 1

        If width = 0 Then
            DecimalToHex = hexText
        Else
            ' Left-pads with zeros, or keeps only the rightmost width characters when the text is
            ' longer.
            DecimalToHex = Right(New String("0"c, width) & hexText, width)
        End If

    End Function




    Public Function HexToNum(ByRef hexText As String) As Double
        Dim powers() As Double
        Dim digitValue, total As Double
        Dim deger02 As Short
        Dim katSayi As Double

        Dim hexDigits As String
        Dim paddedHex As String


        ReDim powers(12)
        hexDigits = "123456789ABCDEF"


        ' Shorter text is left-padded to 12 characters and longer text keeps only its rightmost
        ' 12, so hex text has at most 12 significant places.
        paddedHex = Right(New String("0"c, 12) & hexText, 12)

        katSayi = 1
        deger02 = 1
        Do While deger02 <= 12
            ' powers(n) holds 16^(n-1), from powers(1) = 1 up to powers(12) = 16^11.
            powers(deger02) = katSayi
            katSayi = powers(deger02) * 16
            deger02 = deger02 + 1
        Loop

        ' katSayi is reused as the character position (1 to 12, left to right) while deger02
        ' indexes the matching power (12 down to 1). Example: "1F" pads to "00000000001F";
        ' position 11 adds 16*1 and position 12 adds 1*15, giving 31.
        katSayi = 1
        deger02 = 12
        Do While deger02 >= 1
            If Mid(paddedHex, CInt(katSayi), 1) <> "0" Then
                ' The InStr position in "123456789ABCDEF" equals the digit value; a character not
                ' found, including lowercase, adds 0.
                digitValue = InStr(1, hexDigits, Mid(paddedHex, CInt(katSayi), 1), CompareMethod.Binary)
                total = total + (powers(deger02) * digitValue)
            End If
            katSayi = katSayi + 1
            deger02 = deger02 - 1
        Loop

        HexToNum = total

    End Function
#End Region

#Region "Bordu kimlik numarasını otomatize kodlama yönetimi için gerekli fonksiyonlar"
    Public Function DetectSelectionMode() As AUTO_BASEBORD_HDD_PROC_MAC

        ' Marker files are checked in a fixed order (M, B, H, P), so the first one present wins;
        ' with none present the mode is automatic search.
        If Len(Dir(My.Application.Info.DirectoryPath & "\RCKM.SET")) Then
            DetectSelectionMode = AUTO_BASEBORD_HDD_PROC_MAC.E_MACADDRES
        ElseIf Len(Dir(My.Application.Info.DirectoryPath & "\RCKB.SET")) Then
            DetectSelectionMode = AUTO_BASEBORD_HDD_PROC_MAC.E_BASEBORDSR
        ElseIf Len(Dir(My.Application.Info.DirectoryPath & "\RCKH.SET")) Then
            DetectSelectionMode = AUTO_BASEBORD_HDD_PROC_MAC.E_HDDSRNO
        ElseIf Len(Dir(My.Application.Info.DirectoryPath & "\RCKP.SET")) Then
            DetectSelectionMode = AUTO_BASEBORD_HDD_PROC_MAC.E_PROCESSORSRNO
        Else
            DetectSelectionMode = AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK
        End If

    End Function

    Public Function GetHardwareIdentifier(ByVal mode As AUTO_BASEBORD_HDD_PROC_MAC, ByRef label As BASEBORD_HDD_PROC_MAC_LABEL) As String
        Dim identifier As String

        identifier = ""

        ' In automatic mode the sources are tried in the order baseboard, HDD serial, processor
        ' ID, MAC address, HDD label, and the first result that differs from NotFoundToken is
        ' returned; a specific mode tries only its own source.
        If mode = AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK Or mode = AUTO_BASEBORD_HDD_PROC_MAC.E_BASEBORDSR Then
            identifier = HardwareProbe.HardwareInfo.GetBaseBoardSerial()
            If identifier <> NotFoundToken Then
                label = BASEBORD_HDD_PROC_MAC_LABEL.E_BASEBORDNO
                GetHardwareIdentifier = identifier
                Exit Function
            End If
        End If

        If mode = AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK Or mode = AUTO_BASEBORD_HDD_PROC_MAC.E_HDDSRNO Then
            Dim hddFlag As Boolean
            Dim hddList As System.Collections.ArrayList


            hddFlag = False
            hddList = Nothing
            identifier = HardwareProbe.HardwareInfo.GetHddSerial(hddFlag, hddList)

            If identifier <> NotFoundToken Then
                label = BASEBORD_HDD_PROC_MAC_LABEL.E_HDDSR
                GetHardwareIdentifier = identifier
                Exit Function

            End If
        End If

        If mode = AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK Or mode = AUTO_BASEBORD_HDD_PROC_MAC.E_PROCESSORSRNO Then
            identifier = HardwareProbe.HardwareInfo.GetProcessorId()
            If identifier <> NotFoundToken Then
                label = BASEBORD_HDD_PROC_MAC_LABEL.E_PROCESSORID
                GetHardwareIdentifier = identifier
                Exit Function
            End If
        End If

        If mode = AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK Or mode = AUTO_BASEBORD_HDD_PROC_MAC.E_MACADDRES Then
            identifier = HardwareProbe.HardwareInfo.GetMacAddress()
            If identifier <> NotFoundToken Then
                label = BASEBORD_HDD_PROC_MAC_LABEL.E_MACADDRESS
                GetHardwareIdentifier = identifier
                Exit Function
            End If
        End If

        If mode = AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK Then
            ' The disk label is tried only in automatic mode; no mode value selects it on its own.
            identifier = DiskLabelReader.DiskLabel.GetHddLabel("")
            If identifier <> NotFoundToken Then
                label = BASEBORD_HDD_PROC_MAC_LABEL.E_HDDLABEL
                GetHardwareIdentifier = identifier
                Exit Function
            End If
        End If

        ' Reached when no source succeeded: label is left unchanged and the last probe's result is
        ' returned, or "" when the mode matched none of the branches.
        GetHardwareIdentifier = identifier
    End Function

#End Region
    '/******************************************************************/
    '/*    Windows registry bilgi dosyalarına veri yazmak için         */
    '/*    kullanılan fonksiyon                                        */
    '/*                                                                */
    '/******************************************************************/
    Public Function AccessAppSetting(ByVal job As String, ByVal key As String, Optional ByVal value As String = "") As String
        AccessAppSetting = ""

        ' "G" reads the key, with "" when it is absent; any other job writes value and the
        ' function returns "".
        If job = "G" Then
            AccessAppSetting = GetSetting("LanvoDor", "APP", key, "")
        Else
            SaveSetting("LanvoDor", "APP", key, value)
        End If

    End Function

    Public Function NormalizeLicenseCode(ByRef code As String) As String
        Dim currentChar As String

        Dim charIndex As Integer
        Dim digits As String
        Dim letters As String

        digits = ""
        letters = ""
        currentChar = ""
        For charIndex = 1 To Len(code)
            currentChar = Mid(code, charIndex, 1)

            ' Digits and letters are collected separately, letters upper-cased and every other
            ' character dropped. Example: "ab-12c3" gives letters "ABC" and digits "123".
            If Asc(currentChar) >= Asc("0") And Asc(currentChar) <= Asc("9") Then
                digits = digits & currentChar
            ElseIf currentChar >= "A" And currentChar <= "Z" Then
                letters = letters & currentChar
            ElseIf currentChar >= "a" And currentChar <= "z" Then
                letters = letters & UCase(currentChar)
            End If
        Next

        ' At most the first 15 digits are converted; Val of 15 digits stays below 2^53, so the
        ' Double holds them exactly. With no digits, Val("") is 0, so the letters are always
        ' followed by NumToAbc(0, 0).
        NormalizeLicenseCode = letters & NumToAbc(Val(Mid(digits, 1, 15)), 0)
    End Function
End Module
End Namespace
