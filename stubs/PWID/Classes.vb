' Stand-in for the classes, enumerations and exceptions of the kernel's interface DLL (PWID), with
' the members that QuaneVel calls.

Namespace Classes

    Public Class QuaneVelMenuItem
        Public Sub New(ByVal caption As String)
            Me.Caption = caption
        End Sub

        Public ReadOnly Property Caption() As String
    End Class

    Public Class QuaneVelProtocol
        Public Sub New(ByVal id As String)
            Me.Id = id
        End Sub

        Public ReadOnly Property Id() As String
    End Class

    ''' <summary>
    ''' Which control shows a user interface: AssemblyClassname is the ProgID of the control.
    ''' </summary>
    Public Class QuaneVelUserInterfaceInformation
        Public Sub New(ByVal assemblyclassname As String, ByVal windowdisplaytype As QuaneVelEnumWindowDisplayTyp)
            Me.AssemblyClassname = assemblyclassname
            Me.WindowDisplayType = windowdisplaytype
        End Sub

        Public ReadOnly Property AssemblyClassname() As String
        Public ReadOnly Property WindowDisplayType() As QuaneVelEnumWindowDisplayTyp
    End Class

End Namespace

Namespace Exceptions

    Public Class QuaneVelExceptionInternalError
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace

Namespace Enumerations

    Public Enum QuaneVelEnumMessageTypes
        MBI4 = 4
        MBI6 = 6
    End Enum

    ''' <summary>
    ''' The answer to a message; the values are those of DialogResult.
    ''' </summary>
    Public Enum QuaneVelEnumMessageReturn
        Yes = 6
        No = 7
    End Enum

    Public Enum QuaneVelEnumDeviceUseCase
        URCupload
        URCdownload
        URCconnect
    End Enum

    Public Enum QuaneVelEnumUserinterfaceType
        uitCustom
        uitPropertyEditor
        uitPrintPreview
    End Enum

    Public Enum QuaneVelEnumProjectNodeTyp
        devprjnodtDevice
    End Enum

    Public Enum QuaneVelEnumNodeOnlineState
        disconnected
        connected
        connectedUnit
    End Enum

    Public Enum QuaneVelEnumUserRole
        urObserver = 1
        urOperator = 2
        urMaintenance = 3
        urPlanningEngineer = 4
        urAdministrator = 5
        urService = 6
    End Enum

    Public Enum QuaneVelEnumProjectViewSort
        prjvsortCaption
        prjvsortAddress
    End Enum

    Public Enum QuaneVelEnumMenuTyp
        mnutContext
        mnutMain
    End Enum

    Public Enum QuaneVelEnumWindowDisplayTyp
        wdtDocked
        wdtFloating
    End Enum

End Namespace
