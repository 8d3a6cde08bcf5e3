' Decides whether a two-character state code and a two-character horizontal datum code form an
' accepted pair. An outer Select Case on the datum code picks the rule, and the state code is then
' checked against a list or against a single code.
Option Strict Off
Option Explicit On
Partial Module modChkDFile
    ''' <summary>
    ''' Neither ByRef argument is changed. A datum code that is empty, Nothing or not listed reaches
    ''' the outer Case Else and returns False.
    ''' </summary>
    Function IsValidDatumCombo(ByRef strState As String, ByRef strHorDatum As String) As Boolean

        'Generic
        Select Case strHorDatum
            ' An unknown datum is accepted with any state code, even an empty one.
            Case "00" 'Unknown
                IsValidDatumCombo = True
            Case "27" 'NAD27
                Select Case strState
                    ' Only these codes pass with NAD27. For example, "HI" with "27" falls to Case
                    ' Else and returns False.
                    Case "AK", "AL", "AR", "AZ", "CA", "CO", "CT", "DC", "DE", "FL", "GA", "IA", "ID", "IL", "IN", "KS", "KY", "LA", "MA", "MD", "ME", "MI", "MN", "MO", "MS", "MT", "NC", "ND", "NE", "NH", "NJ", "NM", "NV", "NY", "OH", "OK", "OR", "PA", "RI", "SC", "SD", "TN", "TX", "UT", "VA", "VT", "WA", "WI", "WV", "WY"
                        IsValidDatumCombo = True
                    Case Else
                        IsValidDatumCombo = False
                End Select
            Case "83" ' NAD83
                Select Case strState
                    ' Every NAD83 branch returns True, so splitting the codes across four Case
                    ' lists only groups them. A state code matching any of the four lists passes.
                    Case "AK", "AL", "AR", "AS", "AZ", "CA", "CO", "CT", "CQ", "DC", "DE", "ES", "FL", "FM", "GA", "GJ", "GU", "GT", "HI", "HO", "IA", "ID", "IL", "IN", "KS", "KY", "LA", "MA", "MD", "ME", "MI", "ML", "MN", "MO", "MQ", "MS", "MT", "NC", "ND", "NE", "NH", "NJ", "NM", "NU", "NV", "NY", "OH", "OK", "OR", "PA", "PR", "PW", "RI", "SC", "SD", "TN", "TQ", "TX", "UM", "UT", "VA", "VQ", "VT", "WA", "WI", "WV", "WY"
                        IsValidDatumCombo = True
                    Case "AB", "BC", "MB", "NB", "NF", "NN", "NS", "NW", "ON", "PE", "PQ", "SK", "YK"
                        IsValidDatumCombo = True
                    Case "AG", "BN", "BS", "CC", "CH", "CL", "CM", "CZ", "DF", "DU", "GB", "GR", "HD", "JL", "MC", "MF", "MJ", "MX", "NA", "NL", "OX", "PU", "QA", "QR", "SB", "SI", "SL", "TB", "TL", "TM", "VL", "YU", "ZC"
                        'Mexico
                        IsValidDatumCombo = True
                    Case "VI"
                        'US Virgin Island
                        IsValidDatumCombo = True
                    Case Else
                        IsValidDatumCombo = False
                End Select
            ' From here on, each datum code passes only when the state code is the same text. For
            ' example, "GU" with "GU" returns True, and "PR" with "GU" returns False. These state
            ' codes also pass under "83".
            Case "AS" 'American Samoa
                If strState = "AS" Then
                    IsValidDatumCombo = True
                Else
                    IsValidDatumCombo = False
                End If
            Case "GU" 'Guam
                If strState = "GU" Then
                    IsValidDatumCombo = True
                Else
                    IsValidDatumCombo = False
                End If
            Case "HI" 'Hawaii
                If strState = "HI" Then
                    IsValidDatumCombo = True
                Else
                    IsValidDatumCombo = False
                End If
            Case "MQ" 'Midway Islands 1961
                If strState = "MQ" Then
                    IsValidDatumCombo = True
                Else
                    IsValidDatumCombo = False
                End If
            Case "PR" 'Puerto Rico
                If strState = "PR" Then
                    IsValidDatumCombo = True
                Else
                    IsValidDatumCombo = False
                End If
            ' Any other datum code is rejected whatever the state code is.
            Case Else
                IsValidDatumCombo = False
        End Select

    End Function

End Module
