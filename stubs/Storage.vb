' Stand-in for the Windows Runtime's Windows.Storage: folders and files on the local disk.
Imports System.IO

Namespace Windows.Storage

    Public Enum CreationCollisionOption
        GenerateUniqueName = 0
        ReplaceExisting = 1
        FailIfExists = 2
        OpenIfExists = 3
    End Enum

    Public Enum FileAccessMode
        Read = 0
        ReadWrite = 1
    End Enum

    Public NotInheritable Class KnownFolders
        ''' <summary>The folder that PICTURES_LIBRARY names, else the user's Pictures folder.</summary>
        Public Shared ReadOnly Property PicturesLibrary As StorageFolder
            Get
                Dim folder = Environment.GetEnvironmentVariable("PICTURES_LIBRARY")
                If String.IsNullOrEmpty(folder) Then folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Pictures")
                Return New StorageFolder(Directory.CreateDirectory(folder).FullName)
            End Get
        End Property
    End Class

    Public NotInheritable Class StorageFolder
        Public ReadOnly Property Path As String

        Friend Sub New(folderPath As String)
            Path = folderPath
        End Sub

        ''' <summary>Where an item named desiredName goes under Windows' collision rules.</summary>
        Private Function Target(desiredName As String, options As CreationCollisionOption) As String
            Dim result = IO.Path.Combine(Path, desiredName)
            Dim number = 1
            While options = CreationCollisionOption.GenerateUniqueName AndAlso IO.Path.Exists(result)
                number += 1
                result = IO.Path.Combine(Path, $"{IO.Path.GetFileNameWithoutExtension(desiredName)} ({number}){IO.Path.GetExtension(desiredName)}")
            End While
            If options = CreationCollisionOption.FailIfExists AndAlso IO.Path.Exists(result) Then
                Throw New IOException("Cannot create a file when that file already exists: " & desiredName)
            End If
            Return result
        End Function

        Public Function CreateFolderAsync(desiredName As String, Optional options As CreationCollisionOption = CreationCollisionOption.FailIfExists) As Task(Of StorageFolder)
            Dim result = Target(desiredName, options)
            If options = CreationCollisionOption.ReplaceExisting AndAlso Directory.Exists(result) Then Directory.Delete(result, True)
            Return Task.FromResult(New StorageFolder(Directory.CreateDirectory(result).FullName))
        End Function

        Public Function CreateFileAsync(desiredName As String, Optional options As CreationCollisionOption = CreationCollisionOption.FailIfExists) As Task(Of StorageFile)
            Dim result = Target(desiredName, options)
            If options <> CreationCollisionOption.OpenIfExists OrElse Not File.Exists(result) Then File.WriteAllBytes(result, {})
            Return Task.FromResult(New StorageFile(result))
        End Function

        ''' <summary>The folder's files, sorted by name.</summary>
        Public Function GetFilesAsync() As Task(Of IReadOnlyList(Of StorageFile))
            Return Task.FromResult(Of IReadOnlyList(Of StorageFile))(
                Directory.GetFiles(Path).OrderBy(Function(f) f, StringComparer.Ordinal).Select(Function(f) New StorageFile(f)).ToList())
        End Function
    End Class

    Public Interface IStorageFile
        ReadOnly Property Path As String
        Function OpenReadAsync() As Task(Of FileStream)
    End Interface

    Public NotInheritable Class StorageFile
        Implements IStorageFile

        Public ReadOnly Property Path As String Implements IStorageFile.Path

        Friend Sub New(filePath As String)
            Path = filePath
        End Sub

        Public Function OpenReadAsync() As Task(Of FileStream) Implements IStorageFile.OpenReadAsync
            Return OpenAsync(FileAccessMode.Read)
        End Function

        Public Function OpenAsync(accessMode As FileAccessMode) As Task(Of FileStream)
            Dim access = If(accessMode = FileAccessMode.Read, FileAccess.Read, FileAccess.ReadWrite)
            ' This stub hands back a FileStream, where Windows returns a random-access stream.
            Return Task.FromResult(New FileStream(Path, FileMode.Open, access, FileShare.ReadWrite Or FileShare.Delete))
        End Function
    End Class

    Public NotInheritable Class FileIO
        Public Shared Function ReadTextAsync(file As IStorageFile) As Task(Of String)
            Return Task.FromResult(IO.File.ReadAllText(file.Path))
        End Function
    End Class

End Namespace

Namespace Windows.Storage.Streams

    Public Enum UnicodeEncoding
        Utf8 = 0
    End Enum

    ''' <summary>Buffers strings and writes them to a stream as UTF-8 on StoreAsync.</summary>
    Public NotInheritable Class DataWriter
        Private ReadOnly target As Stream
        Private ReadOnly buffer As New Text.StringBuilder

        ''' <summary>
        ''' This stub stores the encoding but never reads it, and StoreAsync always writes UTF-8
        ''' whatever it holds.
        ''' </summary>
        Public Property UnicodeEncoding As UnicodeEncoding

        Public Sub New(outputStream As Stream)
            target = outputStream
        End Sub

        Public Sub WriteString(value As String)
            buffer.Append(value)
        End Sub

        Public Function StoreAsync() As Task(Of UInteger)
            Dim bytes = New Text.UTF8Encoding(False).GetBytes(buffer.ToString)
            target.Write(bytes, 0, bytes.Length)
            ' This stub also flushes the target on StoreAsync; on Windows, flushing is the
            ' separate FlushAsync.
            target.Flush()
            buffer.Clear()
            Return Task.FromResult(CUInt(bytes.Length))
        End Function
    End Class

End Namespace
