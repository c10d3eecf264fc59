''' <summary>
''' A loaded add-in: the name it is listed under and its kernel.
''' </summary>
Public Class clsAddinWrapper

    Public Sub New(ByVal name As String, ByVal addinkernel As IQuaneVelAddinKernel)
        Me.Name = name
        Me.AddinKernel = addinkernel
    End Sub

    Public ReadOnly Property Name() As String
    Public ReadOnly Property AddinKernel() As IQuaneVelAddinKernel

End Class
