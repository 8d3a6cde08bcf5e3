' Checks a record's descriptive text against formatting and content conventions, writing
' "--(ERROR)" or "--(WARNING)" lines to file number F2. Each message is followed by a call to
' PrntSSNErr or PrntSSNWarn. Character scanning is done by FindBadCharTitle, which fills a string
' of bad characters and flags for phone numbers, geographic positions and extra carriage returns.
' After that come independent phrase checks, a text status branch on strTxtStat that also uses
' CCode, and closing checks for historical text, superfluous phrases and the final period.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module modChkDFile
	
    ' ********************************************************************************************************
    ' *** SUBROUTINES FOR CHECKING SSN FILES
    ' ********************************************************************************************************
    ' **** This code checks the descriptive text
    Private Sub ChkDescText(ByRef strText As String, ByRef strTxtStat As String, ByRef MCode As String, ByRef F2 As Short, ByVal blnSupThreeChk As Boolean)
		
		' Filled by FindBadCharTitle with any invalid characters; it stays empty when the text is
		' too long to be scanned.
		Dim strBadChars As String
		
		' Set by FindBadCharTitle and never assigned here, so they stay False when the scan is
		' skipped.
		Dim blnPhoneNoFound As Boolean
		Dim blnGeoPosFound As Boolean
		' Number of matches for a single distance unit; it is not a total across all units.
		Dim intNumDistText As Integer
		' True if any of several location phrases appear; it decides whether the paragraph check
		' runs for status C.
		Dim blnLocCommentFound As Boolean
		Dim blnXCRLFFound As Boolean
        Dim strNewText As String
		
		Dim blnMarkNFSSFound As Boolean
		' Number of vbCr characters, used to judge whether the text has three paragraphs.
		Dim intNumCharsInText As Integer
		
		strNewText = ""
		strBadChars = ""
		' Text over 4900 characters gets only the length error. The leading-blank check and the
		' character scan are skipped, so the bad character, phone and position warnings cannot
		' appear for it.
		If Len(strText) <= 4900 Then
			If VB.Left(strText, 1) = " " Then
				PrintLine(F2, "--(ERROR) " & "The first character in the text cannot be blank.")
				PrntSSNErr(F2)
			End If
            ' All four ByRef results come back from this call and drive the next four checks.
            Call FindBadCharTitle(strText, strBadChars, blnPhoneNoFound, blnXCRLFFound, blnGeoPosFound)
        Else
			PrintLine(F2, "--(ERROR) Descriptive text record exceeds allowable length.")
			PrntSSNErr(F2)
		End If
		If strBadChars <> "" Then
			PrintLine(F2, "--(ERROR) " & "Invalid character(s) [" & strBadChars & "] found in descriptive text.")
			PrntSSNErr(F2)
        End If
        If blnPhoneNoFound = True Then
            PrintLine(F2, "--(WARNING) " & "Possible phone number(s) found in descriptive text.")
            PrintLine(F2, TAB(11), "Remove any personal or private phone numbers.")
            PrntSSNWarn(F2)
        End If
        If blnGeoPosFound = True Then
            PrintLine(F2, "--(WARNING) " & "Possible geographic position found in descriptive text.")
            PrintLine(F2, TAB(11), "Use position form for geographic position of mark.")
            PrntSSNWarn(F2)
        End If
		' Plain substring tests on the raw text; each issue raises at most one warning, however
		' often it occurs.
		If InStr(1, strText, " .") > 0 Then
			PrintLine(F2, "--(WARNING) " & "No spaces should precede a period in descriptive text.")
			PrntSSNWarn(F2)
		End If
		If InStr(1, strText, ",  ") > 0 Then
			PrintLine(F2, "--(WARNING) " & "One space should follow a comma in descriptive text.")
			PrntSSNWarn(F2)
		End If
		' Three CR/LF pairs in a row means two or more blank lines between paragraphs.
		If InStr(1, strText, vbCrLf & vbCrLf & vbCrLf) > 0 Then
			PrintLine(F2, "--(WARNING) " & "Only one blank line allowed between paragraphs in descriptive text.")
			PrntSSNWarn(F2)
        End If
		' Covers carriage returns flagged by the scan, separately from the triple CR/LF test
		' above.
		If blnXCRLFFound Then
			PrintLine(F2, "--(WARNING) " & "Extra carriage return(s) found in descriptive text.")
			PrntSSNWarn(F2)
		End If
		' " DEGREES ABOVE " counts as an exception only when it is the sole form. Text containing
		' both " DEGREES " alone and " DEGREES ABOVE " still gets no warning, because the second
		' test fails.
		If InStr(1, strText, " DEGREES ") > 0 And InStr(1, strText, " DEGREES ABOVE ") = 0 Then
			PrintLine(F2, "--(WARNING) " & "Do not use bearings in descriptive text.")
			PrintLine(F2, TAB(11), "Use general compass headings instead, such as 'NORTH-NORTHEAST'.")
			PrntSSNWarn(F2)
		End If
		
		' Patterns are tried in order and the next one is tried only while the count is below 2.
		' Each try overwrites the count, so units are never added together. Example: one " FT "
		' plus one " FEET" gives 1, then 0, then 1, then 0, 0, 0, and ends at 0.
		intNumDistText = modCalcs.StringCount(strText, " FT ")
		If intNumDistText < 2 Then _
			intNumDistText = modCalcs.StringCount(strText, " FT)")
		If intNumDistText < 2 Then _
			intNumDistText = modCalcs.StringCount(strText, " FEET")
		If intNumDistText < 2 Then _
			intNumDistText = modCalcs.StringCount(strText, " METER")
		If intNumDistText < 2 Then _
			intNumDistText = modCalcs.StringCount(strText, " M ")
		If intNumDistText < 2 Then _
			intNumDistText = modCalcs.StringCount(strText, " YD")
		
		' Any single match sets the flag. "AT " also matches inside words such as "THAT ".
		blnLocCommentFound = False
		If InStr(1, strText, "LOCATED") > 0 Then _
			blnLocCommentFound = True
		If InStr(1, strText, "ABOUT") > 0 Then _
			blnLocCommentFound = True
		If InStr(1, strText, "AT ") > 0 Then _
			blnLocCommentFound = True
		If InStr(1, strText, " IS ") > 0 Then _
			blnLocCommentFound = True
		' These searches start at position 2, so a match that begins with the first character is
		' ignored.
		If InStr(2, strText, " MI ") > 0 Then _
			blnLocCommentFound = True
		If InStr(2, strText, " MILE") > 0 Then _
			blnLocCommentFound = True
		If InStr(2, strText, " KM ") > 0 Then _
			blnLocCommentFound = True
		' Text that starts with "IN" counts as a location even without the other phrases.
		If VB.Left(strText, 2) = "IN" Then _
			blnLocCommentFound = True
		' Complete text must be present and needs two distances, a location and three paragraphs.
		' Incomplete text is judged by CCode. Status N expects empty text. A single space is its
		' own error; any other value, including an empty string, falls to Case Else.
		Select Case strTxtStat
			Case "C"
				If Len(Trim(strText)) = 0 Then
					PrintLine(F2, "--(WARNING) " & "No descriptive text found for text status [C]omplete.")
					PrntSSNWarn(F2)
				Else
					' When MCode is numeric, the distance warning is skipped.
					If intNumDistText < 2 And Not IsNumeric(MCode) Then
						PrintLine(F2, "--(WARNING) " & "Two or more reference distances not found in descriptive text")
						PrintLine(F2, TAB(11), "for text status [C]omplete.  Five reference distances are recommended.")
						PrntSSNWarn(F2)
					End If
					If blnLocCommentFound = False Then
						PrintLine(F2, "--(WARNING) " & "No general location found in descriptive text")
						PrintLine(F2, TAB(11), "for text status [C]omplete.")
						PrntSSNWarn(F2)
					Else
						' Runs only when a location phrase was found. Fewer than 2 carriage
						' returns means at most two paragraphs. A True blnSupThreeChk turns this
						' warning off.
						intNumCharsInText = modCalcs.CharacterCount(strText, vbCr)
						If intNumCharsInText < 2 And blnSupThreeChk = False Then
							PrintLine(F2, "--(WARNING) " & "Three-paragraph format expected for text status [C]omplete.")
							PrntSSNWarn(F2)
						End If
					End If
					' Checked for status C only, and only when the text is not blank.
					If InStr(1, strText, "RECOVERED AS DESCRIBED") > 0 Then
						PrintLine(F2, "--(WARNING) " & "Recovery note(s) found in descriptive text for text status")
						PrintLine(F2, TAB(11), "[C]omplete.  Use Rec code 'M'odify instead.")
						PrntSSNWarn(F2)
					End If
				End If
			' Warns only on blank text. The message depends on CCode, and code G never produces
			' it.
			Case "I"
				Select Case CCode
					Case "G" 'Do not complain if still missing
					Case "N"
						If Len(Trim(strText)) = 0 Then
							PrintLine(F2, "--(WARNING) " & "No descriptive text found for a non-recovered mark.")
							PrntSSNWarn(F2)
						End If
					Case "X"
						If Len(Trim(strText)) = 0 Then
							PrintLine(F2, "--(WARNING) " & "No descriptive text found for a destroyed mark.")
							PrntSSNWarn(F2)
						End If
					Case Else
						If Len(Trim(strText)) = 0 Then
							PrintLine(F2, "--(WARNING) " & "No descriptive text found for text status [I]ncomplete.")
							PrntSSNWarn(F2)
						End If
				End Select
            ' Text that is present gets one warning. Blank text still gets a warning for CCode N
            ' or X.
            Case "N"
				If Trim(strText) <> "" Then
					PrintLine(F2, "--(WARNING) " & "Descriptive text found for text status [N].")
					PrntSSNWarn(F2)
                ElseIf Trim(strText) = "" Then
                    If CCode = "N" Then
                        If Len(Trim(strText)) = 0 Then
                            PrintLine(F2, "--(WARNING) " & "No descriptive text found for a non-recovered mark.")
                            PrntSSNWarn(F2)
                        End If
                    ElseIf CCode = "X" Then
                        If Len(Trim(strText)) = 0 Then
                            PrintLine(F2, "--(WARNING) " & "No descriptive text found for a destroyed mark.")
                            PrntSSNWarn(F2)
                        End If
                    End If
                End If

            ' Matches exactly one space character.
            Case " "
				PrintLine(F2, "--(ERROR) " & "Text status cannot be blank.")
				PrintLine(F2, TAB(11), "Valid values are: (C)omplete, (I)ncomplete, (N)o text.")
				PrntSSNErr(F2)
			Case Else
				PrintLine(F2, "--(ERROR) Text status [" & strTxtStat & "] is invalid.")
				PrintLine(F2, TAB(11), "Valid values are: (C)omplete, (I)ncomplete, (N)o text.")
				PrntSSNErr(F2)
		End Select
        ' The ElseIf chain stops at the first historical marker, so at most one warning comes from
        ' it.
        blnMarkNFSSFound = False
        If InStr(1, strText, "DESCRIBED BY NATIONAL GEODETIC SURVEY ") > 0 Then
            blnMarkNFSSFound = True
        ElseIf InStr(1, strText, "DESCRIBED BY COAST AND GEODETIC SURVEY ") > 0 Then
            blnMarkNFSSFound = True
        ElseIf InStr(1, strText, "STATION RECOVERY (") > 0 Then
            blnMarkNFSSFound = True
        ElseIf InStr(1, strText, "        STATION DESCRIPTION         ") > 0 Then
            blnMarkNFSSFound = True
        ElseIf InStr(1, strText, "RECOVERY NOTE BY") > 0 Then
            blnMarkNFSSFound = True
        End If
        If blnMarkNFSSFound = True Then
            PrintLine(F2, "--(WARNING) " & "Text may contain historical text.")
            PrintLine(F2, TAB(11), "Please remove any historical text from description.")
            PrntSSNWarn(F2)
        End If
        If InStr(1, strText, "GENERAL STATION LOCATION-") > 0 Then
            PrintLine(F2, "--(WARNING) " & "Superfluous text found [GENERAL STATION LOCATION-].")
            PrntSSNWarn(F2)
        End If
        If InStr(1, strText, "TO REACH NARRATIVE-") > 0 Then
            PrintLine(F2, "--(WARNING) " & "Superfluous text found [TO REACH NARRATIVE-].")
            PrntSSNWarn(F2)
        End If
        If InStr(1, strText, "MONUMENT DESCRIPTION AND MEASUREMENTS-") > 0 Then
            PrintLine(F2, "--(WARNING) " & "Superfluous text found [MONUMENT DESCRIPTION AND MEASUREMENTS-].")
            PrntSSNWarn(F2)
        End If
        If InStr(1, strText, "DISK STAMPED") > 0 Then
            PrintLine(F2, "--(WARNING) " & "Disk stamping not needed in descriptive text.")
            PrntSSNWarn(F2)
        End If
        If InStr(1, strText, "AND LEVELED TO") > 0 Then
            PrintLine(F2, "--(WARNING) " & "Do not put observation information in descriptive text.")
            PrntSSNWarn(F2)
        End If
        If InStr(1, strText, "A STANDARD DISK") > 0 Then
            PrintLine(F2, "--(WARNING) " & "Superfluous text found [A STANDARD DISK].")
            PrintLine(F2, TAB(11), "Disk attributes are generally covered in the description header.")
            PrntSSNWarn(F2)
        End If
        ' Fires when the text starts with "NOT FOUND" or contains either not-found phrase, unless
        ' CCode is already "N".
        If VB.Left(strText, 9) = "NOT FOUND" Or InStr(1, strText, "MARK NOT FOUND") > 0 Or InStr(1, strText, "STATION NOT FOUND") > 0 Then
            If CCode <> "N" Then
                PrintLine(F2, "--(WARNING) " & "Text indicates mark not found with condition code [" & CCode & "].")
                PrntSSNWarn(F2)
            End If
        End If
        If InStr(1, strText, "SUITABLE FOR GPS") > 0 Then
            PrintLine(F2, "--(WARNING) " & "Do not put GPS suitability in descriptive text.")
            PrntSSNWarn(F2)
        End If
        ' Warns only when CharacterCount returns more than 1 for this phrase.
        If modCalcs.CharacterCount(strText, " IT IS ") > 1 Then
            PrintLine(F2, "--(WARNING) " & "Descriptive text may contain unnecessary 'IT IS' phrases.")
            PrntSSNWarn(F2)
        End If
        ' Uses the trimmed text, so trailing blanks do not hide a missing period. Blank text is
        ' exempt.
        If Trim(strText) <> "" And VB.Right(Trim(strText), 1) <> "." Then
            PrintLine(F2, "--(WARNING) " & "Ending period expected.")
            PrntSSNWarn(F2)
        End If
    End Sub
End Module
