' Stand-in for the language support of PWUTIL.DLL.

''' <summary>
''' The texts of one language, read from the file prefix.code beside the program: lines "key=text",
''' where key is a message number, or LCID for the language's culture.
''' </summary>
Public Class clsLanguage
    Private ReadOnly m_SystemInformation As clsSystemInformation
    Private ReadOnly m_Prefix As String
    Private m_Texts As New Dictionary(Of String, String)

    Public Sub New(ByVal sysinfo As clsSystemInformation, ByVal prefix As String, ByVal helpfile As String, ByVal code As String, ByVal name As String, ByVal lcid As Integer)
        m_SystemInformation = sysinfo
        m_Prefix = prefix
        Me.HelpFile = helpfile
        _SelectedLCID = lcid
        SetLanguage(code, False)
    End Sub

    Public ReadOnly Property HelpFile() As String
    Public ReadOnly Property SelectedLCID() As Integer

    ''' <summary>
    ''' Reads the texts of language code. When its file is missing, this throws if mustexist is set,
    ''' else the current language stays.
    ''' </summary>
    Public Sub SetLanguage(ByVal code As String, ByVal mustexist As Boolean)
        Dim file As String = IO.Path.Combine(m_SystemInformation.ProgramPath, m_Prefix & "." & code)
        If Not IO.File.Exists(file) Then
            If mustexist Then Throw New IO.FileNotFoundException("No texts for language " & code, file)
            Return
        End If
        Dim texts As New Dictionary(Of String, String)
        For Each parts As String() In IO.File.ReadAllLines(file).Select(Function(line) line.Split({"="c}, 2)).Where(Function(p) p.Length = 2)
            texts(parts(0).Trim()) = parts(1)
        Next
        m_Texts = texts
        If texts.ContainsKey("LCID") Then _SelectedLCID = CInt(texts("LCID"))
    End Sub

    ''' <summary>
    ''' The text of message code, or Nothing.
    ''' </summary>
    Public Function GetText(ByVal code As Integer) As String
        Dim text As String = Nothing
        m_Texts.TryGetValue(CStr(code), text)
        Return text
    End Function
End Class
