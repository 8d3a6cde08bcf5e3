Option Strict Off
Option Explicit On

''' <summary>
''' Globals shared by the forms and modules: file names of the session, the web and FTP bases
''' read from Calibrate.ini, the .des header values and the station index filled by ReIndex.
''' </summary>
Module modGlobals
    Public TraFileName As String = "" 'traverse (.tra) file of this session
    Public DesFile As String = "" 'station record (.des) file
    Public HdrFile, InxFile, ErrFile, POIFile As String 'names derived from DesFile
    Public BbkObsFile As String = "" 'bluebook observation file derived from DesFile
    Public SupportFilePath As String = "" 'folder of the support files, ends in "\"
    Public HelpFilePath As String = "" 'help file named in Calibrate.ini
    Public BaseUrl As String = "" 'web server, from Calibrate.ini
    Public BaseFtp As String = "" 'FTP server, from Calibrate.ini

    'values of the .des header record and the data set
    Public gblState As String = "" '2 character state code
    Public gblCounty As String = ""
    Public gblCountry As String = "" '2 character country code
    Public gblAgency As String = "" '6 character agency symbol
    Public gblRevision As String = "00" 'revision of the data set
    Public gblProjTitle As String = ""
    Public gblCOP As String = "" '3 character chief of party initials
    Public gblLatShift As String = ""
    Public gblLonShift As String = ""
    Public gblVOrder As String = ""
    Public gblVClass As String = ""
    Public gblZone1 As String = ""
    Public gblHorzDatum As String = ""
    Public gblVertDatum As String = ""

    'station serial numbers of the .des file, filled by ReIndex
    Public LowSSN As Integer
    Public HighSSN As Integer
    Public LastSSN As Integer
    Public RecordNumber(0 To 9999) As Integer 'record of each station number, 0 when absent

    'open state of the description forms
    Public blnWebRecFormActive As Boolean
    Public blnHistTextFormActive As Boolean
    Public blnErrFormActive As Boolean
    Public blnDiscrepFormActive As Boolean

    Public Enum EnumReturnDataTypes
        ShortTextAllData
        ShortTextNoMarkup
    End Enum
End Module
