''' <summary>
''' The program's and the plugins' options, one "Option=Value" a line in a plain file. A value in
''' braces is a MultiValue, its strings separated by "|".
''' </summary>
Public Class Options
    Private values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private updates As Integer = 0
    Private file As String

    ''' <summary>
    ''' Loads the stored options from the given file, then the program's defaults for any missing.
    ''' </summary>
    Public Sub New(ByVal file As String)
        Me.file = file
        If IO.File.Exists(file) Then Read(IO.File.ReadAllText(file), True)
        LoadDefaults(My.Resources.defaults)
    End Sub

    ''' <summary>
    ''' The file in the user's application data folder, or beside the program in portable mode.
    ''' </summary>
    Public Sub New()
        Me.New(If(IsPortableAppsMode, _
            IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), "Data" & IO.Path.DirectorySeparatorChar & "options.txt"), _
            IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "EasyScreenshot.NET" & IO.Path.DirectorySeparatorChar & "options.txt")))
    End Sub

    ''' <summary>
    ''' Portable mode: an App folder stands beside the program (it holds App\plugins).
    ''' </summary>
    Public Shared ReadOnly Property IsPortableAppsMode() As Boolean
        Get
            Return IO.Directory.Exists(IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), "App"))
        End Get
    End Property

    ''' <summary>
    ''' Nothing for a name that is not held. Setting stores at once unless an update is open.
    ''' </summary>
    Default Public Property Item(ByVal name As String) As Object
        Get
            Dim value As Object = Nothing
            SyncLock values
                values.TryGetValue(name, value)
            End SyncLock
            Return value
        End Get
        Set(ByVal value As Object)
            SyncLock values
                values(name) = value
            End SyncLock
            If updates = 0 Then Save()
        End Set
    End Property

    Public Function GetBoolean(ByVal name As String) As Boolean
        Return CBool(Item(name))
    End Function

    Public Function GetInteger(ByVal name As String) As Integer
        Return CInt(Item(name))
    End Function

    Public Sub BeginUpdate()
        updates += 1
    End Sub

    ''' <summary>
    ''' Stores the options when the outermost update ends.
    ''' </summary>
    Public Sub EndUpdate()
        updates -= 1
        If updates = 0 Then Save()
    End Sub

    ''' <summary>
    ''' Adds the options of an "Option=Value" text that are not held yet.
    ''' </summary>
    Public Sub LoadDefaults(ByVal text As String)
        Read(text, False)
    End Sub

    Private Sub Read(ByVal text As String, ByVal overwrite As Boolean)
        SyncLock values
            For Each line As String In text.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                Dim pos As Integer = line.IndexOf("="c)
                If pos < 1 Then Continue For
                Dim name As String = line.Substring(0, pos)
                Dim value As String = line.Substring(pos + 1)
                If Not overwrite AndAlso values.ContainsKey(name) Then Continue For
                If value.StartsWith("{") AndAlso value.EndsWith("}") Then
                    Dim mv As New [Option].MultiValue
                    mv.AddRange(value.Substring(1, value.Length - 2).Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries))
                    values(name) = mv
                Else
                    values(name) = value
                End If
            Next
        End SyncLock
    End Sub

    Private Sub Save()
        Dim sb As New Text.StringBuilder
        SyncLock values
            For Each kv As KeyValuePair(Of String, Object) In values
                If TypeOf kv.Value Is [Option].MultiValue Then
                    sb.AppendLine(kv.Key & "={" & String.Join("|", DirectCast(kv.Value, [Option].MultiValue).ToArray) & "}")
                Else
                    sb.AppendLine(kv.Key & "=" & CStr(kv.Value))
                End If
            Next
        End SyncLock
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, sb.ToString)
    End Sub

    Public Class [Option]
        ''' <summary>
        ''' An option that holds a list of strings, such as EnabledPlugins and PluginOrder.
        ''' </summary>
        Public Class MultiValue
            Inherits List(Of String)
        End Class
    End Class
End Class
