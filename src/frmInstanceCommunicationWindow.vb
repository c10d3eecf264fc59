''' <summary>
''' The hidden window by whose title a second instance finds this one. It takes the second
''' instance's command line as WM_COPYDATA and hands it on in CommandLineReceived.
''' </summary>
Public Class frmInstanceCommunicationWindow
    Inherits Form

    Public Event CommandLineReceived(ByVal sender As Object, ByVal commandline As String)

    Public Sub New(ByVal id As String)
        Text = id + "######QUANEVEL######"
        ShowInTaskbar = False
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WM_COPYDATA Then
            Dim copydata As COPYDATASTRUCT = CType(m.GetLParam(GetType(COPYDATASTRUCT)), COPYDATASTRUCT)
            RaiseEvent CommandLineReceived(Me, Runtime.InteropServices.Marshal.PtrToStringUni(copydata.lpData))
            m.Result = New IntPtr(1)
        Else
            MyBase.WndProc(m)
        End If
    End Sub

End Class
