' Stand-in for the IIS metabase reached through ADSI monikers (GetObject("IIS://...")). Its web
' sites are the virtual servers of the SharePoint stand-in's farm file (by IISInstanceId).
' The module is in the global namespace so that unchanged GetObject calls reach it; other
' monikers go on to Microsoft.VisualBasic's GetObject.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.SharePoint.Stub
Imports Microsoft.SharePoint.Stub.FarmXml

Public Module IISMetabase

    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If PathName IsNot Nothing AndAlso PathName.StartsWith("IIS://", StringComparison.OrdinalIgnoreCase) Then
            Return IISLog.Metabase.IISNode.Open(PathName)
        End If
        Return Microsoft.VisualBasic.Interaction.GetObject(PathName, [Class])
    End Function

End Module

Namespace IISLog.Metabase

    ' One metabase node: a web site (W3SVC/<id>), a virtual directory under it, or a logging
    ' module (Logging/<name>).
    Public Class IISNode
        Private ReadOnly MSite As XElement
        Private ReadOnly MSiteId As Integer
        Private ReadOnly MVDir As String
        Private ReadOnly MModule As XElement

        Private Sub New(ByVal site As XElement, ByVal siteId As Integer, ByVal vdir As String, ByVal logModule As XElement)
            MSite = site
            MSiteId = siteId
            MVDir = vdir
            MModule = logModule
        End Sub

        Private Shared Function NotFound() As Exception
            Return New COMException("The system cannot find the path specified.", &H80070003)
        End Function

        Friend Shared Function Open(ByVal path As String) As IISNode
            Dim rest As String = path.Substring(6)
            Dim parts() As String = rest.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length < 2 Then Throw NotFound()
            Dim host As String = parts(0)
            ' Only the local machine is served: any other host throws path-not-found, where ADSI
            ' would try to reach that machine's metabase.
            If Not (host.Equals("localhost", StringComparison.OrdinalIgnoreCase) OrElse host.Equals(Environment.MachineName, StringComparison.OrdinalIgnoreCase) OrElse host = "127.0.0.1") Then Throw NotFound()
            If parts(1).Equals("Logging", StringComparison.OrdinalIgnoreCase) Then
                If parts.Length < 3 Then Throw NotFound()
                For Each m As XElement In FarmStore.Root.Elements("LogModule")
                    If Attr(m, "Name").Equals(parts(2), StringComparison.OrdinalIgnoreCase) Then Return New IISNode(Nothing, 0, Nothing, m)
                Next
                Throw NotFound()
            End If
            If Not parts(1).Equals("W3SVC", StringComparison.OrdinalIgnoreCase) OrElse parts.Length < 3 Then Throw NotFound()
            Dim id As Integer
            If Not Integer.TryParse(parts(2), id) Then Throw NotFound()
            Dim site As XElement = Nothing
            If id = AttrInt(FarmStore.Root, "AdminPortIISInstanceId", -1) Then
                site = FarmStore.Root
            Else
                site = VirtualServerElements().FirstOrDefault(Function(v) AttrInt(v, "IISInstanceId") = id)
            End If
            If site Is Nothing Then Throw NotFound()
            Dim vdir As String = Nothing
            If parts.Length > 3 Then
                vdir = String.Join("/", parts, 3, parts.Length - 3)
                If site.Elements("VirtualDirectory").FirstOrDefault(Function(d) Attr(d, "Name").Equals(vdir, StringComparison.OrdinalIgnoreCase)) Is Nothing AndAlso Not vdir.Equals("ROOT", StringComparison.OrdinalIgnoreCase) Then Throw NotFound()
            End If
            Return New IISNode(site, id, vdir, Nothing)
        End Function

        Private Function IsAdminSite() As Boolean
            Return MSite IsNot Nothing AndAlso MSite.Name.LocalName = "Farm"
        End Function

        ' 2 = started; the farm file gives a virtual server's state in ServerState (the admin
        ' site is started).
        Public ReadOnly Property ServerState As Integer
            Get
                If IsAdminSite() Then Return 2
                Return AttrInt(MSite, "ServerState", 2)
            End Get
        End Property

        ' 1 = logging enabled.
        Public ReadOnly Property LogType As Integer
            Get
                If IsAdminSite() Then Return 1
                Return AttrInt(MSite, "LogType", 1)
            End Get
        End Property

        Public ReadOnly Property LogPluginClsid As String
            Get
                Dim c As String = If(IsAdminSite(), "", Attr(MSite, "LogPluginClsid"))
                If c = "" Then
                    Dim w3c As XElement = FarmStore.Root.Elements("LogModule").FirstOrDefault(Function(m) Attr(m, "Name").StartsWith("W3C", StringComparison.OrdinalIgnoreCase))
                    c = Attr(w3c, "Id")
                End If
                Return c
            End Get
        End Property

        ' Folder holding W3SVC<id>\ex*.log, relative paths from the farm file's folder.
        Public ReadOnly Property LogFileDirectory As String
            Get
                Dim d As String = Attr(MSite, "LogFileDirectory", Attr(FarmStore.Root, "IISLogFileDirectory", "IISLogs"))
                Return IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(FarmStore.FilePath), d))
            End Get
        End Property

        ''' <summary>
        ''' Private here, so ServerComment is reachable only through Get, unlike ADSI, where a web
        ''' site also exposes it as a late-bound property.
        ''' </summary>
        Private ReadOnly Property ServerComment As String
            Get
                If IsAdminSite() Then Return "SharePoint Central Administration"
                Return Attr(MSite, "Description")
            End Get
        End Property

        Public ReadOnly Property LogModuleId As String
            Get
                If MModule Is Nothing Then Throw NotFound()
                Return Attr(MModule, "Id")
            End Get
        End Property

        ' Physical path of a virtual directory, from <VirtualDirectory Name="ROOT/_vti_adm"
        ' Path="..."/> of the site (the admin site's are on <Farm>).
        Public ReadOnly Property Path As String
            Get
                Dim d As XElement = MSite.Elements("VirtualDirectory").FirstOrDefault(Function(x) Attr(x, "Name").Equals(If(MVDir, "ROOT"), StringComparison.OrdinalIgnoreCase))
                If d Is Nothing Then Throw NotFound()
                Return Attr(d, "Path")
            End Get
        End Property

        ' ADSI Get(property name).
        Public Function [Get](ByVal name As String) As Object
            Select Case name.ToLowerInvariant()
                Case "serverstate" : Return ServerState
                Case "logtype" : Return LogType
                Case "logpluginclsid" : Return LogPluginClsid
                Case "logfiledirectory" : Return LogFileDirectory
                Case "servercomment" : Return ServerComment
                Case "logmoduleid" : Return LogModuleId
                Case "path" : Return Path
            End Select
            Throw New COMException("The active directory property cannot be found in the cache.", &H8000500D)
        End Function
    End Class

End Namespace
