' Turns user actions on the plant tree and the project tree into requests on the shared PWBO
' object and on the PWPO and PWPOUiKernel windowing objects. Each request carries a fresh id from
' clsGuid.GetGuid. Most requests are started with a Begin call and never awaited. Connect and
' disconnect, control set-up and unload, and the menu and user-interface queries pair Begin with
' End and block until the result arrives. Plant-tree actions recurse through Children and act on
' each attached project node whose catalogue object supports the use case. Deletions and bulk
' downloads ask for confirmation through numbered ShowMessage codes, and diagnosis scans first
' check the shared Active flag.
Imports System.Collections.ObjectModel
Imports PWUtil5
Imports PWID
Imports PWID.Classes
Imports PWID.Enumerations
Imports PWID.Interfaces
Imports PWID.Exceptions

''' <summary>
''' Helper class for Use Cases
''' </summary>
Public Module modUseCase

#Region " Master data "

    ''' <summary>
    ''' Starts a request for a new child under parentnode with an empty caption. No End call
    ''' follows, so this returns before the plant object has finished the request.
    ''' </summary>
    Public Sub AddPlantNode(ByVal parentnode As IQuaneVelPlantNode)
        PWBO.Plant.BeginAddPlantNode(clsGuid.GetGuid(False), parentnode, parentnode, "", Nothing, Nothing, Nothing, Nothing)
    End Sub

    Public Sub DeletePlantNode(ByVal node As IQuaneVelPlantNode, ByVal verbose As Boolean)
        If node Is Nothing Then Return
        ' With verbose set, message 13 asks for confirmation. Only an explicit No aborts, so any
        ' other return value goes on to the removal. A node of Nothing is ignored silently in
        ' either mode.
        If verbose AndAlso ShowMessage(13, QuaneVelEnumMessageTypes.MBI4, 0, node.Caption) = QuaneVelEnumMessageReturn.No Then Return

        PWBO.Plant.BeginRemovePlantNode(clsGuid.GetGuid(False), node, Nothing, Nothing)
    End Sub

    Public Sub DeletePlantIcon(ByVal node As IQuaneVelPlantNode, ByVal verbose As Boolean)
        If node Is Nothing Then Return
        If verbose AndAlso ShowMessage(15, QuaneVelEnumMessageTypes.MBI4, 0, node.Caption) = QuaneVelEnumMessageReturn.No Then Return

        ' Passing Nothing as the icon clears the node's icon. Confirmation works as in
        ' DeletePlantNode, but with message 15.
        node.BeginSetIcon(clsGuid.GetGuid(False), Nothing, Nothing, Nothing)

    End Sub

    Public Sub AddPlantIcon(ByVal node As IQuaneVelPlantNode)
        Dim ico As Icon = Nothing

        If node Is Nothing Then Return
        Dim dlg As New Microsoft.Win32.OpenFileDialog()
        dlg.Filter = "Icon Files (*.ICO)|*.ICO"

        ' The WPF dialog returns a Nullable Boolean, so a cancelled or closed dialog (False or
        ' Nothing) fails this comparison and nothing changes.
        If dlg.ShowDialog() = True Then
            ' Any file that cannot be loaded as an Icon is swallowed here. ico stays Nothing, so
            ' the node keeps its old icon and the user sees no error.
            Try
                ico = New Icon(dlg.FileName)
            Catch
            End Try
            If ico IsNot Nothing Then
                node.BeginSetIcon(clsGuid.GetGuid(False), ico, Nothing, Nothing)
            End If
        End If
        dlg = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Walks the subtree depth-first, parent before children, and starts one upload per supporting
    ''' node without waiting for any of them. node must not be Nothing, because ProjectNode is read
    ''' without a check.
    ''' </summary>
    Public Sub UploadPlantDevices(ByVal node As IQuaneVelPlantNode)
        Dim pnode As IQuaneVelProjectNode
        Dim i As Integer

        pnode = node.ProjectNode
        If pnode IsNot Nothing Then
            ' When CatalogueObject is Nothing the ?. yields Nothing, and Nothing = True is not
            ' True, so plant nodes without a catalogue object are skipped, not faulted.
            If pnode.CatalogueObject?.UseCaseSupported(QuaneVelEnumDeviceUseCase.URCupload) = True Then
                ' The third argument is False, so only this node's id is meant. UploadDevice
                ' passes True here only when it has no node.
                PWBO.Project.BeginUploadNode(clsGuid.GetGuid(False), pnode.Id, False, True, Nothing, Nothing)
            End If
        End If

        For i = 0 To node.Children.Count - 1
            UploadPlantDevices(node.Children(i))
        Next
    End Sub


    ''' <summary>
    ''' Same traversal as UploadPlantDevices, gated on the download use case and starting one
    ''' download request per supporting node.
    ''' </summary>
    Public Sub DownloadPlantDevices(ByVal node As IQuaneVelPlantNode)
        Dim pnode As IQuaneVelProjectNode
        Dim i As Integer

        pnode = node.ProjectNode
        If pnode IsNot Nothing Then
            If pnode.CatalogueObject?.UseCaseSupported(QuaneVelEnumDeviceUseCase.URCdownload) = True Then
                PWBO.Project.BeginDownloadNode(clsGuid.GetGuid(False), pnode.Id, False, True, Nothing, Nothing)
            End If
        End If

        For i = 0 To node.Children.Count - 1
            DownloadPlantDevices(node.Children(i))
        Next
    End Sub

    ''' <summary>
    ''' Same traversal again, gated on the connect use case. Each connect is only started, unlike
    ''' ConnectDevice, which blocks on EndConnectNode.
    ''' </summary>
    Public Sub ConnectPlantDevices(ByVal node As IQuaneVelPlantNode)
        Dim pnode As IQuaneVelProjectNode
        Dim i As Integer

        pnode = node.ProjectNode
        If pnode IsNot Nothing Then
            If pnode.CatalogueObject?.UseCaseSupported(QuaneVelEnumDeviceUseCase.URCconnect) = True Then
                PWBO.Project.BeginConnectNode(clsGuid.GetGuid(False), pnode.Id, False, True, Nothing, Nothing)
            End If
        End If

        For i = 0 To node.Children.Count - 1
            ConnectPlantDevices(node.Children(i))
        Next
    End Sub

    Public Sub DisconnectPlantDevices(ByVal node As IQuaneVelPlantNode)
        Dim pnode As IQuaneVelProjectNode
        Dim i As Integer

        pnode = node.ProjectNode
        If pnode IsNot Nothing Then
            ' The disconnect is gated on the connect use case, the same capability
            ' ConnectPlantDevices checks. No separate disconnect capability is consulted.
            If pnode.CatalogueObject?.UseCaseSupported(QuaneVelEnumDeviceUseCase.URCconnect) = True Then PWBO.Project.BeginDisconnectNode(clsGuid.GetGuid(False), pnode.Id, True, Nothing, Nothing)
        End If

        For i = 0 To node.Children.Count - 1
            DisconnectPlantDevices(node.Children(i))
        Next
    End Sub

    Function InitializeControl(ByVal wnd As IQuaneVelWindow, ByVal ctrl As IQuaneVelControl, ByVal src As IQuaneVelDescriptor, ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As Object) As Boolean
        ' Returns False when BeginInitialise gives no handle. Otherwise the call blocks in
        ' EndInitialise and returns its result. typinfo goes through CStr, so a value that cannot
        ' convert to String throws InvalidCastException.
        Dim res As Boolean = False
        Dim hdl As IAsyncResult

        'initialize window control
        hdl = ctrl.BeginInitialise(wnd, src, uityp, CStr(typinfo), Nothing, Nothing)
        If hdl IsNot Nothing Then
            res = ctrl.EndInitialise(hdl)
        End If

        Return res
    End Function

    Function UnloadControl(ByVal ctrl As IQuaneVelControl) As Boolean
        ' Same Begin/End pairing as InitializeControl: False without a handle, otherwise the
        ' blocking EndUnload result.
        Dim res As Boolean = False          ' returnvalue
        Dim handle As IAsyncResult          ' asynchron operation handle

        ' unload window control
        handle = ctrl.BeginUnload(Nothing, Nothing)
        If handle IsNot Nothing Then
            res = ctrl.EndUnload(handle)
        End If

        Return res
    End Function

    ''' <summary>
    ''' Get Menu Items Collection by Type for ProjectNode,
    ''' call addin functions
    ''' </summary>
    Public Function GetMenu(ByVal prjnode As IQuaneVelProjectNode, ByVal menutyp As QuaneVelEnumMenuTyp) As ReadOnlyCollection(Of QuaneVelMenuItem)
        ' Stays Nothing, not an empty collection, when BeginGetMenu gives no handle, so callers
        ' must test for Nothing before iterating.
        Dim menu As ReadOnlyCollection(Of QuaneVelMenuItem) = Nothing
        Dim hdl As IAsyncResult

        hdl = prjnode.BeginGetMenu(menutyp, Nothing, Nothing)
        If hdl IsNot Nothing Then
            menu = prjnode.EndGetMenu(hdl)
        End If

        Return menu
    End Function

    ''' <summary>
    ''' Call Addin Function Get Menu Items Collection by Type for node
    ''' </summary>
    Public Function GetAddinMenu(ByVal addin As IQuaneVelAddinKernel,
                                 ByVal menutyp As QuaneVelEnumMenuTyp, ByVal node As IQuaneVelProjectNode) As ReadOnlyCollection(Of QuaneVelMenuItem)
        ' As in GetMenu, Nothing comes back when the add-in yields no handle. Here the add-in, not
        ' the node, builds the menu for the given node.
        Dim menu As ReadOnlyCollection(Of QuaneVelMenuItem) = Nothing
        Dim hdl As IAsyncResult

        hdl = addin.BeginGetMenu(menutyp, node, Nothing, Nothing)
        If hdl IsNot Nothing Then
            menu = addin.EndGetMenu(hdl)
        End If

        Return menu
    End Function

    ''' <summary>
    ''' Retrieve the progid of user interface
    ''' </summary>
    Function GetUserInterfaceProgId(ByVal src As Object, ByVal typ As QuaneVelEnumUserinterfaceType, ByVal typinfo As Object) As String
        ' The two Nothing arguments bind to temporary ByRef variables, so the display type and the
        ' supported flag are computed and then discarded.
        Return GetUserInterfaceProgId(src, typ, typinfo, Nothing, Nothing)
    End Function
    Function GetUserInterfaceProgId(ByVal src As Object, ByVal typ As QuaneVelEnumUserinterfaceType, ByVal typinfo As Object,
                                    ByRef windowdisplaytyp As QuaneVelEnumWindowDisplayTyp, ByRef windowdisplaytypsupported As Boolean) As String
        ' Returns an empty string with windowdisplaytypsupported False when src lacks
        ' IQuaneVelControlInformation or the info comes back Nothing. windowdisplaytyp is then
        ' reset to the enum default.
        GetUserInterfaceProgId = ""
        Dim objInfo As IQuaneVelControlInformation = TryCast(src, IQuaneVelControlInformation)
        windowdisplaytypsupported = False
        windowdisplaytyp = Nothing

        If objInfo IsNot Nothing Then
            Dim hdl As IAsyncResult
            hdl = objInfo.BeginGetUserInterfaceInfo(typ, typinfo, Nothing, Nothing)
            ' A missing handle also leaves the result empty and the supported flag False, the same
            ' outcome as a Nothing info object.
            If hdl IsNot Nothing Then
                Dim objRes As QuaneVelUserInterfaceInformation
                objRes = objInfo.EndGetUserInterfaceInfo(hdl)
                If objRes IsNot Nothing Then
                    ' The info object's AssemblyClassname is what this function returns as the
                    ' progid.
                    GetUserInterfaceProgId = objRes.AssemblyClassname
                    windowdisplaytypsupported = True
                    windowdisplaytyp = objRes.WindowDisplayType
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Check if the given parent is a valid parent for
    ''' the device
    ''' </summary>
    Private Function IsValidParent(ByVal catalognod As IQuaneVelCatalogueNode, ByVal parentnod As IQuaneVelProjectNode) As Boolean
        ' A device with no parent is valid only when it requires no protocols. With a parent, the
        ' device is valid when at least one required protocol id also appears among the parent's
        ' supported ids.
        Dim protreq As ReadOnlyCollection(Of QuaneVelProtocol) = Nothing
        Dim protsup As ReadOnlyCollection(Of QuaneVelProtocol) = Nothing
        Dim i, j As Integer

        ' With a parent but an empty RequiredProtocols, the loops below never match and the result
        ' is False. That is the opposite of the parentless case.
        If parentnod Is Nothing Then
            ' no parent
            IsValidParent = (catalognod.RequiredProtocols.Count = 0)
        Else
            ' get protocols
            protreq = catalognod.RequiredProtocols
            ' parentnod.CatalogueObject is read without a Nothing check, so a parent lacking a
            ' catalogue object throws here.
            protsup = parentnod.CatalogueObject.SupportedProtocols

            ' check if required protocols are supported by parent
            IsValidParent = False
            ' A single shared id is enough. For example, if the parent supports {A, B} and the
            ' device requires {B, C}, then at i=1, j=0 B matches and the result is True even
            ' though C is unsupported.
            For i = 0 To protsup.Count - 1
                For j = 0 To protreq.Count - 1
                    If protsup(i).Id = protreq(j).Id Then
                        ' protocol is supported
                        '  ! only one required protocol will be found !
                        IsValidParent = True
                        Exit For
                    End If
                Next
                ' The Exit For above leaves only the inner loop, and this line leaves the outer
                ' one once a match is found.
                If IsValidParent Then Exit For
            Next
        End If
    End Function

