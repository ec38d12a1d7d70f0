''' <summary>
''' Kind of a browse tree node, and (combined with Or) the kinds SPBrowserDialog.BrowseFor lets
''' the user choose. PortalArea, SPWeb, SPList and SPDocumentLibrary are only asked for: they
''' choose Area, site or web, List and Library nodes; nodes carry the other kinds.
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
    PortalArea = 2048
    SPWeb = 4096
    SPList = 8192
    SPDocumentLibrary = 16384
End Enum
