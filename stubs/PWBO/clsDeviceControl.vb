' Part of the stand-in kernel (PWBO): the user interface of a device.

''' <summary>
''' Shows the source's caption, the user interface type and the type info.
''' </summary>
<ProgId(clsDeviceControl.ProgIdName)>
Public Class clsDeviceControl
    Inherits UserControl
    Implements IQuaneVelControl

    Public Const ProgIdName As String = "PWBO.DeviceControl"

    Public ReadOnly Property Unloaded() As Boolean

    ''' <summary>
    ''' This control shows every user interface; print previews float, the others are docked.
    ''' </summary>
    Friend Shared Function Information(ByVal uityp As QuaneVelEnumUserinterfaceType) As QuaneVelUserInterfaceInformation
        Return New QuaneVelUserInterfaceInformation(ProgIdName, If(uityp = QuaneVelEnumUserinterfaceType.uitPrintPreview, QuaneVelEnumWindowDisplayTyp.wdtFloating, QuaneVelEnumWindowDisplayTyp.wdtDocked))
    End Function

    Public Function BeginInitialise(ByVal wnd As IQuaneVelWindow, ByVal src As IQuaneVelDescriptor, ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelControl.BeginInitialise
        Dim node As IQuaneVelProjectNode = TryCast(src, IQuaneVelProjectNode)
        Text = String.Format("{0}: {1} {2}", If(node Is Nothing, "Project", node.Caption), uityp, typinfo)
        Controls.Add(New Label With {.Dock = DockStyle.Fill, .Text = Text})
        Return Run(Function() True, callback, state)
    End Function

    Public Function EndInitialise(ByVal result As IAsyncResult) As Boolean Implements IQuaneVelControl.EndInitialise, IQuaneVelControl.EndUnload
        Return Finish(Of Boolean)(result)
    End Function

    Public Function BeginUnload(ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelControl.BeginUnload
        _Unloaded = True
        Return Run(Function() True, callback, state)
    End Function
End Class
