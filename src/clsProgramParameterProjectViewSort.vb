''' <summary>
''' Program parameter for the project view sort mode: it passes fixed name strings and the starting
''' mode to the base parameter class.
''' </summary>
Friend Class clsProgramParameterProjectViewSort
    Inherits QuaneVel.clsProgramParameter

    Public Sub New(ByVal sortmode As PWID.Enumerations.QuaneVelEnumProjectViewSort)
        MyBase.New("ProjectViewSort", sortmode, "ProjectViewSort", "projectViewSort")

    End Sub

End Class
