<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the application as the host program does: on an STA thread, with a main form, and with
''' settings of its own.
''' </summary>
Friend Module modTestHost

    ''' <summary>
    ''' Runs body on a new STA thread, after removing QuaneVel's settings, and throws what it threw.
    ''' </summary>
    Public Sub RunSta(ByVal body As Action)
        Registry.CurrentUser.DeleteSubKeyTree("Software\QuaneVel", False)
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\QuaneVel", False)
        Dim failure As Exception = Nothing
        Dim thread As New Threading.Thread(Sub()
            Try
                body()
            Catch ex As Exception
                failure = ex
            End Try
        End Sub)
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        thread.Join()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' Starts the application, runs body with it and the kernel, and shuts the application down.
    ''' </summary>
    Public Sub WithApplication(ByVal body As Action(Of clsQuaneVelApplication, clsKernel), Optional ByVal frameconnector As QuaneVel.Interfaces.IQuaneVelFrameConnector = Nothing)
        Dim application As New clsQuaneVelApplication(frameconnector)
        Assert.True(application.Initialize(Function(cmdline) New Form(), Nothing))
        Try
            body(application, CType(application.PWBO, clsKernel))
        Finally
            application.Shutdown()
        End Try
    End Sub

    ''' <summary>
    ''' WithApplication on a new STA thread.
    ''' </summary>
    Public Sub RunApplication(ByVal body As Action(Of clsQuaneVelApplication, clsKernel), Optional ByVal frameconnector As QuaneVel.Interfaces.IQuaneVelFrameConnector = Nothing)
        RunSta(Sub() WithApplication(body, frameconnector))
    End Sub

    Public Sub AddAddin(ByVal name As String)
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\QuaneVel\Addins\" & name)
            key.SetValue("ProgID", "PWBO.Addin")
        End Using
    End Sub

    ''' <summary>
    ''' Runs action, answering each message box that it shows with answer, and returns their texts.
    ''' </summary>
    Public Function Answering(ByVal answer As DialogResult, ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Using timer As New Timer With {.Interval = 20}
            AddHandler timer.Tick, Sub()
                For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.DialogResult = DialogResult.None).ToList()
                    texts.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                    box.DialogResult = answer
                Next
            End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    ''' <summary>
    ''' The text of message code with text in place of %1.
    ''' </summary>
    Public Function MessageText(ByVal code As Integer, Optional ByVal text As String = "") As String
        Return Replace(MainLanguage.GetText(code), "%1", text)
    End Function

End Module
