''' <summary>
''' Checks the loaded PWUTIL.DLL.
''' </summary>
Public Module modPWUtil

    ''' <summary>
    ''' Throws when PWUtil5 is older than 6.1.0.15.
    ''' </summary>
    Public Sub Check()
        If GetType(clsGuid).Assembly.GetName().Version < New Version(6, 1, 0, 15) Then Throw New InvalidOperationException("PWUtil5 is older than 6.1.0.15.")
    End Sub

End Module
