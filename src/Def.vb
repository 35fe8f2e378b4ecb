''' <summary>
''' Holds the enums and constants shared across the program. Time values count tenths of a second,
''' so ONE_HOUR is 36000, and the time format strings here are read letter by letter by
''' Common.timeCodeIntegerToString.
''' </summary>
Public Class Def
    Public Enum TIMECODE_TYPE
        FRAME
        SEC
        MIN
        HOUR
    End Enum
    Public Enum OBJECT_TYPE
        BLANK
        SIMPLE
    End Enum
    Public Enum PROPERTY_INPUT_MODE
        TIME_CODE
        INT_NUM
        STRING_DAT
    End Enum
    Public Enum DIR
        RIGHT
        LEFT
    End Enum

    Public Enum OBJECT_END_DIR
        START
        END_
    End Enum
    Public Enum PLAYBUTTON_STATE
        PLAY
        STOP_
    End Enum
    Public Enum CHANGE_TIME_PATTERN_OPTION
        NOW_TIME
        OBJ_START
        OBJ_END
    End Enum

    Public Enum READ_BULK_SUBMODE
        STEP_DATA
        COLOR_OFFSET
    End Enum

    Public Enum READ_BULK_MODE
        STEP_DATA
        GET_VERSION
        GET_PARAMETER
    End Enum

    Public Enum TRANS_MODE
        RECV
        SEND
    End Enum

    Public Enum VIEW_OBJECT_TYPE
        BASE
        DUMMY
    End Enum

    Public Const APP_VERSION As String = "2.0.7"
    Public Const PRJ_DATA_HEADER As String = "PRJ"
    Public Const PRJ_DATA_HEADER_SECOND As String = "PR2"
    Public Const PROJECT_VERSION As String = "100"
    Public Const VERSION_LOOP As Integer = 100
    Public Const COLOR_OBJECT_BMP_MAGN As Integer = 10

    Public Const NONE As Integer = -1

    Public Const LOOP_FARM_VER As Integer = 103

    ''' <summary>
    ''' 'H', 'm' and 's' each select a field, and a trailing ':f' appends the tenths digit after
    ''' '.'.
    ''' </summary>
    Public Const DEFAULT_TIMEFORMAT As String = "H:m:s:f"
    ''' <summary>
    ''' Recognised only by exact match; it shows the tenths digit only when it is non-zero.
    ''' </summary>
    Public Const MS_ZERO_NOVISIBLE As String = "H:m:s:x"
    Public Const TIMECODE_PUNC As Integer = 5

    Public Const SHOW_TIMELINE_MAX As Integer = 30
    Public Const FRAME_MAX As Integer = 10

    Public Const VIEW_TRACK_MAX As Integer = 10
    Public Const VIEW_ONETIME_INTERVAL_MAX As Integer = 100
    Public Const TIMELINE_GRAB_SIZE As Integer = 15

    Public Const GRAPH_HTRACKBAR_DEFAULT As Integer = 13

    Public Const BYTEBUFFER_DEFAULT As Integer = 100

    Public Const TRANS_ONESTEP_MAX As Integer = 400
    Public Const TRANS_STEPDATA_SIZE As Integer = 16
    Public Const TRANS_SIMULATE_SIZE As Integer = 10
    Public Const OBJECT_MAX As Integer = 400

    ''' <summary>
    ''' Added to every angle by Common.getAngleOfDrawing before wrapping into 0 to 360.
    ''' </summary>
    Public Const CONV_ANGLE As Integer = 270
    ''' <summary>
    ''' One hour in tenths of a second, 60*60*10; dividing by 60 gives 600, one minute.
    ''' </summary>
    Public Const ONE_HOUR As Integer = 36000

    ' ver.100 -> ver.101 追加項目
    Public Const LOOP_NONE As Integer = &H0FFF
    Public Const LOOP_MAX As Integer = &HF
    Public Const LOOP_DAT_SIZE As Integer = 60

End Class
