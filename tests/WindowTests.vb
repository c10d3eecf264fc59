''' <summary>
''' Windows, print previews, controls, menus and add-ins.
''' </summary>
Public Class WindowTests

    ''' <summary>
    ''' The text that the control of the last open window of src shows.
    ''' </summary>
    Private Shared Function Shown(ByVal src As IQuaneVelDescriptor) As String
        ' Last throws if no open window has src as its source, and each cast assumes the window is
        ' a frmQuaneVelWindow whose control is a Windows Forms control.
        Return CType(CType(PWPO.WindowCollection.Last(Function(wnd) wnd.Source Is src), frmQuaneVelWindow).QuaneVelControl, Control).Text
    End Function

    <Fact>
    Public Sub DeviceWindows_OpenForNodeAndCloseWithUnload()
        ' The kernel UI is kept in a variable so that its window list can still be checked after
        ' RunApplication has shut the application down.
        Dim kernelui As clsPWPO = Nothing
        RunApplication(Sub(application, kernel)
            Dim pump As clsProjectNode = kernel.AddDevice("Pump", {})
            kernelui = PWPO
            ShowDevicePropertiesWindow(pump)
            Assert.Equal("Pump: uitCustom ", Shown(pump))
            ShowDeviceEditWindow(pump)
            Assert.Equal("Pump: uitPropertyEditor ", Shown(pump))
            ' With an editor window open, DownloadDevice with ask True shows no message box and
            ' downloads directly.
            Assert.Empty(Answering(DialogResult.No, Sub() DownloadDevice(pump, True)))
            Assert.True(pump.Downloaded)

            Dim editor As frmQuaneVelWindow = CType(PWPO.WindowCollection.Last(), frmQuaneVelWindow)
            editor.Close()
            Assert.True(CType(editor.QuaneVelControl, clsDeviceControl).Unloaded)
            ' Closing the editor unloads its control and leaves only the properties window open.
            Assert.Equal(1, PWPO.WindowCollection.Count)
        End Sub)
        ' Shutdown closes every window that is still open.
        Assert.Empty(kernelui.WindowCollection)
    End Sub

    <Fact>
    Public Sub Print_OpensPreviewsOfDeviceAndProject()
        RunApplication(Sub(application, kernel)
            Dim pump As clsProjectNode = kernel.AddDevice("Pump", {})
            DevicePrint(pump, QuaneVelEnumUserinterfaceType.uitPropertyEditor, "A4")
            ' The paper name passed to DevicePrint appears after the "1|" in the preview text.
            Assert.Equal("Pump: uitPrintPreview 1|A4", Shown(pump))
            PrintProject()
            ' The kernel itself is the source of the project preview window.
            Assert.Equal("Project: uitPrintPreview WPF", Shown(kernel))
        End Sub)
    End Sub

    <Fact>
    Public Sub Controls_InitializeUnloadAndUserInterfaceProgId()
        RunApplication(Sub(application, kernel)
            Dim pump As clsProjectNode = kernel.AddDevice("Pump", {})
            Dim displaytyp As QuaneVelEnumWindowDisplayTyp
            Dim supported As Boolean
            Assert.Equal(clsDeviceControl.ProgIdName, GetUserInterfaceProgId(pump, QuaneVelEnumUserinterfaceType.uitCustom, ""))
            ' This overload fills displaytyp and supported through its arguments, and the next
            ' assert checks them.
            Assert.Equal(clsDeviceControl.ProgIdName, GetUserInterfaceProgId(kernel, QuaneVelEnumUserinterfaceType.uitPrintPreview, "", displaytyp, supported))
            Assert.Equal({QuaneVelEnumWindowDisplayTyp.wdtFloating.ToString(), "True"}, {displaytyp.ToString(), supported.ToString()})
            ' An object that is neither device nor kernel gets an empty ProgID, and supported is
            ' set back to False.
            Assert.Equal("", GetUserInterfaceProgId(New Object, QuaneVelEnumUserinterfaceType.uitCustom, "", displaytyp, supported))
            Assert.False(supported)

            Dim control As New clsDeviceControl
            Assert.True(InitializeControl(New frmQuaneVelWindow(pump, control), control, pump, QuaneVelEnumUserinterfaceType.uitCustom, "Info"))
            ' The extra string passed to InitializeControl ends the control's text.
            Assert.Equal("Pump: uitCustom Info", control.Text)
            Assert.True(UnloadControl(control))
            Assert.True(control.Unloaded)
        End Sub)
    End Sub

    <Fact>
    Public Sub Menus_OfProjectNodeAndAddin()
        RunSta(Sub()
            ' The add-in key is written inside the STA thread, after RunSta has deleted the
            ' settings, so that it is there when WithApplication starts.
            AddAddin("Demo")
            WithApplication(Sub(application, kernel)
                Dim pump As clsProjectNode = kernel.AddDevice("Pump", {QuaneVelEnumDeviceUseCase.URCupload, QuaneVelEnumDeviceUseCase.URCconnect})
                ' The context menu lists one item per supported use case, in the order given, so
                ' download is absent.
                Assert.Equal({"URCupload", "URCconnect"}, GetMenu(pump, QuaneVelEnumMenuTyp.mnutContext).Select(Function(item) item.Caption))
                Assert.Equal({"mnutMain Pump"}, GetAddinMenu(application.AddinWrapperList.Single().AddinKernel, QuaneVelEnumMenuTyp.mnutMain, pump).Select(Function(item) item.Caption))
            End Sub)
        End Sub)
    End Sub

End Class
