' Fills the list box with template names from the SharePoint web at the given URL, headed by an
' "All" entry. Which templates are kept depends on the report name shown on the frmSpecifyURL
' form, so that field must be set before PrepareForLoad is called.
Option Explicit On 

Imports Microsoft.SharePoint
Public Class frmListTemplates

  ' ===========================================================================
  ' VARIABLE DECLARATION
  ' ===========================================================================
  Public MObjFrmSpecifyURL As frmSpecifyURL

  Public Sub PrepareForLoad(ByVal AStrURL As String)
    ' Clears earlier entries so that loading again does not add the names twice.
    If lstListTemplates.Items.Count > 0 Then lstListTemplates.Items.Clear()
    Dim lObjSPWeb As SPWeb
    Dim lObjSPSite As New SPSite(AStrURL)
    lObjSPWeb = lObjSPSite.OpenWeb
    If Not lObjSPWeb Is Nothing Then
      Dim lobjSPListTemplateCollection As SPListTemplateCollection
      Dim lobjSPListTemplate As SPListTemplate
      lobjSPListTemplateCollection = lObjSPWeb.ListTemplates
      lstListTemplates.Items.Add("All")
      For Each lobjSPListTemplate In lobjSPListTemplateCollection
        ' For the library-only reports, only document and picture library templates are listed.
        ' For any other report, every template except the three catalog types is listed.
        If Me.MObjFrmSpecifyURL.lblListReportName.Text.StartsWith("File Types (Library only)") _
         Or Me.MObjFrmSpecifyURL.lblListReportName.Text.StartsWith("All Folder Items (Library only)") _
         Or Me.MObjFrmSpecifyURL.lblListReportName.Text.StartsWith("Version History (Library only)") _
         Then
          If lobjSPListTemplate.Type = SPListTemplateType.DocumentLibrary Or lobjSPListTemplate.Type = SPListTemplateType.PictureLibrary Then lstListTemplates.Items.Add(lobjSPListTemplate.Name)
        ElseIf lobjSPListTemplate.Type <> SPListTemplateType.ListTemplateCatalog And lobjSPListTemplate.Type <> SPListTemplateType.WebTemplateCatalog And lobjSPListTemplate.Type <> SPListTemplateType.WebPartCatalog Then
          lstListTemplates.Items.Add(lobjSPListTemplate.Name)
        End If
      Next
      lObjSPWeb.Close()
      lObjSPWeb.Dispose()
      lObjSPWeb = Nothing
      GC.Collect()
      ' Index 0 is always the "All" entry, so it becomes the default choice.
      lstListTemplates.SelectedIndex = 0
      ClearStatus()
    End If
  End Sub
  
End Class
