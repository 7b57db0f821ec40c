Option Strict Off
Option Explicit On

Namespace LicenseGenerator
Module LicenseKeys
	
	'SERIAL NUMBER GENERATOR
	
	'Maximum lenght: 30 Char.

	Public Function ComposeLicenseKey(ByVal e As String, ByVal u As String, ByVal lS As String, ByVal cM As ZalviRo.Main.BASEBORD_HDD_PROC_MAC_LABEL, ByVal iD As Short, ByVal ff As Double, ByVal cS As String) As String
		'e:           COMPANY
		'u:           USER
		'lS:          LS
		'cM:          BIOS
		'iD:          BASEBORD
		'ff:          FUNCTIONNUMBER (Password)
		'cS:          CheckSumSeed
		
		Dim fL As String = ""
		
		fL = fL & lS
		fL = fL & Chr(cM + 65)
		fL = fL & Chr(iD + 64)
		
		'Calc. CheckSum
		Call ApplyChecksum(True, fL)
		
		'Encription
		fL = EncodeWithKey(True, e, u, fL, ff)
		
		'Char Checksum
		fL = SubstituteLetters(True, fL, cS)
		
		ComposeLicenseKey = fL
		
	End Function
	
	Public Function ParseLicenseKey17(ByVal e As String, ByVal u As String, ByRef lS As String, ByRef cM As ZalviRo.Main.BASEBORD_HDD_PROC_MAC_LABEL, ByRef iD As Short, ByVal ff As Double, ByVal cS As String) As Short
		'e:           SERIAL
		'u:           COMPANY
		'lS:          LS
		'cM:          BIOS
		'iD:          BASEBORD
		'ff:          FUNCTIONNUMBER (Password)
		'cS:          CheckSumSeed
		
		Dim fL As String = Replace(e, "-", "")
		
		'Validar Largo
		If Len(fL) <> 17 Then
			ParseLicenseKey17 = -1
			Exit Function
		End If
		
		'Check Checksum
		fL = SubstituteLetters(False, fL, cS)
		If Not HasOnlyUpperLetters(fL) Then
			ParseLicenseKey17 = -2
			Exit Function
		End If
		
		'Descripción
		fL = EncodeWithKey(False, u, "", fL, ff)
		
		'Validar Codificación
		If Not ApplyChecksum(False, fL) Then
			ParseLicenseKey17 = -3
			Exit Function
		End If
		
		'Retorna datos
		fL = Left(fL, Len(fL) - 3)
		
		lS = Mid(fL, 1, 10)
		cM = Asc(Mid(fL, 11, 1)) - 65
		iD = Asc(Mid(fL, 12, 1)) - 64
		
		ParseLicenseKey17 = 0
		
	End Function
	
	Public Function ComposeShortKey(ByVal e As String, ByVal u As String, ByVal lS As String, ByVal iD As Short, ByVal ff As Double, ByVal cS As String) As String
		'e:           COMPANY
		'u:           USER
		'lS:          LS
		'iD:          BASEBORD
		'ff:          FUNCTIONNUMBER (Password)
		'cS:          CheckSumSeed
		
		Dim fL As String = ""
		Dim CS_Add As Double = 0
		Dim fL_E As String
		Dim fL_C As String = ""
		
		
		fL = fL & lS
		fL = fL & Chr(iD + 64)
		
		'Calc. CheckSum
		Call ApplyChecksum(True, fL)
		
		'Encription
		fL = EncodeWithKey(True, e, u, fL, ff)
		
		'Char Checksum
		fL = SubstituteLetters(True, fL, cS)
		
		ComposeShortKey = fL
		
	End Function
	
	Public Function ParseKey16(ByVal e As String, ByVal u As String, ByRef lS As String, ByRef iD As Short, ByVal ff As Double, ByVal cS As String) As Short
		'e:           SERIAL
		'u:           COMPANY
		'lS:          LS
		'iD:          BASEBORD
		'ff:          FUNCTIONNUMBER (Password)
		'cS:          CheckSumSeed
		
		Dim fL As String
		Dim CS_Add As Double = 0
		Dim fL_C As String = ""
		
		fL = Replace(e, "-", "")
		
		'Validar Largo
		If Len(fL) <> 16 Then
			ParseKey16 = -1
			Exit Function
		End If
		
		'Check Checksum
		fL = SubstituteLetters(False, fL, cS)
		If Not HasOnlyUpperLetters(fL) Then
			ParseKey16 = -2
			Exit Function
		End If
		
		'Descripción
		fL = EncodeWithKey(False, u, Left(fL, 2), fL, ff)
		
		'Validar Codificación
		If Not ApplyChecksum(False, fL) Then
			ParseKey16 = -3
			Exit Function
		End If
		
		'Retorna datos
		fL = Left(fL, Len(fL) - 3)
		
		lS = Mid(fL, 1, 10)
		iD = Asc(Mid(fL, 11, 1)) - 64
		
		ParseKey16 = 0
	End Function
	
	'SERIAL NUMBER GENERATOR *********************************************************
	'=========================================================================
	'Crea/Muestra Serie - No se puede usar UNIQUE - DataBank propietario
	Public Function ComposeKeyWithPadding(ByVal e As String, ByVal u As String, ByVal lS As String, ByVal cM As ZalviRo.Main.BASEBORD_HDD_PROC_MAC_LABEL, ByVal iD As Short, ByVal ff As Double, ByVal cS As String, Optional ByVal sU As String = "AAA") As String
		'e:           COMPANY
		'u:           USER
		'lS:          LS
		'cM:          BIOS
		'iD:          BASEBORD
		'ff:          FUNCTIONNUMBER (Password)
		'cS:          CheckSumSeed
		'sU:          X (X>=1) Letras Aleatodias para futuro uso
		
		Dim fL As String = ""
		
		fL = fL & lS
		fL = fL & Chr(cM + 65)
		fL = fL & Chr(iD + 64)
		fL = fL & Right("AAA" & sU, 3)
		
		'Calc. CheckSum
		Call ApplyChecksum(True, fL)
		
		'Encription
		fL = EncodeWithKey(True, e, u, fL, ff)
		
		'Char Checksum
		fL = SubstituteLetters(True, fL, cS)
		
		ComposeKeyWithPadding = fL
		
	End Function
	
	Public Function ParseKey20(ByVal e As String, ByVal u As String, ByRef lS As String, ByRef cM As ZalviRo.Main.BASEBORD_HDD_PROC_MAC_LABEL, ByRef iD As Short, ByRef sU As String, ByVal ff As Double, ByVal cS As String) As Short
		'e:           SERIAL
		'u:           COMPANY
		'lS:          LS
		'cM:          BIOS
		'iD:          BASEBORD
		'ff:          FUNCTIONNUMBER (Password)
		'cS:          CheckSumSeed
		
		Dim fL As String
		fL = Replace(e, "-", "")
		
		'Validar Largo
		If Len(fL) <> 20 Then
			ParseKey20 = -1
			Exit Function
		End If
		
		'Check Checksum
		fL = SubstituteLetters(False, fL, cS)
		If Not HasOnlyUpperLetters(fL) Then
			ParseKey20 = -2
			Exit Function
		End If
		
		'Descripción
		fL = EncodeWithKey(False, u, "", fL, ff)
		
		'Validar Codificación
		If Not ApplyChecksum(False, fL) Then
			ParseKey20 = -3
			Exit Function
		End If
		
		'Retorna datos
		fL = Left(fL, Len(fL) - 3)
		
		lS = Mid(fL, 1, 10)
		cM = Asc(Mid(fL, 11, 1)) - 65
		iD = Asc(Mid(fL, 12, 1)) - 64
		sU = Mid(fL, 13, 3)
		
		ParseKey20 = 0
		Exit Function
	End Function
	
	'SERIAL NUMBER GENERATOR *********************************************************
	'=========================================================================
	'CheckSum basado constante
	Public Function ComposeKeyWithSuffix(ByVal e As String, ByVal u As String, ByVal lS As String, ByVal iD As Short, ByVal sU As String, ByVal ff As Double, ByVal cS As String) As String
		'e:           COMPANY
		'u:           USER
		'lS:          LS
		'iD:          BASEBORD
		'ff:          FUNCTIONNUMBER (Password)
		'cS:          CheckSumSeed
		
		Dim fL As String = ""
		Dim CS_Add As Double = 0
		Dim fL_E As String
		Dim fL_C As String = ""
		
		
		fL = fL & lS
		fL = fL & Chr(iD + 64)
		fL = fL & Right("AAA" & sU, 3)
		
		'Calc. CheckSum
		Call ApplyChecksum(True, fL)
		
		'Encription
		fL = EncodeWithKey(True, e, u, fL, ff)
		
		'Char Checksum
		fL = SubstituteLetters(True, fL, cS)
		
		ComposeKeyWithSuffix = fL
		
	End Function
	
	Public Function ParseKey19(ByVal e As String, ByVal u As String, ByRef lS As String, ByRef iD As Short, ByRef sU As String, ByVal ff As Double, ByVal cS As String) As Short
		'e:           SERIAL
		'u:           COMPANY
		'lS:          LS
		'iD:          BASEBORD
		'ff:          FUNCTIONNUMBER (Password)
		'cS:          CheckSumSeed
		
		Dim fL As String
		Dim CS_Add As Double = 0
		Dim fL_C As String = ""
		
		fL = Replace(e, "-", "")
		
		'Validar Largo
		If Len(fL) <> 19 Then
			ParseKey19 = -1
			Exit Function
		End If
		
		'Check Checksum
		fL = SubstituteLetters(False, fL, cS)
		If Not HasOnlyUpperLetters(fL) Then
			ParseKey19 = -2
			Exit Function
		End If
		
		'Descripción
		fL = EncodeWithKey(False, u, Left(fL, 2), fL, ff)
		
		'Validar Codificación
		If Not ApplyChecksum(False, fL) Then
			ParseKey19 = -3
			Exit Function
		End If
		
		'Retorna datos
		fL = Left(fL, Len(fL) - 3)
		
		lS = Mid(fL, 1, 10)
		iD = Asc(Mid(fL, 11, 1)) - 64
		sU = Mid(fL, 12, 3)
		
		ParseKey19 = 0
	End Function
	
	'Serial maximo 30 u 33 caracteres + 1 ó 2
	Public Function ComposeTailKey(ByVal e As String, ByVal u As String, ByVal ff As Double, ByVal iD As Short, ByVal cS As String, ByVal sU As String) As String
		'e:           COMPANY
		'u:           USER
		'ff:          FUNCTIONNUMBER (Password)
		'iD:          BASEBORD
		'cS:          CheckSumSeed
		'sU:          X (X>=1) Letras Aleatorias para futuro uso
		
		Dim fL As String
		fL = ""
		
		fL = fL & Chr(iD + 64)
		fL = fL & Right("AAAAAAAAAAAAAAAAAAAAA" & sU, 20)
		
		'Calc. CheckSum
		Call ApplyChecksum(True, fL)
		
		'Encription
		fL = EncodeWithKey(True, e, u, fL, ff)
		
		'Char Checksum
		fL = SubstituteLetters(True, fL, cS)
		
		ComposeTailKey = fL
		
	End Function
	
	Public Function ParseKey26(ByVal e As String, ByVal u As String, ByRef iD As Short, ByRef sU As String, ByVal ff As Double, ByVal cS As String) As Short
		'e:           SERIAL
		'u:           COMPANY
		'ff:          FUNCTIONNUMBER (Password)
		'iD:          BASEBORD
		'sU:          X (X>=1) Letras Aleatorias para futuro uso
		'cS:          CheckSumSeed
		
		Dim fL As String
		fL = Replace(e, "-", "")
		
		'Validar Largo
		If Len(fL) <> 26 Then
			ParseKey26 = -1
			Exit Function
		End If
		
		'Check Checksum
		fL = SubstituteLetters(False, fL, cS)
		If Not HasOnlyUpperLetters(fL) Then
			ParseKey26 = -2
			Exit Function
		End If
		
		'Descripción
		fL = EncodeWithKey(False, u, "", fL, ff)
		
		'Validar Codificación
		If Not ApplyChecksum(False, fL) Then
			ParseKey26 = -3
			Exit Function
		End If
		
		'Retorna datos
		fL = Left(fL, Len(fL) - 3)
		
		iD = Asc(Mid(fL, 1, 1)) - 64
		sU = Mid(fL, 2, 20)
		
		ParseKey26 = 0
		
	End Function
	
	Public Function ComposeKey27(ByVal e As String, ByVal u As String, ByVal iD As Short, ByVal sU As String, ByVal ff As Double, ByVal cS As String) As String
		'e:           COMPANY
		'u:           USER
		'ff:          FUNCTIONNUMBER (Password)
		'iD:          BASEBORD
		'sU:          X (X>=1) Letras Aleatorias para futuro uso
		'cS:          CheckSumSeed
		
		Dim fL As String = ""
		Dim CS_Add As Double = 0
		Dim fL_E As String
		Dim fL_C As String = ""
		
		fL = fL & "A"
		fL = fL & Right("AAAAAAAAAAAAAAAAAAAA" & sU, 20)
		fL = fL & Chr(iD + 64)
		
		'Calc. CheckSum
		Call ApplyChecksum(True, fL)
		
		'Encription
		fL = EncodeWithKey(True, e & "A", u, fL, ff)
		
		'Char Checksum
		fL = SubstituteLetters(True, fL, cS)
		
		ComposeKey27 = fL
		
	End Function
	
	Public Function ParseKey27(ByVal e As String, ByVal u As String, ByRef iD As Short, ByRef sU As String, ByVal ff As Double, ByVal cS As String) As Short
		'e:           SERIAL
		'u:           COMPANY
		'ff:          FUNCTIONNUMBER (Password)
		'iD:          BASEBORD
		'sU:          X (X>=1) Letras Aleatorias para futuro uso
		'cS:          CheckSumSeed
		
		Dim fL As String = ""
		Dim CS_Add As Double = 0
		Dim fL_E As String
		Dim fL_C As String = ""
		Dim sBH As String = ""
		
		fL = Replace(e, "-", "")
		
		'Validar Largo
		If Len(fL) <> 27 Then
			ParseKey27 = -1
			Exit Function
		End If
		
		'Check Checksum
		fL = SubstituteLetters(False, fL, cS)
		If Not HasOnlyUpperLetters(fL) Then
			ParseKey27 = -2
			Exit Function
		End If
		
		'Descripción
		fL = EncodeWithKey(False, u & "A", Left(fL, 2), fL, ff)
		
		'Validar Codificación
		If Not ApplyChecksum(False, fL) Then
			ParseKey27 = -3
			Exit Function
		End If
		
		'Retorna datos
		fL = Left(fL, Len(fL) - 3)
		
		sBH = Mid(fL, 1, 1)
		sU = Mid(fL, 2, 20)
		iD = Asc(Mid(fL, 22, 1)) - 64
		
		ParseKey27 = 0
		
	End Function
	
	'SERIAL NUMBER GENERATOR
	
	Public Function ComposeFixedWidthKey(ByVal e As String, ByVal u As String, ByVal ff As Double, ByVal iD As Short, ByVal cS As String, ByVal sC As String, ByVal cDL As Integer, ByRef err As Integer) As String
		Dim fL As String
		'e:           COMPANY
		'u:           USER
		'ff:          FUNCTIONNUMBER (Password)
		'iD:          BASEBORD
		'cS:          CheckSumSeed
		'sC:          SERIAL CODE
		'cDL:         CODE LENGTH
		'err:         ERROR RESPONSE
		
		'Verificar Largo
		If cDL < 1 Or cDL > 30 Then
			err = -1
			ComposeFixedWidthKey = ""
			Exit Function
		Else
			If Len(sC) > cDL Then
				err = -2
				ComposeFixedWidthKey = ""
				Exit Function
			End If
		End If
		err = 0
		
		fL = ""
		fL = fL & Chr(iD + 64)
		fL = fL & sC.PadRight(cDL, "A"c)
		
		'Calc. CheckSum
		Call ApplyChecksum(True, fL)
		
		'Encription
		fL = EncodeWithKey(True, e, u, fL, ff)
		
		'Char Checksum
		fL = SubstituteLetters(True, fL, cS)
		ComposeFixedWidthKey = fL
		
	End Function
	
	Public Function ParseFixedWidthKey(ByVal e As String, ByVal u As String, ByRef iD As Short, ByRef sU As String, ByVal cDL As Integer, ByVal ff As Double, ByVal cS As String) As Short
		'e:           SERIAL
		'u:           COMPANY
		'ff:          FUNCTIONNUMBER (Password)
		'iD:          BASEBORD
		'cDL:         SERIAL CODE LENGTH
		'cS:          CheckSumSeed
		'sU:          X (X>=1) Letras Aleatorias para futuro uso;
		
		Dim fL As String
		
		fL = Replace(e, "-", "")
		'Validar Largo
		If Len(fL) <> cDL + 6 Then
			ParseFixedWidthKey = -1
			Exit Function
		End If
		
		'Check Checksum
		fL = SubstituteLetters(False, fL, cS)
		If Not HasOnlyUpperLetters(fL) Then
			ParseFixedWidthKey = -2
			Exit Function
		End If
		
		If cDL < 1 Or cDL > 30 Then
			ParseFixedWidthKey = -4
			Exit Function
		End If
		
		'Descripción
		fL = EncodeWithKey(False, u, "", fL, ff)
		
		'Validar Codificación
		If Not ApplyChecksum(False, fL) Then
			ParseFixedWidthKey = -3
			Exit Function
		End If
		
		'Retorna datos
		fL = Left(fL, Len(fL) - 3)
		
		iD = Asc(Mid(fL, 1, 1)) - 64
		sU = Mid(fL, 2, cDL)
		
		ParseFixedWidthKey = 0
		
	End Function
	
	Public Function ComposeSegmentKey(ByVal e As String, ByVal u As String, ByVal iD As Short, ByVal sC As String, ByVal cDL As Integer, ByVal ff As Double, ByVal cS As String, ByRef err As Integer) As String
		'e:           COMPANY
		'u:           USER
		'ff:          FUNCTIONNUMBER (Password)
		'iD:          BASEBORD
		'sC:          SERIAL CODE
		'cDL:         CODE LENGTH
		'err:         error response number
		'cS:          CheckSumSeed
		
		Dim CS_Add As Double = 0
		Dim fL_C As String = ""
		Dim fL As String = ""
		
		If cDL < 1 Or cDL > 30 Then
			ComposeSegmentKey = ""
			err = -1
			Exit Function
		End If
		If Len(sC) > cDL Then
			ComposeSegmentKey = ""
			err = -2
			Exit Function
		End If
		err = 0
		
		fL = fL & "A"
		fL = fL & sC.PadRight(cDL, "A"c)
		fL = fL & Chr(iD + 64)
		
		'Calc. CheckSum
		Call ApplyChecksum(True, fL)
		
		'Encription
		fL = EncodeWithKey(True, e & "A", u, fL, ff)
		
		'Char Checksum
		fL = SubstituteLetters(True, fL, cS)
		
		ComposeSegmentKey = fL
		
	End Function
	
	Public Function ParseSegmentedKey(ByVal e As String, ByVal u As String, ByRef iD As Short, ByRef sU As String, ByVal cDL As Integer, ByVal ff As Double, ByVal cS As String) As Short

		'e:           SERIAL
		'u:           COMPANY
		'ff:          FUNCTIONNUMBER (Password)
		'iD:          BASEBORD
		'cS:          CheckSumSeed
		'cDL:         SERIAL CODE LENGTH
		'sU:          X (X>=1) Letras Aleatorias para futuro uso;
		
		Dim fL As String = ""
		Dim CS_Add As Double = 0
		Dim fL_E As String
		Dim fL_C As String = ""
		Dim sBH As String = ""
		
		fL = Replace(e, "-", "")
		
		'Validar Largo
		If Len(fL) <> 7 + cDL Then
			ParseSegmentedKey = -1
			Exit Function
		End If
		
		'Check Checksum
		fL = SubstituteLetters(False, fL, cS)
		If Not HasOnlyUpperLetters(fL) Then
			ParseSegmentedKey = -2
			Exit Function
		End If
		
		If cDL < 1 Or cDL > 30 Then
			ParseSegmentedKey = -5
			Exit Function
		End If
		
		'Descripción
		fL = EncodeWithKey(False, u & "A", Left(fL, 2), fL, ff)
		
		'Validar Codificación
		If Not ApplyChecksum(False, fL) Then
			ParseSegmentedKey = -3
			Exit Function
		End If
		
		'Retorna datos
		fL = Left(fL, Len(fL) - 3)
		
		sBH = Mid(fL, 1, 1)
		
		sU = Mid(fL, 2, cDL)
		iD = Asc(Mid(fL, 2 + cDL, 1)) - 64
		
		ParseSegmentedKey = 0
		
	End Function
	
	''*************************************************
	''* FUNCIONES DE ENCRIPCION - DECRIPCION y CHECKSUM
	''*************************************************
	Public Function RandomLetters() As String
		
		Dim V As Integer
		Dim i As Integer
		Dim Rt As String = ""
		
		For i = 1 To 2
			Do 
				V = Int(Val(Right(Trim(Str(Rnd())), 2)) / 4)
			Loop While Not (V >= 1 And V <= 26)
			Rt = Rt & Chr(64 + Int(V))
		Next 
		RandomLetters = Rt
		
	End Function
	
	Public Function NextRandomValue() As Integer
		
		Dim WA As Double
		'Busqueda de master seed
		Dim WC As Double
		Dim rD As Double
		rD = 16777216 '2^24
		
		WA = HardwareLicense.LicenseHelper.DefaultRadix * 214013 + 2531011
		WA = WA / rD
		WC = (WA - Int(WA)) * rD
		HardwareLicense.LicenseHelper.DefaultRadix = Val(Replace(Str(WC), ".", ""))
		
		If InStr(1, Str(WC), "E") <> 0 Then
			MsgBox("Random sequence Error (1)", MsgBoxStyle.Critical, HardwareLicense.LicenseHelper.MessageCaption)
		End If
		
		NextRandomValue = Val(Right(Trim(Str(WC)), 2))
		
	End Function
	
	Public Function EncodeWithKey(ByRef encode As Boolean, ByVal TestKey As String, ByVal sBH As String, ByVal csD As String, Optional ByRef ff As Double = 0) As String
		'Encripta/Decripta TestKey + csD
		'                   TestKey + sBH = Random Value
		'sBH + csD:         Key word + SERIAL
		'ff:                Password number
		'Returned:          SERIAL
		
		Dim LisOnS As Integer
		Dim FrcAndFS As String
		Dim SerialNumberSeed As Integer
		Dim Rt As String = ""
		Dim nV() As Integer = Nothing
		
		'masterSeed
		SerialNumberSeed = ComputeWeightedSum(TestKey)
		
		If ff = 0 Then
			FrcAndFS = "123456789012345678901234"
		Else
			FrcAndFS = GenerateSeedString(ff)
		End If
		
		If Not encode Then
			'Decodificación
			sBH = Left(csD, 2)
			csD = Mid(csD, 3)
		End If
		
		HardwareLicense.LicenseHelper.DefaultRadix = Asc(Mid(sBH, 1, 1)) * 255 + Asc(Mid(sBH, 2, 1)) + SerialNumberSeed
		
		'Sólo se puede pasar caracteres de A-Z
		Call ToLetterCodes(csD, nV)
		
		If encode Then
			For LisOnS = 1 To UBound(nV)
				nV(LisOnS) = nV(LisOnS) + NextRandomValue + KeyCharCode(TestKey, LisOnS) + KeyCharCode(FrcAndFS, LisOnS)
				Do While nV(LisOnS) > 26
					nV(LisOnS) = nV(LisOnS) - 26
				Loop 
			Next 
		Else
			For LisOnS = 1 To UBound(nV)
				nV(LisOnS) = nV(LisOnS) - NextRandomValue - KeyCharCode(TestKey, LisOnS) - KeyCharCode(FrcAndFS, LisOnS)
				Do While nV(LisOnS) <= 0
					nV(LisOnS) = nV(LisOnS) + 26
				Loop 
			Next 
		End If
		
		Call FromLetterCodes(csD, nV)
		
		If encode Then
			Rt = sBH & csD
		Else
			Rt = csD
		End If
		
		EncodeWithKey = Rt
		
	End Function
	
	Public Sub ToLetterCodes(ByRef s As String, ByRef V() As Integer)
		Dim i As Integer
		
		ReDim V(Len(s))
		For i = 1 To Len(s)
			V(i) = Asc(Mid(s, i, 1)) - 64
		Next 
	End Sub
	
	Public Sub FromLetterCodes(ByRef s As String, ByRef V() As Integer)
		Dim i As Integer
		Dim Largo As Integer = 0
		
		s = ""
		For i = 1 To UBound(V)
			s = s & Chr(V(i) + 64)
		Next 
	End Sub
	
	Public Function ApplyChecksum(ByRef encode As Boolean, ByRef text As String) As Boolean
		'Calcula y Agrega vs Valida CheckSum
		
		Dim i As Integer
		Dim StrON As Boolean = False
		Dim CheckSumAdd As Double
		
		If Not encode AndAlso Len(text) <= 3 Then
			'str too short.
			ApplyChecksum = False
		Else
			'CheckSum Addition
			For i = 1 To Len(text) - IIf(encode, 0, 3)
				CheckSumAdd = CheckSumAdd + (Asc(Mid(text, i, 1)) - 64) * i
			Next 
			
			If encode Then
				'Important to have only letters
				text = text & ZalviRo.Main.NumToAbc(CheckSumAdd, 3)
			Else
				If CheckSumAdd = ZalviRo.Main.AbcToNum(Right(text, 3)) Then
					ApplyChecksum = True
				Else
					ApplyChecksum = False
				End If
			End If
		End If
		
	End Function
	
	Public Function HasOnlyUpperLetters(ByRef text As String) As Boolean
		'Valida String
		'Only letters A..Z and "-"
		
		Dim i As Short
		
		For i = 1 To Len(text)
			If Not Mid(text, i, 1) = "-" Then
				If Not (Asc(Mid(text, i, 1)) >= 65 And Asc(Mid(text, i, 1)) <= 90) Then
					HasOnlyUpperLetters = False
					Exit Function
				End If
			End If
		Next i
		
		HasOnlyUpperLetters = True
		
	End Function
	
	Public Function GenerateSeedString(Optional ByRef ctr As Double = 0) As String
		'Returns a 24 digits password
		
		Dim LisOnS As Integer
		Dim FrcAndS As String
		
		' random password = based on the current date and time
		If ctr = 0 Then
			HardwareLicense.LicenseHelper.DefaultRadix = (Year(Today) * 365 + Month(Today) * 30 + Day(Today) * 24 * 60 * 60 + DateAndTime.Timer * 100)
		Else
			HardwareLicense.LicenseHelper.DefaultRadix = ctr
		End If
		
