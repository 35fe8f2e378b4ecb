''' <summary>
''' Converts time codes between text and an integer count of tenths of a second, plus small angle,
''' path and substring-count helpers. analyzeStringToTimeCode normalises typed input into 'H:m:s.f'
''' text, timeCodeStringToInteger turns that text into tenths, and timeCodeIntegerToString turns
''' tenths back into text under a format from Def. getUnitsTimeCodeString splits that text into
''' padded display pieces.
''' </summary>
Public Class Common
    ''' <summary>
    ''' The piece count after splitting on ':' and '.' picks the layout: one piece is whole seconds
    ''' ('75' gives '0:1:15.0'), two are hours and minutes, three are H:m:s and four are H:m:s.f. An
    ''' empty piece, or more than four pieces, returns ''.
    ''' </summary>
    Public Shared Function analyzeStringToTimeCode(str As String) As String
        Dim strArray() As String
        Dim strSetting As String = ""
        Dim list As List(Of String)
        strArray = str.Split(":"c)
        list = New List(Of String)
        ' 小数点がある場合さらに分割する
        For i As Integer = 0 To strArray.Count - 1
            If strArray(i).IndexOf("."c) = -1 Then
                list.Add(strArray(i))
            Else
                Dim temp() As String = strArray(i).Split("."c)
                For j As Integer = 0 To temp.Length - 1
                    list.Add(temp(j))
                Next
            End If
        Next
        ' 空の項目がある場合は無効
        For i As Integer = 0 To list.Count - 1
            If list(i).Length = 0 Then
                Return ""
            End If
        Next
        Select Case list.Count
            Case 1
                strSetting = timeCodeIntegerToString(CInt(CDbl(str) * 10), Def.DEFAULT_TIMEFORMAT)
            Case 2
                ' Adding a Long to a String piece adds numerically, so the carry lands in the
                ' higher field: '1:75' gives '2:15:0.0'.
                list(0) += CLng(list(1)) \ 60
                list(1) = CStr(CDbl(list(1)) Mod 60)
                strSetting = list(0) + ":" + list(1) + ":0.0"
            Case 3
                list(1) += CLng(list(2)) \ 60
                list(2) = CStr(CDbl(list(2)) Mod 60)
                list(0) += CLng(list(1)) \ 60
                list(1) = CStr(CDbl(list(1)) Mod 60)
                strSetting = list(0) + ":" + list(1) + ":" + list(2) + ".0"
            Case 4
                ' Carries run from tenths upward so each one is included before the next:
                ' '0:0:9.15' gives '0:0:10.5'.
                list(2) += CLng(list(3)) \ 10
                list(3) = CStr(CDbl(list(3)) Mod 10)
                list(1) += CLng(list(2)) \ 60
                list(2) = CStr(CDbl(list(2)) Mod 60)
                list(0) += CLng(list(1)) \ 60
                list(1) = CStr(CDbl(list(1)) Mod 60)
                strSetting = list(0) + ":" + list(1) + ":" + list(2) + "." + list(3)
            Case Else
                strSetting = ""
        End Select
        Return strSetting
    End Function

    ''' <summary>
    ''' Needs four pieces (hours, minutes, seconds and tenths) or the indexing throws; '1:2:3.4'
    ''' gives 1*36000 + 2*600 + 3*10 + 4 = 37234.
    ''' </summary>
    Public Shared Function timeCodeStringToInteger(str As String) As Integer
        Dim strArray() As String
        Dim list As New List(Of String)
        ' 秒数を整数にする
        strArray = str.Split(":"c)
        ' 小数点がある場合さらに分割する
        For i = 0 To strArray.Length - 1
            If strArray(i).IndexOf("."c) = -1 Then
                ' 小数点を含まない場合は、そのままAdd
                list.Add(strArray(i))
            Else
                ' 小数点を含む場合は、さらに分割して登録
                Dim temp() As String = strArray(i).Split("."c)
                For j = 0 To temp.Length - 1
                    list.Add(temp(j))
                Next
            End If
        Next
        Return Integer.Parse(list(0)) * 60 * 60 * 10 + Integer.Parse(list(1)) * 60 * 10 + Integer.Parse(list(2)) * 10 + Integer.Parse(list(3))
    End Function
    ''' <summary>
    ''' The last digit is tenths and the rest is seconds added to a DateTime, whose Hour, Minute and
    ''' Second split it; fields are unpadded, so 37234 gives '1:2:3.4'.
    ''' </summary>
    Public Shared Function timeCodeIntegerToString(timeNum As Integer, Optional ByVal format As String = Def.DEFAULT_TIMEFORMAT) As String
        ' コマンドパラメータのフレーム数をタイムコードに変換する
        ' 10進表記に変換
        If timeNum < 0 Then
            Return ""
        End If

        ' 10 で割ったあまりがフレーム数になる
        Dim flamCount As Integer = timeNum Mod 10
        timeNum \= 10
        Dim deftime As New DateTime(1, 1, 1)    ' 適当
        Dim settime As DateTime = deftime.AddSeconds(timeNum)

        Dim flamSw As Boolean = False

        Dim format2 As String = format

        If format2.IndexOf("f"c) >= 0 Then
            format2 = format.Substring(0, format2.Length - 2)
            flamSw = True
        End If

        ' Reaching one day (864000 tenths) moves past day 1 and returns '24:0:0.0' whatever the
        ' format.
        If settime.Day - 1 >= 1 Then
            Return "24:0:0.0"
        End If
        ' Matched exactly, this format drops ':x' and shows tenths only when non-zero, so 750
        ' gives '0:1:15'.
        If format = "H:m:s:x" Then
            format2 = format.Substring(0, format.Length - 2)
            flamSw = (flamCount <> 0)
        End If

        Dim setString As String = ""
        If format2.IndexOf("H"c) >= 0 Then
            setString = settime.Hour.ToString
        End If
        If format2.IndexOf("m"c) >= 0 Then
            If Not setString.Equals("") Then
                setString = setString + ":"
            End If
            setString = setString + settime.Minute.ToString           ' 返却データへ追加
        End If

        If format2.IndexOf("s"c) >= 0 Then
            If Not setString.Equals("") Then
                setString = setString + ":"
            End If
            setString = setString + settime.Second.ToString
        End If
        If flamSw Then
            If Not setString.Equals("") Then
                setString = setString + "."
            End If
            setString = setString + CStr(flamCount)     ' 返却データへ追加
        End If
        Return setString
    End Function

    Public Shared Function getAppExePath() As String
        Return My.Application.Info.DirectoryPath.ToString
    End Function
    ''' <summary>
    ''' Searching resumes after each match, so matches never overlap; 'a,b,c' with ',' gives 2.
    ''' </summary>
    Public Shared Function inStrNum(str As String, word As String) As Integer
        Dim cnt As Integer = 0      ' カウンタ
        Dim ptr As Integer = str.IndexOf(word)
        While 0 <= ptr
            Dim nextPtr As Integer = ptr + word.Length
            If nextPtr >= str.Length Then
                Exit While
            End If
            ptr = str.IndexOf(word, nextPtr)
            cnt += 1
        End While
        Return cnt
    End Function
    ''' <summary>
    ''' With cutFlag, a positive time under one hour drops the hour field, and under 600 tenths the
    ''' minute field too. All pieces but the last get two digits and a full-width colon: 750 gives
    ''' '01：', '15：', '0'.
    ''' </summary>
    Public Shared Function getUnitsTimeCodeString(ByVal time As Integer, cutFlag As Boolean) As String()
        Dim timeFormat As String = Def.DEFAULT_TIMEFORMAT
        If time > 0 And cutFlag AndAlso time < Def.ONE_HOUR Then
            If time >= Def.ONE_HOUR \ 60 Then
                timeFormat = "m:s:f"
            Else
                timeFormat = "s:f"
            End If
        End If
        Dim timestr As String = Common.timeCodeIntegerToString(time, timeFormat)
        ' 分割して先頭にコロンを挿入
        timestr = timestr.Replace("."c, ":"c)
        Dim pieces() As String = timestr.Split(":"c)
        For i As Integer = pieces.Count - 1 To 0 Step -1
            If i <> pieces.Count - 1 Then
                pieces(i) = pieces(i).PadLeft(2, "0"c) + "："
            End If
        Next

        If Array.IndexOf(pieces, "00f") <> -1 Then
            ReDim Preserve pieces(pieces.Count - 1 - 1)
        End If
        Return pieces
    End Function
    Public Shared Function getAngleOfDrawing(ByVal angle As Double) As Single
        Return ConvAngle(angle, Def.CONV_ANGLE)
    End Function
    ''' <summary>
    ''' Only one 360 correction applies, so exactly 360 stays 360; angle 100 with 270 gives 370,
    ''' returned as 10.
    ''' </summary>
    Public Shared Function ConvAngle(angle As Double, convNum As Double)
        Dim retAngle As Double
        retAngle = angle + convNum
        If retAngle < 0 Then        ' マイナスならば360を足す
            retAngle += 360
        ElseIf retAngle > 360 Then  ' 360を超えている場合、360を引く
            retAngle -= 360
        End If
        Return retAngle
    End Function
End Class
