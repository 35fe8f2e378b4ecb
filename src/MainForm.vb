' Holds the state and controls of the main editing window. This includes connection status text,
' history file names, USB device objects, time-scale lookup tables, drag-and-grab state for color
' objects, simulation and transfer counters, and the WithEvents controls. The constructor calls
' InitializeComponent only after Visual Basic has run every field initializer, so New-initialized
' fields such as the USB objects, dialogs and lists already exist when it runs. Dispose releases
' the components container and then the base Form, in that order.
Imports ColorControllerLite.WinUSB
Imports System.Threading
Imports System.Timers

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "定数の定義"
    ''' <summary>
    ''' The three status strings are instance fields rather than Const. Each MainForm instance gets
    ''' its own copy, and the values can be reassigned at run time.
    ''' </summary>
    Private SYSTEM_CONNECTION As String = "接続"
    Private SYSTEM_NOT_CONNECTION As String = "未接続"
    Private SYSTEM_VERSION_GET_FAILD As String = "未取得"

    ''' <summary>
    ''' These are bare file names with no directory. If they are passed to System.IO file APIs, they
    ''' resolve against the process current directory, not the executable folder.
    ''' </summary>
    Private fileHistoryFile As String = "fileHistory.dat"
    Private historyFile As String = "history.dat"

#End Region

#Region "デリゲートの定義"
    ''' <summary>
    ''' Bound to updateDelegateWork when the form instance is created, so the same delegate object
    ''' is reused for the form's lifetime rather than rebuilt per call.
    ''' </summary>
    Public deg_updateDelegate As New updateDelegate(AddressOf updateDelegateWork)
#End Region

#Region "データ定義"
    ''' <summary>
    ''' The transfer and bulk-read fields are plain public Integer and Boolean values with no
    ''' synchronization of their own. Each starts at zero or False until assigned.
    ''' </summary>
    Public transMode As Integer
    Public transStep As Integer
    Public communicateSubStep As Integer
    Public sendRest As Integer
    Public fCommunicateRecived As Boolean
    Public readBulkMode As Integer
    Public readBulkSubMode As Integer
    ''' <summary>
    ''' Declared without a size, so it stays Nothing until an array is assigned. Index it only after
    ''' that.
    ''' </summary>
    Public gbytRead_Buff() As Byte

    ''' <summary>
    ''' Standard Win32 show-command value for a normally displayed window. The SE_ERR constants
    ''' below are compared against ShellExecute results, and values of 32 or less from ShellExecute
    ''' mean failure.
    ''' </summary>
    Public Const SW_SHOWNORMAL = 1
    ''' <summary>
    ''' ShellExecute関数の戻り値:ファイルが見つかりません
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SE_ERR_FNF As Long = 2
    ''' <summary>
    ''' ShellExecute関数の戻り値:パスが見つかりません
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SE_ERR_PNF As Long = 3
    ''' <summary>
    ''' ShellExecute関数の戻り値:アクセスが拒否されました
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SE_ERR_ACCESSDENIED As Long = 5
    ''' <summary>
    ''' ShellExecute関数の戻り値:メモリ不足
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SE_ERR_OOM As Long = 8
    ''' <summary>
    ''' ShellExecute関数の戻り値:DLL が見つかりません
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SE_ERR_DLLNOTFOUND As Long = 32
    ''' <summary>
    ''' ShellExecute関数の戻り値:共有違反です
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SE_ERR_SHARE As Long = 26
    ''' <summary>
    ''' ShellExecute関数の戻り値:ファイル名の関連付けが完了していません
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SE_ERR_ASSOCINCOMPLETE As Long = 27
    ''' <summary>
    ''' ShellExecute関数の戻り値:DDE処理がタイムアウトしました
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SE_ERR_DDETIMEOUT As Long = 28
    ''' <summary>
    ''' ShellExecute関数の戻り値:DDE処理が失敗しました
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SE_ERR_DDEFAIL As Long = 29
    ''' <summary>
    ''' ShellExecute関数の戻り値:DDE処理が輻輳しています
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SE_ERR_DDEBUSY As Long = 30
    ''' <summary>
    ''' ShellExecute関数の戻り値:ファイル名の関連付けがありません
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SE_ERR_NOASSOC As Long = 31
    ''' <summary>
    ''' ShellExecute関数の戻り値:実行可能ファイルが壊れています
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ERROR_BAD_FORMAT As Long = 11
#End Region

#Region "API関数"
    ''' <summary>
    ''' Win32 user32 export that takes no arguments and returns the desktop window handle, here
    ''' typed as Integer.
    ''' </summary>
    Declare Function GetDesktopWindow Lib "USER32" () As Integer
#End Region

#Region "USBメンバー"
    ' Use a GUID to register for device notifications. (This GUID is for
    ' informational purposes. The demo doesn't look for it.)
    ' To change the GUID, replace all instances in this file and also update AssemblyInfo.vb.

    ' Handles to the device are used to request notifications.

    Dim deviceNotificationHandle As IntPtr

    ''' <summary>
    ''' Stays False until a device is found. It starts with no device assumed connected.
    ''' </summary>
    Dim myDeviceDetected As Boolean = False

    ''' <summary>
    ''' Created together with the form through a New initializer, so the instance exists before
    ''' InitializeComponent runs.
    ''' </summary>
    Dim myDeviceManagement As New DeviceManagement

    Dim myDevicePathName As String = ""

    ''' <summary>
    ''' Likewise created per form instance. The form and its one WinUsbDevice object share a
    ''' lifetime.
    ''' </summary>
    Dim myWinUsbDevice As New WinUsbDevice


