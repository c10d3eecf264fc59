''' <summary>
''' Single instance parameter: any value but 0 lets only one instance of the program run.
''' </summary>
Friend Class clsProgramParameterSingleInstance
    Inherits QuaneVel.clsProgramParameter

    Public Sub New()
        MyBase.New("SingleInstance", 0, "SingleInstance", "singleInstance")

    End Sub

End Class
