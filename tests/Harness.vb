' Drives SAFAction as the SAF application does, pumping Windows Forms messages on the test's thread.
Imports System.Reflection
Imports Mellaria.SAF.SAFAgent
Imports Mellaria.SAF.SAFParamsTypeLib
Imports Mellaria.SAF.SAFTypeLibNET
Imports Mellaria.SAF.ServFunctions

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Class Host
    Implements IDisposable

    Public WithEvents Action As New SAFAction
    ''' <summary>
    ''' One line an outcome event: "SessionID Event Message".
    ''' </summary>
    Public Outcomes As New List(Of String)
    Public Notifies As New List(Of String)
    ''' <summary>
    ''' The Queue field at each outcome.
    ''' </summary>
    Public Queues As New List(Of String)

    Public Sub New(Optional Lang As Integer = 3, Optional User As String = "tester")
        Action.Server = New SAFServer.SAFServ
        Action.SetLogonInfo(NewParams("SAFLang", Lang, "DBSource", "test", "Username", User, "Password", "", "DBType", 0))
    End Sub

    Public Shared Function NewParams(ParamArray NamesAndValues As Object()) As ISAFParams
        NewParams = New SAFParams
        For i As Integer = 0 To NamesAndValues.Length - 1 Step 2
            ParamsValue(NewParams, NamesAndValues(i)) = NamesAndValues(i + 1)
        Next
    End Function

    ''' <summary>
    ''' Adds SAFType/FuncName with ID and SessionID 0; the function's Params hold Steps and the
    ''' names and values given. Returns the SessionID written back into the Params.
    ''' </summary>
    Public Function Add(SAFType As String, FuncName As String, ID As Integer, Steps As Integer, ParamArray FuncNamesAndValues As Object()) As Integer
        Dim FuncParams As ISAFParams = NewParams(FuncNamesAndValues)
        ParamsValue(FuncParams, "Steps") = Steps
        Dim Params As ISAFParams = NewParams("FuncName", FuncName, "FuncParams", FuncParams, "SAFType", SAFType, "ID", ID, "SessionID", 0)
        Action.AddAction(Params)
        Return ParamsValue(Params, "SessionID")
    End Function

    Public ReadOnly Property Window As frmAgent
        Get
            Return GetType(SAFAction).GetField("_fAgent", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Action)
        End Get
    End Property

    Public ReadOnly Property TrayIcon As NotifyIcon
        Get
            Return GetType(frmAgent).GetField("_mNotifyIcon", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Window)
        End Get
    End Property

    ''' <summary>
    ''' What a click on the tray icon does.
    ''' </summary>
    Public Sub ClickTrayIcon()
        GetType(NotifyIcon).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(TrayIcon, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Pumps messages until Done answers True; False after 20 seconds.
    ''' </summary>
    Public Shared Function PumpUntil(Done As Func(Of Boolean)) As Boolean
        Dim Limit As Date = Now.AddSeconds(20)
        Do Until Done()
            If Now > Limit Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function

    Public Function WaitOutcomes(Count As Integer) As Boolean
        Return PumpUntil(Function() Outcomes.Count >= Count)
    End Function

    Private Sub Outcome(SessionID As Integer, Line As String)
        Outcomes.Add(SessionID & " " & Line)
        Queues.Add(Window.txtQueue.Text)
    End Sub

    Private Sub Action_Completed(SessionID As Integer, Message As String) Handles Action.Completed
        Outcome(SessionID, "Completed " & Message)
    End Sub

    Private Sub Action_Cancelled(SessionID As Integer, Message As String) Handles Action.Cancelled
        Outcome(SessionID, "Cancelled " & Message)
    End Sub

    Private Sub Action_ErrorOccured(SessionID As Integer, ErrorDescription As String, ErrorNumber As Integer) Handles Action.ErrorOccured
        Outcome(SessionID, "ErrorOccured " & ErrorDescription & " " & ErrorNumber)
    End Sub

    Private Sub Action_Notify(SessionID As Integer, eNotify As enuSAFNotifies, sMessage As String, vParam As Object, Percent As Integer) Handles Action.Notify
        Notifies.Add(SessionID & " " & eNotify.ToString() & " " & sMessage & " " & Convert.ToString(vParam) & " " & Percent)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Action.Dispose()
    End Sub
End Class