#End Region

#Region "メンバー"

    ''' <summary>
    ''' A Friend-level MainForm reference that is separate from Me. It stays Nothing until assigned.
    ''' </summary>
    Friend frmMy As MainForm
    Dim firstStep As Integer
    Public statusLabel As ToolStripStatusLabel

    Public circleTime As Integer
    Public newObjectLength As Integer
    ''' <summary>
    ''' Twelve entries in descending order, the same count as the TimePatternButton_0 to
    ''' TimePatternButton_11 radio buttons declared below.
    ''' </summary>
    Public timePatternTable() As Integer = New Integer() {864000, 432000, _
                                                          216000, 108000, 36000, 18000, _
                                                          7200, 3600, 1800, 600, 120, 30}
    ''' <summary>
    ''' Nine entries whose values stay within 0 to 3, which is exactly the index range of the
    ''' four-element TimecodeUnits array.
    ''' </summary>
    Public timeCodeTypeTable() As Integer = New Integer() {0, 0, 1, 1, 1, 2, 2, 2, 3}
    ''' <summary>
    ''' Nine entries parallel to viewTimelineTable. Each entry here is exactly 30 times the entry at
    ''' the same index there, for example 27000 = 30 × 900 at index 4 and 3240000 = 30 × 108000 at
    ''' index 8.
    ''' </summary>
    Public dispPointTable() As Integer = New Integer() {30, 300, 900, 9000, 27000, 54000, 540000, 1620000, 3240000}
    ''' <summary>
    ''' Must stay the same length as dispPointTable and timeCodeTypeTable, because all three hold
    ''' nine entries that line up by index.
    ''' </summary>
    Public viewTimelineTable() As Integer = New Integer() {1, 10, 30, 300, 900, 1800, 18000, 54000, 108000}
    ''' <summary>
    ''' Four unit suffixes at indexes 0 to 3. An index outside that range would throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public TimecodeUnits() As String = New String() {"f", "s", "m", "h"}

    Public loadComp As Boolean
    Public versionWindow As VersionWindow
    Public paletteWindow As ColorPaletteWindow
    Public communicationWindow As CommunicationWindow

    ''' <summary>
    ''' The stream, binary writer and byte buffer all start as Nothing and carry no initializer. Any
    ''' code using them must assign them first.
    ''' </summary>
    Dim stream As System.IO.Stream
    Dim openBinaryFilePath As String
    Dim binaryWriter As System.IO.BinaryWriter
    Dim byteBuffer As ByteBuffer

    Public filePath As String

    Dim ft As System.Drawing.Font 'フォントオブジェクトを宣言

    Dim palette_icon As System.Drawing.Image
    Dim palette_bmp As Bitmap

    Dim graphAreaRect As Rectangle

    Dim beforGraphAreaRect As Rectangle

    '共通演算パラメータ
    Public timeline_start As Integer
    ''' <summary>
    ''' The timeline start, end and length values are kept as separate fields, so anything that
    ''' changes one must keep the other two consistent.
    ''' </summary>
    Public timeline_end As Integer
    Public timeline_len As Integer
    Public dispPointNum As Integer
    Public dispViewTimeNum As Integer
    Dim showTimelineNum As Integer
    Dim indexOfTimeLine As Integer
    ''' <summary>
    ''' A Double companion to indexOfTimeLine that can carry a fractional position the Integer field
    ''' cannot.
    ''' </summary>
    Dim indexOfTimeLineDouble As Double

    Dim beforMousePointAngle As Double
    Dim beforMousePoint As Point = New Point()
    Dim beforIndexOfTimeLine As Integer

    Dim grabColor As Color '保存した色
    Dim isGrabColor As Boolean '色を保存しているかのフラグ
    Dim grabColorPanel As Panel '色を保存している場合、どの色をコピーしたか

    ''' <summary>
    ''' The grab fields hold per-drag state. The three grabBackup values are copies that stay in
    ''' place while a drag is under way.
    ''' </summary>
    Dim grabObjectId As Integer
    Dim grabTime As Integer
    Dim grabTimeDouble As Double
    Dim grabCheck As Boolean
    Dim grabMoveNum As Double
    Dim grabBackUp_StartTime As Integer
    Dim grabBackup_Duration As Integer
    Dim grabBackup_EndTime As Integer
    Dim grabObjectDir As Integer
    Dim selectObjectId As Integer
    Dim grabTimeIndex As Integer

    Dim grabEndTime As Boolean
    Dim grabEndDir As Integer

    ''' <summary>
    ''' Left as Nothing by declaration, unlike colorLoopList, which is created empty with the form.
    ''' Each inner list of colorLoopList holds Integers.
    ''' </summary>
    Dim colorObjectList As List(Of Object)
    Dim colorLoopList As New List(Of List(Of Integer))

    Dim mouseDownPoint As PointF
    Dim mouseMovePoint As PointF

    ''' <summary>
    ''' Created empty with the form, so it can be added to without a Nothing check.
    ''' </summary>
    Dim grabObjectIdList As New List(Of Integer)

    Dim fTimerScrollRun As Boolean
    Dim timerScrollDir As Integer

    Dim closeContextMenu As Boolean

    Dim copyColorObjectList As List(Of Object)

    Public fDragging As Boolean

    Public rangeStart As Integer
    Public rangeEnd As Integer

    ''' <summary>
    ''' Unlike grabObjectPercentageList below, this list has no initializer and is Nothing until
    ''' assigned.
    ''' </summary>
    Dim rangeObjectList As List(Of Integer)

    Dim grabObjectsLength As Integer
    Dim grabObjectPercentageList As New List(Of Double)
    Dim copyDuration As Integer

    Dim alwaysSimulate As Boolean
    Dim isSimulate As Boolean

    ''' <summary>
    ''' Visual Basic array bounds are upper indexes, so this array holds TRANS_ONESTEP_MAX ×
    ''' TRANS_STEPDATA_SIZE + 1 bytes. For example, bounds of 4 and 8 would give 33 bytes.
    ''' </summary>
    Public sendData(Def.TRANS_ONESTEP_MAX * Def.TRANS_STEPDATA_SIZE) As Byte
    ''' <summary>
    ''' No initializer, so readData is Nothing until a received buffer is assigned.
    ''' </summary>
    Public readData() As Byte
    Public simulateTotalCounter As Integer
    Public simulateCounter As Integer
    Public simulateDrawAdjust As Integer
    Public simulateCurrentColor As Color
    Public simulateCurrentColorIndex As Integer
    Public simulateCurrentColorBitmap As Bitmap

    ''' <summary>
    ''' The three Public view lists start as Nothing. The three Private lists below are created
    ''' empty with the form.
    ''' </summary>
    Public viewObjectRectList As List(Of Rectangle)
    Public viewObjectIndexList As List(Of Integer)
    Public viewObjectPieParamList As List(Of PieParam)
    Private viewObjectStartList As New List(Of Integer)
    Private viewObjectEndList As New List(Of Integer)
    Private viewObjectTypeList As New List(Of Integer)

    Dim drawLoopFadeColor As Color


    Public ms_width As Double
    Public time_punc As Integer
    Public num_punc As Integer

    ''' <summary>
    ''' Qualified as Threading.Timer because System.Threading and System.Timers are both imported,
    ''' so a bare Timer would be ambiguous. Its callback runs on a thread-pool thread, not the UI
    ''' thread.
    ''' </summary>
    Public simulationTimer As Threading.Timer

    Public simulate_A_point As Integer
    Public simulate_B_point As Integer

    Public fInputpropertyCtrl As Boolean
    Public fSort As Boolean

    Public firstFadeColor As Color
    Public colorOffset As Color

    Public numericTextBoxBuffer As String

    Dim fadeType As Integer
    Dim fadeToolTip As ToolTip
    Dim fForcingMouseUp As Boolean

    Dim simulateMagnification As Double

    Public fileHistory As New List(Of String)

    ''' <summary>
    ''' Both dialogs are built once with the form and reused. They are never created per use in this
    ''' class.
    ''' </summary>
    Dim okCancelDialog As New OkCancelDialog
    Dim okDialog As New OkDialog

    Private preSelectObjectId As Integer

    Public windowWidthMag As Double
    Public windowHeightMag As Double

    ''' <summary>
    ''' A plain Object with no state, so only its identity matters. Such a value can serve as a
    ''' SyncLock target shared between the timer thread and the UI thread.
    ''' </summary>
    Public syncObj As New Object
    Public fSimulateCurrentObject As Boolean
    Public fSimulatePatternStart As Boolean
    Public simulateLoopIndex As Integer
    Dim simulateLoopBaseLastObject As Object
    Dim simulateTotalLength As Integer

    Public simulateCurrentColorType As Integer
    Public simulateDummyObjFirstRun As Boolean
    Public simulateLastColor As Color

    Public farmVersion As String

    Public fShowVersionWindow As Boolean

#End Region

    ''' <summary>
    ''' By the time this body runs, all field initializers above have executed, including the USB
    ''' objects, dialogs and lists.
    ''' </summary>
    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees that the base Form dispose runs even if disposing the components
        ' container throws.
        Try
            ' Components are disposed only on an explicit Dispose call and only when a container
            ' exists. On the finalizer path, disposing is False, and other managed objects must
            ' not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' MyBase.Dispose receives the same disposing flag, so the base Form follows the same
            ' managed or unmanaged path.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Private WithEvents ToolStripMenuItem_Help As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem_Help_VersionInformation As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Declared as a MenuStrip even though its name matches the ToolStripMenuItem type.
    ''' </summary>
    Private WithEvents ToolStripMenuItem As System.Windows.Forms.MenuStrip
    Private WithEvents graphAreaPanelContextMenuStrip_Paste As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents graphAreaPanelContextMenuStrip_ReversePaste As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A Windows Forms timer, so its Tick events are raised on the UI thread. This differs from
    ''' simulationTimer, which runs on a thread-pool thread.
    ''' </summary>
    Private WithEvents tmrUsbCheckTime As System.Windows.Forms.Timer
    Private WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Private WithEvents ToolStripMenuItem_Setting As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem_Setting_AlwaysSimulate As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem_File As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem_File_New As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem_File_Load As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem_File_Save As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem_Communication As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem_Communication_SendData As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem_File_NewSave As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem_File_Exit As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents SimulationControlPanel As ColorControllerLite.SimulationControlPanel
    Private WithEvents graphAreaPanelContextMenuStrip_Delete As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents graphAreaPanelContextMenuStrip_Copy As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents ToolStripMenuItem_Communication_RecvData As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' BackgroundWorker runs DoWork on a thread-pool thread. Its progress and completion events are
    ''' raised on the thread that started it when that thread is the UI thread.
    ''' </summary>
    Private WithEvents backgroundWorker As System.ComponentModel.BackgroundWorker
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents simulateGreenLabel As System.Windows.Forms.Label
    Private WithEvents simulateBlueLabel As System.Windows.Forms.Label
    Private WithEvents simulateRedLabel As System.Windows.Forms.Label
    Private WithEvents simulateResetButton As System.Windows.Forms.Button
    Private WithEvents SimpleColorObjectPropertyControl As ColorControllerLite.SimpleColorEffectPropertyControl
    Private WithEvents activeTimelineLabel As System.Windows.Forms.Label
    Private WithEvents colorOffsetGLabel As System.Windows.Forms.Label
    Private WithEvents colorOffsetBLabel As System.Windows.Forms.Label
    Private WithEvents colorOffsetRLabel As System.Windows.Forms.Label
    Private WithEvents colorOffsetNameLabel As System.Windows.Forms.Label
    Private WithEvents ColorOffsetBlueNumericUpDown As System.Windows.Forms.NumericUpDown
    Private WithEvents ColorOffsetGreenNumericUpDown As System.Windows.Forms.NumericUpDown
    Private WithEvents ColorOffsetRedNumericUpDown As System.Windows.Forms.NumericUpDown
    Private WithEvents colorOffsetPanel As ColorControllerLite.customPanel
    Private WithEvents graphAreaBasePanel As ColorControllerLite.customPanel
    Private WithEvents graphAreaPanel As ColorControllerLite.customPanel
    Private WithEvents ToolStripMenuItem_Setting_GraphShape As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem_Setting_GraphShape_Ellipse As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem_Setting_GraphShape_TrueCircle As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents graphAreaToolTip As System.Windows.Forms.ToolTip
    Private WithEvents RangeLabel As System.Windows.Forms.Label
    Private WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents Panel2 As System.Windows.Forms.Panel
    Private WithEvents Panel3 As System.Windows.Forms.Panel
    Private WithEvents Panel4 As System.Windows.Forms.Panel
    Private WithEvents Panel5 As System.Windows.Forms.Panel
    Private WithEvents graphScrollBar As System.Windows.Forms.VScrollBar
    Private WithEvents Panel6 As System.Windows.Forms.Panel
    Private WithEvents TimeMoveRightButton As System.Windows.Forms.Button
    Private WithEvents TimeMoveLeftButton As System.Windows.Forms.Button
    Private WithEvents ToolStripMenuItem_File_History As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' These twelve radio buttons are declared out of numeric order. Their count matches the twelve
    ''' entries of timePatternTable.
    ''' </summary>
    Private WithEvents TimePatternButton_11 As System.Windows.Forms.RadioButton
    Private WithEvents TimePatternButton_3 As System.Windows.Forms.RadioButton
    Private WithEvents TimePatternButton_8 As System.Windows.Forms.RadioButton
    Private WithEvents TimePatternButton_10 As System.Windows.Forms.RadioButton
    Private WithEvents TimePatternButton_9 As System.Windows.Forms.RadioButton
    Private WithEvents TimePatternButton_7 As System.Windows.Forms.RadioButton
    Private WithEvents TimePatternButton_6 As System.Windows.Forms.RadioButton
    Private WithEvents TimePatternButton_5 As System.Windows.Forms.RadioButton
    Private WithEvents TimePatternButton_4 As System.Windows.Forms.RadioButton
    Private WithEvents TimePatternButton_2 As System.Windows.Forms.RadioButton
    Private WithEvents TimePatternButton_1 As System.Windows.Forms.RadioButton
    Private WithEvents TimePatternButton_0 As System.Windows.Forms.RadioButton
    Private WithEvents ToolStripMenuItem_Setting_SetParam As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents graphAreaPanelContextMenuStrip_ObjectLoop As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents graphAreaPanelContextMenuStrip_LoopRelease As System.Windows.Forms.ToolStripMenuItem

End Class
