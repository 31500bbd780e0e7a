'A read-only, seekable Stream over the OLE IStream in iStream; closing it leaves iStream set.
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
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanWrite() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Length() As Long
        Get
            Dim stat(0) As Microsoft.VisualStudio.OLE.Interop.STATSTG
            iStream.Stat(stat, 1)
            Return stat(0).cbSize.QuadPart
        End Get
    End Property

    Public Overrides Property Position() As Long
        Get
            Return Seek(0, System.IO.SeekOrigin.Current)
        End Get
        Set(ByVal value As Long)
            Seek(value, System.IO.SeekOrigin.Begin)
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
        Dim move As Microsoft.VisualStudio.OLE.Interop.LARGE_INTEGER
        Dim newPosition(0) As Microsoft.VisualStudio.OLE.Interop.ULARGE_INTEGER
        move.QuadPart = offset
        iStream.Seek(move, origin, newPosition)
        Return newPosition(0).QuadPart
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
