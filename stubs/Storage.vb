' Stand-in for Windows.Storage and Windows.Storage.Streams (Windows Runtime): real files under the
' app's output folder (ms-appx:///) and the user's Pictures folder.
Namespace Windows.Storage
    Public Enum CreationCollisionOption
        ReplaceExisting
        OpenIfExists
    End Enum

    Public Enum FileAccessMode
        Read
        ReadWrite
    End Enum

    Public Class KnownFolders
        Public Shared ReadOnly Property PicturesLibrary As StorageFolder
            Get
                Return New StorageFolder With {.Folder = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures, Environment.SpecialFolderOption.Create)}
            End Get
        End Property
    End Class

    Public Class StorageFolder
        Friend Folder As String

        ''' <summary>
        ''' The options argument is ignored, so an existing folder keeps its contents, whereas the
        ''' Windows Runtime replaces the folder under ReplaceExisting.
        ''' </summary>
        Public Function CreateFolderAsync(name As String, options As CreationCollisionOption) As Task(Of StorageFolder)
            Return Task.FromResult(New StorageFolder With {.Folder = Directory.CreateDirectory(Path.Combine(Folder, name)).FullName})
        End Function

        Public Function CreateFileAsync(name As String, options As CreationCollisionOption) As Task(Of StorageFile)
            Dim target = Path.Combine(Folder, name)
            If options = CreationCollisionOption.ReplaceExisting OrElse Not File.Exists(target) Then File.WriteAllBytes(target, {})
            Return Task.FromResult(New StorageFile With {.Location = target})
        End Function
    End Class

    Public Class StorageFile
        Friend Location As String

        ''' <summary>
        ''' Nothing checks that the file exists, so a missing file fails only when opened, whereas
        ''' the Windows Runtime method fails at this call.
        ''' </summary>
        Public Shared Function GetFileFromApplicationUriAsync(uri As Uri) As Task(Of StorageFile)
            Return Task.FromResult(New StorageFile With {.Location = Path.Combine(AppContext.BaseDirectory, uri.AbsolutePath.TrimStart("/"c))})
        End Function

        Public Function OpenStreamForReadAsync() As Task(Of Stream)
            Return Task.FromResult(Of Stream)(File.OpenRead(Location))
        End Function

        Public Function OpenAsync(mode As FileAccessMode) As Task(Of Streams.IRandomAccessStream)
            Return Task.FromResult(Of Streams.IRandomAccessStream)(New Streams.RandomAccessStream(
                New FileStream(Location, FileMode.Open, If(mode = FileAccessMode.Read, FileAccess.Read, FileAccess.ReadWrite))))
        End Function
    End Class
End Namespace

Namespace Windows.Storage.Streams
    Public Interface IRandomAccessStream
        Inherits IDisposable
        ReadOnly Property Size As ULong
        Function AsStreamForRead() As Stream
    End Interface

    Public Class RandomAccessStream
        Implements IRandomAccessStream
        Friend ReadOnly Inner As Stream

        Friend Sub New(inner As Stream)
            Me.Inner = inner
        End Sub

        Public ReadOnly Property Size As ULong Implements IRandomAccessStream.Size
            Get
                Return CULng(Inner.Length)
            End Get
        End Property

        Public Function AsStreamForRead() As Stream Implements IRandomAccessStream.AsStreamForRead
            Return Inner
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Enum UnicodeEncoding
        Utf8
    End Enum

    Public Class DataWriter
        Private ReadOnly stream As RandomAccessStream
        Private buffer As String = ""
        Public Property UnicodeEncoding As UnicodeEncoding

        Public Sub New(stream As IRandomAccessStream)
            Me.stream = stream
        End Sub

        Public Sub WriteString(value As String)
            buffer &= value
        End Sub

        Public Function StoreAsync() As Task
            Dim bytes = Text.Encoding.UTF8.GetBytes(buffer)
            stream.Inner.Write(bytes, 0, bytes.Length)
            buffer = ""
            Return Task.CompletedTask
        End Function
    End Class
End Namespace
