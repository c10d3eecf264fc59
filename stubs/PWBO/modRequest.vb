' Part of the stand-in kernel (PWBO): its requests are carried out at once, in the Begin call.

Friend Module modRequest

    ''' <summary>
    ''' Runs work, and returns its state completed with work's result, or with work's exception if
    ''' it threw, which End then throws.
    ''' </summary>
    Public Function Run(Of TResult)(ByVal work As Func(Of TResult), ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Dim result As New AsyncResult(Of TResult)(callback, state)
        Dim value As TResult
        Try
            value = work()
        Catch ex As Exception
            CType(result, AsyncResultNoResult).SetAsCompleted(ex, True)
            Return result
        End Try
        result.SetAsCompleted(value, True)
        Return result
    End Function

    Public Function Run(ByVal work As Action, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Return Run(Function()
                       work()
                       Return True
                   End Function, callback, state)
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
