' Part of the stand-in kernel (PWBO): its requests are carried out at once, in the Begin call.

Friend Module modRequest

    ''' <summary>
    ''' Runs work, and returns its state completed, with work's exception if it threw.
    ''' </summary>
    Public Function Run(ByVal work As Action, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Dim result As New AsyncResultNoResult(callback, state)
        Dim failure As Exception = Nothing
        Try
            work()
        Catch ex As Exception
            failure = ex
        End Try
        result.SetAsCompleted(failure, True)
        Return result
    End Function

    Public Function Run(Of TResult)(ByVal work As Func(Of TResult), ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Dim result As New AsyncResult(Of TResult)(callback, state)
        result.SetAsCompleted(work(), True)
        Return result
    End Function

    ''' <summary>
    ''' Waits for a request and returns its result.
    ''' </summary>
    Public Function Finish(Of TResult)(ByVal result As IAsyncResult) As TResult
        Return CType(result, AsyncResult(Of TResult)).EndInvoke()
    End Function

    Public Sub Finish(ByVal result As IAsyncResult)
        CType(result, AsyncResultNoResult).EndInvoke()
    End Sub

End Module
