''' <summary>
''' The user interface kernel: loads the add-ins and shows the windows of user interface controls.
''' </summary>
Public Class clsPWPO
    Implements IQuaneVelUIKernel, IPWLanguage, IDisposable

    Private ReadOnly m_SystemInformation As clsSystemInformation
    Private ReadOnly m_AddinWrapperList As New List(Of clsAddinWrapper)
    Private ReadOnly m_WindowCollection As New List(Of IQuaneVelWindow)

    ''' <param name="systeminformation">Tells where the add-ins are registered.</param>
    ''' <param name="application">The application that this kernel serves.</param>
    ''' <param name="frameconnector">The host program's connector; may be Nothing.</param>
    Public Sub New(ByVal systeminformation As clsSystemInformation, ByVal application As clsQuaneVelApplication, ByVal frameconnector As Interfaces.IQuaneVelFrameConnector)
        m_SystemInformation = systeminformation
    End Sub

    ''' <summary>
    ''' Loads each add-in listed as a subkey of HKLM\LocalMachineRegistryPath\Addins.
    ''' </summary>
    Public Sub Initialize()
        Dim keyaddins As String = m_SystemInformation.LocalMachineRegistryPath & "\Addins"
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(keyaddins)
            If key Is Nothing Then Return
            For Each name As String In key.GetSubKeyNames()
                Dim addin As IQuaneVelAddinKernel = CType(LoadObjectByReg(keyaddins, name, "IQuaneVelAddinKernel"), IQuaneVelAddinKernel)
                If addin IsNot Nothing Then m_AddinWrapperList.Add(New clsAddinWrapper(name, addin))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Ends the start: when exclusiveaddin is not empty, only the add-in of that name stays.
    ''' </summary>
    Public Sub InitializedFinished(ByVal exclusiveaddin As String)
        If exclusiveaddin <> "" Then
            m_AddinWrapperList.RemoveAll(Function(wrapper) Not String.Equals(wrapper.Name, exclusiveaddin, StringComparison.OrdinalIgnoreCase))
        End If
    End Sub

    Public ReadOnly Property AddinWrapperList() As List(Of clsAddinWrapper)
        Get
            Return m_AddinWrapperList
        End Get
    End Property

    ''' <summary>
    ''' The open windows.
    ''' </summary>
    Public ReadOnly Property WindowCollection() As ObjectModel.ReadOnlyCollection(Of IQuaneVelWindow)
        Get
            Return m_WindowCollection.AsReadOnly()
        End Get
    End Property

    Public ReadOnly Property Action() As IQuaneVelAction
        Get
            Return PWBOAction
        End Get
    End Property

    ''' <summary>
    ''' Shows src's user interface of type uityp: the control that src names for it, in a new
    ''' window that stays in WindowCollection until it is closed.
    ''' </summary>
    Public Function BeginShowWindow(ByVal guid As String, ByVal src As IQuaneVelDescriptor, ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelUIKernel.BeginShowWindow
        Dim ctrl As IQuaneVelControl = CType(CreateObject(GetUserInterfaceProgId(src, uityp, typinfo)), IQuaneVelControl)
        Dim wnd As New frmQuaneVelWindow(src, ctrl)
        Dim result As New AsyncResultNoResult(callback, state)

        If InitializeControl(wnd, ctrl, src, uityp, typinfo) Then
            AddHandler wnd.FormClosed, AddressOf Window_FormClosed
            m_WindowCollection.Add(wnd)
            wnd.Show()
        Else
            wnd.Dispose()
        End If
        result.SetAsCompleted(Nothing, True)
        Return result
    End Function

    Private Sub Window_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        Dim wnd As frmQuaneVelWindow = CType(sender, frmQuaneVelWindow)
        UnloadControl(wnd.QuaneVelControl)
        m_WindowCollection.Remove(wnd)
    End Sub

    ''' <summary>
    ''' Passes the language change on to the controls of the open windows.
    ''' </summary>
    Public Sub Update() Implements IPWLanguage.Update
        For Each wnd As frmQuaneVelWindow In m_WindowCollection
            TryCast(wnd.QuaneVelControl, IPWLanguage)?.Update()
        Next
    End Sub

    ''' <summary>
    ''' Closes the open windows.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each wnd As frmQuaneVelWindow In m_WindowCollection.ToArray()
            wnd.Close()
        Next
    End Sub

End Class
