' Application object that starts the program, holds its core objects and shuts it down, with most
' state kept in modGlobalVariables and exposed through the properties here. The constructor stores
' the frame connector, makes this object the shared current instance, and creates the system
' information and the main language. Initialize reads the command line and may enforce a single
' instance through a named mutex; if another instance holds the mutex, the arguments are forwarded
' to that instance's window. It then checks two libraries, runs QuaneVelStartup, gets the main
' form from the caller's delegate, and wires parameter Changed events to this class's events.
' QuaneVelStartup builds the UI kernel, loads and initialises the business kernel, and fills the
' user-role flags; Shutdown releases these objects and clears the globals.
Imports PWID
Imports PWUtil5
Imports PWID.Interfaces

Public Class clsQuaneVelApplication

    'Class member
    Private m_FrameConnector As QuaneVel.Interfaces.IQuaneVelFrameConnector = Nothing
    ''' <summary>
    ''' Registry key taken from the system information in Initialize and read by HardExit; while it
    ''' is Nothing, HardExit returns True.
    ''' </summary>
    Private m_KeyMain As Microsoft.Win32.RegistryKey = Nothing
    ''' <summary>
    ''' Hidden form created in QuaneVelStartup with the mutex ID; Shutdown closes and disposes it.
    ''' </summary>
    Private m_InstanceCommunicationWindow As frmInstanceCommunicationWindow = Nothing
    ''' <summary>
    ''' Named mutex requested with initial ownership in Initialize and held until Shutdown closes
    ''' it; it stays Nothing when no single-instance ID applies.
    ''' </summary>
    Private m_SingleinstanceMutex As Threading.Mutex = Nothing

    ''' <summary>
    ''' Six slots, indices 0 to 5, one for each user role; startup sets all six.
    ''' </summary>
    Private m_UserRoleFlag() As Boolean = New Boolean(5) {}


    '
    ' API-Use
    '
    Private Declare Auto Function FindWindow Lib "user32" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    ''' <summary>
    ''' define event for representation mode change
    ''' </summary>
    ''' <remarks></remarks>
    Public Event RepresentationModeChanged As EventHandler
    ''' <summary>
    ''' Raised from the handler of the docked window view parameter's Changed event, which
    ''' Initialize wires only on full success.
    ''' </summary>
    Public Event DockedWindowViewChanged As EventHandler
    ''' <summary>
    ''' Raised from the sort parameter's Changed handler, and also directly by the
    ''' ProgramParameterProjectViewSort setter when the value does not change.
    ''' </summary>
    Public Event ProjectViewSortChanged As EventHandler


    ''' <summary>
    ''' Shared across instances: each constructor overwrites it, so it refers to the most recently
    ''' built application object.
    ''' </summary>
    Private Shared m_CurrentQuaneVelApplication As clsQuaneVelApplication = Nothing

    ''' <summary>
    ''' constructs the QuaneVel application object. 
    ''' </summary>
    ''' <param name="frameconnector"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal frameconnector As QuaneVel.Interfaces.IQuaneVelFrameConnector)



        'prepare common part
        'set static call back routines for system information 
        'class (to display message , warning and so on)
        m_FrameConnector = frameconnector
        ' From here on, CurrentQuaneVelApplication returns this object; a later construction
        ' replaces it.
        m_CurrentQuaneVelApplication = Me
        ' Must exist before the language is created, because clsLanguage receives it.
        QuaneVelSystemInformation = New clsSystemInformation()

        'Create the main language
        modGlobalVariables.MainLanguage = New clsLanguage( _
                                QuaneVelSystemInformation, _
                                "PWLNG", "PWHLPGER.CHM", "ENG", "English", 1033)

        'load options
        LoadOptions()
    End Sub


    ''' <summary>
    ''' initialize QuaneVel application. 
    ''' </summary>
    ''' <param name="RunDialogAndGetMainForm"></param>
    ''' <returns>true if initialization ok else false</returns>
    ''' <remarks></remarks>
    Public Function Initialize(ByVal RunDialogAndGetMainForm As Func(Of clsCmdLine, IWin32Window), ByVal startform As IWin32Window) As Boolean


        ' Stays False unless the single-instance check passes and every later step succeeds; it is
        ' the function's result.
        Dim retValue As Boolean = False


        ' The start form serves as MainForm until the delegate returns the real main form.
        MainForm = startform
        ' Passed by reference to the Mutex constructor, which sets it to whether the mutex was
        ' newly created. It starts True so that startup proceeds when no mutex is made at all.
        Dim result As Boolean = True

        Dim cmdline As New clsCmdLine(Environment.CommandLine, True)
        ' When SANDBOX is present, sandbox mode is set, and a non-empty value becomes the mutex
        ' ID, which bypasses the registry setting. For example, SANDBOX with value X gives the
        ' mutex ID X.
        Dim sandboxvalue As clsCmdLineEntry = cmdline.GetCmdLineEntry("SANDBOX")

        Dim SingleInstanceMutexID As String = ""

        PWUtil5.PWDebug.InitializeLog4Net()


        'Prepare Common Part

        m_KeyMain = QuaneVelSystemInformation.KeyMain

        'Prepare the GUI Thread
        AsyncResultNoResult.GUIThread = Threading.Thread.CurrentThread


        'Check for sandboxmode
        If Not sandboxvalue Is Nothing Then
            modGlobalVariables.SandboxMode = True
            If Not String.IsNullOrEmpty(sandboxvalue.Value) Then
                SingleInstanceMutexID = sandboxvalue.Value
            End If
        End If


        'check for active single instances
        If SingleInstanceMutexID = "" Then
            ' Read only when the sandbox gave no ID. A non-zero stored value turns on
            ' single-instance mode; zero leaves the ID empty, so no mutex is made.
            Dim SingleInstance As New clsProgramParameterSingleInstance
            SingleInstance.ReadFromRegistry()
            If CShort(SingleInstance.Value) Then
                If m_FrameConnector Is Nothing Then
                    ' Without a frame connector a fixed ID is used; with one, the connector
                    ' supplies the ID.
                    SingleInstanceMutexID = "{FB2174FA-FDAF-45E6-93F9-28415343E698}" 'Hard coded in old QuaneVel (6.0.x.x or higher)
                Else
                    SingleInstanceMutexID = m_FrameConnector.SingleMutexId
                End If
            End If
        End If

        'only if singleid not empty, start single instance logic
        If SingleInstanceMutexID <> "" Then
            ' Requests ownership of the named mutex; result comes back False when another process
            ' had already created a mutex with this name.
            m_SingleinstanceMutex = New Threading.Mutex(True, SingleInstanceMutexID, result)

            If Not result Then
                Dim windowHandle As Integer
                Dim LPClass As String = Nothing
                ' The running instance's window is searched for by title, which is the mutex ID
                ' followed by a fixed suffix; a Nothing class name matches any window class.
                Dim LPWind As String = SingleInstanceMutexID + "######QUANEVEL######"
                windowHandle = FindWindow(LPClass, LPWind)

                ' If no such window is found, result stays False and Initialize returns False
                ' without starting.
                If (windowHandle <> 0) Then
                    Dim secondinstancedatasendresult As Boolean

                    'check for commandline arguments
                    Dim SecondCmdlineArg = "", i As Int32
                    Dim CmdLineArgs() As String = Environment.GetCommandLineArgs
                    ' Joins the arguments from index 1 on, skipping index 0 (the program path),
                    ' with a space after each; the trailing space is trimmed. For example, args
                    ' prog a b send "a b".
                    For i = 1 To CmdLineArgs.Length - 1
                        SecondCmdlineArg = SecondCmdlineArg & CmdLineArgs(i) & " "
                    Next

                    secondinstancedatasendresult = SendDataToWindow(New IntPtr(windowHandle), SecondCmdlineArg.TrimEnd)
                    ' A failed send lets this process go on as a full instance; a successful send
                    ' leaves result False, so Initialize returns False.
                    If Not secondinstancedatasendresult Then
                        result = True
                    End If
                End If

            End If
        End If

        If result Then
            retValue = True

            Try
                ' The two library checks run in order; the first failure shows a message and skips
                ' everything after it.
                modPWUtil.Check()

            Catch
                MsgBox("QuaneVel was unable to load the dll <PWUTIL.DLL>. Please check your installation." & vbNewLine & "It is necessary that at least version 6.1.0.15 is installed on your system.", MsgBoxStyle.Information)
                retValue = False

            End Try

            If retValue Then
                Try
                    modPWID.Check()

                Catch
                    MsgBox("QuaneVel was unable to load the dll <DLL>. Please check your installation." & vbNewLine & "It is necessary that at least version 6.1.0.15 is installed on your system.", MsgBoxStyle.Information)
                    retValue = False

                End Try
            End If

            If retValue Then
                retValue = QuaneVelStartup(cmdline, SingleInstanceMutexID)
            End If

            If retValue Then
                ' The delegate receives the parsed command line and must return the main form; a
                ' Nothing return makes Initialize fail.
                MainForm = RunDialogAndGetMainForm(cmdline)
                If MainForm Is Nothing Then
                    retValue = False
                End If
            End If

            If retValue Then
                'initialize onlinehelp
                clsHelp.CheckOnlineHelp()

                ' Handlers are attached only after full success, so the forwarding events are
                ' never wired for a failed start.
                AddHandler ProgramParameterDockedWindowView.Changed, AddressOf ProgramParameterDockedWindowView_Changed
                AddHandler ProgramParameterRepresentation.Changed, AddressOf ProgramParameterRepresentation_Changed
                AddHandler modGlobalVariables.ProgramParameterProjectViewSort.Changed, AddressOf ProgramParameterProjectViewSort_Changed

            End If
        End If


        Return retValue

    End Function

    Public Sub SetNonModalProgress(ByVal desc As PWID.Interfaces.IQuaneVelDescriptor, ByVal progressvalue As Single, ByVal progressstatetext As String)
        ' Progress is forwarded only when a frame connector exists; otherwise the call is ignored.
        If Not m_FrameConnector Is Nothing Then
            m_FrameConnector.SetNonModalProgress(desc, progressvalue, progressstatetext)
        End If

    End Sub

    ''' <summary>
    ''' Each block first tests its own object for Nothing, so Shutdown can run after a partial or
    ''' failed startup.
    ''' </summary>
    Public Sub Shutdown()
        If Not m_SingleinstanceMutex Is Nothing Then
            ' Closes this process's handle to the named mutex so that later launches are no longer
            ' held by it.
            m_SingleinstanceMutex.Close()
            m_SingleinstanceMutex = Nothing
        End If

        ' PWPO reads PWPOUiKernel, so this block runs only if QuaneVelStartup got as far as
        ' creating the UI kernel.
        If Not PWPO Is Nothing Then


            'prepare common part
            If Not PWBOInt Is Nothing Then
                ' Termination uses the begin/end pair: EndTerminate waits for the result, and a
                ' Nothing result skips the wait.
                Dim Result As IAsyncResult = PWBOInt.BeginTerminate(Nothing, Nothing)
                If Not Result Is Nothing Then
                    PWBOInt.EndTerminate(Result)
                End If
            End If

            PWUtil5.SharedVariables.Terminate()

            ' The UI kernel reference is cleared and the object disposed before the kernel-derived
            ' globals are cleared.
            PWPOUiKernel = Nothing
            modGlobalVariables.PWPO.Dispose()
            modGlobalVariables.PWPO = Nothing


            modGlobalVariables.PWBO = Nothing
            PWBOError = Nothing
            PWBOInt = Nothing
            modGlobalVariables.PWBOAction = Nothing
            modGlobalVariables.PWUA = Nothing
            PWDB = Nothing

            ' TempFiles is created in QuaneVelStartup before the UI kernel, so it exists whenever
            ' this block runs.
            TempFiles.Dispose()

            TempFiles = Nothing

        End If

        If Not m_InstanceCommunicationWindow Is Nothing Then
            m_InstanceCommunicationWindow.Close()
            m_InstanceCommunicationWindow.Dispose()
            m_InstanceCommunicationWindow = Nothing
        End If

        QuaneVelSystemInformation = Nothing

    End Sub

    ''' <summary>
    ''' Runs in a fixed order: it reads the exclusive add-in options, creates the communication
    ''' window and temp files, sets the apartment state and language, creates the UI kernel, then
    ''' loads and initialises the business kernel and derives its interfaces and the role flags.
    ''' Once the kernel fails to load or initialise, every later guarded step is skipped and False
    ''' is returned.
    ''' </summary>
    Private Function QuaneVelStartup(ByVal cmdline As clsCmdLine, ByVal singleinstancemutexid As String) As Boolean
        Dim retValue As Boolean = True


        Dim obj As Object


        'Prepare Common Part

        Dim ExclusiveAddinFlag As Boolean
        Dim KeyMain As String

        Dim ThreadTypFilter As String

        Dim SeamlessMainWindow As Boolean
        Dim result As IAsyncResult = Nothing
        Dim LocalPWPO As clsPWPO = Nothing


        ' Stays empty unless EXCLUSIVEADDIN is present and an ADDIN entry exists; it is passed to
        ' InitializedFinished.
        Dim ExclusiveAddin As String = ""

        ' Path under HKEY_LOCAL_MACHINE that is used for the apartment setting and the kernel
        ' lookup.
        KeyMain = QuaneVelSystemInformation.LocalMachineRegistryPath

        'Reading Commandline information for Startupaddins, Language and so on

        'Exclusive Addin
        ExclusiveAddinFlag = ((Not cmdline.GetCmdLineEntry("EXCLUSIVEADDIN") Is Nothing))
        If ExclusiveAddinFlag Then
            SeamlessMainWindow = ((Not cmdline.GetCmdLineEntry("SEAMLESSMAINWINDOW") Is Nothing))
        End If

        If ExclusiveAddinFlag Then
            Dim CmdLineentry As clsCmdLineEntry = cmdline.GetCmdLineEntry("ADDIN")
            If Not CmdLineentry Is Nothing Then
                ExclusiveAddin = CmdLineentry.Value
            End If

        End If


        'Create Instance Communication Window
        m_InstanceCommunicationWindow = New frmInstanceCommunicationWindow(singleinstancemutexid)
        ' Showing and then hiding the form makes it create its window while keeping it off screen.
        m_InstanceCommunicationWindow.Show()
        m_InstanceCommunicationWindow.Visible = False


        TempFiles = New clsTempFile


        'Set Apartmentstate of Current Thread
        ThreadTypFilter = UCase(Trim(CStr(PWUtil5.clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, KeyMain, "", "ApartmentThreadType", ""))))
        ' Only "MTA" after trimming and upper-casing selects MTA; a missing or other value gives
        ' STA. The state is set only while the thread has none yet: a running thread that has one
        ' keeps it, as changing it throws.
        If ThreadTypFilter = "MTA" Then
            If Threading.Thread.CurrentThread.GetApartmentState() = Threading.ApartmentState.Unknown Then Threading.Thread.CurrentThread.SetApartmentState(Threading.ApartmentState.MTA)
        Else
            If Threading.Thread.CurrentThread.GetApartmentState() = Threading.ApartmentState.Unknown Then Threading.Thread.CurrentThread.SetApartmentState(Threading.ApartmentState.STA)
        End If

        'set language and currentthread.cultureninfo

        MainLanguage.SetLanguage(ProgramParameterLanguage.Value, False)

        PWUtil5.DiagnosisInfo.SetLanguage(MainLanguage)

        ' The UI culture is set from the language's selected LCID after SetLanguage has applied
        ' the stored language parameter.
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(MainLanguage.SelectedLCID)


        ' Later changes to the language parameter call ProgramParameterLanguage_Changed, which
        ' updates the language.
        AddHandler ProgramParameterLanguage.Changed, AddressOf ProgramParameterLanguage_Changed


        'Create local referenz
        LocalPWPO = New clsPWPO(QuaneVelSystemInformation, Me, m_FrameConnector)
        ' The global and PWPOUiKernel both refer to this one object; Shutdown disposes it through
        ' the global.
        modGlobalVariables.PWPO = LocalPWPO

        'Set global referenz for UI Controls
        PWPOUiKernel = modGlobalVariables.PWPO

        'update global  system information variables only if first instance
        Print.clsShared.QuaneVelSystemInformation = QuaneVelSystemInformation
        Print.clsShared.MainLanguage = MainLanguage
        ' Cleared first, so a failed load leaves the global as Nothing.
        modGlobalVariables.PWBO = Nothing


        'create a global new bo dll object in current appdomain
        obj = LoadObjectByReg(KeyMain, "PWBO", "IQuaneVelKernel")

        ' The loaded object must implement IQuaneVelKernel; any other object, and Nothing, makes
        ' startup fail.
        If TypeOf obj Is IQuaneVelKernel Then
            modGlobalVariables.PWBO = CType(obj, IQuaneVelKernel)
            If modGlobalVariables.PWBO Is Nothing Then
                retValue = False
            End If
        Else
            retValue = False
        End If


        If retValue Then
            'if first instance then start new bo
            PWBOInt = CType(modGlobalVariables.PWBO, PWID.Intern.Interfaces.IQuaneVelKernelInt)
            ' Initialises the kernel with the UI kernel through the begin/end pair; EndInitialise
            ' waits and gives the result, and a Nothing handle counts as failure.
            result = PWBOInt.BeginInitialise(modGlobalVariables.PWPO, Nothing, Nothing)

            If Not result Is Nothing Then
                retValue = PWBOInt.EndInitialise(result)
            Else
                retValue = False
            End If

        End If

        If retValue Then
            ' These steps need the initialised kernel: user authentication and the database come
            ' from it, and both PWPO.Initialize and InitializedFinished follow its initialisation.
            modGlobalVariables.PWUA = PWBOInt.UserAuthentication
            PWDB = PWBO.Database

            cmdline.Validate()

            modGlobalVariables.PWPO.Initialize()

            LocalPWPO.InitializedFinished(ExclusiveAddin)

        End If


        If retValue Then
            Print.clsShared.PWBO = modGlobalVariables.PWBO
            ' The kernel object must also implement the error handler and action interfaces;
            ' otherwise CType throws InvalidCastException.
            PWBOError = CType(modGlobalVariables.PWBO, PWID.Interfaces.IQuaneVelErrorHandler)
            modGlobalVariables.PWBOAction = CType(modGlobalVariables.PWBO, PWID.Interfaces.IQuaneVelAction)

            DirectCast(PWPO, IPWLanguage).Update()


            ' Flag k is True when the role is at least k+1; e.g. role 3 sets flags 0 to 2 and
            ' leaves 3 to 5 False.
            m_UserRoleFlag(0) = CInt(PWUA.UserRole) >= 1
            m_UserRoleFlag(1) = CInt(PWUA.UserRole) >= 2
            m_UserRoleFlag(2) = CInt(PWUA.UserRole) >= 3
            m_UserRoleFlag(3) = CInt(PWUA.UserRole) >= 4
            m_UserRoleFlag(4) = CInt(PWUA.UserRole) >= 5
            m_UserRoleFlag(5) = CInt(PWUA.UserRole) >= 6

        End If


        Return retValue


    End Function

    Public Sub SaveOptions()
        SaveProgOptions()
    End Sub


    Public ReadOnly Property MainLanguage() As clsLanguage
        Get
            Return modGlobalVariables.MainLanguage
        End Get
    End Property

    Public ReadOnly Property AddinWrapperList() As List(Of QuaneVel.clsAddinWrapper)
        Get
            Return modGlobalVariables.PWPO.AddinWrapperList
        End Get
    End Property

    ''' <summary>
    ''' Returns the most recently constructed instance, or Nothing before any construction.
    ''' </summary>
    Public Shared ReadOnly Property CurrentQuaneVelApplication() As clsQuaneVelApplication
        Get
            Return m_CurrentQuaneVelApplication
        End Get
    End Property

