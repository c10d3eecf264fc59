''' <summary>
''' Language parameter: the code of the language of the texts, such as ENG.
''' </summary>
Friend Class clsProgramParameterLanguage
    Inherits QuaneVel.clsProgramParameter

    Public Sub New()
        MyBase.New("Language", "ENG", "Language", "language")

    End Sub

    ''' <summary>
    ''' Reads the texts of the parameter's language and shows them in the user interface.
    ''' </summary>
    Public Sub UpdateLanguage()
        MainLanguage.SetLanguage(CStr(Value), False)
        DirectCast(PWPOUiKernel, IPWLanguage).Update()
    End Sub

End Class