Re_Do: 
		LisOnS = NextRandomValue
		Do While LisOnS > 16
			LisOnS = LisOnS - 16
		Loop 
		If LisOnS >= 1 And LisOnS <= 16 Then
			If LisOnS >= 1 And LisOnS <= 9 Then
				FrcAndS = Trim(Str(LisOnS))
			ElseIf LisOnS = 10 Then 
				FrcAndS = "0"
			Else
				FrcAndS = Chr(65 + LisOnS - 11)
			End If
			If Right(GenerateSeedString, 1) <> FrcAndS And CountOccurrences(GenerateSeedString, FrcAndS) <= 2 Then
				GenerateSeedString = GenerateSeedString & FrcAndS
			End If
		End If
		If Len(GenerateSeedString) <> 24 Then GoTo Re_Do
		
	End Function
	
	Public Function CountOccurrences(ByVal e As String, ByVal sP As String) As Short
		
		Dim i, LenT, szs As Short
		
		LenT = Len(sP)
		For i = 1 To Len(e)
			If Mid(e, i, LenT) = sP Then
				szs = szs + 1
			End If
		Next i
		
		CountOccurrences = szs
		
	End Function
	
	Private Function KeyCharCode(ByVal pD As String, ByVal i As Integer) As Integer
		
		Dim Indc As Integer
		Dim sr As Integer
		
		Indc = i
		sr = 0
		If Len(pD) > 5 Then
			Do While Len(pD) < Indc
				Indc = Indc - Len(pD)
			Loop 
			sr = Asc(Mid(pD, Indc, 1))
		End If
		
		KeyCharCode = sr
		
	End Function
	
	Public Function ComputeWeightedSum(ByVal text As String) As Integer
		
		Dim i As Short
		Dim CkSumCodig As Integer
		
		For i = 1 To Len(text)
			CkSumCodig = CkSumCodig + Asc(Mid(text, i, 1)) * i
		Next i
		
		ComputeWeightedSum = CkSumCodig
		
	End Function
	
	Public Function DeriveTwoLetterCode(ByVal pD As String) As String
		'Produce SBH Y cSL
		'Requires:       pD.
		'Ensures:        Retorna un string de LONG = 2, con
		'                Caracteres = LETRAS (A..Z)
		
		Dim bD As String
		Dim Rev As Integer
		
		HardwareLicense.LicenseHelper.DefaultRadix = ComputeWeightedSum(pD)
		
		bD = ""
		Do While Len(bD) <> 2
			Rev = NextRandomValue
			Do While Rev > 26
				Rev = Rev - 26
			Loop 
			If Rev >= 1 And Rev <= 26 Then
				bD = bD & Chr(Rev + 64)
			End If
		Loop 
		
		DeriveTwoLetterCode = bD
		
	End Function
	
	Public Function ValidateCharacters(ByVal pD As String) As Short
		
		Dim i As Short
		Dim ErrorID As Short
		
		ErrorID = 0
		For i = 1 To Len(pD)
			If (Asc(Mid(pD, i, 1)) >= 65 And Asc(Mid(pD, i, 1)) <= 90) Or (Asc(Mid(pD, i, 1)) >= 48 And Asc(Mid(pD, i, 1)) <= 57) Then
				If InStr(1, Mid(pD, i + 1), Mid(pD, i, 1)) > 0 Then
					ErrorID = -2
					Exit For
				End If
			Else
				ErrorID = -1
				Exit For
			End If
		Next i
		
		If pD = "" Then ErrorID = -3
		ValidateCharacters = ErrorID
		
	End Function
	
	Public Function SubstituteLetters(ByVal encode As Boolean, ByRef pD As String, ByRef bD As String) As String
		
		'Requires:       bD and pD String, only contains A..Z char.
		'encode:         codifies if true and decodes if false
		
		Dim bMV As String
		Dim i As Short
		Dim Pos As Short
		
		Dim Retu As String
		
		bMV = ""
		For i = Asc("A") To Asc("Z")
			bMV = bMV & Chr(i)
		Next 
		
		Retu = ""
		If encode Then
			For i = 1 To Len(pD)
				Pos = InStr(1, bMV, Mid(pD, i, 1))
				If Pos > 0 Then
					Retu = Retu & Mid(bD, Pos, 1)
				Else
					Retu = Retu & Mid(pD, i, 1)
				End If
			Next 
		Else
			For i = 1 To Len(pD)
				Pos = InStr(1, bD, Mid(pD, i, 1))
				If Pos > 0 Then
					Retu = Retu & Mid(bMV, Pos, 1)
				Else
					Retu = Retu & Mid(pD, i, 1)
				End If
			Next 
		End If
		
		SubstituteLetters = Retu
	End Function
	
	Public Function ScrambleString(ByVal encode As Boolean, ByVal pD As String, Optional ByRef sBH As String = "") As String
		'Encripta/Decripta pD
		'         pD + sBH = Random Value
		'sBH:               Key word when encoding
		'Retorna:           SERIAL
		
		Dim position As Short
		Dim i As Short
		Dim scrambled As String
		Dim KeyLetters As String
		Dim positions As New Collection
		
		scrambled = pD
		If scrambled = "" Then
			ScrambleString = ""
			Exit Function
		End If
		
		If encode Then
			If sBH = "" Then
				KeyLetters = RandomLetters
			Else
				KeyLetters = sBH
			End If
		Else
			KeyLetters = Left(scrambled, 2)
			scrambled = Mid(scrambled, 3)
		End If
		
		Dim textLength As Short = Len(scrambled)
		HardwareLicense.LicenseHelper.DefaultRadix = Asc(Mid(KeyLetters, 1, 1)) * 255 + Asc(Mid(KeyLetters, 2, 1))
		
		i = 0
		Do While 100 >= i
			position = NextRandomValue
			Do While position > textLength
				position = position - textLength
			Loop 
			If position = 0 Then position = 1
			i = i + 1
			positions.Add(position)
		Loop
		
		
		Dim firstPosition As Short
		Dim secondPosition As Short
		If encode Then
			For i = 1 To 50
				firstPosition = positions.Item(i)
				secondPosition = positions.Item(i + 50)
				scrambled = SwapCharacters(scrambled, firstPosition, secondPosition)
			Next i
			scrambled = KeyLetters & scrambled
		Else
			For i = 50 To 1 Step -1
				secondPosition = positions.Item(i)
				firstPosition = positions.Item(i + 50)
				scrambled = SwapCharacters(scrambled, secondPosition, firstPosition)
			Next i
		End If
		
		ScrambleString = scrambled
	End Function
	
	Public Function SwapCharacters(ByRef text As String, ByRef first As Short, ByRef second As Short) As String
		'Swap
		Dim firstChar As String
		Dim secondChar As String
		Dim swapped As String
		
		If first = second Then
			SwapCharacters = text
			Exit Function
		Else
			firstChar = Mid(text, first, 1)
			secondChar = Mid(text, second, 1)
			swapped = Left(text, first - 1) & secondChar & Mid(text, first + 1)
			swapped = Left(swapped, second - 1) & firstChar & Mid(swapped, second + 1)
			SwapCharacters = swapped
		End If
	End Function
	
	''*************************************************
	''* FIRMAS VALIDACION GATEWAY
	''*************************************************
	
	Public Sub SyncSeedState()
		
		Dim Orig_Num_Rnd_Gen As String
		Dim Envi_Num_Rnd_Gen As String
		
		Orig_Num_Rnd_Gen = HardwareLicense.LicenseHelper.AccessAppSetting("G", "MIDSD", "")
		Envi_Num_Rnd_Gen = RandomLetters
		If Orig_Num_Rnd_Gen = Envi_Num_Rnd_Gen Then
			Envi_Num_Rnd_Gen = RandomLetters
			If Orig_Num_Rnd_Gen = Envi_Num_Rnd_Gen Then
				Envi_Num_Rnd_Gen = RandomLetters
			End If
		End If
		
		HardwareLicense.LicenseHelper.AccessAppSetting("S", "MIDSD", Envi_Num_Rnd_Gen)
	End Sub
	
	Public Function AccessLicenseFile1(ByVal isRead As Boolean, ByVal key As String, ByVal folder As String) As String
		'Input: isRead as boolean (True-Read, False-Write)
		'           'True: Read=Lecture, False: Write=Ecriture
		'       key as string (String que contiene la KEY(X) del archivo)
		'       folder as string (Ruta donde el archivo se encuentra)
		'Function:  Escribir y leer un archivo codificado con SERIAL.SERIAL
		'           Hasta 2 licencias.
		
		On Error GoTo Error1
		
		Dim fileNumber As Short
		Dim folderPath As String
		
		If Right(folder, 1) = "\" Then
			folderPath = Left(folder, Len(folder) - 1)
		Else
			folderPath = folder
		End If
		
		fileNumber = FreeFile()
		If isRead Then
			'Leer Archivo
			If Len(Dir(folderPath & "\RCKLIC1.DLL", FileAttribute.Normal)) <> 0 Then
				FileOpen(fileNumber, folderPath & "\RCKLIC1.DLL", OpenMode.Input)
				Input(fileNumber, key)
				FileClose(fileNumber)
				key = ConvertLicenseData1(key, False)
				If Len(key) <> 19 Then
					Call SetAttr(folderPath & "\RCKLIC1.DLL", FileAttribute.Normal)
					Call Kill(folderPath & "\RCKLIC1.DLL")
					key = ""
				End If
			End If
		Else
			'Escribir archivo
			Dim encoded As String
			encoded = ConvertLicenseData1(key, True)
			FileOpen(fileNumber, folderPath & "\RCKLIC1.DLL", OpenMode.Output)
			WriteLine(fileNumber, encoded)
			FileClose(fileNumber)
		End If
		
