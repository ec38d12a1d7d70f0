Imports System
''' <summary>
''' Kind of a browse tree node, and (combined with Or) the kinds SPBrowserDialog.BrowseFor lets
''' the user choose. PortalArea, SPWeb, SPList and SPDocumentLibrary are other names for Area,
''' Web, List and Library.
''' </summary>
<Flags()> _
Public Enum SPTreeNodeType
    None = 0
    Root = 1
    Search = 2
    VirtualServer = 4
    PortalSite = 8
    Area = 16
    Site = 32
    Web = 64
    Library = 128
    Folder = 256
    File = 512
    List = 1024
    PortalArea = Area
    SPWeb = Web
    SPList = List
    SPDocumentLibrary = Library
End Enum
