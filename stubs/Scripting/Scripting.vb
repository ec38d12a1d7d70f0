' Stands in for the Windows Script Runtime (scrrun): Scripting.FileSystemObject and
' Scripting.Dictionary, created by CreateObject through their ProgIds, with the members called.
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Scripting

    <ProgId("Scripting.FileSystemObject")> _
    Public Class FileSystemObject

        Public Function FolderExists(ByVal FolderSpec As String) As Boolean
            Return FolderSpec IsNot Nothing AndAlso FolderSpec <> "" AndAlso Directory.Exists(Local(FolderSpec))
        End Function

        ' Paths written with "\" name the same folders on a file system that separates with "/".
        Private Shared Function Local(ByVal p As String) As String
            If Path.DirectorySeparatorChar = "/"c Then Return p.Replace("\"c, "/"c)
            Return p
        End Function

        ''' <summary>
        ''' Whether the drive of DriveSpec ("C", "C:", "C:\" or a path on it) exists. On a file
        ''' system without drive letters the drive is the root of the path: it exists when that
        ''' root folder does.
        ''' </summary>
        Public Function DriveExists(ByVal DriveSpec As String) As Boolean
            If DriveSpec Is Nothing OrElse DriveSpec = "" Then Return False
            Dim spec As String = Local(DriveSpec)
            If spec.Length = 1 AndAlso Char.IsLetter(spec(0)) Then spec &= ":"
            If spec.Length = 2 AndAlso spec(1) = ":"c Then spec &= Path.DirectorySeparatorChar
            Dim root As String
            Try
                root = Path.GetPathRoot(spec)
            Catch ex As ArgumentException
                Return False
            End Try
            If root Is Nothing OrElse root = "" Then Return False
            ' Only a drive itself is asked about: "C:\Reports" names a folder, not a drive.
            If spec.TrimEnd("\"c, "/"c) <> root.TrimEnd("\"c, "/"c) AndAlso spec <> root Then Return False
            Return Directory.Exists(root)
        End Function

        ' Creates the folder; its parent must exist and the folder must not (as the Script
        ' Runtime does: "Path not found" or "File already exists").
        Public Function CreateFolder(ByVal Path As String) As Object
            Dim full As String = IO.Path.GetFullPath(Local(Path))
            If Directory.Exists(full) OrElse File.Exists(full) Then Throw New IOException("File already exists")
            Dim parent As String = IO.Path.GetDirectoryName(full.TrimEnd(IO.Path.DirectorySeparatorChar))
            If parent IsNot Nothing AndAlso Not Directory.Exists(parent) Then Throw New DirectoryNotFoundException("Path not found")
            Return Directory.CreateDirectory(full)
        End Function

    End Class

    ' Keys compare as binary text (the Dictionary's default CompareMode).
    <ProgId("Scripting.Dictionary")> _
    Public Class Dictionary
        Private ReadOnly MItems As New Dictionary(Of Object, Object)

        Public Sub Add(ByVal Key As Object, ByVal Item As Object)
            If MItems.ContainsKey(Key) Then Throw New ArgumentException("This key is already associated with an element of this collection")
            MItems.Add(Key, Item)
        End Sub

        Public Function Exists(ByVal Key As Object) As Boolean
            Return MItems.ContainsKey(Key)
        End Function
    End Class

End Namespace
