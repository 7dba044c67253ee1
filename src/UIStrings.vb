' Holds UI captions in English and Estonian in a two-dimensional table indexed by string ID and
' language, and returns them through SStr. SStr fills the table through LoadSAFStrings when
' m_Loaded is false. It then reads the cell for the current SAFLang, falls back to English, and
' substitutes numbered placeholders with caller tokens. Map_Str writes one row per ID and copies
' English into any language left empty.
Option Compare Text
Option Strict On
Option Explicit On
Option Infer Off

Imports Mellaria.SAF.SAFTypeLibNET


Module UIStrings
    ''' <summary>
    ''' strzFirst and strzLast only bound the valid range; SStr returns an empty string for either
    ''' of them.
    ''' </summary>
    Public Enum safStrings
        strzFirst = 0
        strYes
        strNo
        strCancel
        str_cmdOK
        str_cmdCancel
        str_cmdClear
        strQueue
        strTable
        strSessionID
        strFuncName
        strCompleted
        strStarted
        strAdded
        strError
        strCancelled
        strExit
        strmboxAbort
        strmboxCancel
        strmboxHelp
        strmboxIgnore
        strmboxNo
        strmboxOK
        strmboxRetry
        strmboxYes
        strmboxReport
        strmboxDontDisplay
        strzLast
    End Enum

    ''' <summary>
    ''' Selects the column SStr reads; values outside SAFEngLatin..SAFRusCyrillic make SStr use the
    ''' English column.
    ''' </summary>
    Public SAFLang As SAFLanguageEnum

    Private strArray(,) As String
    Private m_Loaded As Boolean
    Private Sub LoadSAFStrings()
        ' The rows for strzFirst and strzLast are never filled.
        ReDim strArray(safStrings.strzLast, SAFLanguageEnum.SAFRusCyrillic) ' first dim: StrID; 2nd dim: SAFLanguage (3-5)
        Map_Str(safStrings.strYes, s_Eng:="Yes", s_Est:="Jah")
        Map_Str(safStrings.strNo, s_Eng:="No", s_Est:="Ei")
        Map_Str(safStrings.strCancel, s_Eng:="Cancel", s_Est:="Katkestatud")
        Map_Str(safStrings.strCancelled, s_Eng:="Task cancelled", s_Est:="Arvutamine katkestatud")
        Map_Str(safStrings.strCompleted, s_Eng:="Task completed", s_Est:="Arvutamine l" & ChrW(245) & "petatud")
        Map_Str(safStrings.strAdded, s_Eng:="Task added", s_Est:="Lisatud j" & ChrW(228) & "rjekorda")
        Map_Str(safStrings.strStarted, s_Eng:="Task started", s_Est:="Arvutamine alustatud")
        Map_Str(safStrings.strError, s_Eng:="Error occured", s_Est:="Tekkis viga")
        Map_Str(safStrings.strFuncName, s_Eng:="Function:", s_Est:="Tegevus:")
        Map_Str(safStrings.strQueue, s_Eng:="Queue:", s_Est:="J" & ChrW(228) & "rjekord:")
        Map_Str(safStrings.strTable, s_Eng:="Table:", s_Est:="Tabel:")
        Map_Str(safStrings.strSessionID, s_Eng:="Session ID:", s_Est:="Sessiooni ID:")
        Map_Str(safStrings.strExit, s_Eng:="Exit", s_Est:="V" & ChrW(228) & "lju")
        Map_Str(safStrings.str_cmdOK, s_Eng:="&OK", s_Est:="&OK")
        Map_Str(safStrings.str_cmdCancel, s_Eng:="&Cancel", s_Est:="Ka&tkesta")
        Map_Str(safStrings.str_cmdClear, s_Eng:="Clear", s_Est:="T" & ChrW(252) & "hjenda")
        'VB message box:
        Map_Str(safStrings.strmboxOK, s_Eng:="&OK", s_Est:="&OK")
        Map_Str(safStrings.strmboxAbort, s_Eng:="&Abort", s_Est:="K&atkesta")
        Map_Str(safStrings.strmboxCancel, s_Eng:="&Cancel", s_Est:="Ka&tkesta")
        Map_Str(safStrings.strmboxIgnore, s_Eng:="&Ignore", s_Est:="&Ignoreeri")
        Map_Str(safStrings.strmboxHelp, s_Eng:="&Help", s_Est:="A&bi")
        Map_Str(safStrings.strmboxNo, s_Eng:="&No", s_Est:="&Ei")
        Map_Str(safStrings.strmboxRetry, s_Eng:="&Retry", s_Est:="P&roovi veel")
        Map_Str(safStrings.strmboxYes, s_Eng:="&Yes", s_Est:="&Jah")
        Map_Str(safStrings.strmboxReport, s_Eng:="Re&port...", s_Est:="Re&port...")
        Map_Str(safStrings.strmboxDontDisplay, s_Eng:="&Don't display this dialog", s_Est:=ChrW(196) &
                "ra seda dialoogi enam &n" & ChrW(228) & "ita")

    End Sub
    Private Sub Map_Str(ByRef StrID As safStrings, ByRef s_Eng As String, ByRef s_Est As String, _
                Optional ByRef s_Rus As String = "")
        ' No caller passes s_Rus, so every Russian cell ends up holding the English text.
        strArray(StrID, SAFLanguageEnum.SAFEngLatin) = s_Eng
        strArray(StrID, SAFLanguageEnum.SAFEstLatin) = _
            If(Len(s_Est) > 0, s_Est, s_Eng)
        strArray(StrID, SAFLanguageEnum.SAFRusCyrillic) = _
            If(Len(s_Rus) > 0, s_Rus, s_Eng)
    End Sub

    ''' <summary>
    ''' Placeholders are %1, %2 and so on, matched to Tokens(0), Tokens(1); for example SStr(id,
    ''' "A", "B") turns "%1 and %2" into "A and B".
    ''' </summary>
    Function SStr(ByVal StrID As safStrings, ParamArray Tokens() As Object) As String
        SStr = "" ' init, set later (if ok)
        ' Any runtime error, such as a token that CStr cannot convert, ends the function and
        ' returns whatever SStr held at that moment, possibly only partly substituted.
        On Error GoTo GetOut
        If Not m_Loaded Then LoadSAFStrings()
        If StrID > safStrings.strzFirst AndAlso StrID < safStrings.strzLast Then
            If (SAFLang >= SAFLanguageEnum.SAFEngLatin) And _
                    (SAFLang <= SAFLanguageEnum.SAFRusCyrillic) Then
                SStr = strArray(StrID, SAFLang)
            End If
            ' This also covers a language whose cell was left empty.
            If Len(SStr) = 0 Then SStr = strArray(StrID, SAFLanguageEnum.SAFEngLatin)
            If Not IsNothing(Tokens) Then
                Dim li As Int32
                ' Replacing from the highest index down stops %1 from matching the start of %10 or
                ' %11 before those are substituted. With no tokens the array is empty and the loop
                ' does not run.
                For li = UBound(Tokens) To LBound(Tokens) Step -1
                    SStr = Replace(SStr, "%" & CStr(li + 1), CStr(Tokens(li)), , , CompareMethod.Text)
                Next li
            End If
        Else
            SStr = ""
        End If
GetOut:
    End Function

End Module
