' Stand-in for an add-in of the kernel, listed by its ProgID "PWBO.Addin" under
' HKLM\SOFTWARE\QuaneVel\Addins\<name>, value ProgID.

''' <summary>
''' An add-in whose menu has one item, made from the menu type and the node's caption.
''' </summary>
<ProgId("PWBO.Addin")>
Public Class clsAddin
    Implements IQuaneVelAddinKernel

    Public Function BeginGetMenu(ByVal menutyp As QuaneVelEnumMenuTyp, ByVal node As IQuaneVelProjectNode, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginGetMenu
        Return Run(Function() Array.AsReadOnly({New QuaneVelMenuItem(menutyp.ToString() & " " & node.Caption)}), callback, state)
    End Function

    Public Function EndGetMenu(ByVal result As IAsyncResult) As ReadOnlyCollection(Of QuaneVelMenuItem) Implements IQuaneVelAddinKernel.EndGetMenu
        Return Finish(Of ReadOnlyCollection(Of QuaneVelMenuItem))(result)
    End Function
End Class
