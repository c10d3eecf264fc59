''' <summary>
''' The plant and device jobs of modUseCase, with their questions.
''' </summary>
Public Class UseCaseTests

    ''' <summary>
    ''' Devices added with this array support upload, download and connect, while a device added
    ''' with an empty array supports none of them, so the two kinds show which devices the jobs
    ''' skip.
    ''' </summary>
    Private Shared ReadOnly AllUseCases As QuaneVelEnumDeviceUseCase() = {QuaneVelEnumDeviceUseCase.URCupload, QuaneVelEnumDeviceUseCase.URCdownload, QuaneVelEnumDeviceUseCase.URCconnect}

    <Fact>
    Public Sub PlantNodes_AddDeleteAndClearIcon()
        RunApplication(Sub(application, kernel)
            AddPlantNode(kernel.PlantRoot)
            ' Single also checks that AddPlantNode added exactly one child to the root, and that
            ' child starts with an empty caption.
            Assert.Equal("", kernel.PlantRoot.Children.Single().Caption)

            Dim tank As clsPlantNode = kernel.PlantRoot.AddChild("Tank", Nothing)
            ' The tank gets an icon first, so that the delete below has something to remove.
            tank.BeginSetIcon("", clsResources.QuaneVelIcon, Nothing, Nothing)
            ' Answering returns the text of each message box it answered, so this checks that
            ' exactly one question appeared, message 15 naming the node; a No answer must leave
            ' the icon in place.
            Assert.Equal({MessageText(15, "Tank")}, Answering(DialogResult.No, Sub() DeletePlantIcon(tank, True)))
            Assert.NotNull(tank.Icon)
            Answering(DialogResult.Yes, Sub() DeletePlantIcon(tank, True))
            Assert.Null(tank.Icon)

            ' Node deletion repeats the icon pattern with message 13: No keeps the child under the
            ' root and Yes removes it.
            Assert.Equal({MessageText(13, "Tank")}, Answering(DialogResult.No, Sub() DeletePlantNode(tank, True)))
            Assert.Contains(tank, kernel.PlantRoot.Children)
            Answering(DialogResult.Yes, Sub() DeletePlantNode(tank, True))
            Assert.DoesNotContain(tank, kernel.PlantRoot.Children)
        End Sub)
    End Sub

    <Fact>
    Public Sub PlantDevices_ReachEachSupportingDeviceOfSubtree()
        RunApplication(Sub(application, kernel)
            Dim pump As clsProjectNode = kernel.AddDevice("Pump", AllUseCases)
            Dim valve As clsProjectNode = kernel.AddDevice("Valve", {})
            Dim outside As clsProjectNode = kernel.AddDevice("Outside", AllUseCases)
            Dim area As clsPlantNode = kernel.PlantRoot.AddChild("Area", Nothing)
            ' The pump sits two levels below area, so the jobs must reach grandchildren and not
            ' only direct children.
            area.AddChild("Line", Nothing).AddChild("Pump", pump)
            area.AddChild("Valve", valve)
            ' Outside supports every job but lies outside area, so it must stay untouched; valve
            ' lies inside area but supports nothing.
            kernel.PlantRoot.AddChild("Outside", outside)

            UploadPlantDevices(area)
            DownloadPlantDevices(area)
            ConnectPlantDevices(area)
            ' Only the pump is marked, so each job skips the unsupporting valve and the device
            ' beyond the subtree.
            Assert.Equal({True, False, False}, {pump, valve, outside}.Select(Function(node) node.Uploaded))
            Assert.Equal({True, False, False}, {pump, valve, outside}.Select(Function(node) node.Downloaded))
            Assert.Equal(QuaneVelEnumNodeOnlineState.connected, pump.OnlineState)
            Assert.Equal(QuaneVelEnumNodeOnlineState.disconnected, outside.OnlineState)

            ' The valve is forced to connected by hand; it stays connected after
            ' DisconnectPlantDevices because it lists no use case.
            valve.OnlineState = QuaneVelEnumNodeOnlineState.connected
            DisconnectPlantDevices(area)
            Assert.Equal({QuaneVelEnumNodeOnlineState.disconnected, QuaneVelEnumNodeOnlineState.connected}, {pump.OnlineState, valve.OnlineState})
        End Sub)
    End Sub

    <Fact>
    Public Sub ConnectAndDisconnect_DeviceAndList()
        RunApplication(Sub(application, kernel)
            Dim pump As clsProjectNode = kernel.AddDevice("Pump", AllUseCases)
            Dim valve As clsProjectNode = kernel.AddDevice("Valve", AllUseCases)
            ' The first argument is Nothing here and in each call below; a Nothing node instead
            ' ends in an internal-error exception, as the asserts further down show.
            ConnectDevice(Nothing, pump)
            Assert.Equal(QuaneVelEnumNodeOnlineState.connected, pump.OnlineState)
            DisconnectDevice(Nothing, pump)
            Assert.Equal(QuaneVelEnumNodeOnlineState.disconnected, pump.OnlineState)
            Assert.Throws(Of PWID.Exceptions.QuaneVelExceptionInternalError)(Sub() ConnectDevice(Nothing, Nothing))
            Assert.Throws(Of PWID.Exceptions.QuaneVelExceptionInternalError)(Sub() DisconnectDevice(Nothing, Nothing))

            ConnectDeviceList(Nothing, New List(Of IQuaneVelProjectNode) From {pump, valve})
            Assert.Equal({QuaneVelEnumNodeOnlineState.connected, QuaneVelEnumNodeOnlineState.connected}, {pump.OnlineState, valve.OnlineState})
            DisconnectDeviceList(Nothing, New List(Of IQuaneVelProjectNode) From {pump, valve})
            Assert.Equal({QuaneVelEnumNodeOnlineState.disconnected, QuaneVelEnumNodeOnlineState.disconnected}, {pump.OnlineState, valve.OnlineState})
        End Sub)
    End Sub

    <Fact>
    Public Sub DeleteDevice_AsksAndKeepsConnectedDevice()
        RunApplication(Sub(application, kernel)
            Dim pump As clsProjectNode = kernel.AddDevice("Pump", AllUseCases)
            ' With ask set to True, message 9 names the device; answering No keeps it.
            Assert.Equal({MessageText(9, "Pump")}, Answering(DialogResult.No, Sub() DeleteDevice(pump, True)))
            pump.OnlineState = QuaneVelEnumNodeOnlineState.connectedUnit
            ' After a Yes, a device in the connectedUnit state produces the further message 10 and
            ' is still not deleted.
            Assert.Equal({MessageText(9, "Pump"), MessageText(10)}, Answering(DialogResult.Yes, Sub() DeleteDevice(pump, True)))
            Assert.Contains(pump, kernel.Devices)
            pump.OnlineState = QuaneVelEnumNodeOnlineState.disconnected
            ' This call runs outside Answering, so it relies on no question being shown when ask
            ' is False; a modal box here would block the test.
            DeleteDevice(pump, False)
            Assert.Empty(kernel.Devices)
        End Sub)
    End Sub

    <Fact>
    Public Sub DeleteDeviceList_AsksAndStopsAtAnyConnectedDevice()
        RunApplication(Sub(application, kernel)
            Dim nodes As New List(Of IQuaneVelProjectNode) From {kernel.AddDevice("Pump", AllUseCases), kernel.AddDevice("Valve", AllUseCases)}
            ' The list asks once, with message 31, for the whole list rather than once per device.
            Assert.Equal({MessageText(31)}, Answering(DialogResult.No, Sub() DeleteDeviceList(nodes)))
            kernel.Devices(1).OnlineState = QuaneVelEnumNodeOnlineState.connected
            Assert.Equal({MessageText(31), MessageText(10)}, Answering(DialogResult.Yes, Sub() DeleteDeviceList(nodes)))
            ' Both devices remain, even the disconnected first one, so one connected device blocks
            ' the whole list.
            Assert.Equal(2, kernel.Devices.Count)
            kernel.Devices(1).OnlineState = QuaneVelEnumNodeOnlineState.disconnected
            Answering(DialogResult.Yes, Sub() DeleteDeviceList(nodes))
            Assert.Empty(kernel.Devices)
        End Sub)
    End Sub

    <Fact>
    Public Sub Download_DeviceProjectAndList()
        RunApplication(Sub(application, kernel)
            Dim pump As clsProjectNode = kernel.AddDevice("Pump", AllUseCases)
            Dim valve As clsProjectNode = kernel.AddDevice("Valve", AllUseCases)
            Assert.Equal({MessageText(33)}, Answering(DialogResult.No, Sub() DownloadDeviceList(New List(Of IQuaneVelProjectNode) From {pump})))
            ' With ask True and a No answer, the message with MSGCODE_DOWNLOAD_EDITOROPEN and the
            ' name is shown and nothing is downloaded.
            Assert.Equal({MessageText(MSGCODE_DOWNLOAD_EDITOROPEN, "Pump")}, Answering(DialogResult.No, Sub() DownloadDevice(pump, True)))
            Assert.False(pump.Downloaded)
            DownloadDevice(pump, False)
            Assert.Equal({True, False}, {pump.Downloaded, valve.Downloaded})

            Answering(DialogResult.Yes, Sub() DownloadDeviceList(New List(Of IQuaneVelProjectNode) From {valve}))
            Assert.True(valve.Downloaded)
            Dim third As clsProjectNode = kernel.AddDevice("Third", AllUseCases)
            ' A Nothing node stands for the whole project: after the MSGCODE_DOWNLOAD_ALLPROJECT
            ' question, it also reaches a device added after the earlier downloads.
            Assert.Equal({MessageText(MSGCODE_DOWNLOAD_ALLPROJECT)}, Answering(DialogResult.Yes, Sub() DownloadDevice(Nothing, True)))
            Assert.True(third.Downloaded)
        End Sub)
    End Sub

    <Fact>
    Public Sub Upload_DeviceProjectAndList()
        RunApplication(Sub(application, kernel)
            Dim pump As clsProjectNode = kernel.AddDevice("Pump", AllUseCases)
            Dim valve As clsProjectNode = kernel.AddDevice("Valve", AllUseCases)
            Dim third As clsProjectNode = kernel.AddDevice("Third", AllUseCases)
            UploadDevice(pump)
            UploadDeviceList(New List(Of IQuaneVelProjectNode) From {valve})
            Assert.Equal({True, True, False}, {pump.Uploaded, valve.Uploaded, third.Uploaded})
            ' Nothing uploads the whole project, and unlike download it asks no question, since it
            ' runs outside Answering.
            UploadDevice(Nothing)
            Assert.True(third.Uploaded)
        End Sub)
    End Sub

    <Fact>
    Public Sub DiagnosisScan_SelectedAndPlantNodes_RefusedWhileActive()
        RunApplication(Sub(application, kernel)
            Dim pump As clsProjectNode = kernel.AddDevice("Pump", AllUseCases)
            Dim valve As clsProjectNode = kernel.AddDevice("Valve", AllUseCases)
            Dim area As clsPlantNode = kernel.PlantRoot.AddChild("Area", Nothing)
            area.AddChild("Pump", pump).AddChild("Valve", valve)
            ' Pump is placed under area twice, once with valve below it and once as "Pump again".
            area.AddChild("Pump again", pump)

            DiagnosisScanPlantNode(area)
            DiagnosisScanSelectedNode(valve)
            ' The plant scan yields pump then valve once each despite the duplicate reference, and
            ' the selected scan adds valve again, giving three entries.
            Assert.Equal({pump, valve, valve}, kernel.ScannedNodes)

            ' While the kernel is active, each scan shows message 27 and adds nothing, so the
            ' count stays at 3.
            kernel.Active = True
            Assert.Equal({MessageText(27), MessageText(27)}, Answering(DialogResult.OK, Sub()
                DiagnosisScanPlantNode(area)
                DiagnosisScanSelectedNode(pump)
            End Sub))
            Assert.Equal(3, kernel.ScannedNodes.Count)
        End Sub)
    End Sub

End Class
