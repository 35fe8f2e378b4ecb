''' <summary>
''' Carries a type code plus start, end and duration times; subclasses override toByte and readByte,
''' whose defaults return Nothing and 0.
''' </summary>
Public Class ColorObjectBase

    Public Property ObjectType As Integer
    Public Property StartTime As Integer
    Public Property EndTime As Integer
    Public Property Duration() As Integer

    Public Overridable Function toByte() As Byte()
        Return Nothing
    End Function

    Public Overridable Function readByte(buffer() As Byte, indexCnt As Integer) As Integer
        Return 0
    End Function
End Class
