''' <summary>
''' Starts QuaneVel as the host program does: the application object without a frame connector,
''' its start with the main form, the message loop, and the shutdown.
''' </summary>
Module modMain

    Private m_MainForm As Form

    <STAThread>
    Function Main() As Integer
        Dim application As New clsQuaneVelApplication(Nothing)
        If Not application.Initialize(AddressOf CreateMainForm, Nothing) Then Return 1

        Console.WriteLine("QuaneVel started; sandbox mode: {0}; add-ins: {1}", application.SandBoxMode, String.Join(", ", application.AddinWrapperList.Select(Function(wrapper) wrapper.Name)))
        System.Windows.Forms.Application.Run(m_MainForm)
        application.Shutdown()
        Return 0
    End Function

    Private Function CreateMainForm(ByVal cmdline As PWUtil5.clsCmdLine) As IWin32Window
        m_MainForm = New Form With {.Text = "QuaneVel", .Icon = clsResources.QuaneVelIcon}
        Return m_MainForm
    End Function

End Module