#Region "Programparameter"
    Public ReadOnly Property ProgramParameterShowDTMErrorMessages() As clsProgramParameter
        Get
            Return modGlobalVariables.ProgramParameterShowDTMErrorMessages
        End Get
    End Property

    Public Property DockedWindowView() As Boolean
        Get
            Return CBool(modGlobalVariables.ProgramParameterDockedWindowView.Value)
        End Get
        Set(ByVal value As Boolean)
            ' The value is written and saved only when it differs. DockedWindowViewChanged is left
            ' to the parameter's Changed handler, which is wired only after Initialize succeeds.
            If modGlobalVariables.ProgramParameterDockedWindowView.Value <> value Then
                modGlobalVariables.ProgramParameterDockedWindowView.Value = value
                modGlobalVariables.ProgramParameterDockedWindowView.SaveToRegistry()
            End If
        End Set
    End Property

    Public ReadOnly Property HardExit() As Boolean
        Get
            If Not (m_KeyMain Is Nothing) Then
                ' Reads ForceExit under the PWPO subkey with YES as the default and compares
                ' without regard to case. For example, a missing value gives True and "no" gives
                ' False.
                Return PWUtil5.clsRegistry.GetRegValue(m_KeyMain, "PWPO", "", "ForceExit", "YES").ToString.ToUpper = "YES"
            Else
                Return True
            End If
        End Get
    End Property


    ''' <summary>
    ''' Valid indices are 0 to 5; any other index throws IndexOutOfRangeException.
    ''' </summary>
    Public Function UserRoleFlag(ByVal index As Integer) As Boolean
        Return m_UserRoleFlag(index)
    End Function

    Public Function UserRoleFlag(ByVal userrole As PWID.Enumerations.QuaneVelEnumUserRole) As Boolean
        ' Role value k maps to slot k - 1; for example, role 1 reads slot 0. A role value below 1
        ' or above 6 throws.
        Return m_UserRoleFlag(CInt(userrole) - 1)
    End Function

    Public ReadOnly Property InstanceCommunicationWindow() As frmInstanceCommunicationWindow
        Get
            Return m_InstanceCommunicationWindow
        End Get
    End Property


    Public ReadOnly Property ProgramParameterSingleInstance() As clsProgramParameter
        Get
            Return modGlobalVariables.ProgramParameterSingleInstance
        End Get
    End Property

    Public Property ProgramParameterProjectViewSort() As PWID.Enumerations.QuaneVelEnumProjectViewSort
        Get
            Return CType(modGlobalVariables.ProgramParameterProjectViewSort.Value, PWID.Enumerations.QuaneVelEnumProjectViewSort)
        End Get
        Set(ByVal value As PWID.Enumerations.QuaneVelEnumProjectViewSort)
            ' A new value is stored and saved, and notice then comes through the parameter's
            ' Changed handler. An unchanged value raises ProjectViewSortChanged directly, so
            ' setting the same sort still notifies listeners.
            If modGlobalVariables.ProgramParameterProjectViewSort.Value <> value Then
                modGlobalVariables.ProgramParameterProjectViewSort.Value = value
                modGlobalVariables.ProgramParameterProjectViewSort.SaveToRegistry()
            Else
                RaiseEvent ProjectViewSortChanged(Me, New EventArgs)

            End If
        End Set
    End Property

    Public Property ProgramParameterRepresentationMode() As PWUtil5.enumRepresentation
        Get
            Return CType(modGlobalVariables.ProgramParameterRepresentation.Value, PWUtil5.enumRepresentation)
        End Get
        Set(ByVal value As PWUtil5.enumRepresentation)
            ' Writes and saves only a different value; setting the same mode does nothing and
            ' raises no event.
            If modGlobalVariables.ProgramParameterRepresentation.Value <> value Then
                modGlobalVariables.ProgramParameterRepresentation.Value = value
                modGlobalVariables.ProgramParameterRepresentation.SaveToRegistry()
            End If
        End Set
    End Property


    Public ReadOnly Property ProgramParameterUseExternalCatalogScanner() As clsProgramParameter
        Get
            Return modGlobalVariables.ProgramParameterUseExternalCatalogScanner
        End Get
    End Property


    Public ReadOnly Property ProgramParameterLanguage() As clsProgramParameter
        Get
            Return modGlobalVariables.ProgramParameterLanguage
        End Get
    End Property

#End Region

    Public ReadOnly Property PWBO() As PWID.Interfaces.IQuaneVelKernel
        Get
            Return modGlobalVariables.PWBO
        End Get
    End Property


    Public ReadOnly Property PWBOAction() As PWID.Interfaces.IQuaneVelAction
        Get
            Return modGlobalVariables.PWBOAction
        End Get
    End Property

    Public ReadOnly Property PWPO() As PWID.Interfaces.IQuaneVelUIKernel
        Get
            Return modGlobalVariables.PWPOUiKernel
        End Get
    End Property

    Public ReadOnly Property PWUA() As PWID.Intern.Interfaces.IQuaneVelUserAuthenticationInt
        Get
            Return modGlobalVariables.PWUA
        End Get
    End Property


    Public ReadOnly Property SandBoxMode() As Boolean
        Get
            Return modGlobalVariables.SandboxMode
        End Get
    End Property

    Private Sub ProgramParameterLanguage_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The language parameter must be a clsProgramParameterLanguage, or DirectCast throws.
        DirectCast(modGlobalVariables.ProgramParameterLanguage, clsProgramParameterLanguage).UpdateLanguage()


    End Sub

    ''' <summary>
    ''' This handler and the two below re-raise the parameter's event as this object's event, with
    ''' this object as the sender.
    ''' </summary>
    Private Sub ProgramParameterDockedWindowView_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent DockedWindowViewChanged(Me, New EventArgs)

    End Sub

    Private Sub ProgramParameterProjectViewSort_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent ProjectViewSortChanged(Me, New EventArgs)

    End Sub

    Private Sub ProgramParameterRepresentation_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent RepresentationModeChanged(Me, New EventArgs)

    End Sub




End Class
