' Validates one fixed-column description header record. Each field is cut out with 1-based Mid at
' a fixed position, and for each rule it breaks the routine writes an error or warning line to
' open file number F2, most of them followed by a call to PrntSSNErr or PrntSSNWarn. Several
' decoded values (MCode, RptType, strTextStat, blnT, dtMon) go back to the caller through ByRef
' parameters. State declared outside the routine is both read and updated: SSN, CCode, Scode,
' blnSSNused, the growing Pids and Desig arrays, blnInHse and dtFirstObs. Records must therefore
' arrive in file order for the duplicate checks to mean anything. Most later rules branch on the
' condition code read at the start.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modChkDFile
	
	''' <summary>
	''' Checks one header record DRec, writing every message to report file number F2. On return
	''' MCode holds the trimmed monument code, RptType the report type character and strTextStat the
	''' text status character. blnT says whether the special application field holds T or W. dtMon
	''' is the parsed setting date, or a fixed early default when that field is blank.
	''' </summary>
	Private Sub ChkDescHdr(ByRef DRec As String, ByRef strTextStat As String, ByRef MCode As String, ByRef RptType As String, ByRef blnT As Boolean, ByRef dtMon As Date, ByRef F2 As Short)
		
		' Read from the user's saved settings. When True, only the N/X/Y warning about using a
		' 9000 series SSN is skipped; the G/O/P/S warning still fires.
		Dim blnSuppress9000 As Boolean
		' Captured once so that the setting date check and the recovery date check both compare
		' against the same instant.
		Dim dtNow As Date
		Dim i, J As Short
		Dim strText As String
		Dim str2 As String
		Dim Str3, Str4 As String
		Dim strBadChar As String = ""
		Dim blnDblBlanks As Boolean
		Dim datR As Date
		Dim strSetDate As String = ""
		Dim CalStat As String = ""
		Dim FPRCode As String = ""
		Dim Pid As String = ""
		Dim FPRunit As String
		
		' GetSetting returns the stored text or the default "False", and CBool turns either form
		' into the flag.
		blnSuppress9000 = CBool(GetSetting(My.Application.Info.Title, "Settings", "Suppress9000Check", CStr(False)))
		dtNow = Now
		' CCode and Scode are assigned here but not declared in this routine, so their values stay
		' visible to other code after the call. Positions are 1-based: Mid(DRec, 237, 2) takes
		' characters 237 and 238.
		CCode = Mid(DRec, 12, 1)
		MCode = Trim(Mid(DRec, 237, 2))
		Scode = Trim(Mid(DRec, 239, 2))
		FPRCode = Trim(Mid(DRec, 275, 1))
		Pid = Trim(Mid(DRec, 6, 6))
		' Used later only to excuse B stability for C-group setting codes when its value is MI.
		CalStat = Trim(Mid(DRec, 206, 2))

		'To prevent duplicate numbers included in description header (HDR) record
		If blnSSNused(SSN) Then
			' SSN is not parsed from DRec here; it comes from shared state. The first record with
			' a given SSN marks its slot in blnSSNused, and any later record with the same SSN
			' reaches this branch.
			PrintLine(F2, "--(ERROR) Duplicate SSN.")
			PrntSSNErr(F2)
		Else
			blnSSNused(SSN) = True
		End If

		' Runs after the SSN bookkeeping and does not stop the checks that follow. On a short
		' record, Mid returns shorter or empty strings for positions past the end, so later fields
		' simply read as blank.
		If Len(DRec) <> 585 Then
			Print(F2, "--(ERROR) Invalid description header record length [")
			PrintLine(F2, Len(DRec).ToString("####") + "].")
			PrntSSNErr(F2)
		End If

		' Characters 2-5 hold the SSN text. The tests run in order (blank, then length, then
		' numeric), and only the first failing test reports. Example: "12A4" passes the length
		' test and fails IsNumeric.
		strText = Trim(Mid(DRec, 2, 4))
		If strText = vbNullString Then
			PrintLine(F2, "--(ERROR) SSN for [" + Trim(Mid(DRec, 13, 50)) + "] cannot be blank.")
			PrntSSNErr(F2)
		ElseIf Len(strText) < 4 Then 
			PrintLine(F2, "--(ERROR) SSN [" + strText + "] must have a length of 4.")
			PrntSSNErr(F2)
		ElseIf Not IsNumeric(strText) Then 
			PrintLine(F2, "--(ERROR) SSN [" + strText + "] must be a number from 0001 to 9999.")
			PrntSSNErr(F2)
		End If

		' Read here so the PID block can require a PID when the text status is I. The same column
		' is read again near the end.
		strTextStat = Mid(DRec, 580, 1)

		' First use of the condition code. Codes outside the listed set skip the PID format checks
		' here and are reported as invalid by the next Select Case on CCode.
		Select Case CCode
			Case " ", "G", "N", "O", "P", "X", "Y"

				'08/20/98  Allow A, B, C, D, E, F, H, I, J, K, L, M, Q, R, T, U, V & W for PIDs.
				'Remove A, D, Q, R, V & W.  Check for invalid
				'characters in the PID.  PID must be left justified.
				'Valid characters for the first two digits are A-Z.
				'Valid characters for the last four digits are A-Z & 0-9.
				'Remove check for A started PIDs

				If Pid = vbNullString Then
					' A blank PID is accepted unless the text status is I.
					If strTextStat = "I" Then 
						PrintLine(F2, "--(ERROR) PID required for marks in the NGS IDB.")
						PrntSSNErr(F2)
					End If
				Else
					' The PID was trimmed when read, so any value shorter than six characters
					' fails here. Only the first failing format test reports: for "AB12" the
					' length message appears and the character tests are skipped.
					If VB.Len(Pid) < 6 Then 
						PrintLine(F2, "--(ERROR) PID [" & Pid & "] must be 6 characters in length.")
						PrntSSNErr(F2)
					ElseIf Not IsAlpha(VB.Left(Pid, 2)) Then 
						PrintLine(F2, "--(ERROR) The first two characters of PID [" & Pid & "]")
						' TAB(11) starts the continuation line at column 11, just after the
						' 10-character "--(ERROR) " prefix, so the two lines align.
						PrintLine(F2, TAB(11), "must be in uppercase and alphabetic.")
						PrntSSNErr(F2)
					Else
						' Characters 3-6 of the PID go to IsAlphaNum. Together with the two
						' letters checked above, this covers the whole six-character field.
						If Not IsAlphaNum(VB.Mid(Pid, 3, 4)) Then 
							PrintLine(F2, "--(ERROR) The last four characters of PID [" & Pid & "]")
							PrintLine(F2, TAB(11), "must be in uppercase and alphanumeric.")
							PrntSSNErr(F2)
						End If
					End If
				End If
			' For condition S a PID is accepted only when blnInHse is set, and then the same three
			' format tests apply as in the group above.
			Case "S"
				If Pid <> vbNullString Then
					If blnInHse Then
						If VB.Len(Pid) < 6 Then 
							PrintLine(F2, "--(ERROR) PID [" & Pid & "] must be 6 characters in length.")
							PrntSSNErr(F2)
						Else
							If Not IsAlpha(VB.Left(Pid, 2)) Then 
								PrintLine(F2, "--(ERROR) The first two characters of PID [" & Pid & "]")
								PrintLine(F2, TAB(11), "must be in uppercase and alphabetic.")
								PrntSSNErr(F2)
							Else
								If Not IsAlphaNum(VB.Mid(Pid, 3, 4)) Then 
									PrintLine(F2, "--(ERROR) The last four characters of PID [" & Pid & "]")
									PrintLine(F2, TAB(11), "must be in uppercase and alphanumeric.")
									PrntSSNErr(F2)
								End If
							End If
						End If
					Else
						'combine and change 11/26/1997
						PrintLine(F2, "--(ERROR) PID [" & Pid & "] must be blank for condition code [S].")
						PrntSSNErr(F2)
					End If
				End If
		End Select
		'12/06/2000
		If Trim(Pid) <> vbNullString Then
			' Linear scan of every PID kept so far in the run. Exit For stops at the first match,
			' so one record yields at most one duplicate message.
			For J = LBound(Pids) To UBound(Pids)
				If Pid = Pids(J) Then
					'Only one duplicate error per file
					PrintLine(F2, "--(ERROR) Duplicate PID [" + Pid + "] found within the file.")
					PrntSSNErr(F2)
					Exit For
				End If
			Next J
			' The array grows by one slot for each non-blank PID, duplicates included. The new PID
			' takes the new upper bound, so later records find it.
			ReDim Preserve Pids(0 To UBound(Pids) + 1)
			Pids(UBound(Pids)) = Pid
		End If
		' Second pass over CCode for the SSN range. It rejects any code not listed in either
		' group, including a space, which the PID block above accepted.
		Select Case CCode
			Case "G", "O", "P", "S"
				' Not (SSN < 9000) is true for 9000 and above. For example, SSN 9012 with code G
				' draws this warning.
				If Not (SSN < 9000) Then
					PrintLine(F2, "--(WARNING) The 9000 series SSN is reserved for not recovered or destroyed marks.")
					PrntSSNWarn(F2)
				End If
			Case "N", "X", "Y"
				' Example: code X with SSN 0450 warns unless the saved Suppress9000Check setting
				' is True.
				If (SSN < 9000 And Not blnSuppress9000) Then
					PrintLine(F2, "--(WARNING) Use a 9000 series SSN for not recovered or destroyed marks.")
					PrntSSNWarn(F2)
				End If
			Case Else
				PrintLine(F2, "--(ERROR) Condition code [" + CCode + "] is invalid.")
				PrntSSNErr(F2)
		End Select

		'The basic designation can have an "A" in the last character if blasted in shale,
		'carbonate, etc.  Designations of tidal benchmarks can begin with "TIDAL" and
		'can be followed by an "A" in the 26th character.  Make sure that a copy isn't
		'entered in the alias position.
		strText = Mid(DRec, 13, 50)
		FindBadCharDesigAlias("designation", RTrim(strText), Pid, F2)

		' Same pattern as the PID list: at most one warning per record, then the trimmed
		' designation is appended even when it is a duplicate or blank.
		For i = LBound(Desig) To UBound(Desig)
			If Desig(i) = Trim(strText) Then
				'Only one duplicate error per file
				PrintLine(F2, "--(WARNING) Duplicate designation [" + Trim(strText) + "]")
				PrintLine(F2, TAB(11), "is found within the file.")
				PrntSSNWarn(F2)
				Exit For
			End If
		Next i
		ReDim Preserve Desig(0 To UBound(Desig) + 1)
		Desig(UBound(Desig)) = Trim(strText)
		' The alias occupies characters 63-112 and is checked only when non-blank. An alias equal
		' to the trimmed designation draws a warning.
		strText = Mid(DRec, 63, 50)
		If VB.Trim(strText) <> vbNullString Then
			FindBadCharDesigAlias("Alias", RTrim(strText), Pid, F2)
			If Trim(Mid(DRec, 13, 50)) = Trim(strText) Then
				PrintLine(F2, "--(WARNING) Alias [" + Trim(strText) + "]")
				PrintLine(F2, TAB(11), "and designation [" + Trim(Mid(DRec, 13, 50)) + "] are identical.")
				PrntSSNWarn(F2)
			End If
		End If

		' Stamping text, characters 113-162. When present, it is allowed only for lettered
		' monument codes.
		strText = VB.RTrim(Mid(DRec, 113, 50))
		If VB.Trim(strText) <> vbNullString Then
			' String ranges compare character by character, so "A" To "Z" already matches
			' two-letter codes such as "DA" and any code starting A-Y. Numeric landmark codes such
			' as "12", and a blank code, fall to Case Else.
			Select Case MCode
				'11/04/2011  Replace "E"stablishing point code
				'with "Z" in check
				Case "A" To "Z", "DA", "DB", "DD", "DE", "DG", "DH", "DJ", "DK", "DM", "DO", "DP", "DQ", "DR", "DS", "DT", "DU", "DV", "DW", "DZ"
					' strSetDate starts empty, and later checks read it as a four-digit year. It
					' stays empty unless this call fills it.
					FindBadCharStamp(strText, strSetDate, F2)
				Case Else
					PrintLine(F2, "--(ERROR) Stamping [" + Trim(strText) + "] must be blank for")
					PrintLine(F2, TAB(11), "monument code [" + MCode + "].")
					PrntSSNErr(F2)
			End Select

		Else
			' With no stamping, only the listed disk codes draw the missing-stamp warning, and
			' condition X skips it.
			If CCode <> "X" Then
				Select Case MCode
					Case "DA", "DB", "DD", "DE", "DG", "DH", "DJ", "DK", "DM", "DO", "DP", "DQ", "DR", "DS", "DT", "DU", "DV", "DW", "DZ"
						PrintLine(F2, "--(WARNING) No stamping found for disk type monument.")
						PrntSSNWarn(F2)
					Case Else
						' dont display anything
				End Select
			End If
		End If
		' Characters 163-197 are scanned for bad characters only when non-blank.
		strText = VB.RTrim(Mid(DRec, 163, 35))
		If strText <> vbNullString Then
			FindBadCharQuad(strText, F2)
		End If

		' Special application field, characters 198-202. blnT becomes True when a T or W appears
		' anywhere in it; for example, "AT" gives True. A blank field or one without those letters
		' gives False, so the ByRef flag is set on every path.
		strText = Trim(Mid(DRec, 198, 5))

		If strText <> vbNullString Then
			FindBadCharSpecApp(strText, MCode, F2)

			If InStr(1, strText, "T") > 0 Or InStr(1, strText, "W") > 0 Then
				blnT = True
			Else
				blnT = False
			End If
		Else
			blnT = False
		End If

		' Satellite usage code, character 203. It must be blank for numeric (landmark) monument
		' codes; otherwise, when present, it must be Y or N.
		strText = Trim(Mid(DRec, 203, 1))
		If (strText <> vbNullString) Then
			If (IsNumeric(MCode)) Then
				PrintLine(F2, "--(ERROR) Satellite usage code [" & strText & "] must be blank for landmarks.")
				PrntSSNErr(F2)
			Else
				If (strText <> "Y" And strText <> "N") Then
					PrintLine(F2, "--(ERROR) Satellite usage code [" & strText & "] is invalid.")
					PrntSSNErr(F2)
				End If
			End If
		End If

		' The first three locale fields are passed untrimmed and the fourth trimmed, together with
		' F2 and SSN.
		ChkLocale(Mid(DRec, 204, 2), Mid(DRec, 206, 2), Mid(DRec, 208, 3), Trim(Mid(DRec, 211, 25)), F2, SSN)

		' Monument category code, character 236, used by both condition groups below.
		strText = Trim(Mid(DRec, 236, 1))

		' Condition codes outside both groups, already reported as invalid, skip every check in
		' this block.
		Select Case CCode
			Case "N", "X", "Y"
				If strText <> vbNullString Then
					PrintLine(F2, "--(ERROR) Monument category code [" & strText & "] must be blank for condition code [" & CCode & "].")
					PrntSSNErr(F2)
				End If
			Case "G", "O", "P", "S"
				If strText <> vbNullString Then
					'Disturbed, Leaning, Obscured, Recalculated, Replaced, Unknown

					If strText <> "D" And strText <> "L" And strText <> "O" And strText <> "R" And strText <> "U" Then
						PrintLine(F2, "--(ERROR) Monument category code [" & strText & "] is invalid.")
						PrntSSNErr(F2)
					End If
				End If

				' A blank monument code is always an error for these conditions. IsValidMonCode
				' matters only when a category is present: Not (valid Or blank) is True only for a
				' non-blank category that IsValidMonCode rejects.
				If MCode = "" Then
					PrintLine(F2, "--(ERROR) Monument code cannot be blank for condition code [" + CCode + "].")
					PrntSSNErr(F2)
				ElseIf Not (IsValidMonCode(strText, MCode) Or strText = "") Then 
					PrintLine(F2, "--(ERROR) Monument code [" + MCode + "] is invalid for condition code [" + CCode + "]")
					PrintLine(F2, TAB(11), "and monument category code [" + strText + "]")
					PrntSSNErr(F2)
				End If

				'07/09/2012  Added IW 06/2012  Some IW entries are rod marks
				If (MCode = "I" And Scode <> "02" And Scode <> "50") Then
					If Val(Mid(DRec, 468, 4)) > 1980 Or Val(strSetDate) > 1980 Then
						PrintLine(F2, "--(WARNING) Most rod marks are now encased by a flange (logo cap).")
						PrintLine(F2, TAB(11), "If so, use type 'F' (Flange-encased rod).")
						PrntSSNWarn(F2)
					End If
				End If
		End Select

		' A blank setting code is an error only for G/O/P/S with a non-numeric monument code. A
		' non-blank one is an error for landmarks, must otherwise pass IsValidSetting, and 30 is
		' rejected even when IsValidSetting accepts it.
		Select Case Scode
			Case ""
				Select Case CCode
					Case "N", "X", "Y"
						'OK
					Case "G", "O", "P", "S"
						If Not IsNumeric(MCode) Then
							PrintLine(F2, "--(ERROR) Setting (class) code cannot be blank for condition code [" + CCode + "]")
							PrintLine(F2, TAB(11), "and monument code [" + MCode + "].")
							PrntSSNErr(F2)
						End If

					Case Else
						'shouldn't be able to get here
				End Select

			Case Else
				If IsNumeric(MCode) Then
					PrintLine(F2, "--(ERROR) Setting (class) code [" & Scode & "] must be blank for")
					PrintLine(F2, TAB(11), "condition code [" & CCode & "] and monument code [" & MCode & "].")
					PrntSSNErr(F2)
				Else
					If Not IsValidSetting(MCode, Scode) Then
						PrintLine(F2, "--(ERROR) Setting (class) code [" + Scode + "] is invalid for condition code [" + CCode + "]")
						PrintLine(F2, TAB(11), "and monument code [" + MCode + "].")
						PrntSSNErr(F2)
					ElseIf Scode = "30" Then 
						PrintLine(F2, "--(ERROR) Setting (class) code [" + Scode + "] no longer used.")
						PrntSSNErr(F2)
					End If
				End If
		End Select

		' Specific setting text, characters 241-272. blnDblBlanks and strBadChar are reset here
		' because FindBadCharText runs on only some paths, while the two reports after this block
		' read both on every path.
		strText = Trim(Mid(DRec, 241, 32))
		blnDblBlanks = False
		strBadChar = ""
		If (IsNumeric(MCode)) Then
			If (VB.Trim(strText) <> vbNullString) Then
				PrintLine(F2, "--(ERROR) Specific setting text must be blank for landmarks.")
				PrntSSNErr(F2)
			End If
		Else
			' Setting codes not listed in any case, such as "20", pass with no text check. Ranges
			' compare as text, so "30" To "41" matches the two-digit codes 30 through 41.
			Select Case Scode
				'08/08/2012 (Change 3) 04/2007 - removed setting "04", Combined setting "35" with "36"
				Case "00", "02", "04", "45", "55", "65"
					If strText <> vbNullString Then
						FindBadCharText(strText, strBadChar, blnDblBlanks)
					End If

				Case "07", "09", "15" To "17", "21", "46" To "50", "56" To "60", "66", "80"
					If Trim(strText) <> vbNullString Then
						PrintLine(F2, "--(ERROR) Specific setting text must be blank for condition code [" + CCode + "],")
						PrintLine(F2, TAB(11), "monument code [" + MCode + "], and setting code [" + Scode + "].")
						PrntSSNErr(F2)
					End If

				Case "30" To "41"
					If Trim(strText) = vbNullString Then
						PrintLine(F2, "--(ERROR) Specific setting text cannot be blank for condition code [" + CCode + "],")
						PrintLine(F2, TAB(11), "monument code [" + MCode + "], and setting code [" + Scode + "].")
						PrntSSNErr(F2)
					Else
						FindBadCharText(strText, strBadChar, blnDblBlanks)
					End If

			End Select
		End If
		If blnDblBlanks Then
			PrintLine(F2, "--(ERROR) Specific setting [" + strText + "] contains double embedded spaces.")
			PrntSSNErr(F2)
		End If
		If strBadChar <> vbNullString Then
			PrintLine(F2, "--(ERROR) Specific setting text contains invalid character(s) [" + strBadChar + "].")
			PrntSSNErr(F2)
		End If

		' Vertical stability code, character 273, and magnetic property code, character 274.
		strText = Trim(Mid(DRec, 273, 1))
		str2 = Trim(Mid(DRec, 274, 1))

		Select Case MCode
			Case "00" To "05", "11" To "18", "21" To "28", "41" To "45", "51" To "58", "61" To "75", "81" To "95"
				If strText <> vbNullString Then
					PrintLine(F2, "--(ERROR) Vertical stability code [" + strText + "] must be blank for condition code [" + CCode + "]")
					PrintLine(F2, TAB(11), "and monument code [" + MCode + "].")
					PrntSSNErr(F2)
				End If
				If str2 <> vbNullString Then
					PrintLine(F2, "--(ERROR) Magnetic property code [" + str2 + "] must be blank for condition code [" + CCode + "]")
					PrintLine(F2, TAB(11), "and monument code [" + MCode + "].")
					PrntSSNErr(F2)
				End If
			Case "F", "I"
				If strText = vbNullString Then
					Select Case CCode
						Case "S"
							PrintLine(F2, "--(ERROR) Vertical stability code cannot be blank for condition code [S]")
							PrintLine(F2, TAB(11), "and monument code [" + MCode + "].")
							PrntSSNErr(F2)
					End Select
				ElseIf strText <> vbNullString Then 
					If strText <> "A" And strText <> "B" And strText <> "C" And strText <> "D" Then
						PrintLine(F2, "--(ERROR) Vertical stability code [" + strText + "] is invalid for condition code [" + CCode + "]")
						PrintLine(F2, TAB(11), "and monument code [" + MCode + "].")
						PrntSSNErr(F2)
					End If
				End If
				If str2 = vbNullString Then
					Select Case CCode
						Case "S"
							PrintLine(F2, "--(ERROR) Magnetic property code cannot be blank for condition code [S]")
							PrintLine(F2, TAB(11), "and monument code [" + MCode + "].")
							PrntSSNErr(F2)
					End Select
				ElseIf str2 <> vbNullString Then 
					Select Case str2
						Case "A", "B", "H", "I", "M", "N", "O", "P", "R", "S", "T"
							'OK
						Case Else
							PrintLine(F2, "--(ERROR) Magnetic property code [" + str2 + "] is invalid for condition code [" + CCode + "]")
							PrintLine(F2, TAB(11), "and monument code [" + MCode + "].")
							PrntSSNErr(F2)
					End Select
				End If
			Case Else
				Select Case strText
					Case "", "A", "B", "C", "D"
						' Condition N skips the stability comparison. Otherwise Val turns the
						' setting code into a number, so a blank code becomes 0 and lands in the D
						' group. Example: setting 66 with stability C warns that A is usual.
						Select Case CCode
							Case "N"
								'do nothing
							Case Else
								'Check for incompatible stability codes
								Select Case Val(Scode)
										'changed 08/31/98 - add setting codes 92, 93, 94, 95 and 99
										'changed 12/13/2010 - add setting code 96
									Case 40, 41, 66 To 78, 93 To 96, 99
										If strText <> "A" Then
											PrintLine(F2, "--(WARNING) Setting code [" + Scode + "] is usually A stability.")
											PrntSSNWarn(F2)
										End If
										'changed 08/31/98 - add setting code 65
									Case 36 To 39, 46 To 54, 65
										If strText <> "B" Then
											PrintLine(F2, "--(WARNING) Setting code [" + Scode + "] is usually B stability.")
											PrntSSNWarn(F2)
										End If
									Case 7, 8, 11, 14, 16, 20, 24, 32, 34, 35, 45, 80 To 92, 97, 98
										If strText <> "C" Then
											' Stability B is tolerated for the C group only when
											' CalStat (characters 206-207) is MI.
											If strText = "B" And CalStat = "MI" Then
												'do nothing
											Else
												PrintLine(F2, "--(WARNING) Setting code [" + Scode + "] is usually C stability.")
												PrntSSNWarn(F2)
											End If
										End If
									Case 0 To 5, 9, 10, 12, 13, 15, 17 To 19, 21 To 23, 30, 31, 33
										If strText <> "D" Then
											PrintLine(F2, "--(WARNING) Setting code [" + Scode + "] is usually D stability.")
											PrntSSNWarn(F2)
										End If
								End Select
						End Select
					Case Else
						PrintLine(F2, "--(ERROR) Vertical stability code [" + strText + "] is invalid for condition code [" + CCode + "]")
						PrintLine(F2, TAB(11), "and monument code [" + MCode + "].")
						PrntSSNErr(F2)
				End Select

				' A blank magnetic code is accepted here, unlike the F/I case, where condition S
				' requires it.
				Select Case str2
					Case "A", "B", "H", "I", "M", "N", "O", "P", "R", "S", "T", ""
						'OK
					Case Else
						PrintLine(F2, "--(ERROR) Magnetic property code [" + str2 + "] is invalid for condition code [" + CCode + "]")
						PrintLine(F2, TAB(11), "and monument code [" + MCode + "].")
						PrntSSNErr(F2)
				End Select
		End Select

		' FPR distance, characters 276-279, and units, characters 280-281. The FPR code itself was
		' read from character 275 at the start.
		str2 = Trim(Mid(DRec, 276, 4))
		FPRunit = Trim(Mid(DRec, 280, 2))

		' When the FPR code is blank, distance and units must be blank too. G/O/P/S marks with the
		' listed monument and setting codes also get a reminder to supply FPR data.
		Select Case FPRCode
			Case ""
				If str2 <> vbNullString Then
					PrintLine(F2, "--(ERROR) FPR distance [" + str2 + "] must be blank when FPR code is blank.")
					PrntSSNErr(F2)
				End If
				If FPRunit <> vbNullString Then
					PrintLine(F2, "--(ERROR) FPR distance units [" + FPRunit + "] must be blank when FPR code is blank.")
					PrntSSNErr(F2)
				End If
				Select Case CCode
					Case "G", "O", "P", "S"
						Select Case MCode
							Case "A" To "DZ", "F", "H" To "I", "L" To "U", "W", "X", "Z"
								Select Case Scode
									'08/08/2012 (Change 3) 6/2007 Removed setting code 04
									Case "07", "09", "16" To "17", "45" To "50", "55" To "60"
										PrintLine(F2, "--(WARNING) Enter FPR code and data if they are available.")
										PrntSSNWarn(F2)
								End Select
						End Select
				End Select
			' A non-blank FPR code is rejected outright for N/X/Y and for monuments E, G, J, K and
			' Y. Each rejection also reports a non-blank distance and non-blank units as separate
			' errors.
			Case Else
				Select Case CCode
						'changed 11/03/2011 removed condition codes H, P or R
					Case "N", "X", "Y"
						PrintLine(F2, "--(ERROR) FPR code [" & FPRCode & "] must be blank for condition code [" & CCode & "]")
						PrntSSNErr(F2)
						If str2 <> vbNullString Then
							PrintLine(F2, "--(ERROR) FPR distance [" & str2 & "] must be blank for condition code [" & CCode & "].")
							PrntSSNErr(F2)
						End If
						If FPRunit <> vbNullString Then
							PrintLine(F2, "--(ERROR) FPR distance units [" & FPRunit & "] must be blank for condition code [" & CCode & "].")
							PrntSSNErr(F2)
						End If

					Case "G", "O", "P", "S"
						Select Case MCode
							Case "E", "G", "J", "K", "Y"
								PrintLine(F2, "--(ERROR) FPR code [" & FPRCode & "] must be blank for condition code [" & CCode & "],")
								PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
								PrntSSNErr(F2)
								If str2 <> vbNullString Then
									PrintLine(F2, "--(ERROR) FPR distance [" & str2 & "] must be blank for condition code [" & CCode & "],")
									PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
									PrntSSNErr(F2)
								End If
								If FPRunit <> vbNullString Then
									PrintLine(F2, "--(ERROR) FPR distance units [" & FPRunit & "] must be blank for condition code [" & CCode & "],")
									PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
									PrntSSNErr(F2)
								End If
							' For the other lettered monuments, an FPR code is allowed only with
							' the listed setting codes. F must have no distance or units, P and R
							' need both, and any other letter is invalid.
							Case "A" To "C", "DA" To "DZ", "F", "H" To "I", "L" To "U", "W", "X", "Z"
								Select Case Scode
										'No rod marks are available.
									Case "07", "09", "15" To "17", "45" To "50", "55" To "60"
										If FPRCode <> "F" Then
											If FPRCode = "P" OrElse FPRCode = "R" Then

												' Blank distance and blank units are reported
												' separately, so a record missing both draws two
												' errors.
												If str2 = vbNullString Then
													PrintLine(F2, "--(ERROR) PR distance cannot be blank when FPR code is [" + FPRCode + "].")
													PrintLine(F2, TAB(11), "If distance is unknown, put in 1 CM.")
													PrntSSNErr(F2)
												End If

												If FPRunit = "" Then
													PrintLine(F2, "--(ERROR) PR distance units cannot be blank when FPR code is [" + FPRCode + "].")
													PrntSSNErr(F2)

												ElseIf FPRunit = "CM" Then 
													' Val converts the distance text, and a value above
													' 999 is reported; for example, 1200 CM fails.
													If Val(str2) < 0 Or Val(str2) > 999 Then
														PrintLine(F2, "--(ERROR) PR distance [" + str2 + "] out of range.  Must be > 0 CM and <= to 999 CM.")
														PrntSSNErr(F2)
													End If

												ElseIf FPRunit = "IN" Then 
													' Inches are converted to centimetres before the
													' same 999 limit. So 393 IN (998.22 CM) passes and
													' 394 IN (1000.76 CM) fails, matching the 393 in the
													' message.
													If Val(str2) * 2.54 < 0 Or Val(str2) * 2.54 > 999 Then
														PrintLine(F2, "--(ERROR) PR distance [" + str2 + "] out of range.  Must be > 0 IN and <= to 393 IN.")
														PrntSSNErr(F2)
													End If
												Else
													' Any units text other than CM or IN.
													PrintLine(F2, "--(ERROR) PR distance unit [" + FPRunit + "] is invalid.")
													PrntSSNErr(F2)
												End If

											Else
												PrintLine(F2, "--(ERROR) FPR code [" + FPRCode + "] is invalid.")
												PrntSSNErr(F2)
											End If
										Else
											If str2 <> vbNullString Then
												PrintLine(F2, "--(ERROR) PR distance [" & str2 & "] must be blank for FPR code [F]")
												PrntSSNErr(F2)
											End If
											If FPRunit <> vbNullString Then
												PrintLine(F2, "--(ERROR) PR distance units [" & FPRunit & "] must be blank for FPR code [F]")
												PrntSSNErr(F2)
											End If

										End If
									' Setting codes outside the list cannot carry an FPR code,
									' distance or units.
									Case Else
										PrintLine(F2, "--(ERROR) FPR code [" & FPRCode & "] must be blank for condition code [" & CCode & "],")
										PrintLine(F2, TAB(11), "monument code [" & MCode & "], and setting code [" & Scode & "].")
										PrntSSNErr(F2)
										If str2 <> vbNullString Then
											PrintLine(F2, "--(ERROR) FPR distance [" & str2 & "] must be blank for condition code [" & CCode & "],")
											PrintLine(F2, TAB(11), "monument code [" & MCode & "], and setting code [" & Scode & "].")
											PrntSSNErr(F2)
										End If
										If FPRunit <> vbNullString Then
											PrintLine(F2, "--(ERROR) FPR distance units [" & FPRunit & "] must be blank for condition code [" & CCode & "],")
											PrintLine(F2, TAB(11), "monument code [" & MCode & "], and setting code [" & Scode & "].")
											PrntSSNErr(F2)
										End If
								End Select
						End Select
				End Select
		End Select

		' Rod/pipe depth is characters 282-285 with units 286-287; sleeve depth is 288-291 with
		' units 292-293. strText, str2, Str3 and Str4 keep these values after this block for the
		' pairing checks below.
		strText = Trim(Mid(DRec, 282, 4))
		str2 = Trim(Mid(DRec, 288, 4))

		Str3 = VB.Trim(Mid(DRec, 286, 2))
		Str4 = VB.Trim(Mid(DRec, 292, 2))
		' N/X/Y forbid depths. G/O/P warn about missing depths and link them to PID and FPR code.
		' S requires depths for the listed setting codes.
		Select Case CCode
			Case "N", "X", "Y"
				If strText <> vbNullString Then
					PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strText & "] must be blank for condition code [" & CCode & "]")
					PrntSSNErr(F2)
				End If
				If str2 <> vbNullString Then
					PrintLine(F2, "--(ERROR) Sleeve depth [" & str2 & "] must be blank for condition code [" & CCode & "].")
				End If
			Case "G", "O", "P"
				Select Case MCode
					' Monuments E, G, J, K, V and Y take no depths or units at all.
					Case "E", "G", "J", "K", "V", "Y"
						If strText <> vbNullString Or Str3 <> vbNullString Then
							PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strText & "] " + "and rod/pipe depth units [" & Str3 & "]")
							PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "]," + " and monument code [" & MCode & "].")
							PrntSSNErr(F2)
						End If
						If str2 <> vbNullString Or Str4 <> vbNullString Then
							PrintLine(F2, "--(ERROR) Sleeve depth [" & str2 & "] and sleeve depth" & " units [" & Str4 & "]")
							PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "]," + " and monument code [" & MCode & "].")
							PrntSSNErr(F2)
						End If
					Case "A", "B", "C", "DA" To "DZ", "F", "H", "I", "L" To "U", "W", "X", "Z"
						'change 11/03/2011  Running out of setting codes
						'change 07/2009  Service no longer using setting codes 30 and up
						Select Case Scode
							'Depth required for GPS stamped rods ---------
							'All other shallow rods, GPS stamped and non-stamped
							Case "15" To "17"
								' For settings 15-17, a missing depth warns only when there is
								' also no PID. A depth given with a PID is an error, and a depth
								' without a PID needs an FPR code.
								If strText = vbNullString Then
									If PID = vbNullString Then
										PrintLine(F2, "--(WARNING) Rod/pipe depth is blank for condition code [" & CCode & "], monument")
										PrintLine(F2, TAB(11), "code [" + MCode + "], and setting code [" + Scode + "], and PID [" + PID + "].")
										PrntSSNWarn(F2)
									End If
								Else
									'Removed code  "If BlankDes" will handle a stamped rod marked as A
									If PID <> vbNullString Then
										PrintLine(F2, "--(ERROR) Rod/pipe depth must be blank for condition code [" & CCode & "], monument")
										PrintLine(F2, TAB(11), "code [" + MCode + "], and setting code [" + Scode + "], and PID [" + PID + "].")
										PrntSSNErr(F2)
									Else
										'08/20/98
										If FPRCode = vbNullString Then
											PrintLine(F2, "--(ERROR) Rod/pipe depth [" + strText + "] must be blank for condition code [" + CCode + "],")
											PrintLine(F2, TAB(11), "monument code [" + MCode + "], setting code [" + Scode + "], and FPR code [" + FPRCode + "]")
											PrintLine(F2, TAB(11), "--OR-- FPR code, rod/pipe depth, and rod/pipe depth units must be filled-in.")
											PrntSSNErr(F2)
										End If
										' Shallow settings allow at most 10 when units are FT; any
										' other units text is compared with 3.048. Example: 12 FT
										' is reported as a deep setting, while 2.5 in other units
										' passes.
										If Str3 = "FT" Then
											If Val(strText) > 10 Then
												PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a deep setting.")
												PrntSSNErr(F2)
											End If
											'10 foot code changed to 3.048 meters
										ElseIf Val(strText) > 3.048 Then 
											PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a deep setting.")
											PrntSSNErr(F2)
										End If
									End If
								End If

							' Deep settings 45-50 reverse the limits. An FT depth must be at least
							' 10 and at most 3277; any other units need at least 3.048 and at most
							' 999.
							Case "45" To "50"
								If strText = vbNullString Then
									If PID = vbNullString Then
										PrintLine(F2, "--(WARNING) Rod/pipe depth is blank for condition code [" & CCode & "], monument")
										PrintLine(F2, TAB(11), "code [" + MCode + "], and setting code [" + Scode + "], and PID [" + PID + "].")
										PrntSSNWarn(F2)
									End If
								Else
									'Removed code  "If BlankDes" will handle a stamped rod marked as A
									If PID <> vbNullString Then
										PrintLine(F2, "--(ERROR) Rod/pipe depth must be blank for condition code [" + CCode + "], monument")
										PrintLine(F2, TAB(11), "code [" + MCode + "], and setting code [" + Scode + "], and PID [" + PID + "].")
										PrntSSNErr(F2)
									Else
										'08/20/98
										If FPRCode = vbNullString Then
											PrintLine(F2, "--(ERROR) Rod/pipe depth [" + strText + "] must be blank for condition code [" + CCode + "],")
											PrintLine(F2, TAB(11), "monument code [" + MCode + "], setting code [" + Scode + "], and FPR code [" + FPRCode + "]")
											PrintLine(F2, TAB(11), "--OR-- FPR code, rod/pipe depth, and rod/pipe depth units must be filled-in.")
											PrntSSNErr(F2)
										End If
										' Example: 8 FT is reported as a shallow setting, and 3500
										' FT as out of range.
										If Str3 = "FT" Then
											If Val(strText) < 10 Then
												PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
												PrntSSNErr(F2)
											ElseIf Val(strText) > 3277 Then 
												PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strText & Str3 & "] is out of range.")
												PrntSSNErr(F2)
											End If
											'10 foot code changed to 3.048 meters
										ElseIf Val(strText) < 3.048 Then 
											PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
											PrntSSNErr(F2)
										ElseIf Val(strText) > 999 Then 
											PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strText & Str3 & "] is out of range.")
											PrntSSNErr(F2)
										End If
									End If
								End If

							' Settings 55-60 use the 45-50 depth limits, but here the limit tests
							' sit outside the PID test, so they run whenever a depth is given. A
							' blank sleeve depth warns when there is no PID.
							Case "55" To "60"
								If strText = vbNullString Then
									If PID = vbNullString Then
										PrintLine(F2, "--(WARNING) Rod/pipe depth is blank for condition code [" & CCode & "], monument")
										PrintLine(F2, TAB(11), "code [" + MCode + "], and setting code [" + Scode + "], and PID [" + PID + "].")
										PrntSSNWarn(F2)
									End If
								Else
									'Removed code  "If BlankDes" will handle a stamped rod marked as A
									If PID <> vbNullString Then
										PrintLine(F2, "--(ERROR) Rod/pipe depth must be blank for condition code [" + CCode + "], monument")
										PrintLine(F2, TAB(11), "code [" + MCode + "], and setting code [" + Scode + "], and PID [" + PID + "].")
										PrntSSNErr(F2)
									Else
										'08/20/98
										If FPRCode = vbNullString Then
											PrintLine(F2, "--(ERROR) Rod/pipe depth [" + strText + "] must be blank for condition code [" + CCode + "],")
											PrintLine(F2, TAB(11), "monument code [" + MCode + "], setting code [" + Scode + "], and FPR code [" + FPRCode + "]")
											PrintLine(F2, TAB(11), "--OR-- FPR code, rod/pipe depth, and rod/pipe depth units must be filled-in.")
											PrntSSNErr(F2)
										End If
									End If
									'10 foot code changed to 3.048 meters
									If Str3 = "FT" Then
										If Val(strText) < 10 Then
											PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
											PrntSSNErr(F2)
										ElseIf Val(strText) > 3277 Then 
											PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strText & Str3 & "] is out of range.")
											PrntSSNErr(F2)
										End If
									ElseIf Val(strText) < 3.048 Then 
										PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
										PrntSSNErr(F2)
									ElseIf Val(strText) > 999 Then 
										PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strText & Str3 & "] is out of range.")
										PrntSSNErr(F2)
									End If
								End If
								If str2 = vbNullString Then
									If PID = vbNullString Then
										PrintLine(F2, "--(WARNING) Sleeve depth is blank for condition code [" + CCode + "], monument code [" + MCode + "],")
										PrintLine(F2, TAB(11), "setting code [" + Scode + "], and PID [" + PID + "].")
										PrntSSNWarn(F2)
									End If
								End If
							' Other setting codes take no depth, sleeve depth or units.
							Case Else
								If strText <> vbNullString Or Str3 <> vbNullString Then
									PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strText & "] and rod/pipe depth units [" & Str3 & "]")
									PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "], monument Code [" & MCode & "],")
									PrintLine(F2, TAB(11), "and setting code [" & Scode & "].")
									PrntSSNErr(F2)
								End If
								If str2 <> vbNullString Or Str4 <> vbNullString Then
									PrintLine(F2, "--(ERROR) Sleeve depth [" & str2 & "] and sleeve depth" & " units [" & Str4 & "]")
									PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "], monument Code [" & MCode & "],")
									PrintLine(F2, TAB(11), "and setting code [" & Scode & "].")
									PrntSSNErr(F2)
								End If
						End Select
				End Select
			' Condition S uses the same monument grouping as G/O/P. Missing depths and FPR codes
			' become errors regardless of PID.
			Case "S"
				Select Case MCode
					Case "E", "G", "J", "K", "V", "Y"
						If strText <> vbNullString Or Str3 <> vbNullString Then
							PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strText & "] and rod/pipe depth units [" & Str3 & "]")
							PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "], and monument code [" & MCode & "].")
							PrntSSNErr(F2)
						End If
						If str2 <> vbNullString Or Str4 <> vbNullString Then
							PrintLine(F2, "--(ERROR) Sleeve depth [" & str2 & "] and sleeve depth units [" & Str4 & "]")
							PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "], and monument code [" & MCode & "].")
							PrntSSNErr(F2)
						End If
					Case "A", "B", "C", "DA" To "DZ", "F", "H", "I", "L" To "U", "W", "X", "Z"
						Select Case Scode
							Case "15" To "17"
								If strText = vbNullString Then
									PrintLine(F2, "--(ERROR) Rod/pipe depth cannot be blank for condition code [S], monument")
									PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "].")
									PrntSSNErr(F2)
								Else
									'07/06/2009
									If FPRCode = vbNullString Then
										PrintLine(F2, "--(ERROR) FPR code cannot be blank for condition code [S], monument")
										PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "].")
										PrntSSNErr(F2)

									End If
									' For 15-17 under S, an FT depth must be below 10 and not
									' below 0.328083333333333; other units must be below 3.048 and
									' at least 0.1. Example: exactly 10 FT is reported as deep
									' here, though the G/O/P branch accepts it.
									If Str3 = "FT" Then
										If Val(strText) >= 10 Then
											PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a deep setting.")
											PrntSSNErr(F2)
										ElseIf Val(strText) < 0.328083333333333 Then 
											PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strText & Str3 & "] is out of range.")
											PrntSSNErr(F2)
										End If
										'10 foot code changed to 3.048 meters
									ElseIf Val(strText) >= 3.048 Then 
										PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a deep setting.")
										PrntSSNErr(F2)
									ElseIf Val(strText) < 0.1 Then 
										PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strText & Str3 & "] is out of range.")
										PrntSSNErr(F2)
									End If

								End If
							Case "45" To "50"
								If strText = vbNullString Then
									PrintLine(F2, "--(ERROR) Rod/pipe depth cannot be blank for condition code [S], monument")
									PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "].")
									PrntSSNErr(F2)
								Else
									If FPRCode = vbNullString Then
										PrintLine(F2, "--(ERROR) FPR code cannot be blank for condition code [S], monument")
										PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "].")
										PrntSSNErr(F2)

									End If
									If Str3 = "FT" Then
										If Val(strText) < 10 Then
											PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
											PrntSSNErr(F2)
										ElseIf Val(strText) > 3277 Then 
											PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strText & Str3 & "] is out of range.")
											PrntSSNErr(F2)
										End If
										'10 foot code changed to 3.048 meters
									ElseIf Val(strText) < 3.048 Then 
										PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
										PrntSSNErr(F2)
									ElseIf Val(strText) > 999 Then 
										PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strText & Str3 & "] is out of range.")
										PrntSSNErr(F2)
									End If

								End If
							Case "55" To "60"
								If strText = vbNullString Then
									PrintLine(F2, "--(ERROR) Rod/pipe depth cannot be blank for condition code [S], monument")
									PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "].")
									PrntSSNErr(F2)
								Else
									If FPRCode = vbNullString Then
										PrintLine(F2, "--(ERROR) FPR code cannot be blank for condition code [S], monument")
										PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "].")
										PrntSSNErr(F2)

									End If
									'10 foot code changed to 3.048 meters
									If Str3 = "FT" Then
										If Val(strText) < 10 Then
											PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
											PrntSSNErr(F2)
										ElseIf Val(strText) > 3277 Then 
											PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strText & Str3 & "] is out of range.")
											PrntSSNErr(F2)
										End If
									ElseIf Val(strText) < 3.048 Then 
										PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
										PrntSSNErr(F2)
									ElseIf Val(strText) > 999 Then 
										PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strText & Str3 & "] is out of range.")
										PrntSSNErr(F2)
									End If

								End If
								' Settings 55-60 under S also require a sleeve depth; its units
								' are checked only by the pairing tests below.
								If str2 = vbNullString Then
									PrintLine(F2, "--(ERROR) Sleeve depth cannot be blank for condition code [S], monument")
									PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "].")
									PrntSSNErr(F2)
								End If
							Case Else
								If strText <> vbNullString Or Str3 <> vbNullString Then
									PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strText & "] and rod/pipe depth units [" & Str3 & "]")
									PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "], monument code [" & MCode & "],")
									PrintLine(F2, TAB(11), "and setting code [" & Scode & "].")
									PrntSSNErr(F2)
								End If
								If str2 <> vbNullString Or Str4 <> vbNullString Then
									PrintLine(F2, "--(ERROR) Sleeve depth [" & str2 & "] and sleeve depth units [" & Str4 & "]")
									PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "], monument code [" & MCode & "],")
									PrintLine(F2, TAB(11), "and setting code [" & Scode & "].")
									PrntSSNErr(F2)
								End If
						End Select
				End Select
		End Select

		' Regardless of condition code, each depth and its units must be both blank or both
		' present. Example: sleeve depth 5 with blank units is reported here even if nothing above
		' flagged it.
		If strText = vbNullString Then
			If Str3 <> vbNullString Then
				PrintLine(F2, "--(ERROR) Rod/pipe depth units [" & Str3 & "] must be blank when rod/pipe depth is blank.")
				PrntSSNErr(F2)
			End If
		Else
			If Str3 = vbNullString Then
				PrintLine(F2, "--(ERROR) Rod/pipe depth units cannot be blank when rod/pipe depth [" & strText & "] is non-blank.")
				PrntSSNErr(F2)
			End If
		End If
		If str2 = vbNullString Then
			If Str4 <> vbNullString Then
				PrintLine(F2, "--(ERROR) Sleeve depth units [" & Str4 & "] must be blank when sleeve depth is blank.")
				PrntSSNErr(F2)
			End If
		Else
			If Str4 = vbNullString Then
				PrintLine(F2, "--(ERROR) Sleeve depth units cannot be blank when sleeve depth [" & str2 & "] is non-blank.")
				PrntSSNErr(F2)
			End If
		End If

		' Organization logo category, character 294, is accepted when blank. Otherwise N/X/Y
		' reject it, and other conditions need an uppercase letter A through M (Asc 65 to 77).
		strText = Trim(Mid(DRec, 294, 1))
		If strText <> vbNullString Then
			'08/20/98
			Select Case CCode
				Case "N", "X", "Y"
					PrintLine(F2, "--(ERROR) Organization logo category code [" & strText & "] must be blank")
					PrintLine(F2, TAB(11), "for condition code [" & CCode & "].")
					PrntSSNErr(F2)
				Case Else
					If Asc(strText) < 65 Or Asc(strText) > 77 Then
						PrintLine(F2, "--(ERROR) Organization logo category code [" & strText & "] is invalid.")
						PrntSSNErr(F2)
					End If
			End Select
		End If

		' Logo code, characters 295-300, and logo full name, characters 301-380.
		strText = Trim(Mid(DRec, 295, 6))

		Str3 = VB.Trim(Mid(DRec, 301, 80))
		' A blank logo code only warns, and only for monuments A, F, P and the disk codes.
		If strText = vbNullString Then
			Select Case MCode
				Case "A", "F", "P", "DA" To "DZ"
					PrintLine(F2, "--(WARNING) Organization logo code should not be blank for" + " monument code [" + MCode + "].")
					PrintLine(F2, TAB(11), "If the logo code is blank, place a note in the descriptive text")
					PrintLine(F2, TAB(11), "stating that or include a photo of the disk.")
					PrntSSNWarn(F2)
			End Select
		Else
			' For lettered monuments, NEWAGY needs a full name and is an error when blnInHse is
			' set. Any other code must pass ChkOrganCode, and a name, if given, must match it.
			Select Case MCode
				Case "A" To "Z", "DA" To "DZ"
					If strText = "NEWAGY" Then
						If blnInHse Then
							PrintLine(F2, "--(ERROR) Organization logo code [NEWAGY] is invalid.")
							PrntSSNErr(F2)
						End If
						If Str3 = vbNullString Then
							PrintLine(F2, "--(ERROR) Organization logo full name/definition cannot be blank" + " for organization logo code [NEWAGY].")
							PrntSSNErr(F2)
						Else
							' Str3 is trimmed, so the raw column 301 is read to catch a name that
							' starts with a space.
							If Mid(DRec, 301, 1) = " " Then
								PrintLine(F2, "--(ERROR) The first character of agency full name/definition cannot be" + " a blank.")
								PrntSSNErr(F2)
							End If
							FindBadCharOrganName(Str3, strBadChar)
							If strBadChar <> vbNullString Then
								PrintLine(F2, "--(ERROR) Invalid character(s) [" & strBadChar & "] found in agency full name/definition.")
								PrntSSNErr(F2)
							End If
						End If
					Else
						If Not ChkOrganCode(strText) Then
							PrintLine(F2, "--(ERROR) Organization logo code [" + strText + "] is invalid for condition code [" + CCode + "]")
							PrintLine(F2, TAB(11), "and monument code [" + MCode + "].")
							PrntSSNErr(F2)
						Else
							If Str3 <> vbNullString And Not DoesONameMatchOCode(Str3, strText) Then
								PrintLine(F2, "--(WARNING) Organization logo name [" + Str3 + "]")
								PrintLine(F2, TAB(11), "does not match organization logo code [" + strText + "].")
								PrntSSNWarn(F2)
							End If

						End If
					End If

					' These two pairings only warn, and they run whatever the code checks above
					' reported.
					If (Trim(strText) = "CGS") And (MCode = "DV") Then
						PrintLine(F2, "--(WARNING) Organization logo [" & strText & "] is not used with disk type [DV].")
						PrintLine(F2, TAB(11), "Check disk rubbing or photo to determine correct entry.")
						PrntSSNWarn(F2)
					End If
					If (Trim(strText) = "NGS") And (MCode = "DB") Then
						PrintLine(F2, "--(WARNING) Organization logo [" & strText & "] is not used with disk type [DB].")
						PrintLine(F2, TAB(11), "Check disk rubbing or photo to determine correct entry.")
						PrntSSNWarn(F2)
					End If

				' Numeric landmark codes 00-95 must leave the logo code and name blank. A blank
				' MCode, or one outside all three ranges, skips these checks.
				Case "00" To "95"
					PrintLine(F2, "--(ERROR) Organization logo code [" & strText & "] must be blank for landmarks.")
					PrntSSNErr(F2)
					If Str3 <> vbNullString Then
						PrintLine(F2, "--(ERROR) Organization logo name [" & Str3 & "]")
						PrintLine(F2, TAB(11), "must be blank for landmarks.")
						PrntSSNErr(F2)
					End If
			End Select
		End If

		' Setting organization category, character 381. It is required for S, and when present it
		' must be a letter A through M for any condition.
		strText = VB.Trim(Mid(DRec, 381, 1))
		If strText = vbNullString Then
			Select Case CCode
				Case "S"
					PrintLine(F2, "--(ERROR) Setting/establishing organization" + " category code cannot be blank" + " for condition code [S].")
					PrntSSNErr(F2)
			End Select
		Else
			'08/20/98
			If Asc(strText) < 65 Or Asc(strText) > 77 Then
				PrintLine(F2, "--(ERROR) Setting/establishing organization category" + " code [" + strText + "] is invalid.")
				PrntSSNErr(F2)
			End If
		End If


		' Setting organization code, characters 382-387, and full name, characters 388-467. The
		' branches run in order (NONE, NEWAGY, ChkOrganCode, name match), so at most one of them
		' runs.
		strText = VB.Trim(Mid(DRec, 382, 6))

		Str3 = VB.Trim(Mid(DRec, 388, 80))
		If strText = vbNullString Then
			Select Case CCode
				Case "S"
					PrintLine(F2, "--(ERROR) Setting/establishing organization code cannot be blank" + " for condition code [S].")
					PrntSSNErr(F2)
			End Select
		Else
			'08/20/98
			If strText = "NONE" Then
				PrintLine(F2, "--(ERROR) Setting/establishing organization code [" + strText + "] is invalid for condition code [" + CCode + "].")
				PrntSSNErr(F2)
			ElseIf strText = "NEWAGY" Then 
				If blnInHse Then
					PrintLine(F2, "--(ERROR) Setting/establishing organization code [NEWAGY]" + " is invalid.")
					PrntSSNErr(F2)
				End If
				If Str3 = vbNullString Then
					PrintLine(F2, "--(ERROR) Setting/establishing organization full" + " name/definition cannot be blank for organization code" + " [NEWAGY].")
					PrntSSNErr(F2)
				Else
					If Mid(DRec, 388, 1) = " " Then
						PrintLine(F2, "--(ERROR) The first character of setting/establishing agency" + " full name/definition cannot be a blank.")
						PrntSSNErr(F2)
					End If
					FindBadCharOrganName(Str3, strBadChar)
					If strBadChar <> vbNullString Then
						PrintLine(F2, "--(ERROR) Invalid character(s) [" + strBadChar + "] found" + " in setting/establishing agency full name/definition.")
						PrntSSNErr(F2)
					End If
				End If
			ElseIf Not ChkOrganCode(strText) Then 
				PrintLine(F2, "--(ERROR) Setting/establishing organization logo code" & " [" & strText & "] is invalid for condition code [" & CCode & "]")
				PrntSSNErr(F2)
			ElseIf Str3 <> vbNullString And Not DoesONameMatchOCode(Str3, strText) Then 
				PrintLine(F2, "--(WARNING) Setting/establishing organization name [" & Str3 & "]")
				PrintLine(F2, TAB(11), "does not match setting/establishing organization" & " code [" & strText & "].")
				PrntSSNWarn(F2)
			End If
		End If


		' Setting date, characters 468-475. A blank date gives dtMon a fixed early default, so the
		' later recovery-date comparison does not fail on it.
		strText = VB.Trim(Mid(DRec, 468, 8))
		If VB.Trim(strText) = vbNullString Then
			If CCode = "S" Then
				PrintLine(F2, "--(ERROR) Setting date cannot be blank for condition code [S].")
				PrntSSNErr(F2)

			End If
			dtMon = CnvDt("01/01/1800")
		Else
			' isValidDate guards CnvDt2. A date later than dtNow is reported, but dtMon still
			' keeps it, so the recovery check below compares against that value.
			If isValidDate(strText) Then
				dtMon = CnvDt2(strText)
				If dtMon > dtNow Then
					PrintLine(F2, "--(ERROR) Setting date [" & strText & "] is invalid.")
					PrntSSNErr(F2)
				End If
				' Every check below depends on strSetDate, which only FindBadCharStamp fills; with
				' no stamping year, none of them run. Example: setting date 19980315 with stamping
				' year 1997 warns, since "1998" differs.
				If strSetDate <> vbNullString Then
					If VB.Left(strText, 4) <> strSetDate Then
						Print(F2, "--(WARNING) Setting date [" + strText + "] is different ")
						PrintLine(F2, "from possible stamping date [" + strSetDate + "]")
						PrntSSNWarn(F2)
					End If
					If Val(VB.Left(strText, 4)) > 1976 Then
						' Character 22 is the tenth character of the designation field.
						If Mid(DRec, 22, 5) = "TIDAL" Then
							PrintLine(F2, "--(WARNING) Possible invalid designation [" + Trim(Mid(DRec, 13, 50)) + "]")
							PrintLine(F2, TAB(11), "Tidal stations set after 1976 are designated in the format '### ####" & " X'")
							PrintLine(F2, TAB(11), "where '### ####' is the state and station number and 'X' is the letter.")
							PrntSSNWarn(F2)
						End If
					End If

					If CCode = "S" Then
						' Only for condition S. DateDiff counts days from dtMon to dtFirstObs,
						' which is set outside this routine. A setting 400 days before the first
						' observation warns; one 365 days before does not.
						If DateDiff(DateInterval.Day, dtMon, dtFirstObs) > 365 Then
							PrintLine(F2, "--(WARNING) Setting date [" + strText + "] is more than one year before first observation.")
							PrintLine(F2, TAB(11), "This should probably be a recovery description.")
							PrntSSNWarn(F2)
						End If
					End If
				End If
			Else
				PrintLine(F2, "--(ERROR) Setting date [" + strText + "] is invalid.")
				PrntSSNErr(F2)
			End If
		End If


		' Recovery organization category, character 476. It must be blank for S; otherwise, when
		' present, it must be a letter A through M.
		strText = VB.Trim(Mid(DRec, 476, 1))
		If strText <> vbNullString Then
			'08/20/98
			If CCode = "S" Then

				PrintLine(F2, "--(ERROR) Recovery/reporting organization" + " category code [" + strText + "]")
				PrintLine(F2, TAB(11), "must be blank for condition code [S].")
				PrntSSNErr(F2)
			ElseIf Asc(strText) < 65 Or Asc(strText) > 77 Then 
				PrintLine(F2, "--(ERROR) Recovery/reporting organization" + " category code [" + strText + "] is invalid.")
				PrntSSNErr(F2)
			End If
		End If

		' Recovery organization code, characters 477-482, and name, characters 483-562. The code
		' is required for every condition except S and forbidden for S. It then goes through the
		' same NONE, NEWAGY, ChkOrganCode and name-match sequence as the setting organization.
		strText = Mid(DRec, 477, 6)

		Str3 = VB.Trim(Mid(DRec, 483, 80))
		If VB.Trim(strText) = vbNullString Then
			If CCode <> "S" Then
				PrintLine(F2, "--(ERROR) Recovering/reporting organization code" + " cannot be blank for condition code [" + CCode + "].")
				PrntSSNErr(F2)
			End If
		Else
			If CCode = "S" Then
				PrintLine(F2, "--(ERROR) Recovering/reporting organization code" + " must be blank for condition code [S].")
				PrntSSNErr(F2)
			End If
			'08/20/98
			If strText = "NONE" Then
				PrintLine(F2, "--(ERROR) Recovering/reporting organization code [" + strText + "] is invalid for condition code [" + CCode + "].")
				PrntSSNErr(F2)
			ElseIf strText = "NEWAGY" Then 
				If blnInHse Then
					PrintLine(F2, "--(ERROR) Recovering/reporting organization code [NEWAGY]" + " is invalid.")
					PrntSSNErr(F2)
				End If
				If Trim(Str3) = vbNullString Then
					PrintLine(F2, "--(ERROR) Recovering/reporting organization full" + " name/definition cannot be blank for organization code" + " [NEWAGY].")
					PrntSSNErr(F2)
				Else
					' Str3 is trimmed, so the raw column 483 is tested for a leading space.
					If Mid(DRec, 483, 1) = " " Then
						PrintLine(F2, "--(ERROR) The first character of recovering/reporting agency" + " full name/definition cannot be a blank.")
						PrntSSNErr(F2)
					End If
					FindBadCharOrganName(Str3, strBadChar)
					If strBadChar <> vbNullString Then
						PrintLine(F2, "--(ERROR) Invalid character(s) [" + strBadChar + "] found" + " in recovering/reporting agency full name/definition.")
						PrntSSNErr(F2)
					End If
				End If
			ElseIf Not ChkOrganCode(strText) Then 
				PrintLine(F2, "--(ERROR) Recovering/reporting organization logo" + " code [" + strText + "] is invalid for condition code [" + CCode + "]")
				PrntSSNErr(F2)
			ElseIf Trim(Str3) <> vbNullString And Not DoesONameMatchOCode(Str3, strText) Then 
				PrintLine(F2, "--(WARNING) Recovering/reporting organization name [" & Str3 & "]")
				PrintLine(F2, TAB(11), "does not match recovering/reporting" & " organization code [" & strText & "].")
				PrntSSNWarn(F2)
			End If
		End If
		' COP initials, characters 563-565, are kept untrimmed so each character keeps its column.
		' The first two must be letters and the third a letter or space. Example: "AB " passes, "
		' AB" fails on the leading space, and "A1B" fails on the second character.
		strText = Mid(DRec, 563, 3)
		If Trim(strText) <> vbNullString Then
			If Left(strText, 1) = " " Then
				PrintLine(F2, "--(ERROR) First character of COP initials cannot be a space.")
				PrntSSNErr(F2)
			ElseIf Not IsAlpha(Left(strText, 1)) Or Not IsAlpha(Mid(strText, 2, 1)) Then
				PrintLine(F2, "--(ERROR) Invalid character(s) found in COP initials [" + strText + "].")
				PrntSSNErr(F2)
			ElseIf Mid(strText, 3, 1) <> " " And Not IsAlpha(Mid(strText, 3, 1)) Then
				PrintLine(F2, "--(ERROR) Invalid character(s) found in COP initials [" + strText + "].")
				PrntSSNErr(F2)
			End If
		End If

		' Recovery date, characters 566-573, is required for every condition except S and
		' forbidden for S. A valid date must be no later than dtNow and no earlier than dtMon.
		strText = VB.Trim(Mid(DRec, 566, 8))
		If VB.Trim(strText) = vbNullString Then
			If CCode <> "S" Then
				PrintLine(F2, "--(ERROR) Recovery/report date cannot be blank for condition code [" + CCode + "].")
				PrntSSNErr(F2)
			End If
		Else
			If CCode = "S" Then
				PrintLine(F2, "--(ERROR) Recovery/report date must be blank for condition code [S].")
				PrntSSNErr(F2)
			Else
				If Not isValidDate(strText) Then
					PrintLine(F2, "--(ERROR) Invalid recovery/report date [" + strText + "].")
					PrntSSNErr(F2)
				Else
					datR = CnvDt2(strText)
					If datR > dtNow Then
						PrintLine(F2, "--(ERROR) Invalid recovery/report date [" + strText + "].")
						PrntSSNErr(F2)
					ElseIf datR < dtMon Then 
						PrintLine(F2, "--(ERROR) Invalid recovery date [" & strText & "]" & " precedes setting date [" & Format(dtMon, "yyyyMMdd") & "].")
						PrntSSNErr(F2)
					End If
				End If
			End If
		End If

		'07/25/96 - New code.  Added report types (U or X)
		RptType = Mid(DRec, 579, 1)
		' RptType goes back through ByRef even when invalid; only N, H, U, V and X pass.
		Select Case RptType
			Case "N", "H", "U", "V", "X"
				'OK
			Case Else
				PrintLine(F2, "--(ERROR) Report type [" + RptType + "] must be N, H, U, V or X.")
				PrntSSNErr(F2)
		End Select

		' strTextStat is re-read from column 580, the same column as at the start, so the value
		' returned is that raw character. Description source is character 581.
		strTextStat = Mid(DRec, 580, 1)
		str2 = Mid(DRec, 581, 1)

		' N/X/Y allow text status I, N or space; G/O/P also allow C; S allows only C or space and
		' needs description source N. A condition code outside these groups skips both checks.
		Select Case CCode
			Case "N", "X", "Y"
				If Not strTextStat = "I" And Not strTextStat = "N" And Not strTextStat = " " Then
					PrintLine(F2, "--(ERROR) Text status [" + strTextStat + "] is invalid for condition code [" + CCode + "].")
					PrntSSNErr(F2)
				End If
				If str2 <> "D" And str2 <> "N" Then
					PrintLine(F2, "--(ERROR) Description source [" + str2 + "] is invalid for condition code [" + CCode + "].")
					PrntSSNErr(F2)
				End If
			Case "G", "O", "P"
				If Not strTextStat = "C" And Not strTextStat = "I" And Not strTextStat = "N" And Not strTextStat = " " Then
					PrintLine(F2, "--(ERROR) Text status [" + strTextStat + "] is invalid for condition code [" + CCode + "].")
					PrntSSNErr(F2)
				End If
				If str2 <> "D" And str2 <> "N" Then
					PrintLine(F2, "--(ERROR) Description source [" + str2 + "] is invalid for condition code [" + CCode + "].")
					PrntSSNErr(F2)
				End If
			Case "S"
				If Not strTextStat = "C" And Not strTextStat = " " Then
					PrintLine(F2, "--(ERROR) Text status [" + strTextStat + "] is invalid for condition code [" + CCode + "].")
					PrntSSNErr(F2)
				End If
				If str2 <> "N" Then
					PrintLine(F2, "--(ERROR) Description source [" + str2 + "] is invalid for condition code [" + CCode + "].")
					PrntSSNErr(F2)
				End If
		End Select
	End Sub
End Module
