''' <summary>
''' Shared read-only access to the embedded icon and splash image resources, plus a color property
''' that always returns black.
''' </summary>
Public Class clsResources

    Public Shared ReadOnly Property QuaneVelIcon() As Icon
        Get
            Return My.Resources.QUANEVEL
        End Get
    End Property

    Public Shared ReadOnly Property QuaneVelSplash() As Image
        Get
            Return My.Resources.QuaneVelSplash
        End Get
    End Property

    Public Shared ReadOnly Property QuaneVelSupportedByColor() As Color
        Get
            Return Color.Black
        End Get
    End Property

End Class
