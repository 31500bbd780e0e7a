'A read-only Stream over the OLE IStream in iStream, read from where iStream stands; closing it
'leaves iStream set. It does not seek: Mono's Image.FromStream rewinds a seekable stream to its
'start, where the colour picture's header lies, but reads a forward-only one from where it is.
Public Class IStreamStream
    Inherits System.IO.Stream

    Public iStream As Microsoft.VisualStudio.OLE.Interop.IStream

    Public Overrides ReadOnly Property CanRead() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanSeek() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanWrite() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Length() As Long
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    Public Overrides Property Position() As Long
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Long)
            Throw New NotSupportedException()
        End Set
    End Property

    Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
        Dim data(count - 1) As Byte
        Dim bytesRead As UInteger
        iStream.Read(data, count, bytesRead)
        Array.Copy(data, 0, buffer, offset, bytesRead)
        Return bytesRead
    End Function

    Public Overrides Function Seek(ByVal offset As Long, ByVal origin As System.IO.SeekOrigin) As Long
        Throw New NotSupportedException()
    End Function

    Public Overrides Sub Flush()
    End Sub

    Public Overrides Sub SetLength(ByVal value As Long)
        Throw New NotSupportedException()
    End Sub

    Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
        Throw New NotSupportedException()
    End Sub
End Class
