''' <summary>
''' A program option: a value with its default, kept in the registry under KeyMain. Setting a
''' different value raises Changed.
''' </summary>
Public Class clsProgramParameter

    Private ReadOnly m_DefaultValue As Object
    Private ReadOnly m_RegistryName As String
    Private m_Value As Object

    Public Event Changed As EventHandler

    ''' <param name="name">The option's name.</param>
    ''' <param name="defaultvalue">The value until one is read; its type is the type of the value.</param>
    ''' <param name="registryname">The name of the registry value.</param>
    ''' <param name="xmlname">The option's name in an options file.</param>
    Public Sub New(ByVal name As String, ByVal defaultvalue As Object, ByVal registryname As String, ByVal xmlname As String)
        m_DefaultValue = defaultvalue
        m_RegistryName = registryname
        m_Value = defaultvalue
    End Sub

    Public Property Value() As Object
        Get
            Return m_Value
        End Get
        Set(ByVal value As Object)
            If Not Object.Equals(m_Value, value) Then
                m_Value = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the value, or the default when the registry holds none.
    ''' </summary>
    Public Sub ReadFromRegistry()
        Dim stored As Object = QuaneVelSystemInformation.KeyMain.GetValue(m_RegistryName)
        If stored Is Nothing Then
            Value = m_DefaultValue
        ElseIf TypeOf m_DefaultValue Is [Enum] Then
            Value = [Enum].Parse(m_DefaultValue.GetType(), CStr(stored))
        Else
            Value = Convert.ChangeType(stored, m_DefaultValue.GetType())
        End If
    End Sub

    Public Sub SaveToRegistry()
        QuaneVelSystemInformation.KeyMain.SetValue(m_RegistryName, CStr(m_Value))
    End Sub

End Class
