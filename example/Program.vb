' The example host: it does the SAF application's part, driving SAFAction with the actions given
' on its command line and printing each event that comes back.
Imports Mellaria.SAF.SAFAgent
Imports Mellaria.SAF.SAFParamsTypeLib
Imports Mellaria.SAF.SAFTypeLibNET
Imports Mellaria.SAF.ServFunctions

''' <summary>
''' Runs the example host from the command line: options are read first, then a logon Params is
''' built and handed to the agent. With --msgbox it asks the agent's MsgBox callback once and prints
''' the answer. Otherwise it adds each remaining ACTION argument as an action and runs a message
''' loop. Completed, Cancelled and ErrorOccured events each count as one outcome through Outcome,
''' and the loop ends once the outcomes equal the actions added. Notify events are printed but not
''' counted.
''' </summary>
Module Program
    Private WithEvents Agent As SAFAction
    ''' <summary>
    ''' Number of actions added; Outcome compares its own count against this to end the loop.
    ''' </summary>
    Private Actions As Integer
    Private Outcomes As Integer

    ''' <summary>
    ''' [--user NAME] [--lang N] [--name NAME] [--returnid] ACTION... where an ACTION is
    ''' SAFType/FuncName/ID/Steps[/Buttons/Prompt], or [--lang N] --msgbox Buttons Prompt.
    ''' </summary>
    <STAThread>
    Function Main(args As String()) As Integer
        Dim User As String = Environment.UserName
        Dim Lang As Integer = SAFLanguageEnum.SAFEngLatin
        Dim Name As String = ""
        Dim ReturnID As Boolean = False
        Dim MsgBoxArgs As String() = Nothing
        Dim i As Integer = 0
        ' Stops at the first argument without "--". An unknown option pushes i past the end, so
        ' without --msgbox the usage text follows.
        Do While i < args.Length AndAlso args(i).StartsWith("--")
            Select Case args(i)
                Case "--user" : i += 1 : User = args(i)
                Case "--lang" : i += 1 : Lang = CInt(args(i))
                Case "--name" : i += 1 : Name = args(i)
                Case "--returnid" : ReturnID = True
                Case "--msgbox"
                    ' Takes the next two arguments as Buttons and Prompt. i skips them here and
                    ' then steps once more at the end of the loop.
                    MsgBoxArgs = {args(i + 1), args(i + 2)}
                    i += 2
                Case Else : i = args.Length
            End Select
            i += 1
        Loop
        ' Exit code 2 when neither --msgbox nor any ACTION argument remains.
        If MsgBoxArgs Is Nothing AndAlso i >= args.Length Then
            Console.Error.WriteLine("usage: SAFAgentExample [--user NAME] [--lang N] [--name NAME] [--returnid] SAFType/FuncName/ID/Steps[/Buttons/Prompt]...")
            Console.Error.WriteLine("       SAFAgentExample [--lang N] --msgbox Buttons Prompt")
            Return 2
        End If

        Agent = New SAFAction
        Agent.Server = New SAFServer.SAFServ
        Dim Logon As ISAFParams = Agent.Server.newISAFParams()
        ParamsValue(Logon, "SAFLang") = Lang
        ParamsValue(Logon, "DBSource") = "example"
        ParamsValue(Logon, "Username") = User
        ParamsValue(Logon, "Password") = ""
        ParamsValue(Logon, "DBType") = DBTypeEnum.DBTypeDefault
        Agent.SetLogonInfo(Logon)

        If MsgBoxArgs IsNot Nothing Then
            ' The Buttons argument is parsed as an Integer, and the answer is printed by its enum
            ' name.
            Console.WriteLine(CType(Agent, ISAFCallback).MsgBox(0, MsgBoxArgs(1), CInt(MsgBoxArgs(0))).ToString())
        Else
            For Each Action As String In args.Skip(i)
                ' Splitting into at most 6 pieces lets Prompt hold slashes. For example,
                ' "Order/Post/42/3/4/Ship now/or later" gives Parts(5) = "Ship now/or later".
                Dim Parts As String() = Action.Split({"/"c}, 6)
                Dim FuncParams As ISAFParams = Agent.Server.newISAFParams()
                ParamsValue(FuncParams, "Steps") = CInt(Parts(3))
                ' Buttons and Prompt are set only when all six pieces are present; five pieces
                ' leave both out.
                If Parts.Length = 6 Then
                    ParamsValue(FuncParams, "Buttons") = CInt(Parts(4))
                    ParamsValue(FuncParams, "Prompt") = Parts(5)
                End If
                ' An empty ReturnID entry only marks that an id is wanted.
                If ReturnID Then ParamsValue(FuncParams, "ReturnID") = ""
                Dim Params As ISAFParams = Agent.Server.newISAFParams()
                ParamsValue(Params, "FuncName") = Parts(1)
                ParamsValue(Params, "FuncParams") = FuncParams
                ParamsValue(Params, "SAFType") = Parts(0)
                ParamsValue(Params, "ID") = CInt(Parts(2))
                ParamsValue(Params, "SessionID") = 0
                If Name <> "" Then ParamsValue(Params, "Name") = Name
                Agent.AddAction(Params)
                ' Printed after AddAction, so this shows any value it stored under SessionID.
                Console.WriteLine(ParamsValue(Params, "SessionID") & " Added " & Action)
                Actions += 1
            Next
            Application.Run()
        End If
        Agent.Dispose()
        Return 0
    End Function

    ''' <summary>
    ''' Each of the three final events ends up here. CRLF is flattened so every event stays on one
    ''' output line.
    ''' </summary>
    Private Sub Outcome(SessionID As Integer, EventName As String, Message As String)
        Console.WriteLine(SessionID & " " & EventName & " " & Message.Replace(vbCrLf, " "))
        Outcomes += 1
        If Outcomes = Actions Then Application.ExitThread()
    End Sub

    Private Sub Agent_Completed(SessionID As Integer, Message As String) Handles Agent.Completed
        Outcome(SessionID, "Completed", Message)
    End Sub

    Private Sub Agent_Cancelled(SessionID As Integer, Message As String) Handles Agent.Cancelled
        Outcome(SessionID, "Cancelled", Message)
    End Sub

    Private Sub Agent_ErrorOccured(SessionID As Integer, ErrorDescription As String, ErrorNumber As Integer) Handles Agent.ErrorOccured
        Outcome(SessionID, "ErrorOccured", ErrorDescription & " (" & ErrorNumber & ")")
    End Sub

    Private Sub Agent_Notify(SessionID As Integer, eNotify As enuSAFNotifies, sMessage As String, vParam As Object, Percent As Integer) Handles Agent.Notify
        Console.WriteLine(SessionID & " Notify " & eNotify.ToString() & " """ & sMessage & """ " & Convert.ToString(vParam) & " " & Percent & "%")
    End Sub
End Module
