' Stand-in for the kernel (PWBO), which QuaneVel loads by its ProgID "PWBO": a project of devices
' and a plant tree, kept in memory. Each request is carried out at once, in its Begin call, so the
' background flags and the scan's cycle change nothing. The user role is read from the setting
' HKCU\Software\QuaneVel\PWBO, value UserRole (1 to 6, default 1).

''' <summary>
''' The kernel with its project, plant, diagnosis and sign-in. Devices and PlantRoot let callers
''' set up a project.
''' </summary>
<ProgId("PWBO")>
Public Class clsKernel
    Implements IQuaneVelKernel, IQuaneVelKernelInt, IQuaneVelErrorHandler, IQuaneVelAction, IQuaneVelDiagnosis,
        IQuaneVelControlInformation, IQuaneVelProject2, IQuaneVelPlant, IQuaneVelUserAuthenticationInt

    Private m_UIKernel As IQuaneVelUIKernel

    Public ReadOnly Property Devices() As New List(Of clsProjectNode)
    Public ReadOnly Property PlantRoot() As New clsPlantNode("Plant", Nothing, Nothing)
    ''' <summary>
    ''' Each node that a diagnosis scan has reached, in order.
    ''' </summary>
    Public ReadOnly Property ScannedNodes() As New List(Of IQuaneVelProjectNode)
    Public ReadOnly Property Terminated() As Boolean
    Public Property Active() As Boolean Implements IQuaneVelDiagnosis.Active

    ''' <summary>
    ''' Adds a device to the project.
    ''' </summary>
    Public Function AddDevice(ByVal caption As String, ByVal usecases As QuaneVelEnumDeviceUseCase(), Optional ByVal requiredprotocols As String() = Nothing, Optional ByVal supportedprotocols As String() = Nothing) As clsProjectNode
        Dim node As New clsProjectNode(caption, usecases, If(requiredprotocols, {}), If(supportedprotocols, {}))
        Devices.Add(node)
        Return node
    End Function

