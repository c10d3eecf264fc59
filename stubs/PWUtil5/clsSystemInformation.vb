' Stand-in for the system information, registry, command line and debug helpers of PWUTIL.DLL.

''' <summary>
''' Where the program keeps its settings and files.
''' </summary>
Public Class clsSystemInformation
    ''' <summary>
    ''' The user's settings: HKCU\Software\QuaneVel.
    ''' </summary>
    Public ReadOnly Property KeyMain() As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\QuaneVel")
    ''' <summary>
    ''' The machine's settings, below HKLM.
    ''' </summary>
    Public ReadOnly Property LocalMachineRegistryPath() As String = "SOFTWARE\QuaneVel"
    Public ReadOnly Property ProgramPath() As String = AppDomain.CurrentDomain.BaseDirectory
End Class

Public Class clsRegistry
    ''' <summary>
    ''' The value name of rootkey\path\subpath, or defaultvalue when the key or value is missing.
    ''' </summary>
    Public Shared Function GetRegValue(ByVal rootkey As RegistryKey, ByVal path As String, ByVal subpath As String, ByVal name As String, ByVal defaultvalue As Object) As Object
        Using key As RegistryKey = rootkey.OpenSubKey(If(subpath = "", path, path & "\" & subpath))
            If key Is Nothing Then Return defaultvalue
            Return key.GetValue(name, defaultvalue)
        End Using
    End Function
End Class

Public Class clsGuid
    Public Shared Function GetGuid(Optional ByVal braces As Boolean = True) As String
        Return Guid.NewGuid().ToString(If(braces, "B", "D"))
    End Function
End Class

Public Class clsCmdLineEntry
    Public Sub New(ByVal name As String, ByVal value As String)
        Me.Name = name
        Me.Value = value
    End Sub

    Public ReadOnly Property Name() As String
    ''' <summary>
    ''' The text after "=", or "" for an entry without one.
    ''' </summary>
    Public ReadOnly Property Value() As String
End Class

''' <summary>
''' The entries of a command line: "/NAME" or "/NAME=value"; other words are passed over.
''' </summary>
Public Class clsCmdLine
    Private ReadOnly m_Entries As New List(Of clsCmdLineEntry)

    Public Sub New(ByVal commandline As String, ByVal withprogrampath As Boolean)
        Dim words As IEnumerable(Of String) = From word As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(commandline, "(""[^""]*""|[^\s""])+")
                                              Select word.Value.Replace("""", "")
        If withprogrampath Then words = words.Skip(1)
        For Each word As String In words.Where(Function(w) w.StartsWith("/"))
            Dim parts() As String = word.Substring(1).Split({"="c}, 2)
            m_Entries.Add(New clsCmdLineEntry(parts(0), If(parts.Length > 1, parts(1), "")))
        Next
    End Sub

    ''' <summary>
    ''' The entry of that name, without regard to case, or Nothing.
    ''' </summary>
    Public Function GetCmdLineEntry(ByVal name As String) As clsCmdLineEntry
        Return m_Entries.FirstOrDefault(Function(e) String.Equals(e.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Throws ArgumentException for an entry without a name.
    ''' </summary>
    Public Sub Validate()
        If m_Entries.Any(Function(e) e.Name = "") Then Throw New ArgumentException("A command line entry has no name.")
    End Sub
End Class

Public Class PWDebug
    ''' <summary>
    ''' Sends log4net's log to the console, once.
    ''' </summary>
    Public Shared Sub InitializeLog4Net()
        If Not log4net.LogManager.GetRepository().Configured Then log4net.Config.BasicConfigurator.Configure()
    End Sub
End Class

Public Class SharedVariables
    ''' <summary>
    ''' Ends the library's shared services: the log is flushed and closed, ready for a new start.
    ''' </summary>
    Public Shared Sub Terminate()
        log4net.LogManager.GetRepository().ResetConfiguration()
    End Sub
End Class

Public Class DiagnosisInfo
    Public Shared Property Language() As clsLanguage

    Public Shared Sub SetLanguage(ByVal language As clsLanguage)
        DiagnosisInfo.Language = language
    End Sub
End Class

Public Enum enumRepresentation
    repStandard
    repCompact
End Enum

Public Interface IPWLanguage
    ''' <summary>
    ''' Shows the texts of the current language again.
    ''' </summary>
    Sub Update()
End Interface
