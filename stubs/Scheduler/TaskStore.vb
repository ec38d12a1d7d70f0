' Stands in for the job store of the Windows task scheduler (the ".job" files behind
' VSSSCHEDULEMGR.JobScheduler), a host this machine does not have. The tasks, their schedules and
' their run state are kept in one plain XML file, ScheduledTasks.xml, in the program's folder, so
' every process of the kit (task manager, task runner, uninstaller) sees the same tasks.
Imports System.IO
Imports System.Xml

Namespace VSSSCHEDULEMGR

    Friend Module TaskStore

        Friend Const JobSuffix As String = ".job"
        Private ReadOnly MObjLock As New Object

        Friend ReadOnly Property StorePath As String
            Get
                Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScheduledTasks.xml")
            End Get
        End Property

        ''' <summary>
        ''' A task name as the scheduler knows it: without the ".job" suffix of its file.
        ''' </summary>
        Friend Function TaskKey(ByVal AStrName As String) As String
            If AStrName Is Nothing Then Return ""
            If AStrName.EndsWith(JobSuffix, StringComparison.OrdinalIgnoreCase) Then
                Return AStrName.Substring(0, AStrName.Length - JobSuffix.Length)
            End If
            Return AStrName
        End Function

        Friend Function Load() As XmlDocument
            SyncLock MObjLock
                Dim LDoc As New XmlDocument
                For LIntTry As Integer = 1 To 10
                    Try
                        If Not File.Exists(StorePath) Then
                            LDoc.AppendChild(LDoc.CreateElement("ScheduledTasks"))
                            Return LDoc
                        End If
                        LDoc.Load(StorePath)
                        Return LDoc
                    Catch ex As IOException
                        ' Another process is replacing the file; read it again.
                        Threading.Thread.Sleep(50)
                    End Try
                Next
                LDoc.Load(StorePath)
                Return LDoc
            End SyncLock
        End Function

        Friend Function Tasks(ByVal ADoc As XmlDocument) As List(Of XmlElement)
            Return ADoc.DocumentElement.SelectNodes("Task").Cast(Of XmlElement).ToList
        End Function

        Friend Function FindTask(ByVal ADoc As XmlDocument, ByVal AStrName As String) As XmlElement
            Dim LStrKey As String = TaskKey(AStrName)
            For Each LXTask As XmlElement In Tasks(ADoc)
                ' File names on the scheduler's host are case-insensitive, so task names are too.
                If String.Equals(LXTask.GetAttribute("Name"), LStrKey, StringComparison.OrdinalIgnoreCase) Then Return LXTask
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads the store, lets AUpdate change it, and writes it back whole through a temporary
        ''' file, so a reader in another process never sees half a file.
        ''' </summary>
        Friend Sub Update(ByVal AUpdate As Action(Of XmlDocument))
            SyncLock MObjLock
                Dim LDoc As XmlDocument = Load()
                AUpdate(LDoc)
                Dim LStrTemp As String = StorePath & "." & Process.GetCurrentProcess.Id & ".tmp"
                LDoc.Save(LStrTemp)
                If File.Exists(StorePath) Then
                    File.Replace(LStrTemp, StorePath, Nothing)
                Else
                    File.Move(LStrTemp, StorePath)
                End If
            End SyncLock
        End Sub
    End Module

End Namespace