Error1: 
		Return key
		
	End Function
	
	Public Function ConvertLicenseData1(ByVal key As String, ByVal encode As Boolean) As String
		'Input: Key as string (String que contiene la KEY(X) del archivo)
		'       encode as boolean (True-Coding, False-Decoding)
		'           'True: Coding, False: Decoding
		
		On Error GoTo Error1
		
		Dim keyLetters As String
		Dim record As String
		Dim seconds As Double
		
		If encode Then
			keyLetters = RandomLetters
			seconds = Second(TimeOfDay)
			record = Replace(key, "-", "") & GenerateSeedString(seconds)
			ConvertLicenseData1 = ScrambleString(True, record, keyLetters)
		Else
			If Len(key) <> 42 Then
				ConvertLicenseData1 = ""
				Exit Function
			End If
			record = ScrambleString(False, key)
			record = Mid(record, 1, 16)
			ConvertLicenseData1 = ZalviRo.Main.PastDasIntoString(record, "4444", "-")
		End If
		Exit Function
		
Error1: 
		ConvertLicenseData1 = ""
	End Function
	
	Public Function AccessLicenseFile2(ByVal isRead As Boolean, ByVal key As String, ByVal folder As String) As String
		'Input: isRead as boolean (True-Read, False-Write)
		'           'True: Read=Lecture, False: Write=Ecriture
		'       key as string (String que contiene la KEY(X) del archivo)
		'       folder as string (Ruta donde el archivo se encuentra)
		'Function:  Escribir y leer un archivo codificado con SERIAL.SERIAL
		'           Hasta 2 licencias.
		
		On Error GoTo Error1
		
		Dim fileNumber As Short
		Dim folderPath As String
		
		If Right(folder, 1) = "\" Then
			folderPath = Left(folder, Len(folder) - 1)
		Else
			folderPath = folder
		End If
		
		fileNumber = FreeFile()
		If isRead Then
			'Leer Archivo
			If Len(Dir(folderPath & "\RCKLIC2.DLL", FileAttribute.Normal)) <> 0 Then
				FileOpen(fileNumber, folderPath & "\RCKLIC2.DLL", OpenMode.Input)
				Input(fileNumber, key)
				FileClose(fileNumber)
				key = ConvertLicenseData2(key, False)
				If Len(key) <> 22 Then
					Call SetAttr(folderPath & "\RCKLIC2.DLL", FileAttribute.Normal)
					Call Kill(folderPath & "\RCKLIC2.DLL")
					key = ""
				End If
			End If
		Else
			'Escribir archivo
			Dim encoded As String
			encoded = ConvertLicenseData2(key, True)
			FileOpen(fileNumber, folderPath & "\RCKLIC2.DLL", OpenMode.Output)
			WriteLine(fileNumber, encoded)
			FileClose(fileNumber)
		End If
		
