''' <summary>
''' Checks the loaded interface DLL.
''' </summary>
Public Module modPWID

    ''' <summary>
    ''' Throws when PWID is older than 6.1.0.15.
    ''' </summary>
    Public Sub Check()
        If GetType(IQuaneVelKernel).Assembly.GetName().Version < New Version(6, 1, 0, 15) Then Throw New InvalidOperationException("PWID is older than 6.1.0.15.")
    End Sub

End Module
