' Scans files and folders for assemblies whose public, non-abstract types implement both a
' requested interface and IPlugin, and returns a PluginInfo for each match. Instance overloads
' read the stored path list; shared overloads take paths directly, and all of them funnel into the
' array-based overload. That overload loads each file, or each *.dll entry of a folder, and passes
' it to ExamineAssembly, which appends matches to one shared list. An optional GUID string narrows
' the matches to types carrying that GuidAttribute value. Failures while loading or inspecting are
' swallowed, so one bad file never stops the scan.
#Region "Directives"
#Region " Imports "

Imports System.Collections.Specialized
Imports System.Reflection
Imports System.IO
Imports System.Runtime.InteropServices

#End Region
#End Region

Namespace Plugin

#Region "PLUGIN MANAGER"

    Public Class PluginManager

#Region "Constants"

        ''' <summary>
        ''' Every match must also implement IPlugin, even when a different interface is requested.
        ''' </summary>
        Private Shared IPLUGIN_TYPE As System.Type = GetType(IPlugin)

#End Region

#Region "Fields"

        Private _pluginsPath As StringCollection

#End Region

#Region "Constructors"

        Public Sub New()
            _pluginsPath = New StringCollection
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Returns a fresh copy, so callers cannot change the stored list through the array.
        ''' </summary>
        Public ReadOnly Property PluginsPath() As String()

            Get
                If _pluginsPath Is Nothing OrElse _pluginsPath.Count = 0 Then Return New String() {}
                Dim pths(_pluginsPath.Count - 1) As String
                _pluginsPath.CopyTo(pths, 0)
                Return pths
            End Get

        End Property

#End Region

#Region "Methods"

        Public Sub AddPath(ByVal path As String)

            ' StringCollection.Contains compares exactly, so paths differing only in case or a
            ' trailing slash are both kept.
            If Not _pluginsPath.Contains(path) Then
                _pluginsPath.Add(path)
            End If

        End Sub

#Region "GetPlugins"

        ' no args - uses IPlugin interface
        Public Function GetPlugins() As PluginInfo()
            ' An empty guid string means no GUID filtering.
            Return PluginManager.GetPlugins(Me.PluginsPath, IPLUGIN_TYPE, String.Empty)
        End Function

        ' interfaceName - the name of the interface to the pLugins you want to load ex.: IMyPlugin
        Public Function GetPlugins(ByVal interfaceName As String) As PluginInfo()
            ' If Type.GetType cannot resolve the name it returns Nothing; the later
            ' interfaceType.Name then throws inside ExamineAssembly's Try, so every assembly
            ' yields nothing.
            Return PluginManager.GetPlugins(Me.PluginsPath, System.Type.GetType(interfaceName), String.Empty)
        End Function

        ' interfaceType - the type of the interface to the plugin you want to load
        Public Function GetPlugins(ByVal interfaceType As System.Type) As PluginInfo()
            Return PluginManager.GetPlugins(Me.PluginsPath, interfaceType, String.Empty)
        End Function

        ' Returns an array with the assemblies always using IPlugin as main interface
        Public Shared Function GetPlugins(ByVal paths As String()) As PluginInfo()
            Return PluginManager.GetPlugins(paths, IPLUGIN_TYPE, String.Empty)
        End Function

        Public Shared Function GetPlugins(ByVal pathOrFileName As String, ByVal interfaceName As String) As PluginInfo()
            Return PluginManager.GetPlugins(New String() {pathOrFileName}, System.Type.GetType(interfaceName), String.Empty)
        End Function

        Public Shared Function GetPlugins(ByVal pathOrFileName As String, ByVal interfaceType As System.Type) As PluginInfo()
            Return PluginManager.GetPlugins(New String() {pathOrFileName}, interfaceType, String.Empty)
        End Function

        ' Returns an array with the assemblies always using IPlugin as main interface
        Public Shared Function GetPlugins(ByVal pathOrFileName As String, ByVal guid As Guid) As PluginInfo()
            ' Guid.ToString gives the hyphenated form without braces, e.g.
            ' 12345678-1234-1234-1234-123456789abc, which is compared case-insensitively to
            ' GuidAttribute.Value.
            Return PluginManager.GetPlugins(New String() {pathOrFileName}, IPLUGIN_TYPE, guid.ToString)
        End Function

        Public Shared Function GetPlugins(ByVal pathOrFileName As String, ByVal interfaceType As System.Type, ByVal guid As Guid) As PluginInfo()
            Return PluginManager.GetPlugins(New String() {pathOrFileName}, interfaceType, guid.ToString)
        End Function

        Public Shared Function GetPlugins(ByVal paths As String(), ByVal interfaceType As System.Type, ByVal guid As String) As PluginInfo()

            Dim plugins_info As New List(Of PluginInfo)()
            Dim path As String, path_info As String

            For Each path In paths

                ' Files are checked first and loaded whatever their extension; paths that are
                ' neither a file nor a folder are skipped silently.
                If File.Exists(path) Then ' path is a filename
                    Try
                        ExamineAssembly(Assembly.LoadFrom(path), interfaceType, guid, plugins_info)
                    Catch ex As Exception
                    End Try
                ElseIf Directory.Exists(path) Then ' path is a directory
                    ' Only the folder's top level is searched. Subfolders whose names match *.dll
                    ' are also returned, and their load failure is caught.
                    For Each path_info In Directory.GetFileSystemEntries(path, "*.dll")
                        Try
                            ExamineAssembly(Assembly.LoadFrom(path_info), interfaceType, guid, plugins_info)
                        Catch ex As Exception
                        End Try
                    Next path_info
                End If

            Next path
            ' Callers always get an array, empty rather than Nothing, when nothing matched.
            If (plugins_info.Count = 0) Then
                Return New PluginInfo() {}
            Else
                Dim plugins(plugins_info.Count - 1) As PluginInfo
                plugins_info.CopyTo(plugins)
                Return plugins
            End If

        End Function

        Private Shared Function GetInterface(ByVal objType As System.Type, ByVal interfaceName As String) As System.Type
            ' The True argument ignores case, and the match is by name only, so an unrelated
            ' interface with the same Name also counts.
            Return objType.GetInterface(interfaceName, True)
        End Function

        Private Shared Sub ExamineAssembly(ByVal objDLL As Assembly, ByVal interfaceType As System.Type, ByVal guid As String, ByVal plugins As List(Of PluginInfo))
            Dim objType, intFace As System.Type, guids() As GuidAttribute

            Try
                ' GetTypes can throw when some types fail to load; the Catch then drops the whole
                ' assembly. An exception raised later in the loop keeps the matches already added.
                For Each objType In objDLL.GetTypes
                    If objType.IsPublic AndAlso Not objType.IsAbstract Then
                        intFace = GetInterface(objType, interfaceType.Name)
                        If Not intFace Is Nothing AndAlso Not GetInterface(objType, IPLUGIN_TYPE.Name) Is Nothing Then
                            If guid <> String.Empty Then
                                guids = CType(objType.GetCustomAttributes(GetType(GuidAttribute), False), GuidAttribute())
                                ' With inherit False only the type's own attribute counts, and a
                                ' type without it is skipped whenever a GUID is requested.
                                If guids.Length = 1 Then
                                    If guids(0).Value.ToUpper = guid.ToUpper Then
                                        plugins.Add(New PluginInfo(objDLL, objType))
                                    End If
                                End If
                            Else
                                plugins.Add(New PluginInfo(objDLL, objType))
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                Debug.WriteLine(ex.Message)
            End Try
        End Sub

#End Region

#End Region

    End Class

#End Region

End Namespace
