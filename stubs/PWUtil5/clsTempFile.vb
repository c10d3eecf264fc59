' Stand-in for the temporary files and asynchronous results of PWUTIL.DLL.

''' <summary>
''' A temporary folder of the program's own, removed with everything in it by Dispose.
''' </summary>
Public Class clsTempFile
    Implements IDisposable

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
    End Sub

    Public ReadOnly Property Folder() As String = IO.Path.Combine(IO.Path.GetTempPath(), "QuaneVel" & Guid.NewGuid().ToString("N"))

    Public Sub Dispose() Implements IDisposable.Dispose
        If IO.Directory.Exists(Folder) Then IO.Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>
''' The state of a request without a result: SetAsCompleted ends it and calls the callback,
''' EndInvoke waits for that and throws the request's exception.
''' </summary>
Public Class AsyncResultNoResult
    Implements IAsyncResult

    Private ReadOnly m_Callback As AsyncCallback
    Private ReadOnly m_Done As New Threading.ManualResetEvent(False)
    Private m_Exception As Exception

    ''' <summary>
    ''' The thread that shows the user interface.
    ''' </summary>
    Public Shared Property GUIThread() As Threading.Thread

    Public Sub New(ByVal callback As AsyncCallback, ByVal state As Object)
        m_Callback = callback
        AsyncState = state
    End Sub

    Public ReadOnly Property AsyncState() As Object Implements IAsyncResult.AsyncState
    Public ReadOnly Property CompletedSynchronously() As Boolean Implements IAsyncResult.CompletedSynchronously

    Public ReadOnly Property AsyncWaitHandle() As Threading.WaitHandle Implements IAsyncResult.AsyncWaitHandle
        Get
            Return m_Done
        End Get
    End Property

    Public ReadOnly Property IsCompleted() As Boolean Implements IAsyncResult.IsCompleted
        Get
            Return m_Done.WaitOne(0)
        End Get
    End Property

    Public Sub SetAsCompleted(ByVal exception As Exception, ByVal completedsynchronously As Boolean)
        m_Exception = exception
        _CompletedSynchronously = completedsynchronously
        m_Done.Set()
        If m_Callback IsNot Nothing Then m_Callback(Me)
    End Sub

    Public Sub EndInvoke()
        m_Done.WaitOne()
        If m_Exception IsNot Nothing Then Throw m_Exception
    End Sub
End Class

''' <summary>
''' The state of a request with a result of type TResult.
''' </summary>
Public Class AsyncResult(Of TResult)
    Inherits AsyncResultNoResult

    Private m_Result As TResult

    Public Sub New(ByVal callback As AsyncCallback, ByVal state As Object)
        MyBase.New(callback, state)
    End Sub

    Public Overloads Sub SetAsCompleted(ByVal result As TResult, ByVal completedsynchronously As Boolean)
        m_Result = result
        MyBase.SetAsCompleted(Nothing, completedsynchronously)
    End Sub

    Public Overloads Function EndInvoke() As TResult
        MyBase.EndInvoke()
        Return m_Result
    End Function
End Class
