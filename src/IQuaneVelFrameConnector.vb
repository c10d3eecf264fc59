Namespace Interfaces

    ''' <summary>
    ''' The host program's side of the application: its single instance ID and its progress display.
    ''' </summary>
    Public Interface IQuaneVelFrameConnector
        ReadOnly Property SingleMutexId() As String
        Sub SetNonModalProgress(ByVal desc As IQuaneVelDescriptor, ByVal progressvalue As Single, ByVal progressstatetext As String)
    End Interface

End Namespace
