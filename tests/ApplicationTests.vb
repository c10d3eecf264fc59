''' <summary>
''' Start, shutdown, settings, user roles, frame connector and branding.
''' </summary>
Public Class ApplicationTests

    ''' <summary>
    ''' A host program's connector that records the progress it is given.
    ''' </summary>
    Private Class clsFrameConnector
        Implements QuaneVel.Interfaces.IQuaneVelFrameConnector

        ''' <summary>
        ''' Entries are added in call order as the value and the text joined by one space, so a test
        ''' can compare the whole list with an expected sequence.
        ''' </summary>
        Public ReadOnly Progress As New List(Of String)

        ''' <summary>
        ''' Each connector instance gets its own braced GUID, so the single-instance mutex named
        ''' through a connector differs from the one the application uses without a connector.
        ''' </summary>
        Public ReadOnly Property SingleMutexId() As String = "{" & Guid.NewGuid().ToString() & "}" Implements QuaneVel.Interfaces.IQuaneVelFrameConnector.SingleMutexId

        Public Sub SetNonModalProgress(ByVal desc As IQuaneVelDescriptor, ByVal progressvalue As Single, ByVal progressstatetext As String) Implements QuaneVel.Interfaces.IQuaneVelFrameConnector.SetNonModalProgress
            Progress.Add(progressvalue & " " & progressstatetext)
        End Sub
    End Class

    ''' <summary>
    ''' Initialize returns True, and the application then shares itself, its main form, the kernel
    ''' objects, the default language and the registered add-in.
    ''' </summary>
    <Fact>
    Public Sub Start_LoadsKernelAddinsAndMainForm()
        RunSta(Sub()
            AddAddin("Demo")
            ' The running STA thread keeps its apartment when the setting asks for MTA.
            Registry.LocalMachine.CreateSubKey("SOFTWARE\QuaneVel").SetValue("ApartmentThreadType", "MTA")
            ' Initialize is given a function that builds the main form from the command line, and
            ' the test later checks that exactly this form becomes modGlobalVariables.MainForm.
            Dim mainform As New Form
            Dim application As New clsQuaneVelApplication(Nothing)
            Assert.True(application.Initialize(Function(cmdline) mainform, Nothing))

            Assert.Same(application, clsQuaneVelApplication.CurrentQuaneVelApplication)
            Assert.Same(mainform, modGlobalVariables.MainForm)
            Assert.IsType(Of clsKernel)(application.PWBO)
            ' The kernel object is expected to serve both as PWBO and as PWBOAction.
            Assert.Same(application.PWBO, application.PWBOAction)
            Assert.IsType(Of clsPWPO)(application.PWPO)
            Assert.NotNull(application.PWUA)
            Assert.Equal(1033, application.MainLanguage.SelectedLCID)
            ' The add-in was registered as "Demo", and the name is compared without case.
            Assert.Equal("Demo", application.AddinWrapperList.Single().Name, ignoreCase:=True)
            Assert.False(application.SandBoxMode)
            Assert.Equal(Threading.ApartmentState.STA, Threading.Thread.CurrentThread.GetApartmentState())
            ' Shutdown runs even on success, so the next test starts without a current
            ' application.
            application.Shutdown()
        End Sub)
    End Sub

    ''' <summary>
    ''' Each ProgID written to HKLM\SOFTWARE\QuaneVel\PWBO should make Initialize return False, and
    ''' Shutdown must then cope with a start that stopped partway.
    ''' </summary>
    <Fact>
    Public Sub Start_FailsWithoutKernelOrMainForm()
        RunSta(Sub()
            For Each progid As String In {"QuaneVel.NoSuchKernel", "PWBO.Addin"}
                Registry.LocalMachine.CreateSubKey("SOFTWARE\QuaneVel\PWBO").SetValue("ProgID", progid)
                Dim application As New clsQuaneVelApplication(Nothing)
                Assert.False(application.Initialize(Function(cmdline) New Form(), Nothing))
                application.Shutdown()
            Next

            ' With the ProgID key deleted, the last case can fail only because the main-form
            ' function returns Nothing.
            Registry.LocalMachine.DeleteSubKey("SOFTWARE\QuaneVel\PWBO")
            Dim withoutform As New clsQuaneVelApplication(Nothing)
            Assert.False(withoutform.Initialize(Function(cmdline) Nothing, Nothing))
            withoutform.Shutdown()
        End Sub)
    End Sub

    <Fact>
    Public Sub Start_FromCommandLine_SandboxAndExclusiveAddin()
        RunSta(Sub()
            AddAddin("Demo")
            AddAddin("Other")
        End Sub)
        ' The example program starts with /SANDBOX, /EXCLUSIVEADDIN and /ADDIN=other, so of the
        ' two registered add-ins only "Other" should load. The quotes keep a program path that
        ' contains spaces as one word.
        Dim example As Process = Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QuaneVelExample.exe") & """ /SANDBOX /EXCLUSIVEADDIN /ADDIN=other") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            ' Only the first line of output is read, and the compare ignores case because the
            ' command line gives "other" in lower case.
            Assert.Equal("QuaneVel started; sandbox mode: True; add-ins: Other", example.StandardOutput.ReadLine(), ignoreCase:=True)
        Finally
            ' The example program keeps running after it prints, so it is killed here even when
            ' the assertion fails.
            example.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub SingleInstance_HoldsMutexWhileRunning()
        Dim connector As New clsFrameConnector
        RunSta(Sub()
            Registry.CurrentUser.CreateSubKey("Software\QuaneVel").SetValue("SingleInstance", "1")
            ' With SingleInstance set to "1", a run without a connector holds the fixed mutex
            ' name, and a run with a connector holds the connector's SingleMutexId instead.
            WithApplication(Sub(application, kernel) Assert.True(Held("{FB2174FA-FDAF-45E6-93F9-28415343E698}")))
            WithApplication(Sub(application, kernel) Assert.True(Held(connector.SingleMutexId)), connector)
        End Sub)
    End Sub

    ''' <summary>
    ''' True when another thread finds the named mutex taken.
    ''' </summary>
    Private Shared Function Held(ByVal id As String) As Boolean
        ' The check runs on a separate thread because a Mutex belongs to the thread that owns it
        ' and can be entered again by that thread, so WaitOne(0) on the owning thread would
        ' succeed and hide that the mutex is held.
        Dim taken As Boolean
        Dim thread As New Threading.Thread(Sub()
            Dim mutex As Threading.Mutex = Nothing
            ' A mutex that does not exist makes TryOpenExisting return False, so taken stays False
            ' and WaitOne is never called.
            taken = Threading.Mutex.TryOpenExisting(id, mutex) AndAlso Not mutex.WaitOne(0)
        End Sub)
        thread.Start()
        ' Join makes sure taken is read only after the other thread has set it.
        thread.Join()
        Return taken
    End Function

    <Fact>
    Public Sub Shutdown_ReleasesWhatStartupCreated()
        RunSta(Sub()
            Dim application As New clsQuaneVelApplication(Nothing)
            Assert.True(application.Initialize(Function(cmdline) New Form(), Nothing))
            ' The kernel, the temp folder and the window are captured before Shutdown, because
            ' Shutdown sets the properties that refer to them to Nothing.
            Dim kernel As clsKernel = CType(application.PWBO, clsKernel)
            Dim tempfolder As String = TempFiles.Folder
            Dim window As frmInstanceCommunicationWindow = application.InstanceCommunicationWindow
            Assert.True(IO.Directory.Exists(tempfolder))

            application.Shutdown()
            Assert.True(kernel.Terminated)
            Assert.Null(application.PWPO)
            Assert.Null(application.PWBO)
            Assert.False(IO.Directory.Exists(tempfolder))
            Assert.True(window.IsDisposed)
            Assert.Null(application.InstanceCommunicationWindow)
            ' A second Shutdown on an application that has already shut down must not throw.
            application.Shutdown()
        End Sub)
    End Sub

    <Fact>
    Public Sub Settings_AreSavedReadBackAndAnnounced()
        Dim raised As New List(Of String)
        RunSta(Sub()
            WithApplication(Sub(application, kernel)
                ' The handlers count each event. DockedWindowView is set once, and sort and
                ' representation are each set twice to the same value.
                AddHandler application.DockedWindowViewChanged, Sub() raised.Add("docked")
                AddHandler application.ProjectViewSortChanged, Sub() raised.Add("sort")
                AddHandler application.RepresentationModeChanged, Sub() raised.Add("representation")
                application.DockedWindowView = False
                application.ProgramParameterProjectViewSort = QuaneVelEnumProjectViewSort.prjvsortAddress
                application.ProgramParameterProjectViewSort = QuaneVelEnumProjectViewSort.prjvsortAddress
                application.ProgramParameterRepresentationMode = PWUtil5.enumRepresentation.repCompact
                application.ProgramParameterRepresentationMode = PWUtil5.enumRepresentation.repCompact
            End Sub)
            ' A second application instance reads back the three values, which shows that they
            ' were stored and not only held in memory.
            WithApplication(Sub(application, kernel)
                Assert.False(application.DockedWindowView)
                Assert.Equal(QuaneVelEnumProjectViewSort.prjvsortAddress, application.ProgramParameterProjectViewSort)
                Assert.Equal(PWUtil5.enumRepresentation.repCompact, application.ProgramParameterRepresentationMode)
            End Sub)
        End Sub)
        ' "sort" appears twice but "representation" only once, so ProjectViewSortChanged is raised
        ' on every assignment, while RepresentationModeChanged is raised only when the value
        ' changes.
        Assert.Equal({"docked", "sort", "sort", "representation"}, raised)
    End Sub

    <Fact>
    Public Sub Settings_LanguageChangeReloadsTexts()
        Dim file As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PWLNG.TST")
        IO.File.WriteAllLines(file, {"LCID=1031", "9=Gerät %1 löschen?"})
        Try
            RunApplication(Sub(application, kernel)
                application.ProgramParameterLanguage.Value = "TST"
                Assert.Equal(1031, application.MainLanguage.SelectedLCID)
                Assert.Equal("Gerät %1 löschen?", application.MainLanguage.GetText(9))
            End Sub)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub Settings_SaveOptionsWritesAllAndHardExitFollowsRegistry()
        RunApplication(Sub(application, kernel)
            Assert.True(application.HardExit)
            ' ForceExit is read from the PWPO subkey of KeyMain, and the value "no" turns HardExit
            ' from True to False.
            QuaneVelSystemInformation.KeyMain.CreateSubKey("PWPO").SetValue("ForceExit", "no")
            Assert.False(application.HardExit)

            application.ProgramParameterUseExternalCatalogScanner.Value = True
            application.SaveOptions()
            ' The list of names must match exactly, so SaveOptions has to write these seven values
            ' and nothing else to KeyMain. The PWPO subkey does not count because it is a key, not
            ' a value.
            Assert.Equal({"DockedWindowView", "Language", "ProjectViewSort", "Representation", "ShowDTMErrorMessages", "SingleInstance", "UseExternalCatalogScanner"},
                         QuaneVelSystemInformation.KeyMain.GetValueNames().OrderBy(Function(name) name))
            ' The Boolean setting is stored as the text "True".
            Assert.Equal("True", QuaneVelSystemInformation.KeyMain.GetValue("UseExternalCatalogScanner"))
        End Sub)
    End Sub

    <Fact>
    Public Sub UserRoleFlag_FollowsSignedInRole()
        RunSta(Sub()
            For Each role As Integer In {6, 3}
                Registry.CurrentUser.CreateSubKey("Software\QuaneVel\PWBO").SetValue("UserRole", role)
                WithApplication(Sub(application, kernel)
                    ' When flags are asked for by index, flags 0 to role−1 are set. For role 3,
                    ' indices 0, 1 and 2 give True and indices 3, 4 and 5 give False.
                    Assert.Equal(Enumerable.Range(0, 6).Select(Function(index) index < role), Enumerable.Range(0, 6).Select(Function(index) application.UserRoleFlag(index)))
                    ' When asked for by the enum, urService is set only for role 6, and
                    ' urMaintenance is set for both roles.
                    Assert.Equal(role = 6, application.UserRoleFlag(QuaneVelEnumUserRole.urService))
                    Assert.True(application.UserRoleFlag(QuaneVelEnumUserRole.urMaintenance))
                End Sub)
            Next
        End Sub)
    End Sub

    <Fact>
    Public Sub SetNonModalProgress_ReachesFrameConnector()
        Dim connector As New clsFrameConnector
        RunApplication(Sub(application, kernel) application.SetNonModalProgress(kernel, 0.5, "Reading"), connector)
        ' The expected text is built the same way as in SetNonModalProgress, so the decimal
        ' separator of the current culture matches on both sides.
        Assert.Equal({0.5 & " Reading"}, connector.Progress)
    End Sub

    <Fact>
    Public Sub Branding_IconSplashAndColor()
        ' The branding resources are checked by size only: the icon is 16 pixels wide and the
        ' splash image 320, and the supported-by colour must be black.
        Assert.Equal(16, clsResources.QuaneVelIcon.Width)
        Assert.Equal(320, clsResources.QuaneVelSplash.Width)
        Assert.Equal(Drawing.Color.Black, clsResources.QuaneVelSupportedByColor)
    End Sub

End Class
