' Stand-in for the Mellaria.SAF.SAFTypeLibNET type library: the SAF server's interfaces and enums,
' with the members that SAF Agent names. The message box values are those of Visual Basic's
' MsgBoxStyle and MsgBoxResult, which the agent mixes with these.
Imports Mellaria.SAF.SAFParamsTypeLib

Namespace Global.Mellaria.SAF.SAFTypeLibNET

    Public Enum SAFLanguageEnum
        enuENU = 3
        SAFEngLatin = 3
        SAFEstLatin = 4
        SAFRusCyrillic = 5
    End Enum

    ''' <summary>
    ''' The database kinds; the agent only passes the caller's value on.
    ''' </summary>
    Public Enum DBTypeEnum
        DBTypeDefault = 0
    End Enum

    Public Enum SAFMsgBoxStyle
        MsgBoxOK = 0
        MsgBoxOKCancel = 1
        vbOKOnly = 0
        vbOKCancel = 1
        vbYesNoCancel = 3
        vbYesNo = 4
        vbExclamation = 48
    End Enum

    Public Enum SAFMsgBoxResult
        vbOK = 1
        vbCancel = 2
        vbYes = 6
        vbNo = 7
        ssmboxOK = 1
        ssmboxCancel = 2
        ssmboxRetry = 4
        ssmboxYes = 6
        ssmboxNo = 7
    End Enum

    ''' <summary>
    ''' What a server function tells its callback. The progress members share their values with
    ''' those of SAFNotifies.
    ''' </summary>
    Public Enum enuSAFNotifies
        enuSAFNotifyStartProgress = 1
        enuSAFNotifySetProgress = 2
        enuSAFNotifyIncProgress = 3
        enuSAFNotifyProgress = 4
    End Enum

    Public Enum SAFNotifies
        eSAFNotifyStartProgress = 1
        eSAFNotifySetProgress = 2
        eSAFNotifyIncProgress = 3
    End Enum

    Public Enum SAFServerAttributeEnum
        eSAFSvAttSAFSrvDtsName
        eSAFSvAttSAFSrvNoErrorInstr
        eSAFSvAttSAFSrvLanguage
        eSAFSvAttSAFSrvIsNetCompList
    End Enum

    Public Enum ISAFConnectAttributeEnum
        eSAFCnAttLanguage
    End Enum

    ''' <summary>
    ''' What a server function calls back while it runs.
    ''' </summary>
    Public Interface ISAFCallback
        Function CallBack(callerID As Integer, sCommand As String, Optional sMessage As String = "", Optional vParam As Object = Nothing) As Object
        Function InputBox(callerID As Integer, ByRef Params As ISAFParams, Optional Buttons As SAFMsgBoxStyle = SAFMsgBoxStyle.MsgBoxOKCancel, Optional Title As String = "") As Boolean
        Function MsgBox(callerID As Integer, Prompt As String, Optional Buttons As SAFMsgBoxStyle = SAFMsgBoxStyle.MsgBoxOK, Optional Title As String = "", Optional Helpfile As String = "", Optional Context As Integer = 0) As SAFMsgBoxResult
        ''' <summary>
        ''' False asks the server function to stop.
        ''' </summary>
        Function Notify(callerID As Integer, eNotify As enuSAFNotifies, Optional sMessage As String = "", Optional vParam As Object = Nothing) As Boolean
    End Interface

    Public Interface ISAFConnect
        Property Attributes(Attribute As ISAFConnectAttributeEnum) As Object
    End Interface

    ''' <summary>
    ''' An object of one SAF type, opened with a filter.
    ''' </summary>
    Public Interface ISAFObject
        Sub Execute(FuncName As String, Params As ISAFParams, Options As Integer)
        Sub Requery(Data As Boolean, Columns As Boolean, Children As Boolean)
    End Interface

    Public Interface ISAFServer
        Property Attributes(Attribute As SAFServerAttributeEnum) As Object
        ReadOnly Property SAFConnect As ISAFConnect
        Function newISAFParams() As ISAFParams
        Sub Execute(FuncName As String, Params As ISAFParams)
        Sub SAFInit(DBSource As String, Username As String, Password As String, Silent As Boolean, DBType As DBTypeEnum)
        Sub SAFClose()
        Function InitObject(SAFType As String, Fields As String, Filter As String, Order As String, Options As Integer) As ISAFObject
        Function Translate(Text As String, FromLang As SAFLanguageEnum, ToLang As SAFLanguageEnum) As String
    End Interface

End Namespace
