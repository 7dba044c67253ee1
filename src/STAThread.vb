Imports System.Threading

''' <summary>
''' A background STA thread running a Windows Forms message pump. Delegates posted through
''' BeginInvoke run one at a time on that thread. Being a background thread, it does not keep the
''' process alive.
''' </summary>
Public Class STAThread
    Implements IDisposable

    Private mre As New ManualResetEvent(False)
    Private t As Thread
    Private ctx As SynchronizationContext

    Public Sub New(ThreadName As String)
        t = New Thread(AddressOf Me.ThreadRun)
        t.Name = ThreadName
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        ' Blocks until Initialize has run on the new thread, so ctx is set before any BeginInvoke.
        ' The event is used only once and is then disposed.
        mre.WaitOne()  'Wait for the Server Thread to set the Event 
        mre.Dispose()
    End Sub

    Public Sub BeginInvoke(dlg As [Delegate], ParamArray args As Object())
        ' make sure dont try to invoke while still initializing ...
        If ctx Is Nothing Then
            Throw New ObjectDisposedException("STAThread")
        End If
        ' Post returns at once. Exceptions thrown by dlg surface on the pump thread and never
        ' reach the caller.
        ctx.Post(Sub(state) dlg.DynamicInvoke(args), Nothing)
    End Sub

    Public Sub ThreadRun()
        ' Add an AddHandler for Idle
        AddHandler System.Windows.Forms.Application.Idle, AddressOf Me.Initialize

        ' hook into the message pump
        System.Windows.Forms.Application.Run()

    End Sub

    Private Sub Initialize(sender As Object, e As EventArgs)
        ' Under Mono, Idle is raised by every thread's message loop; only this thread's counts.
        If Thread.CurrentThread IsNot t Then Exit Sub
        ' Idle first fires once Application.Run is pumping, when Current is the context that Run
        ' installed. The handler is removed so ctx is captured only once.
        ctx = System.Threading.SynchronizationContext.Current

        ' Tell BeginInvoke it can now run
        mre.Set()

        ' remove the handler
        RemoveHandler System.Windows.Forms.Application.Idle, AddressOf Me.Initialize
    End Sub

    Private Sub ExitFunc(state As Object)
        System.Windows.Forms.Application.ExitThread()
    End Sub


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If ctx IsNot Nothing Then
                    ' Send waits until ExitThread has run on the pump thread, which ends
                    ' Application.Run and the thread.
                    ctx.Send(AddressOf Me.ExitFunc, Nothing)
                    ctx = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
