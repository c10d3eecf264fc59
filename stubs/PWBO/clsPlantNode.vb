' Part of the stand-in kernel (PWBO).

''' <summary>
''' A node of the plant tree; it may refer to a device of the project.
''' </summary>
Public Class clsPlantNode
    Implements IQuaneVelPlantNode

    Private ReadOnly m_Children As New List(Of IQuaneVelPlantNode)

    Public Sub New(ByVal caption As String, ByVal projectnode As IQuaneVelProjectNode, ByVal parent As clsPlantNode)
        Me.Caption = caption
        Me.ProjectNode = projectnode
        Me.Parent = parent
    End Sub

    Public ReadOnly Property Caption() As String Implements IQuaneVelPlantNode.Caption
    Public ReadOnly Property ProjectNode() As IQuaneVelProjectNode Implements IQuaneVelPlantNode.ProjectNode
    Public ReadOnly Property Parent() As clsPlantNode
    Public ReadOnly Property Icon() As Icon

    Public ReadOnly Property Children() As ReadOnlyCollection(Of IQuaneVelPlantNode) Implements IQuaneVelPlantNode.Children
        Get
            Return m_Children.AsReadOnly()
        End Get
    End Property

    ''' <summary>
    ''' Adds a child after previousnode, or as the last child when previousnode is not a child.
    ''' </summary>
    Public Function AddChild(ByVal caption As String, ByVal projectnode As IQuaneVelProjectNode, Optional ByVal previousnode As IQuaneVelPlantNode = Nothing) As clsPlantNode
        Dim node As New clsPlantNode(caption, projectnode, Me)
        Dim index As Integer = m_Children.IndexOf(previousnode)
        m_Children.Insert(If(index < 0, m_Children.Count, index + 1), node)
        Return node
    End Function

    Public Sub RemoveChild(ByVal node As IQuaneVelPlantNode)
        m_Children.Remove(node)
    End Sub

    Public Function BeginSetIcon(ByVal guid As String, ByVal icon As Icon, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelPlantNode.BeginSetIcon
        Return Run(Sub() _Icon = icon, callback, state)
    End Function
End Class
