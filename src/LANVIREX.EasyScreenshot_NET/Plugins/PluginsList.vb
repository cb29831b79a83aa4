' Keeps the loaded plugins in a list built from the plugins folder beside the executable. Loading
' clears leftover .deleteme files and creates one instance of each public, non-abstract type that
' implements IPlugin. Each instance is bound to MyHost and its default options are added, then the
' list is sorted by the PluginOrder option. Enabled state lives in the EnabledPlugins option,
' keyed by the type's full name and matched without case. Uninstall takes the plugins of one DLL
' out of the list and renames the file so the next load deletes it.
Namespace Plugins
Public Class PluginsList
    Inherits List(Of IPlugin)

    Public Sub New()
        LoadNewPlugins()
    End Sub

    ''' <summary>
    ''' Looks up a plugin by its type's full name, ignoring case. The first match wins, and Nothing
    ''' means no such plugin is loaded.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal name As String) As IPlugin
        Get
            For Each p As IPlugin In Me
                If p.GetType.FullName.ToLower = name.ToLower Then Return p
            Next
            Return Nothing
        End Get
    End Property

    Public Sub LoadNewPlugins()
        Dim pldirinfo As IO.DirectoryInfo
        ' In portable mode the folder is App\plugins under the executable's folder; if the folder
        ' is missing, nothing is loaded.
        If Options.IsPortableAppsMode Then
            pldirinfo = New IO.DirectoryInfo(IO.Path.GetDirectoryName(Application.ExecutablePath) & "\App\plugins")
        Else
            pldirinfo = New IO.DirectoryInfo(IO.Path.GetDirectoryName(Application.ExecutablePath) & "\plugins")
        End If

        If Not pldirinfo.Exists Then
            Exit Sub
        End If

        Dim pIFace As New IO.FileInfo(pldirinfo.FullName & IO.Path.DirectorySeparatorChar & "ES.NET Plugin Interface.dll")
        ' The file is deleted before the *.dll scan below, so the scan never loads it.
        If pIFace.Exists Then pIFace.Delete()

        Dim di As IO.FileInfo
        ' These are files renamed by Uninstall or by a plugin update. One that is still locked is
        ' left for a later load.
        For Each di In pldirinfo.GetFiles("*.deleteme")
            Try
                di.Delete()
            Catch
            End Try
        Next

        Dim files() As IO.FileInfo = pldirinfo.GetFiles("*.dll")
        Dim fi As IO.FileInfo
        Dim asm As System.Reflection.Assembly
        Dim t As Type
        For Each fi In files
            ' A DLL that cannot be loaded, or whose types cannot be listed, is skipped as a whole.
            Try
                asm = System.Reflection.Assembly.LoadFrom(fi.FullName)
                For Each t In asm.GetTypes
                    ' Interfaces are abstract, so this excludes them along with abstract classes.
                    If t.IsPublic AndAlso (t.Attributes And Reflection.TypeAttributes.Abstract) = 0 Then
                        If t.GetInterface("LANVIREX.EasyScreenshot_NET.Plugins.IPlugin") Is Nothing Then Continue For
                        ' A type name already in the list is skipped. The first DLL to supply it
                        ' wins, and calling this again adds only new plugins.
                        If Me(t.FullName) IsNot Nothing Then Continue For
                        Dim p As IPlugin = Nothing
                        Try
                            ' A plugin whose construction, Bind or default options throw is not
                            ' added.
                            p = DirectCast(asm.CreateInstance(t.FullName), IPlugin)
                            p.Bind(MyHost)
                            MyOptions.LoadDefaults(p.DefaultOptions)
                        Catch
                            Continue For
                        End Try
                        Add(p)
                    End If
                Next
            Catch

            End Try
        Next
        ' List.Sort is not stable, so plugins missing from PluginOrder, which compare as equal,
        ' may come out in any order.
        Sort(New UserSortComparer)
    End Sub

    Class UserSortComparer
        Implements Collections.Generic.IComparer(Of IPlugin)

        Public Function Compare(ByVal x As IPlugin, ByVal y As IPlugin) As Integer Implements System.Collections.Generic.IComparer(Of IPlugin).Compare
            Dim ol As Options.Option.MultiValue = DirectCast(MyOptions("PluginOrder"), Options.Option.MultiValue)
            Dim xn, yn As String
            Dim xo, yo As Integer
            xn = x.GetType.FullName
            yn = y.GetType.FullName
            xo = -1
            yo = -1
            For i As Integer = 0 To ol.Count - 1
                If xn.ToLower = ol(i).ToLower Then xo = i
                If yn.ToLower = ol(i).ToLower Then yo = i
                If xo > -1 AndAlso yo > -1 Then Exit For
            Next
            ' Listed plugins come before unlisted ones, in PluginOrder order. With order A, B,
            ' comparing B with A gives 1 - 0 = 1, so A sorts first; comparing an unlisted C with A
            ' also gives 1.
            If xo = -1 Then
                If yo = -1 Then Return 0
                Return 1
            ElseIf yo = -1 Then
                Return -1
            End If
            Return xo - yo
        End Function
    End Class

    Public Property Enabled(ByVal name As String) As Boolean
        Get
            For Each s As String In DirectCast(MyOptions("EnabledPlugins"), Options.Option.MultiValue)
                If name.ToLower = s.ToLower Then Return True
            Next
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' The guard keeps a name from being added twice.
            If Enabled(name) = value Then Exit Property
            Dim l As Options.Option.MultiValue = DirectCast(MyOptions("EnabledPlugins"), Options.Option.MultiValue)
            If value Then
                l.Add(name)
            Else
                l.Remove(name)
            End If
        End Set
    End Property

    Public Property Enabled(ByVal p As IPlugin) As Boolean
        Get
            Return Enabled(p.GetType.FullName)
        End Get
        Set(ByVal value As Boolean)
            Enabled(p.GetType.FullName) = value
        End Set
    End Property

    Public Function Uninstall(ByVal dll As IO.FileInfo) As IPlugin()
        Dim removed As New List(Of IPlugin)
        Dim i As Integer = 0
        ' The index moves on only when nothing was removed, because RemoveAt shifts the next
        ' plugin into slot i.
        While i < Count
            Dim uri As New System.Uri(Me(i).GetType.Assembly.CodeBase)
            Dim dl As New IO.FileInfo(uri.LocalPath)
            If dl.FullName.ToLower = dll.FullName.ToLower Then
                removed.Add(Me(i))
                Me.RemoveAt(i)
            Else
                i += 1
            End If
        End While
        ' The file is renamed rather than deleted, and LoadNewPlugins deletes it on its next run.
        ' If a .deleteme file of that name already exists, the DLL is left where it is.
        If dll.Exists AndAlso Not IO.File.Exists(dll.FullName & ".deleteme") Then dll.MoveTo(dll.FullName & ".deleteme")
        ' Returns the removed instances; the array is empty when no loaded plugin came from that
        ' DLL.
        Return removed.ToArray
    End Function
End Class
End Namespace
