''' <summary>
''' The state that the application shares: language, system information, kernel references and the
''' program parameters, with the helpers that load and save the parameters, load kernel objects and
''' show messages.
''' </summary>
Public Module modGlobalVariables

    Public MainLanguage As clsLanguage
    Public QuaneVelSystemInformation As clsSystemInformation
    Public SandboxMode As Boolean
    Public MainForm As IWin32Window

    Public PWPO As clsPWPO
    Public PWPOUiKernel As IQuaneVelUIKernel
    Public PWBO As IQuaneVelKernel
    Public PWBOInt As IQuaneVelKernelInt
    Public PWBOError As IQuaneVelErrorHandler
    Public PWBOAction As IQuaneVelAction
    Public PWUA As IQuaneVelUserAuthenticationInt
    Public PWDB As Object
    Public TempFiles As clsTempFile

    Public ProgramParameterShowDTMErrorMessages As clsProgramParameter
    Public ProgramParameterDockedWindowView As clsProgramParameter
    Public ProgramParameterRepresentation As clsProgramParameter
    Public ProgramParameterSingleInstance As clsProgramParameter
    Public ProgramParameterUseExternalCatalogScanner As clsProgramParameter
    Public ProgramParameterLanguage As clsProgramParameter
    Public ProgramParameterProjectViewSort As clsProgramParameter

    ' Message numbers of the download questions in the language file
    Public Const MSGCODE_DOWNLOAD_EDITOROPEN As Integer = 34
    Public Const MSGCODE_DOWNLOAD_ALLPROJECT As Integer = 35

    Friend Const WM_COPYDATA As Integer = &H4A

    ''' <summary>
    ''' The data of a WM_COPYDATA message.
    ''' </summary>
    Friend Structure COPYDATASTRUCT
        Public dwData As IntPtr
        Public cbData As Integer
        Public lpData As IntPtr
    End Structure

    Private Declare Auto Function SendMessage Lib "user32" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByRef lParam As COPYDATASTRUCT) As IntPtr

    ''' <summary>
    ''' Creates the program parameters and reads each from the registry.
    ''' </summary>
    Public Sub LoadOptions()
        ProgramParameterShowDTMErrorMessages = New clsProgramParameter("ShowDTMErrorMessages", True, "ShowDTMErrorMessages", "showDTMErrorMessages")
        ProgramParameterDockedWindowView = New clsProgramParameter("DockedWindowView", True, "DockedWindowView", "dockedWindowView")
        ProgramParameterRepresentation = New clsProgramParameter("Representation", enumRepresentation.repStandard, "Representation", "representation")
        ProgramParameterSingleInstance = New clsProgramParameterSingleInstance
        ProgramParameterUseExternalCatalogScanner = New clsProgramParameter("UseExternalCatalogScanner", False, "UseExternalCatalogScanner", "useExternalCatalogScanner")
        ProgramParameterLanguage = New clsProgramParameterLanguage
        ProgramParameterProjectViewSort = New clsProgramParameterProjectViewSort(QuaneVelEnumProjectViewSort.prjvsortCaption)

        For Each parameter As clsProgramParameter In ProgramParameters()
            parameter.ReadFromRegistry()
        Next
    End Sub

    ''' <summary>
    ''' Writes each program parameter to the registry.
    ''' </summary>
    Public Sub SaveProgOptions()
        For Each parameter As clsProgramParameter In ProgramParameters()
            parameter.SaveToRegistry()
        Next
    End Sub

    Private Function ProgramParameters() As clsProgramParameter()
        Return {ProgramParameterShowDTMErrorMessages, ProgramParameterDockedWindowView, ProgramParameterRepresentation,
                ProgramParameterSingleInstance, ProgramParameterUseExternalCatalogScanner, ProgramParameterLanguage,
                ProgramParameterProjectViewSort}
    End Function

    ''' <summary>
    ''' Creates the object whose ProgID stands in HKLM\keymain\name, value ProgID (default: name).
    ''' Returns it only when it implements the interface interfacename, else Nothing, also when it
    ''' cannot be created.
    ''' </summary>
    Public Function LoadObjectByReg(ByVal keymain As String, ByVal name As String, ByVal interfacename As String) As Object
        Dim progid As String = CStr(clsRegistry.GetRegValue(Registry.LocalMachine, keymain, name, "ProgID", name))
        Try
            Dim obj As Object = CreateObject(progid)
            If obj.GetType().GetInterface(interfacename) IsNot Nothing Then Return obj
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Sends data to the window hwnd as WM_COPYDATA; True when the window took it.
    ''' </summary>
    Public Function SendDataToWindow(ByVal hwnd As IntPtr, ByVal data As String) As Boolean
        Dim copydata As New COPYDATASTRUCT With {.cbData = (data.Length + 1) * 2, .lpData = Runtime.InteropServices.Marshal.StringToHGlobalUni(data)}
        Try
            Return SendMessage(hwnd, WM_COPYDATA, IntPtr.Zero, copydata) <> IntPtr.Zero
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(copydata.lpData)
        End Try
    End Function

    ''' <summary>
    ''' Shows message code of the main language, with %1 replaced by text, in a message box owned
    ''' by the main form: MBI4 asks Yes or No, MBI6 tells of an error.
    ''' </summary>
    Public Function ShowMessage(ByVal code As Integer, ByVal type As QuaneVelEnumMessageTypes, ByVal defaultbutton As Integer, ByVal text As String) As QuaneVelEnumMessageReturn
        Dim question As Boolean = (type = QuaneVelEnumMessageTypes.MBI4)
        Return CType(MessageBox.Show(MainForm, Replace(MainLanguage.GetText(code), "%1", text), "QuaneVel",
                                     If(question, MessageBoxButtons.YesNo, MessageBoxButtons.OK),
                                     If(question, MessageBoxIcon.Question, MessageBoxIcon.Error),
                                     CType(defaultbutton, MessageBoxDefaultButton)), QuaneVelEnumMessageReturn)
    End Function

End Module