#Region " Kernel "

    Public ReadOnly Property Plant() As IQuaneVelPlant Implements IQuaneVelKernel.Plant
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Project() As IQuaneVelProject Implements IQuaneVelKernel.Project
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Diagnosis() As IQuaneVelDiagnosis Implements IQuaneVelKernel.Diagnosis
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' The project's devices are all the data this kernel keeps.
    ''' </summary>
    Public ReadOnly Property Database() As Object Implements IQuaneVelKernel.Database
        Get
            Return Devices
        End Get
    End Property

    Public Function BeginInitialise(ByVal uikernel As IQuaneVelUIKernel, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelKernelInt.BeginInitialise
        m_UIKernel = uikernel
        Return Run(Function() uikernel IsNot Nothing, callback, state)
    End Function

    Public Function EndInitialise(ByVal result As IAsyncResult) As Boolean Implements IQuaneVelKernelInt.EndInitialise
        Return Finish(Of Boolean)(result)
    End Function

    Public Function BeginTerminate(ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelKernelInt.BeginTerminate
        Return Run(Sub() _Terminated = True, callback, state)
    End Function

    Public Sub EndTerminate(ByVal result As IAsyncResult) Implements IQuaneVelKernelInt.EndTerminate
        Finish(result)
    End Sub

    Public ReadOnly Property UserAuthentication() As IQuaneVelUserAuthenticationInt Implements IQuaneVelKernelInt.UserAuthentication
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property UserRole() As QuaneVelEnumUserRole Implements IQuaneVelUserAuthenticationInt.UserRole
        Get
            Return CType(CInt(clsRegistry.GetRegValue(Registry.CurrentUser, "Software\QuaneVel", "PWBO", "UserRole", 1)), QuaneVelEnumUserRole)
        End Get
    End Property

    ''' <summary>
    ''' Asks the user interface kernel to show the node's window.
    ''' </summary>
    Public Sub DoProjectNodeAction(ByVal guid As String, ByVal node As IQuaneVelProjectNode, ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal info As String) Implements IQuaneVelAction.DoProjectNodeAction
        m_UIKernel.BeginShowWindow(guid, node, uityp, info, Nothing, Nothing)
    End Sub

    Public Function BeginGetUserInterfaceInfo(ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As Object, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelControlInformation.BeginGetUserInterfaceInfo
        Return Run(Function() clsDeviceControl.Information(uityp), callback, state)
    End Function

    Public Function EndGetUserInterfaceInfo(ByVal result As IAsyncResult) As QuaneVelUserInterfaceInformation Implements IQuaneVelControlInformation.EndGetUserInterfaceInfo
        Return Finish(Of QuaneVelUserInterfaceInformation)(result)
    End Function

    ''' <summary>
    ''' Records the nodes as scanned.
    ''' </summary>
    Public Function BeginDiagnosisUpdate(ByVal guid As String, ByVal nodes As ReadOnlyCollection(Of IQuaneVelProjectNode), ByVal cyclic As Boolean, ByVal cycletime As Integer, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelDiagnosis.BeginDiagnosisUpdate
        Active = True
        Dim result As IAsyncResult = Run(Sub() ScannedNodes.AddRange(nodes), callback, state)
        Active = False
        Return result
    End Function

#End Region

#Region " Project "

    ''' <summary>
    ''' Carries out work on the devices of ids, or on every device of the project.
    ''' </summary>
    Private Function Request(ByVal ids As String(), ByVal wholeproject As Boolean, ByVal work As Action(Of clsProjectNode), ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Return Run(Sub() Nodes(ids, wholeproject).ForEach(work), callback, state)
    End Function

    Private Function Nodes(ByVal ids As String(), ByVal wholeproject As Boolean) As List(Of clsProjectNode)
        If wholeproject Then Return Devices.ToList()
        Return ids.Select(Function(id) Devices.Single(Function(n) n.Id = id)).ToList()
    End Function

    Private Shared Sub Upload(ByVal node As clsProjectNode)
        node.Uploaded = True
    End Sub

    Private Shared Sub Download(ByVal node As clsProjectNode)
        node.Downloaded = True
    End Sub

    Private Shared Sub Connect(ByVal node As clsProjectNode)
        node.OnlineState = QuaneVelEnumNodeOnlineState.connected
    End Sub

    Private Shared Sub Disconnect(ByVal node As clsProjectNode)
        node.OnlineState = QuaneVelEnumNodeOnlineState.disconnected
    End Sub

    Private Sub Remove(ByVal node As clsProjectNode)
        Devices.Remove(node)
    End Sub

    Public Function BeginUploadNode(ByVal guid As String, ByVal id As String, ByVal wholeproject As Boolean, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelProject.BeginUploadNode
        Return Request({id}, wholeproject, AddressOf Upload, callback, state)
    End Function

    Public Function BeginDownloadNode(ByVal guid As String, ByVal id As String, ByVal wholeproject As Boolean, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelProject.BeginDownloadNode
        Return Request({id}, wholeproject, AddressOf Download, callback, state)
    End Function

    Public Function BeginConnectNode(ByVal guid As String, ByVal id As String, ByVal wholeproject As Boolean, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelProject.BeginConnectNode
        Return Request({id}, wholeproject, AddressOf Connect, callback, state)
    End Function

    Public Sub EndConnectNode(ByVal result As IAsyncResult) Implements IQuaneVelProject.EndConnectNode, IQuaneVelProject2.EndConnectNodeList, IQuaneVelProject.EndDisconnectNode, IQuaneVelProject2.EndDisconnectNodeList
        Finish(result)
    End Sub

    Public Function BeginDisconnectNode(ByVal guid As String, ByVal id As String, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelProject.BeginDisconnectNode
        Return Request({id}, False, AddressOf Disconnect, callback, state)
    End Function

    Public Function BeginRemoveProjectNode(ByVal guid As String, ByVal id As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelProject.BeginRemoveProjectNode
        Return Request({id}, False, AddressOf Remove, callback, state)
    End Function

    Public Function BeginConnectNodeList(ByVal guid As String, ByVal ids() As String, ByVal wholeproject As Boolean, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelProject2.BeginConnectNodeList
        Return Request(ids, wholeproject, AddressOf Connect, callback, state)
    End Function

    Public Function BeginDisconnectNodeList(ByVal guid As String, ByVal ids() As String, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelProject2.BeginDisconnectNodeList
        Return Request(ids, False, AddressOf Disconnect, callback, state)
    End Function

    Public Function BeginRemoveProjectNodeList(ByVal guid As String, ByVal ids() As String, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelProject2.BeginRemoveProjectNodeList
        Return Request(ids, False, AddressOf Remove, callback, state)
    End Function

    Public Function BeginDownloadNodeList(ByVal guid As String, ByVal ids() As String, ByVal wholeproject As Boolean, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelProject2.BeginDownloadNodeList
        Return Request(ids, wholeproject, AddressOf Download, callback, state)
    End Function

    Public Function BeginUploadNodeList(ByVal guid As String, ByVal ids() As String, ByVal wholeproject As Boolean, ByVal background As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelProject2.BeginUploadNodeList
        Return Request(ids, wholeproject, AddressOf Upload, callback, state)
    End Function

#End Region

#Region " Plant "

    Public Function BeginAddPlantNode(ByVal guid As String, ByVal parent As IQuaneVelPlantNode, ByVal previousnode As IQuaneVelPlantNode, ByVal caption As String, ByVal icon As Icon, ByVal projectnode As IQuaneVelProjectNode, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelPlant.BeginAddPlantNode
        Return Run(Sub() CType(parent, clsPlantNode).AddChild(caption, projectnode, previousnode).BeginSetIcon(guid, icon, Nothing, Nothing), callback, state)
    End Function

    Public Function BeginRemovePlantNode(ByVal guid As String, ByVal node As IQuaneVelPlantNode, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelPlant.BeginRemovePlantNode
        Return Run(Sub() CType(node, clsPlantNode).Parent.RemoveChild(node), callback, state)
    End Function

#End Region

End Class
