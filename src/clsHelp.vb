''' <summary>
''' The online help.
''' </summary>
Public Class clsHelp

    ''' <summary>
    ''' Whether the help file of the current language is installed beside the program, as
    ''' CheckOnlineHelp found.
    ''' </summary>
    Public Shared Property OnlineHelpAvailable() As Boolean

    Public Shared Sub CheckOnlineHelp()
        OnlineHelpAvailable = IO.File.Exists(IO.Path.Combine(QuaneVelSystemInformation.ProgramPath, MainLanguage.HelpFile))
    End Sub

End Class
