Option Explicit On

Imports System.Globalization
''' <summary>
''' General helpers: fixed-column formatting, strings and arrays, dates, time zones, validators,
''' lookups, unit conversions and geodesy (GRS 80, metres and radians).
''' </summary>
Partial Module modCalcs

#Region "Formatting"
    ''' <summary>
    ''' Format a value with a mask and pad it on the left to the width of the mask, so that the
    ''' record it goes into keeps its columns. A number, numeric text or a grid cell; Nothing or
    ''' blank gives blanks. The decimal point is "." whatever the culture.
    ''' </summary>
    Public Function Fmt(ByVal vValue As Object, ByVal strMask As String) As String
        Dim strOut As String
        Dim dblValue As Double

        If vValue Is Nothing OrElse IsDBNull(vValue) Then
            Return Space(Len(strMask))
        End If
        If TypeOf vValue Is String Then
            If Trim(vValue) = "" Then Return Space(Len(strMask))
            If Double.TryParse(Trim(vValue), NumberStyles.Float, CultureInfo.InvariantCulture, dblValue) _
                OrElse Double.TryParse(Trim(vValue), NumberStyles.Float, CultureInfo.CurrentCulture, dblValue) Then
                strOut = dblValue.ToString(strMask, CultureInfo.InvariantCulture)
            Else
                strOut = Trim(vValue)
            End If
        ElseIf TypeOf vValue Is IFormattable Then
            strOut = DirectCast(vValue, IFormattable).ToString(strMask, CultureInfo.InvariantCulture)
        Else
            strOut = vValue.ToString
        End If
        If Len(strOut) < Len(strMask) Then strOut = Space(Len(strMask) - Len(strOut)) & strOut
        Return strOut
    End Function

    ''' <summary>
    ''' Numeric text rounded to a number of decimals (blank stays blank).
    ''' </summary>
    Public Function Fmt2(ByVal strValue As String, ByVal intDecimals As Short) As String
        If Trim(strValue) = "" Then Return strValue
        If intDecimals <= 0 Then
            Return Val(strValue).ToString("0", CultureInfo.InvariantCulture)
        End If
        Return Val(strValue).ToString("0." & New String("0"c, intDecimals), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Text left-justified in a field of intWidth characters: padded with blanks or cut.
    ''' </summary>
    Public Function Fmt3(ByVal vText As Object, ByVal intWidth As Integer) As String
        Dim strText As String = ""
        If vText IsNot Nothing AndAlso Not IsDBNull(vText) Then strText = vText.ToString
        If Len(strText) >= intWidth Then Return Left(strText, intWidth)
        Return strText & Space(intWidth - Len(strText))
    End Function

    ''' <summary>
    ''' Same as Fmt (report columns).
    ''' </summary>
    Public Function Fmt4(ByVal vValue As Object, ByVal strMask As String) As String
        Return Fmt(vValue, strMask)
    End Function

    ''' <summary>
    ''' Text right-justified in a field of intWidth characters: padded on the left or cut.
    ''' </summary>
    Public Function Fmt5(ByVal vText As Object, ByVal intWidth As Integer) As String
        Dim strText As String = ""
        If vText IsNot Nothing AndAlso Not IsDBNull(vText) Then strText = vText.ToString
        If Len(strText) >= intWidth Then Return Left(strText, intWidth)
        Return Space(intWidth - Len(strText)) & strText
    End Function

    ''' <summary>
    ''' Number of digits after the decimal point of numeric text; trailing zeros count when
    ''' blnTrailZeros is True.
    ''' </summary>
    Public Function NumDec(ByVal strNum As String, ByVal blnTrailZeros As Boolean) As Short
        Dim intPos As Integer
        Dim strDec As String

        strNum = Trim(strNum)
        intPos = InStr(strNum, ".")
        If intPos = 0 Then Return 0
        strDec = Mid(strNum, intPos + 1)
        If Not blnTrailZeros Then strDec = strDec.TrimEnd("0"c)
        Return CShort(Len(strDec))
    End Function

    ''' <summary>
    ''' Null characters (unwritten parts of fixed-length fields) turned into blanks; the length
    ''' is kept so the columns stay.
    ''' </summary>
    Public Function RemNull(ByVal strText As String) As String
        If strText Is Nothing Then Return ""
        Return Replace(strText, Chr(0), " ")
    End Function
#End Region

End Module
