''' <summary>
''' Keeps a fixed-size byte array and a fill count: add appends at the count, setValue and getValue
''' reach only indexes below it, and toArray copies out the filled prefix; the array never grows.
''' </summary>
Public Class ByteBuffer
    Private _buffer As Byte()
    Private _count As Integer


    Public Property Buffer() As Byte()
        Get
            Return _buffer
        End Get
        Set(value As Byte())
            _buffer = value
            _count = value.Length
        End Set
    End Property

    Public Property Count() As Integer
        Get
            Return _count
        End Get
        Set(value As Integer)
            _count = value
        End Set
    End Property

    Public Sub New(Optional size As Integer = 0)
        clear(size)
    End Sub


    Public Sub clear(Optional size As Integer = 0)
        ' The size is an upper bound, so size 3 allocates 4 bytes.
        Dim _bytes(size) As Byte
        Buffer = _bytes
        ' Must follow the Buffer assignment, which sets Count to the array length.
        Count = 0
    End Sub

    Public Sub add(b As Byte)
        _buffer(Count) = b
        Count += 1
    End Sub

    Public Sub setValue(b As Byte, index As Integer)
        Try
            If index >= Count Then
                Throw New ApplicationException("指定インデクスがサイズを超えています。")
            End If
            Buffer(index) = b
        Catch ex As Exception
            ' The caller learns that the write was not made.
            Throw
        End Try
    End Sub

    Public Function getValue(index As Integer) As Integer
        Try
            ' Any failed read, negative index included, returns 0 through the empty Catch.
            If index >= Count Then
                Throw New ApplicationException("指定インデクスがサイズを超えています。")
            End If
            Return Buffer(index)
        Catch ex As Exception
        End Try
        Return 0
    End Function

    Public Function toArray() As Byte()
        Return Buffer.Take(Count).ToArray()
    End Function

End Class
