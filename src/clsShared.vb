Namespace Print

    ''' <summary>
    ''' What printing shares with the application.
    ''' </summary>
    Public Class clsShared
        Public Shared QuaneVelSystemInformation As clsSystemInformation
        Public Shared MainLanguage As clsLanguage
        Public Shared PWBO As IQuaneVelKernel
    End Class

End Namespace