Error1: 
		Return key
		
	End Function
	
	Public Function ConvertLicenseData2(ByVal key As String, ByVal encode As Boolean) As String
		'Input: Key as string (String que contiene la KEY(X) del archivo)
		'       encode as boolean (True-Coding, False-Decoding)
		'           'True: Coding, False: Decoding
		
		On Error GoTo Error1
		
		Dim keyLetters As String
		Dim record As String
		Dim seconds As Double
		
		If encode Then
			keyLetters = RandomLetters
			seconds = Second(TimeOfDay)
			record = Replace(key, "-", "") & GenerateSeedString(seconds)
			ConvertLicenseData2 = ScrambleString(True, record, keyLetters)
		Else
			If Len(key) <> 45 Then
				ConvertLicenseData2 = ""
				Exit Function
			End If
			record = ScrambleString(False, key)
			record = Mid(record, 1, 19)
			ConvertLicenseData2 = ZalviRo.Main.PastDasIntoString(record, "4555", "-")
		End If
		Exit Function
		
Error1: 
		ConvertLicenseData2 = ""
	End Function
	
	Public Function AccessLicenseFile(ByVal isRead As Boolean, ByVal key As String, ByVal folder As String, ByRef version As Short, ByRef width As Short) As String
		'Input: 
		'   isRead as boolean (True-Read, False-Write)
		'   'True: Read=Lecture, False: Write=Ecriture
		'   key as string (String que contiene la KEY(X) del archivo)
		'   folder as string (Ruta donde el archivo se encuentra)
		'   version,width As short (Para el FileNumber y su PADDING)
		
		Dim folderPath As String
		Dim fileNumber As Short
		Dim fileName As String = "RCKLIC" & Trim(Str(version)) & ".DLL"
		On Error GoTo Error1
		
		If Right(folder, 1) = "\" Then
			folderPath = Left(folder, Len(folder) - 1)
		Else
			folderPath = folder
		End If
		
		fileNumber = FreeFile()
		If isRead Then
			'Leer Archivo
			If Len(Dir(folderPath & "\" & fileName, FileAttribute.Normal)) <> 0 Then
				FileOpen(fileNumber, folderPath & "\" & fileName, OpenMode.Input)
				Input(fileNumber, key)
				FileClose(fileNumber)
				key = ConvertLicenseData(key, width, False)
				If Len(key) <> width Then
					SetAttr(folderPath & "\" & fileName, FileAttribute.Normal)
					Kill(folderPath & "\" & fileName)
					key = ""
				End If
			End If
		Else
			'Escribir archivo
			Dim encoded As String
			encoded = ConvertLicenseData(key, width, True)
			FileOpen(fileNumber, folderPath & "\" & fileName, OpenMode.Output)
			WriteLine(fileNumber, encoded)
			FileClose(fileNumber)
		End If
		
Error1: 
		Return key
		
	End Function
	
	Private Function ConvertLicenseData(ByVal key As String, ByRef width As Short, ByVal encode As Boolean) As String
		
		Dim keyLetters As String
		Dim record As String
		Dim seconds As Double
		'encode: True-Coding, False: Decoding
		On Error GoTo Error1
		
		If encode Then
			keyLetters = RandomLetters
			seconds = Second(TimeOfDay)
			record = Replace(key, "-", "*") & GenerateSeedString(seconds)
			ConvertLicenseData = ScrambleString(True, record, keyLetters)
		Else
			If Len(key) <> 2 + width + 24 Then
				ConvertLicenseData = ""
				Exit Function
			End If
			record = ScrambleString(False, key)
			record = Mid(record, 1, width)
			ConvertLicenseData = Replace(record, "*", "-")
		End If
		Exit Function
		
Error1: 
		ConvertLicenseData = ""
	End Function
	
End Module
End Namespace
