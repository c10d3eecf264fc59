''' <summary>
''' A window that holds a user interface control, filled with it.
''' </summary>
Public Class frmQuaneVelWindow
    Inherits Form
    Implements IQuaneVelWindow

    Public Sub New(ByVal src As IQuaneVelDescriptor, ByVal ctrl As IQuaneVelControl)
        Source = src
        QuaneVelControl = ctrl
        Dim view As Control = TryCast(ctrl, Control)
        If view IsNot Nothing Then
            view.Dock = DockStyle.Fill
            Controls.Add(view)
        End If
    End Sub

    ''' <summary>
    ''' What the window shows.
    ''' </summary>
    Public ReadOnly Property Source() As IQuaneVelDescriptor Implements IQuaneVelWindow.Source

    Public ReadOnly Property QuaneVelControl() As IQuaneVelControl

End Class
