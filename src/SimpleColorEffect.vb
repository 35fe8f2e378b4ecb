''' <summary>
''' PieParam stores a start and end angle and the span between them, while SimpleColorObject is a
''' timed colour cue that takes its start, end and duration from ColorObjectBase and adds a base
''' colour, a white level and fade settings. readByte and toByte share one 16-byte layout: start,
''' end and fade-in time as 32-bit integers in BitConverter's machine byte order, then R, G, B and
''' the white byte. Duration is not stored in it; the constructors and readByte derive it as end
''' minus start. Fade-out time, fade-out colour and fade-in colour live only in memory and in the
''' copy constructor.
''' </summary>
Public Class PieParam
    Public StartAngle As Single									' 0～360まで 単位[°]
    Public EndAngle As Single									' 0～360まで 単位[°]
    Public AngleSize As Single
    Public Sub New(ByVal _startAngle As Single, ByVal _endAngle As Single)
        Me.StartAngle = _startAngle
        Me.EndAngle = _endAngle
        ' Computed once here as a signed span, so 30 to 120 gives 90 and 300 to 60 gives -240;
        ' later changes to either angle do not update it.
        Me.AngleSize = EndAngle - StartAngle
    End Sub
End Class

Public Class SimpleColorObject
    Inherits ColorObjectBase
    Private base_color As Color
    Private base_white As Byte
    Private fade_in_color As Color
    Private fade_in_time As Integer
    Private FadeInTimeNum As Integer
    Private fade_out_color As Color
    Private fade_out_time As Integer

    Public Property BaseColor As Color
        Get
            Return base_color
        End Get
        Set(ByVal value As Color)
            base_color = value
        End Set
    End Property
    Public Property BaseWhite As Byte
        Get
            Return base_white
        End Get
        Set(ByVal value As Byte)
            base_white = value
        End Set
    End Property
    Public Property FadeInColor As Color
        Get
            Return fade_in_color
        End Get
        Set(ByVal value As Color)
            fade_in_color = value
        End Set
    End Property
    Public Property FadeInTime As Integer
        Get
            Return fade_in_time
        End Get
        Set(ByVal value As Integer)
            fade_in_time = value
        End Set
    End Property
    Public Property FadeOutColor As Color
        Get
            Return fade_out_color
        End Get
        Set(ByVal value As Color)
            fade_out_color = value
        End Set
    End Property
    Public Property FadeOutTime As Integer
        Get
            Return fade_out_time
        End Get
        Set(ByVal value As Integer)
            fade_out_time = value
        End Set
    End Property

    ''' <summary>
    ''' Only the colours and the white level get defaults here; the time fields keep whatever
    ''' ColorObjectBase gives them.
    ''' </summary>
    Sub New()
        Me.BaseColor = Color.Black
        Me.BaseWhite = 0
        Me.FadeInColor = Color.Black
        Me.FadeOutColor = Color.Black
    End Sub
    ''' <summary>
    ''' Duration is derived from the two ends, so start 100 and end 250 give 150.
    ''' </summary>
    Sub New(ByVal _start As Integer, ByVal _end As Integer)
        Me.New()
        Me.StartTime = _start
        Me.EndTime = _end
        Me.Duration = Me.EndTime - Me.StartTime
    End Sub
    ''' <summary>
    ''' Copies the times, fade settings, colours and white level, including the fade-out values and
    ''' fade-in colour that the byte record leaves out.
    ''' </summary>
    Sub New(ByVal obj As SimpleColorObject)
        Me.New()
        Me.StartTime = obj.StartTime
        Me.EndTime = obj.EndTime
        Me.Duration = obj.Duration
        Me.FadeInTime = obj.FadeInTime
        Me.FadeOutTime = obj.FadeOutTime
        Me.FadeInColor = obj.FadeInColor
        Me.FadeOutColor = obj.FadeOutColor
        Me.BaseColor = obj.BaseColor
        Me.BaseWhite = obj.BaseWhite
    End Sub

    ''' <summary>
    ''' Reads 16 bytes starting at cntIndex and returns the index just past them, so calls can be
    ''' chained over one buffer; from 0 it returns 16. A buffer shorter than that raises
    ''' IndexOutOfRangeException partway through, after some fields are already set.
    ''' </summary>
    Public Overrides Function readByte(ByVal buffer() As Byte, ByVal cntIndex As Integer) As Integer
        Dim i As Integer
        Dim cnt As Integer = cntIndex

        ' 現在タイムコードを設定
        ' スタート
        Dim data(3) As Byte
        For i = 0 To data.Length - 1
            data(i) = buffer(cnt)
            cnt += 1
        Next
        Me.StartTime = BitConverter.ToInt32(data, 0)
        ' エンド
        For i = 0 To data.Length - 1
            data(i) = buffer(cnt)
            cnt += 1
        Next
        Me.EndTime = BitConverter.ToInt32(data, 0)
        ' デュレーション
        Me.Duration = Me.EndTime - Me.StartTime
        ' フェードイン時間
        For i = 0 To data.Length - 1
            data(i) = buffer(cnt)
            cnt += 1
        Next
        Me.FadeInTime = BitConverter.ToInt32(data, 0)

        ' 塗り色
        Me.BaseColor = Color.FromArgb(buffer(cnt), buffer(cnt + 1), buffer(cnt + 2))
        ' Color.FromArgb with three channels sets alpha to 255, so alpha is not part of the
        ' record.
        cnt += 3
        ' 白
        Me.BaseWhite = buffer(cnt)
        cnt += 1
        Return cnt
    End Function

    ''' <summary>
    ''' Writes the exact order readByte expects: 12 bytes of times, then R, G, B and white, 16 bytes
    ''' in all.
    ''' </summary>
    Public Overrides Function toByte() As Byte()
        Dim i As Integer
        Dim bData As New List(Of Byte)

        Dim bytes As Byte() = BitConverter.GetBytes(Me.StartTime)
        For i = 0 To bytes.Count - 1
            bData.Add(bytes(i))
        Next
        bytes = BitConverter.GetBytes(Me.EndTime)
        For i = 0 To bytes.Count - 1
            bData.Add(bytes(i))
        Next
        bytes = BitConverter.GetBytes(Me.FadeInTime)
        For i = 0 To bytes.Count - 1
            bData.Add(bytes(i))
        Next
        bData.Add(Me.BaseColor.R)
        bData.Add(Me.BaseColor.G)
        bData.Add(Me.BaseColor.B)
        bData.Add(Me.BaseWhite)
        Return bData.ToArray
    End Function
End Class
