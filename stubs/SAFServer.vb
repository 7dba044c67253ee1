' Stand-in for SAFServer.SAFServ, the SAF application server, which is not rebuilt here. It keeps
' its attributes, connects any user but one with an empty name, and its objects' functions only
' ask the callback, report progress step by step and stop when the callback says so.
Imports Mellaria.SAF.SAFParamsTypeLib
Imports Mellaria.SAF.SAFTypeLibNET
Imports Mellaria.SAF.ServFunctions

Namespace Global.SAFServer

    Public Class SAFServ
        Implements ISAFServer

        ''' <summary>
        ''' The error that SAFInit raises for an empty user name.
        ''' </summary>
        Public Const ErrNoUser As Integer = vbObjectError + 600

        Private mAttributes As New SAFParams
        Private mConnect As SAFConnect
        Private mAppName As String

        Public Property Attributes(Attribute As SAFServerAttributeEnum) As Object Implements ISAFServer.Attributes
            Get
                Return mAttributes.Value(Attribute.ToString())
            End Get
            Set(v As Object)
                mAttributes.Value(Attribute.ToString()) = v
            End Set
        End Property

        Public ReadOnly Property SAFConnect As ISAFConnect Implements ISAFServer.SAFConnect
            Get
                Return mConnect
            End Get
        End Property

        Public Function newISAFParams() As ISAFParams Implements ISAFServer.newISAFParams
            Return New SAFParams
        End Function

        Public Sub Execute(FuncName As String, Params As ISAFParams) Implements ISAFServer.Execute
            If FuncName = "AppName" Then mAppName = CStr(ParamsValue(Params, "AppName"))
        End Sub

        Public Sub SAFInit(DBSource As String, Username As String, Password As String, Silent As Boolean, DBType As DBTypeEnum) Implements ISAFServer.SAFInit
            If Username = "" Then Err.Raise(ErrNoUser, "SAFServ", "No user name was given for " & DBSource)
            mConnect = New SAFConnect
        End Sub

        Public Sub SAFClose() Implements ISAFServer.SAFClose
            mConnect = Nothing
        End Sub

        Public Function InitObject(SAFType As String, Fields As String, Filter As String, Order As String, Options As Integer) As ISAFObject Implements ISAFServer.InitObject
            If mConnect Is Nothing Then Err.Raise(vbObjectError + 601, "SAFServ", "Not connected")
            Return New SAFObject(Filter)
        End Function

        ''' <summary>
        ''' The stand-in has no dictionary, so every text stays as it is.
        ''' </summary>
        Public Function Translate(Text As String, FromLang As SAFLanguageEnum, ToLang As SAFLanguageEnum) As String Implements ISAFServer.Translate
            Return Text
        End Function
    End Class

    Public Class SAFConnect
        Implements ISAFConnect

        Private mAttributes As New SAFParams

        Public Property Attributes(Attribute As ISAFConnectAttributeEnum) As Object Implements ISAFConnect.Attributes
            Get
                Return mAttributes.Value(Attribute.ToString())
            End Get
            Set(v As Object)
                mAttributes.Value(Attribute.ToString()) = v
            End Set
        End Property
    End Class

    Public Class SAFObject
        Implements ISAFObject

        Private mFilter As String

        Public Sub New(Filter As String)
            mFilter = Filter
        End Sub

        ''' <summary>
        ''' Params: CallBack, Steps, and optionally Prompt with Buttons, asked first, and ReturnID,
        ''' which gets the id of the filter when every step ran.
        ''' </summary>
        Public Sub Execute(FuncName As String, Params As ISAFParams, Options As Integer) Implements ISAFObject.Execute
            Dim CallBack As ISAFCallback = ParamsValue(Params, "CallBack")
            Dim Steps As Integer = CInt(ParamsValue(Params, "Steps"))
            If Params.Exists("Prompt") Then CallBack.MsgBox(0, CStr(ParamsValue(Params, "Prompt")), CInt(ParamsValue(Params, "Buttons")))
            If Not CallBack.Notify(0, enuSAFNotifies.enuSAFNotifyStartProgress, FuncName, Steps) Then Exit Sub
            For i As Integer = 1 To Steps
                Threading.Thread.Sleep(300)
                If Not CallBack.Notify(0, enuSAFNotifies.enuSAFNotifySetProgress, "step " & i & " of " & Steps, i) Then Exit Sub
            Next
            If Params.Exists("ReturnID") Then ParamsValue(Params, "ReturnID") = mFilter.Substring(mFilter.IndexOf("=") + 1)
        End Sub

        Public Sub Requery(Data As Boolean, Columns As Boolean, Children As Boolean) Implements ISAFObject.Requery
        End Sub
    End Class

End Namespace
