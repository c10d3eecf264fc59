' Part of the stand-in kernel (PWBO).

''' <summary>
''' A device of the project, with its catalogue entry: the use cases and protocols it was added
''' with. It records whether it was uploaded (read) or downloaded (written).
''' </summary>
Public Class clsProjectNode
    Implements IQuaneVelProjectNode2, IQuaneVelCatalogueNode, IQuaneVelControlInformation

    Private ReadOnly m_UseCases As QuaneVelEnumDeviceUseCase()

    Public Sub New(ByVal caption As String, ByVal usecases As QuaneVelEnumDeviceUseCase(), ByVal requiredprotocols As String(), ByVal supportedprotocols As String())
        Me.Caption = caption
        m_UseCases = usecases
        _RequiredProtocols = Array.AsReadOnly(requiredprotocols.Select(Function(p) New QuaneVelProtocol(p)).ToArray())
        _SupportedProtocols = Array.AsReadOnly(supportedprotocols.Select(Function(p) New QuaneVelProtocol(p)).ToArray())
    End Sub

    Public ReadOnly Property Id() As String = Guid.NewGuid().ToString() Implements IQuaneVelProjectNode.Id
    Public ReadOnly Property Caption() As String Implements IQuaneVelProjectNode.Caption
    Public Property OnlineState() As QuaneVelEnumNodeOnlineState Implements IQuaneVelProjectNode.OnlineState
    Public Property Uploaded() As Boolean
    Public Property Downloaded() As Boolean
    Public ReadOnly Property RequiredProtocols() As ReadOnlyCollection(Of QuaneVelProtocol) Implements IQuaneVelCatalogueNode.RequiredProtocols
    Public ReadOnly Property SupportedProtocols() As ReadOnlyCollection(Of QuaneVelProtocol) Implements IQuaneVelCatalogueNode.SupportedProtocols

    Public ReadOnly Property NodeTyp() As QuaneVelEnumProjectNodeTyp Implements IQuaneVelProjectNode2.NodeTyp
        Get
            Return QuaneVelEnumProjectNodeTyp.devprjnodtDevice
        End Get
    End Property

    Public ReadOnly Property CatalogueObject() As IQuaneVelCatalogueNode Implements IQuaneVelProjectNode.CatalogueObject
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Devices of this project have no devices below them.
    ''' </summary>
    Public ReadOnly Property Children() As ReadOnlyCollection(Of IQuaneVelProjectNode) Implements IQuaneVelProjectNode.Children
        Get
            Return Array.AsReadOnly(New IQuaneVelProjectNode() {})
        End Get
    End Property

    Public Function UseCaseSupported(ByVal usecase As QuaneVelEnumDeviceUseCase) As Boolean Implements IQuaneVelCatalogueNode.UseCaseSupported
        Return m_UseCases.Contains(usecase)
    End Function

    ''' <summary>
    ''' The menu lists the use cases the device supports.
    ''' </summary>
    Public Function BeginGetMenu(ByVal menutyp As QuaneVelEnumMenuTyp, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelProjectNode.BeginGetMenu
        Return Run(Function() Array.AsReadOnly(m_UseCases.Select(Function(u) New QuaneVelMenuItem(u.ToString())).ToArray()), callback, state)
    End Function

    Public Function EndGetMenu(ByVal result As IAsyncResult) As ReadOnlyCollection(Of QuaneVelMenuItem) Implements IQuaneVelProjectNode.EndGetMenu
        Return Finish(Of ReadOnlyCollection(Of QuaneVelMenuItem))(result)
    End Function

    Public Function BeginGetUserInterfaceInfo(ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As Object, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelControlInformation.BeginGetUserInterfaceInfo
        Return Run(Function() clsDeviceControl.Information(uityp), callback, state)
    End Function

    Public Function EndGetUserInterfaceInfo(ByVal result As IAsyncResult) As QuaneVelUserInterfaceInformation Implements IQuaneVelControlInformation.EndGetUserInterfaceInfo
        Return Finish(Of QuaneVelUserInterfaceInformation)(result)
    End Function
End Class
