Option Strict Off
Option Explicit On

Partial Public Class frmConnect

    ''' <summary>
    ''' In list mode, adds the lists of the site or area being expanded below its node, each tagged
    ''' "DocLib": the only nodes AfterSelect, cmdOk_Click and UpdateToList accept. The node text is
    ''' the list title, which GetPath and GetListInternalName look up. Reports for libraries only
    ''' get libraries only. A library node has nothing below it.
    ''' </summary>
    Private Sub AddLibraries(ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        On Error GoTo Err_Renamed
        Dim web As Microsoft.SharePoint.SPWeb
        Dim site As Microsoft.SharePoint.SPSite
        Dim list As Microsoft.SharePoint.SPList
        Dim tvNode As FennodexTreeNode
        Dim strUrl As String
        Dim i As Integer
        If e.Node.Tag.ToString = "DocLib" Then Exit Sub
1:      site = New Microsoft.SharePoint.SPSite(Mid(e.Node.Tag.ToString, 2))
        web = site.OpenWeb
2:      web.Lists.IncludeRootFolder = True
3:      For Each list In web.Lists
            If list.Hidden Then Continue For
            If GObjInputInfo.blnIsLibrary And Not IsLibrary(list) Then Continue For
            ' The URL UpdateToList keeps for a picked list: web URL, "/", root folder.
            strUrl = web.Url & "/" & list.RootFolder.Url
4:          tvNode = New FennodexTreeNode(list.Title, 2, strUrl)
            tvNode.ToolTipText = "URL: " & strUrl & vbCrLf & "Title: " & list.Title
            tvNode.Tag = "DocLib"
            tvNode.NodeFont = New Font(Me.tvTarget.Font, FontStyle.Regular)
            If MBAllowMultiSelect Then
                ' 25 marks a list as checkable, 26 as already picked.
                tvNode.FennodexImageIndex = 25
                For i = 1 To grdTemp.Rows - 1
                    If grdTemp.TextMatrix(i, 1) = strUrl Then
                        tvNode.FennodexImageIndex = 26
                        Exit For
                    End If
                Next
            End If
5:          e.Node.Nodes.Add(tvNode)
        Next
        web.Close()
        web.Dispose()
        site.Dispose()
        web = Nothing
        System.GC.Collect()
        Exit Sub
Err_Renamed:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, e.Node.FullPath)
        Resume Next
    End Sub

End Class