#Region " Document handling "

    Public Sub DevicePrint(ByVal node As IQuaneVelProjectNode, ByVal uityp As QuaneVelEnumUserinterfaceType, uitypinfo As String)

        If node Is Nothing Then Return
        ' The source node opens as a print preview. The requested interface type and its info are
        ' joined with a pipe into one typinfo string, so uitypinfo itself should not contain a
        ' pipe if the receiver splits on it.
        PWPOUiKernel.BeginShowWindow(clsGuid.GetGuid(False), node, QuaneVelEnumUserinterfaceType.uitPrintPreview, uityp & "|" & uitypinfo, Nothing, Nothing)

    End Sub


    Public Sub PrintProject()
        ' The whole project is previewed by passing PWBO itself as the window source, with the
        ' fixed typinfo "WPF".
        PWPOUiKernel.BeginShowWindow(clsGuid.GetGuid(False), PWBO, QuaneVelEnumUserinterfaceType.uitPrintPreview, "WPF", Nothing, Nothing)

    End Sub

#End Region ' Document handling

#Region " structure modifications "

    Public Sub ConnectDevice(ByVal sender As IQuaneVelDescriptor, ByVal node As IQuaneVelProjectNode)
        Dim guid As String
        Dim handle As IAsyncResult

        ' Unlike the plant-tree helpers, a missing node is treated as a programming error and
        ' throws instead of returning.
        If node Is Nothing Then Throw New QuaneVelExceptionInternalError("modUseCase.ConnectDevice: Reference of projectnode must not be null.")

        guid = clsGuid.GetGuid
        ' The End call directly after Begin makes this connect synchronous. Callers are blocked
        ' until the project reports completion, and errors raised by End propagate out of this
        ' method.
        handle = PWBO.Project.BeginConnectNode(guid, node.Id, False, True, Nothing, Nothing)
        PWBO.Project.EndConnectNode(handle)

    End Sub

    Public Sub ConnectDeviceList(ByVal sender As IQuaneVelDescriptor, ByVal nodelist As List(Of IQuaneVelProjectNode))
        Dim guid As String
        Dim handle As IAsyncResult
        Dim ids As List(Of String)

        ' A Nothing or empty list does nothing and raises nothing.
        If nodelist IsNot Nothing AndAlso nodelist.Count <> 0 Then
            guid = clsGuid.GetGuid(False)

            ' get id's
            ids = New List(Of String)
            For Each node As IQuaneVelProjectNode In nodelist
                ids.Add(node.Id)
            Next

            ' One guid covers the whole list as a single request, and the call returns only
            ' after the End call. The project must implement IQuaneVelProject2, and no list
            ' entry may be Nothing.
            handle = CType(PWBO.Project, IQuaneVelProject2).BeginConnectNodeList(guid, ids.ToArray(), False, True, Nothing, Nothing)
            CType(PWBO.Project, IQuaneVelProject2).EndConnectNodeList(handle)
        End If

    End Sub

    ''' <summary>
    ''' Collects every device-type node in the subtree into nodelist. Non-device nodes are walked
    ''' but never added. For example, a folder F holding devices D1 and D2 yields [D1, D2]. Calling
    ''' again on F walks F again, but D1 and D2 are then found by Contains and not added twice.
    ''' </summary>
    Private Sub AddDisconnectNode(ByVal node As IQuaneVelProjectNode2, ByVal nodelist As List(Of IQuaneVelProjectNode2))
        ' Contains uses the nodes' equality, so the same node reached twice is listed once and its
        ' subtree is not walked again.
        If nodelist.Contains(node) Then Return

        ' get node to disconnect
        If node.NodeTyp = QuaneVelEnumProjectNodeTyp.devprjnodtDevice Then
            nodelist.Add(node)
        End If

        ' check childs
        For Each child As IQuaneVelProjectNode In node.Children()
            ' Every child must also implement IQuaneVelProjectNode2, or the cast throws.
            AddDisconnectNode(CType(child, IQuaneVelProjectNode2), nodelist)
        Next

    End Sub

    Public Sub DisconnectDevice(ByVal sender As IQuaneVelDescriptor, ByVal node As IQuaneVelProjectNode)
        Dim guid As String
        Dim handle As IAsyncResult

        If node Is Nothing Then Throw New QuaneVelExceptionInternalError("modUseCase.ConnectDevice: Reference of projectnode must not be null.")

        guid = clsGuid.GetGuid
        ' Same blocking Begin/End pairing as ConnectDevice. The True argument matches what
        ' DisconnectPlantDevices passes.
        handle = PWBO.Project.BeginDisconnectNode(guid, node.Id, True, Nothing, Nothing)
        PWBO.Project.EndDisconnectNode(handle)

    End Sub

    Public Sub DisconnectDeviceList(ByVal sender As IQuaneVelDescriptor, ByVal nodelist As List(Of IQuaneVelProjectNode))
        Dim guid As String
        Dim handle As IAsyncResult
        Dim ids As List(Of String)

        ' One guid covers the whole list. The list must not contain Nothing, and PWBO.Project must
        ' implement IQuaneVelProject2, or the CType throws.
        If nodelist IsNot Nothing AndAlso nodelist.Count <> 0 Then
            guid = clsGuid.GetGuid(False)

            ' get id's
            ids = New List(Of String)
            For Each node As IQuaneVelProjectNode In nodelist
                ids.Add(node.Id)
            Next

            handle = CType(PWBO.Project, IQuaneVelProject2).BeginDisconnectNodeList(guid, ids.ToArray(), True, Nothing, Nothing)
            CType(PWBO.Project, IQuaneVelProject2).EndDisconnectNodeList(handle)
        End If

    End Sub

    Public Sub DeleteDeviceList(ByVal nodelist As List(Of IQuaneVelProjectNode))
        Dim ids As List(Of String)

        If nodelist IsNot Nothing AndAlso nodelist.Count <> 0 Then
            ' The confirmation comes before any online check, so the user may agree and still be
            ' refused below.
            If ShowMessage(31, QuaneVelEnumMessageTypes.MBI4, 0, "") = QuaneVelEnumMessageReturn.No Then Return

            ' get ids
            ids = New List(Of String)
            For Each node As IQuaneVelProjectNode In nodelist
                ids.Add(node.Id)
                ' All-or-nothing rule: the first connected node shows message 10 and aborts, and
                ' no node in the list is removed, including those already checked. Or evaluates
                ' both comparisons, which only costs a second property read.
                If (node.OnlineState = QuaneVelEnumNodeOnlineState.connected) Or (node.OnlineState = QuaneVelEnumNodeOnlineState.connectedUnit) Then
                    ' device is connected, show error message
                    ShowMessage(10, QuaneVelEnumMessageTypes.MBI6, 0, "")
                    Return
                End If
            Next

            ' remove device
            CType(PWBO.Project, IQuaneVelProject2).BeginRemoveProjectNodeList(PWUtil5.clsGuid.GetGuid(False), ids.ToArray(), True, Nothing, Nothing)

        End If

    End Sub

    Public Sub DeleteDevice(ByVal node As IQuaneVelProjectNode, ByVal verbose As Boolean)

        If node Is Nothing Then Return
        If verbose = True Then
            ' With verbose set, message 9 asks for confirmation, and only an explicit No cancels.
            If ShowMessage(9, QuaneVelEnumMessageTypes.MBI4, 0, node.Caption) = QuaneVelEnumMessageReturn.No Then Return
        End If
        ' A connected device is never removed. The user gets message 10 instead, and no request is
        ' issued.
        If (node.OnlineState = QuaneVelEnumNodeOnlineState.connected) Or (node.OnlineState = QuaneVelEnumNodeOnlineState.connectedUnit) Then
            ' device is connected, show error message
            ShowMessage(10, QuaneVelEnumMessageTypes.MBI6, 0, "")
        Else
            ' remove device
            PWBO.Project.BeginRemoveProjectNode(clsGuid.GetGuid(False), node.Id, Nothing, Nothing)
        End If

    End Sub

#End Region ' structure modifications

#Region " device Communication "

    Public Sub DownloadDevice(ByVal node As IQuaneVelProjectNode, ByVal verbose As Boolean)
        Dim nodeid As String = ""

        ' A node of Nothing means the whole project. nodeid stays "", so the third argument
        ' (nodeid = "") below becomes True.
        If node IsNot Nothing Then
            nodeid = node.Id
            If verbose = True Then
                ' check if editor is open
                For Each wnd As IQuaneVelWindow In PWPO.WindowCollection
                    If wnd.Source Is node Then
                        verbose = False
                        Exit For
                    End If
                Next
                ' Unlike the other confirmations, this one proceeds only on an explicit Yes, so
                ' any other answer cancels.
                If verbose AndAlso ShowMessage(MSGCODE_DOWNLOAD_EDITOROPEN, QuaneVelEnumMessageTypes.MBI4, 0, node.Caption) <> QuaneVelEnumMessageReturn.Yes Then Return
            End If

        Else
            ' A whole-project download asks with its own message code, again proceeding only on
            ' Yes.
            If verbose AndAlso ShowMessage(MSGCODE_DOWNLOAD_ALLPROJECT, QuaneVelEnumMessageTypes.MBI4, 0, "") <> QuaneVelEnumMessageReturn.Yes Then Return
        End If

        ' download device
        PWBO.Project.BeginDownloadNode(clsGuid.GetGuid(False), nodeid, (nodeid = ""), True, Nothing, Nothing)

    End Sub

    Public Sub DownloadDeviceList(ByVal nodelist As List(Of IQuaneVelProjectNode))
        Dim ids As List(Of String)

        If nodelist IsNot Nothing AndAlso nodelist.Count <> 0 Then
            ' Message 33 asks for confirmation, and only No cancels. The list request is started
            ' but not awaited.
            If ShowMessage(33, QuaneVelEnumMessageTypes.MBI4, 0, "") = QuaneVelEnumMessageReturn.No Then Return
            ' get id's
            ids = New List(Of String)
            For Each node As IQuaneVelProjectNode In nodelist
                ids.Add(node.Id)
            Next
            CType(PWBO.Project, IQuaneVelProject2).BeginDownloadNodeList(PWUtil5.clsGuid.GetGuid(False), ids.ToArray(), False, True, Nothing, Nothing)

        End If

    End Sub


    Public Sub ShowDevicePropertiesWindow(ByVal node As IQuaneVelProjectNode)

        ' Routes the node through PWPO.Action with the custom interface type, leaving the choice
        ' of window to that action handler.
        PWPO.Action.DoProjectNodeAction(clsGuid.GetGuid, node, QuaneVelEnumUserinterfaceType.uitCustom, "")

    End Sub

    Public Sub ShowDeviceEditWindow(ByVal node As IQuaneVelProjectNode)

        ' Same routing as ShowDevicePropertiesWindow, but requesting the property editor interface
        ' type.
        PWPO.Action.DoProjectNodeAction(clsGuid.GetGuid, node, QuaneVelEnumUserinterfaceType.uitPropertyEditor, "")

    End Sub

    Public Sub UploadDevice(ByVal node As IQuaneVelProjectNode)            'begin device uplaod
        Dim nodeid As String = ""

        If node IsNot Nothing Then nodeid = node.Id
        ' Mirrors DownloadDevice without any confirmation. Nothing means the whole project,
        ' through an empty id and a True third argument.
        PWBO.Project.BeginUploadNode(clsGuid.GetGuid(False), nodeid, (nodeid = ""), True, Nothing, Nothing)

    End Sub

    Public Sub UploadDeviceList(ByVal nodelist As List(Of IQuaneVelProjectNode))
        Dim ids As List(Of String)

        ' No confirmation is asked before a bulk upload. Empty or Nothing lists are ignored, and
        ' PWBO.Project must implement IQuaneVelProject2.
        If nodelist IsNot Nothing AndAlso nodelist.Count <> 0 Then
            ' get id's
            ids = New List(Of String)
            For Each node As IQuaneVelProjectNode In nodelist
                ids.Add(node.Id)
            Next
            CType(PWBO.Project, IQuaneVelProject2).BeginUploadNodeList(PWUtil5.clsGuid.GetGuid(False), ids.ToArray(), False, True, Nothing, Nothing)
        End If

    End Sub

#End Region ' device Communication

#Region " Scan "

    ''' <summary>
    ''' Start Diagnosisscan
    ''' </summary>
    Public Sub DiagnosisScanSelectedNode(ByVal projectNode As IQuaneVelProjectNode)

        ' Is an asynchronous Scan in progress
        If CheckIfDiagnosisScanIsActive() Then
            ' The check has already shown message 27, so this only returns without starting a
            ' second scan.
            Return
        End If

        ' When PWBO exposes no diagnosis object, nothing happens and the user is not told.
        Dim objDiag As IQuaneVelDiagnosis = PWBO.Diagnosis

        If objDiag IsNot Nothing Then
            Dim listProjectNode As New List(Of IQuaneVelProjectNode)
            listProjectNode.Add(projectNode)
            ' projectNode is not checked, so a Nothing argument is wrapped into a one-element list
            ' and passed on as is.
            objDiag.BeginDiagnosisUpdate(clsGuid.GetGuid(False), listProjectNode.AsReadOnly(), False, 0, Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Start Diagnosisscan
    ''' </summary>
    Public Sub DiagnosisScanPlantNode(ByVal plantNode As IQuaneVelPlantNode)

        ' Is an asynchronous Scan in progress
        If CheckIfDiagnosisScanIsActive() Then
            Return
        End If

        Dim objDiag As IQuaneVelDiagnosis = PWBO.Diagnosis

        ' The project nodes are gathered even when objDiag turns out to be Nothing below.
        ' plantNode must not be Nothing, because its ProjectNode is read at once.
        Dim projectNodeList As List(Of IQuaneVelProjectNode) = GetAllProjectNodesFromPlantNode(plantNode)

        If objDiag IsNot Nothing Then
            objDiag.BeginDiagnosisUpdate(clsGuid.GetGuid(False), projectNodeList.AsReadOnly(), False, 0, Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Recursive list of ProjectNodes from a subtree of Plantnodes
    ''' </summary>
    Public Function GetAllProjectNodesFromPlantNode(ByVal plantNode As IQuaneVelPlantNode) As List(Of IQuaneVelProjectNode)


        ' Builds the list in pre-order, with the node's own project node first, then each child's
        ' result in Children order. Duplicates are dropped across the subtree. For example, a root
        ' bound to P1 with children A bound to P2 and B bound to P1 yields [P1, P2].
        Dim list As New List(Of IQuaneVelProjectNode)

        Dim projectNode As IQuaneVelProjectNode = plantNode.ProjectNode
        If projectNode IsNot Nothing Then
            If Not list.Contains(projectNode) Then
                ' only if not in list
                list.Add(projectNode)
            End If
        End If


        For Each childPlantNode As IQuaneVelPlantNode In plantNode.Children
            Dim childList As List(Of IQuaneVelProjectNode) = GetAllProjectNodesFromPlantNode(childPlantNode)
            For Each childProjectNode As IQuaneVelProjectNode In childList
                ' Linear Contains on every merge makes large subtrees cost time quadratic in the
                ' number of project nodes.
                If Not list.Contains(childProjectNode) Then
                    ' only if not in list
                    list.Add(childProjectNode)
                End If
            Next
        Next

        Return list
    End Function

    ''' <summary>
    ''' Check if Scan is active, show Message when is active
    ''' </summary>
    Public Function CheckIfDiagnosisScanIsActive() As Boolean
        ' Reads Active by casting PWBO itself to IQuaneVelDiagnosis, which throws if PWBO does not
        ' implement it. The scans start their work on PWBO.Diagnosis.
        Dim ret As Boolean = False
        'Check if Scan is active otherwise exit
        If (CType(PWBO, IQuaneVelDiagnosis)).Active Then
            ret = True
            ' Message 27 is shown as a side effect, so callers that get True should not report the
            ' running scan again.
            ShowMessage(27, QuaneVelEnumMessageTypes.MBI6, 0, "")
        End If
        Return ret
    End Function

#End Region 'Scan

End Module
