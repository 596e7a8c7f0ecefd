' Wraps the Win32 GetLocaleInfoA call to read locale strings and holds module-wide state used by
' the forms: a caption suffix and a country LCID that defaults to 1031. ECVersionscheck reads
' country to pick the language of its message, so any code that changes country must run before
' that check.
Imports System.Windows.Forms

Module Funktionen

    Public Declare Function GetThreadLocale Lib "kernel32" () As Integer
    Public Declare Function GetSystemDefaultLCID Lib "kernel32" () As Integer
    Public Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale _
    As Integer, ByVal LCType As Integer, ByVal lpLCData As String, ByVal cchData As Integer) As Integer

    Public lastVer As String = ""
    Public country As Integer = 1031
    Public scountry As String = ""
    ''' <summary>
    ''' Starts with three spaces so it reads as a separate part when appended to a caption, as wInfo
    ''' does.
    ''' </summary>
    Public Kopfzeile As String = Space(3) & "CAD-Link 2012.10" & Space(3) & "(c)2011 LORNELOR GmbH&Co.KG"

    ''' <summary>
    ''' Calls the API twice: a zero-length call returns the needed size including the terminating
    ''' null, then a buffer of that many spaces is filled and the null is cut off; if either call
    ''' returns 0, the result is Nothing.
    ''' </summary>
    Function GetUserLocaleInfo(ByVal dwLocaleID As Long, _
    ByVal dwLCType As Long) As String
        Dim r As Long
        Dim s As String
        s = ""
        r = GetLocaleInfo(dwLocaleID, dwLCType, s, Len(s))
        If r Then
            s = Space$(r)
            r = GetLocaleInfo(dwLocaleID, dwLCType, s, Len(s))
            If r Then
                GetUserLocaleInfo = Left$(s, r - 1)
            End If
        End If
    End Function


    Function GetSystemLocaleInfo(ByVal LocaleID As Long) As String
        Dim sBuffer As String
        Dim lSize As Long

        ' string with a 255 characters
        sBuffer = Space$(255)

        ' Uses a fixed 255-character buffer; the returned count includes the null, hence lSize -
        ' 1, and a count of zero leaves the result Nothing.
        lSize = GetLocaleInfo(2048, LocaleID, sBuffer, Len(sBuffer))

        If lSize > 0 Then
            GetSystemLocaleInfo = Left$(sBuffer, lSize - 1)
        End If

    End Function

    Public Function ECVersionscheck(ByVal Ver As Double) As Boolean

        ' Only versions above 2012.1 are rejected, so 2012.1 returns True, while 2012.11 shows the
        ' message and returns False.
        If Ver > 2012.1 Then
            ECVersionscheck = False
            If country = 1031 Or country = 3079 Or country = 2055 Then
                MsgBox("Diese Edgecam CAD-Link Version ist für diese Anwendung noch nicht freigegeben." & vbCrLf & "Bitte kontaktieren Sie ihren Edgecam Händler.", _
                MsgBoxStyle.Critical)
            ElseIf country = 1043 Then
                MsgBox("This Edgecam CAD-Link Version is not released for this application." & vbCrLf & "Please contact your Edgecam dealer.", _
                MsgBoxStyle.Critical)
            Else
                MsgBox("This Edgecam CAD-Link Version is not released for this application." & vbCrLf & "Please contact your Edgecam dealer.", _
                MsgBoxStyle.Critical)
            End If
        Else
            ECVersionscheck = True
        End If

    End Function

End Module
