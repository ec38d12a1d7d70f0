' Stand-in for the SharePoint farm's configuration and content databases:
' the farm file (plain XML) that the stand-in object model reads and writes.
Imports System.IO
Imports System.Xml.Linq

Namespace Microsoft.SharePoint.Stub

    Public Module FarmStore

        Private ReadOnly SyncRoot As New Object
        Private MDoc As XDocument
        Private MChanged As Boolean
        ' The file's last write time when it was read or written here.
        Private MStamp As DateTime

        ' ARKSP_FARM if set, else SampleFarm\farm.xml beside the program.
        Public ReadOnly Property FilePath As String
            Get
                Dim p As String = Environment.GetEnvironmentVariable("ARKSP_FARM")
                If String.IsNullOrEmpty(p) Then p = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleFarm", "farm.xml")
                Return Path.GetFullPath(p)
            End Get
        End Property

        ' The <Farm> element, loaded on first use and again whenever the file changed on disk (the
        ' farm is a server that others change).
        Public ReadOnly Property Root As XElement
            Get
                SyncLock SyncRoot
                    If MDoc Is Nothing OrElse File.GetLastWriteTimeUtc(FilePath) <> MStamp Then
                        MStamp = File.GetLastWriteTimeUtc(FilePath)
                        Dim d As XDocument = XDocument.Load(FilePath)
                        AddHandler d.Changed, Sub(s, e) MChanged = True
                        MDoc = d
                        MChanged = False
                    End If
                    Return MDoc.Root
                End SyncLock
            End Get
        End Property

        ' Folder "content" beside the farm file: files written through the object model.
        Public Function ContentFolder() As String
            Dim f As String = Path.Combine(Path.GetDirectoryName(FilePath), "content")
            If Not Directory.Exists(f) Then Directory.CreateDirectory(f)
            Return f
        End Function

        ' Writes the farm file back if the model changed it, never over a file changed on disk since.
        Public Sub Save()
            SyncLock SyncRoot
                If MDoc Is Nothing OrElse Not MChanged OrElse File.GetLastWriteTimeUtc(FilePath) <> MStamp Then Exit Sub
                MDoc.Save(FilePath)
                MStamp = File.GetLastWriteTimeUtc(FilePath)
                MChanged = False
            End SyncLock
        End Sub

    End Module

    ' An entry point of the object model (SPGlobalAdmin, SPSite, SPWeb): closing or disposing it
    ' writes the farm file back.
    Public MustInherit Class FarmClosable
        Implements IDisposable

        Public Sub Close()
            FarmStore.Save()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace
