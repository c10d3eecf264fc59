' Stand-in for the interfaces of the kernel's interface DLL (PWID): declarations only, with the
' members that QuaneVel calls. Every Begin* starts a request and returns its IAsyncResult; the
' matching End* waits for it.

Namespace Interfaces

    ''' <summary>
    ''' Anything that can be the source of a request or a window.
    ''' </summary>
    Public Interface IQuaneVelDescriptor
    End Interface

    Public Interface IQuaneVelErrorHandler
    End Interface

    Public Interface IQuaneVelKernel
        Inherits IQuaneVelDescriptor
        ReadOnly Property Plant() As IQuaneVelPlant
        ReadOnly Property Project() As IQuaneVelProject
        ReadOnly Property Diagnosis() As IQuaneVelDiagnosis
        ReadOnly Property Database() As Object
    End Interface

    Public Interface IQuaneVelPlant
        ''' <summary>
        ''' Adds a plant node under parent, after previousnode when that is one of parent's
        ''' children, else as the last child.
        ''' </summary>
        Function BeginAddPlantNode(ByVal guid As String, ByVal parent As IQuaneVelPlantNode, ByVal previousnode As IQuaneVelPlantNode, ByVal caption As String, ByVal icon As Icon, ByVal projectnode As IQuaneVelProjectNode, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Function BeginRemovePlantNode(ByVal guid As String, ByVal node As IQuaneVelPlantNode, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
    End Interface

    Public Interface IQuaneVelPlantNode
        Inherits IQuaneVelDescriptor
        ReadOnly Property Caption() As String
        ReadOnly Property ProjectNode() As IQuaneVelProjectNode
        ReadOnly Property Children() As ReadOnlyCollection(Of IQuaneVelPlantNode)
        Function BeginSetIcon(ByVal guid As String, ByVal icon As Icon, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
    End Interface

    ''' <summary>
    ''' Device requests by node id; wholeproject acts on every device of the project instead.
    ''' </summary>
    Public Interface IQuaneVelProject
        Function BeginUploadNode(ByVal guid As String, ByVal id As String, ByVal wholeproject As Boolean, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Function BeginDownloadNode(ByVal guid As String, ByVal id As String, ByVal wholeproject As Boolean, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Function BeginConnectNode(ByVal guid As String, ByVal id As String, ByVal wholeproject As Boolean, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Sub EndConnectNode(ByVal result As IAsyncResult)
        Function BeginDisconnectNode(ByVal guid As String, ByVal id As String, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Sub EndDisconnectNode(ByVal result As IAsyncResult)
        Function BeginRemoveProjectNode(ByVal guid As String, ByVal id As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
    End Interface

    ''' <summary>
    ''' The same requests for a list of node ids at once.
    ''' </summary>
    Public Interface IQuaneVelProject2
        Inherits IQuaneVelProject
        Function BeginConnectNodeList(ByVal guid As String, ByVal ids() As String, ByVal wholeproject As Boolean, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Sub EndConnectNodeList(ByVal result As IAsyncResult)
        Function BeginDisconnectNodeList(ByVal guid As String, ByVal ids() As String, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Sub EndDisconnectNodeList(ByVal result As IAsyncResult)
        Function BeginRemoveProjectNodeList(ByVal guid As String, ByVal ids() As String, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Function BeginDownloadNodeList(ByVal guid As String, ByVal ids() As String, ByVal wholeproject As Boolean, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Function BeginUploadNodeList(ByVal guid As String, ByVal ids() As String, ByVal wholeproject As Boolean, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
    End Interface

    Public Interface IQuaneVelProjectNode
        Inherits IQuaneVelDescriptor
        ReadOnly Property Id() As String
        ReadOnly Property Caption() As String
        ReadOnly Property CatalogueObject() As IQuaneVelCatalogueNode
        ReadOnly Property OnlineState() As QuaneVelEnumNodeOnlineState
        ReadOnly Property Children() As ReadOnlyCollection(Of IQuaneVelProjectNode)
        Function BeginGetMenu(ByVal menutyp As QuaneVelEnumMenuTyp, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Function EndGetMenu(ByVal result As IAsyncResult) As ReadOnlyCollection(Of QuaneVelMenuItem)
    End Interface

    Public Interface IQuaneVelProjectNode2
        Inherits IQuaneVelProjectNode
        ReadOnly Property NodeTyp() As QuaneVelEnumProjectNodeTyp
    End Interface

    Public Interface IQuaneVelCatalogueNode
        Function UseCaseSupported(ByVal usecase As QuaneVelEnumDeviceUseCase) As Boolean
        ReadOnly Property RequiredProtocols() As ReadOnlyCollection(Of QuaneVelProtocol)
        ReadOnly Property SupportedProtocols() As ReadOnlyCollection(Of QuaneVelProtocol)
    End Interface

    Public Interface IQuaneVelDiagnosis
        ''' <summary>
        ''' True while a diagnosis scan runs.
        ''' </summary>
        ReadOnly Property Active() As Boolean
        Function BeginDiagnosisUpdate(ByVal guid As String, ByVal nodes As ReadOnlyCollection(Of IQuaneVelProjectNode), ByVal cyclic As Boolean, ByVal cycletime As Integer, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
    End Interface

    Public Interface IQuaneVelAction
        Sub DoProjectNodeAction(ByVal guid As String, ByVal node As IQuaneVelProjectNode, ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal info As String)
    End Interface

    Public Interface IQuaneVelUIKernel
        Function BeginShowWindow(ByVal guid As String, ByVal src As IQuaneVelDescriptor, ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
    End Interface

    Public Interface IQuaneVelWindow
        ReadOnly Property Source() As IQuaneVelDescriptor
    End Interface

    Public Interface IQuaneVelControl
        Function BeginInitialise(ByVal wnd As IQuaneVelWindow, ByVal src As IQuaneVelDescriptor, ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Function EndInitialise(ByVal result As IAsyncResult) As Boolean
        Function BeginUnload(ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Function EndUnload(ByVal result As IAsyncResult) As Boolean
    End Interface

    Public Interface IQuaneVelControlInformation
        Function BeginGetUserInterfaceInfo(ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As Object, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Function EndGetUserInterfaceInfo(ByVal result As IAsyncResult) As QuaneVelUserInterfaceInformation
    End Interface

    Public Interface IQuaneVelAddinKernel
        Function BeginGetMenu(ByVal menutyp As QuaneVelEnumMenuTyp, ByVal node As IQuaneVelProjectNode, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Function EndGetMenu(ByVal result As IAsyncResult) As ReadOnlyCollection(Of QuaneVelMenuItem)
    End Interface

End Namespace

Namespace Intern.Interfaces

    Public Interface IQuaneVelKernelInt
        Function BeginInitialise(ByVal uikernel As IQuaneVelUIKernel, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Function EndInitialise(ByVal result As IAsyncResult) As Boolean
        Function BeginTerminate(ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Sub EndTerminate(ByVal result As IAsyncResult)
        ReadOnly Property UserAuthentication() As IQuaneVelUserAuthenticationInt
    End Interface

    Public Interface IQuaneVelUserAuthenticationInt
        ReadOnly Property UserRole() As QuaneVelEnumUserRole
    End Interface

End Namespace
