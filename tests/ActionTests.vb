Imports System.Drawing.Printing
Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq
Imports Microsoft.SharePoint
Imports Xunit.Abstractions

''' <summary>
''' Actions on an open report window, with the main window, Quick Reports and the
''' timer answering dialogs of ReportTests: Refresh re-collects a changed farm, Publish puts the
''' export into a library once, Print is refused to an evaluation and a grid's pages hold its
''' rows, a non-admin user's collection lists its errors. Each test works on a temp copy of the
''' sample farm, which the farm stand-in loads in place of out/SampleFarm.
''' </summary>
Public Class ActionTests
    Implements IDisposable

    Private ReadOnly R As ReportTests
    Private ReadOnly MFarmDir As String = Path.Combine(Path.GetTempPath(), "ActionTests", Guid.NewGuid().ToString("N"))
    ' The stand-in keeps the farm it loaded while the file's write time stays (a copy keeps it):
    ' the loaded farm is put aside, and back at the end.
    Private Shared ReadOnly FarmFields() As FieldInfo = {"MDoc", "MChanged"}.Select(Function(n) GetType(Stub.FarmStore).GetField(n, BindingFlags.NonPublic Or BindingFlags.Static)).ToArray()
    Private ReadOnly MFarmState() As Object = FarmFields.Select(Function(f) f.GetValue(Nothing)).ToArray()
    Private ReadOnly MEnv() As String = {Environment.GetEnvironmentVariable("ARKSP_FARM"), Environment.GetEnvironmentVariable("ARKSP_USER")}

    Public Sub New(ByVal AOut As ITestOutputHelper)
        R = New ReportTests(AOut)
        Dim LSample As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleFarm")
        For Each f As String In Directory.GetFiles(LSample, "*", SearchOption.AllDirectories)
            Dim LTo As String = Path.Combine(MFarmDir, f.Substring(LSample.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(LTo))
            File.Copy(f, LTo)
        Next
        Environment.SetEnvironmentVariable("ARKSP_FARM", Path.Combine(MFarmDir, "farm.xml"))
        FarmFields(0).SetValue(Nothing, Nothing)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("ARKSP_FARM", MEnv(0))
        Environment.SetEnvironmentVariable("ARKSP_USER", MEnv(1))
        For i As Integer = 0 To FarmFields.Length - 1
            FarmFields(i).SetValue(Nothing, MFarmState(i))
        Next
        Directory.Delete(MFarmDir, True)
    End Sub

    ' Site report, Site Summary of the connected site only.
    Private Function SiteSummary(ByVal AUrl As String) As Object
        R.Report("SITE", "Site", "Site Summary", Sub(q)
                                                      CType(Ctl(q, "optConnectedSiteOnly"), RadioButton).Checked = True
                                                      CType(Ctl(q, "cmbSiteURL"), ComboBox).Text = AUrl
                                                  End Sub)
        Return R.MMain.MdiChildren.Last()
    End Function

    <Fact>
    Public Sub RefreshCollectsTheFarmAgain()
        R.OnUiThread(Sub()
            R.StartApp(True)
            Dim frm As Object = SiteSummary("http://localhost/hr")
            Assert.Equal({"Human Resources"}, ReportTests.Column(ReportTests.GridRows(frm), "Web Title"))
            ' Another administrator renames the web in the farm file; F5 shows the new title in place
            ' of the old, and the file keeps it.
            Dim LFarm As String = Path.Combine(MFarmDir, "farm.xml")
            Dim x As XDocument = XDocument.Load(LFarm)
            x.Descendants("Web").First(Function(w) w.@Title = "Human Resources").SetAttributeValue("Title", "People and Culture")
            x.Save(LFarm)
            R.MMain.ToolBar_Click("Refresh")
            Application.DoEvents()
            Assert.Equal({"People and Culture"}, ReportTests.Column(ReportTests.GridRows(frm), "Web Title"))
            Assert.Contains("People and Culture", File.ReadAllText(LFarm))
        End Sub)
    End Sub

    <Fact>
    Public Sub PublishPutsTheReportIntoALibraryAndDoesNotOverwriteIt()
        R.OnUiThread(Sub()
            R.StartApp(True)
            Dim frm As Object = SiteSummary("http://localhost/hr")
            Dim LCwd As String = Environment.CurrentDirectory
            ' The export is made in TempExport under the program's folder.
            Environment.CurrentDirectory = MFarmDir
            Try
                For LTry As Integer = 1 To 3
                    ' As the toolbar's Publish opens the dialog; Don't overwrite, Publish. The third
                    ' goes to the folder "Lists", which holds no files and refuses the upload.
                    Dim p As New ARKSP.frmPublish
                    p.LoadExportDetails(frm.MStrRepName, frm.PortalTab.SelectedTab.Text)
                    p.MStrURL = frm.Path
                    p.MObjGrid = frm.vsFlexgrd
                    p.Show()
                    CType(Ctl(p, "txtExportTo"), TextBox).Text = If(LTry = 3, "http://localhost/Lists", "http://localhost/Shared Documents")
                    CType(Ctl(p, "optDontOverwrite"), RadioButton).Checked = True
                    R.MMessages.Clear()
                    CType(Ctl(p, "cmdPublish"), Button).PerformClick()
                    Application.DoEvents()
                    If LTry = 1 Then
                        Assert.Contains("Published successfully", String.Join(" ", R.MMessages))
                        Assert.True(p.IsDisposed)
                    Else
                        Assert.Contains(If(LTry = 2, "already exists", "Unable to publish"), String.Join(" ", R.MMessages))
                        Assert.DoesNotContain("Published successfully", String.Join(" ", R.MMessages))
                        Assert.True(p.Visible)
                        p.Close()
                    End If
                    Assert.False(Directory.Exists(Path.Combine(MFarmDir, "TempExport")))
                Next
            Finally
                Environment.CurrentDirectory = LCwd
            End Try
            Using site As New SPSite("http://localhost")
                Assert.True(site.OpenWeb().GetFile("Shared Documents/Site_Site Summary.HTML").Exists)
            End Using
            Dim LFile As String = Directory.GetFiles(Path.Combine(MFarmDir, "content"), "Site_Site Summary.HTML", SearchOption.AllDirectories).Single()
            Assert.Contains("http://localhost/hr", File.ReadAllText(LFile))
            ' The file is uploaded whole, its last line break too.
            Assert.EndsWith("</Html>" & Environment.NewLine, File.ReadAllText(LFile))
        End Sub)
    End Sub

    <Fact>
    Public Sub PortalUsersAsANonAdminStoresTheErrorsOfEveryPortal()
        ' A second portal, a copy of the first on its own port with ids of its own, and the first
        ' portal's personal site without its template.
        Dim LFarm As String = Path.Combine(MFarmDir, "farm.xml")
        Dim x As XDocument = XDocument.Load(LFarm)
        Dim LCopy As New XElement(x.Descendants("VirtualServer").First(Function(v) v.@Description = "Portal"))
        LCopy.SetAttributeValue("Description", "Portal Two")
        LCopy.SetAttributeValue("Url", "http://localhost:8083/")
        LCopy.SetAttributeValue("IISInstanceId", "3")
        For Each a As XAttribute In LCopy.DescendantsAndSelf().Attributes().Where(Function(i) i.Name = "Id" Or i.Name = "ID").ToList()
            a.Value = Guid.NewGuid().ToString()
        Next
        x.Descendants("VirtualServer").Last().AddAfterSelf(LCopy)
        x.Descendants("Web").First(Function(w) w.@Title = "John Smith").SetAttributeValue("Template", "")
        x.Save(LFarm)
        Environment.SetEnvironmentVariable("ARKSP_USER", "CONTOSO\mgarcia")
        R.OnUiThread(Sub()
            R.StartApp(False)
            R.Report("PORTAL", "Portal", "Portal Users")
            Assert.Equal({"Portal http://localhost:8081", "Portal Two http://localhost:8083", "Portal http://localhost:8081/personal/jsmith"},
                         ErrorRows("Portal Users", Function(rs) rs("Name").Value & " " & rs("URL").Value).ToArray())
        End Sub)
    End Sub

    ' The rows tblErrorReport holds for a report tab, each as AText gives it.
    Private Function ErrorRows(ByVal ATab As String, ByVal AText As Func(Of Object, String)) As List(Of String)
        Dim LRows As New List(Of String)
        Dim cn As Object = R.MGlobal.OpenConnection(R.MDir & "ARKSP_Global.mdb")
        Dim rs As Object = R.MGlobal.OpenQuery("Select * from tblErrorReport where ReportName = '" & ATab & "'", cn)
        While Not rs.EOF
            LRows.Add(AText(rs))
            rs.MoveNext()
        End While
        rs.Close()
        cn.Close()
        Return LRows
    End Function

    ' The pages clsGridPrint lays out for a grid of ARows rows of three columns, each page drawn
    ' on a bitmap's graphics as the print document raises its events.
    Private Shared Function PageCount(ByVal ARows As Integer) As Integer
        Dim g As New AxVSFlex7U.AxVSFlexGrid
        g.Cols = 3
        g.Rows = ARows + 1
        For c As Integer = 0 To 2
            g.TextMatrix(0, c) = "Column " & c
            For r As Integer = 1 To ARows
                g.TextMatrix(r, c) = "http://localhost/w" & r
            Next
        Next
        Dim p As New ARKSPPreview.clsGridPrint(g, "Site", "Site Summary")
        Dim doc As PrintDocument = p.GetType().GetField("_MObjDoc", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(p)
        Dim Raise As Action(Of String, EventArgs) = Sub(AName, AArgs) GetType(PrintDocument).GetMethod(AName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(doc, {AArgs})
        Dim n As Integer = 0
        Using bmp As New Bitmap(850, 1100), gr As Graphics = Graphics.FromImage(bmp)
            Raise("OnBeginPrint", New PrintEventArgs())
            Dim e As PrintPageEventArgs
            Do
                e = New PrintPageEventArgs(gr, New Rectangle(100, 100, 650, 900), New Rectangle(0, 0, 850, 1100), Nothing)
                Raise("OnPrintPage", e)
                n += 1
            Loop While e.HasMorePages And n < 100
        End Using
        g.Dispose()
        Return n
    End Function

    <Fact>
    Public Sub PrintIsRefusedToAnEvaluationAndPagesHoldEveryRow()
        R.OnUiThread(Sub()
            R.StartApp(True)
            SiteSummary("http://localhost/hr")
            R.MMessages.Clear()
            R.MMain.ToolBar_Click("Print")
            Assert.Contains("the Print option is disabled", String.Join(" ", R.MMessages))
        End Sub)
        ' Rows of one height: a page holds K of them, about 44 rows of 8-point text (13 points a
        ' row) in the 8 inches the title, header and footer leave of the 9-inch margins; 3K rows
        ' take three pages, and one more a fourth.
        Assert.Equal(1, PageCount(1))
        Dim K As Integer = 1
        While PageCount(K + 1) = 1 And K < 500
            K += 1
        End While
        Assert.InRange(K, 36, 54)
        Assert.Equal(3, PageCount(3 * K))
        Assert.Equal(4, PageCount(3 * K + 1))
    End Sub

    <Fact>
    Public Sub CollectingAsANonAdminListsErrorsAndTheAlertSettingPersists()
        ' The program runs as a farm user who is no administrator.
        Environment.SetEnvironmentVariable("ARKSP_USER", "CONTOSO\mgarcia")
        R.OnUiThread(Sub()
            R.StartApp(True)
            R.Report("VIRTUALSERVER", "Virtual Server", "Site Collection Summary")
            Dim frm As Object = R.MMain.MdiChildren.Last()
            Assert.True(frm.blnError)
            Assert.Equal(55, R.MMain.Status.Panels(0).Width)
            ' The error report window lists the rows stored for the report and tab.
            Dim LNames As List(Of String) = ErrorRows("Site Collection Summary", Function(rs) rs("Name").Value)
            Assert.NotEmpty(LNames)
            Dim er As New ARKSP.frmErrorReport
            er.Show()
            Dim g As Object = Ctl(er, "grdErrorReports")
            Assert.Equal(LNames.Count + 1, g.Rows)
            Assert.Equal(LNames.ToArray(), Enumerable.Range(1, LNames.Count).Select(Function(i) CStr(g.TextMatrix(i, 2))).ToArray())
            er.Close()
            ' F2 turns the alert on and off in tblOptions (the constructor left it off).
            For Each LOn As String In {"True", "False"}
                R.MMain.ToolBar_Click("Error Alert")
                Assert.Equal(LOn = "True", CType(Ctl(R.MMain, "mnuErrAlert"), MenuItem).Checked)
                Assert.True(R.MGlobal.HasData("Select * from tblOptions where [Option] = 'ShowDialog' and [Value] = '" & LOn & "'", R.MDir & "ARKSP_Global.mdb"))
            Next
        End Sub)
    End Sub

End Class
