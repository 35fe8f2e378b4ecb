Imports System.Runtime.InteropServices

''' <summary>
''' Wraps the SetupAPI and user32 calls used to find the controller by interface GUID and to follow
''' its arrival and removal through WM_DEVICECHANGE. Exceptions are rethrown unchanged to the
''' caller.
''' </summary>
Friend NotInheritable Class DeviceManagement

#Region "----- Constants -----"

    ''' <summary>
    ''' WM_DEVICECHANGE wParam values. Only interface-type broadcasts carry the device path that
    ''' DeviceNameMatch compares.
    ''' </summary>
    Friend Const DBT_DEVICEARRIVAL As Integer = &H8000
    Friend Const DBT_DEVICEREMOVECOMPLETE As Integer = &H8004
    Friend Const DBT_DEVTYP_DEVICEINTERFACE As Integer = 5
    Friend Const DBT_DEVTYP_HANDLE As Integer = 6
    Friend Const DEVICE_NOTIFY_ALL_INTERFACE_CLASSES As Integer = 4
    Friend Const DEVICE_NOTIFY_SERVICE_HANDLE As Integer = 1
    Friend Const DEVICE_NOTIFY_WINDOW_HANDLE As Integer = 0
    Friend Const WM_DEVICECHANGE As Integer = &H219

    ''' <summary>
    ''' Together these limit SetupDiGetClassDevs to devices present now, and make the GUID an
    ''' interface class GUID.
    ''' </summary>
    Friend Const DIGCF_PRESENT As Integer = 2
    Friend Const DIGCF_DEVICEINTERFACE As Integer = &H10

#End Region

#Region "----- Structures -----"

    ' Device Broadcast Header
    <StructLayout(LayoutKind.Sequential)>
    Friend Class DEV_BROADCAST_DEVICEINTERFACE
        Friend dbcc_size As Integer
        Friend dbcc_devicetype As Integer
        Friend dbcc_reserved As Integer
        Friend dbcc_classguid As System.Guid
        ''' <summary>
        ''' The name field is a single 16-bit slot, so this layout only builds the registration
        ''' filter. DeviceNameMatch reads names through DEV_BROADCAST_DEVICEINTERFACE_1.
        ''' </summary>
        Friend dbcc_name As Int16
    End Class

    ''' <summary>
    ''' CharSet.Auto makes dbcc_name UTF-16, matching the two bytes per character assumed in
    ''' DeviceNameMatch.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
    Friend Class DEV_BROADCAST_DEVICEINTERFACE_1
        Friend dbcc_size As Integer
        Friend dbcc_devicetype As Integer
        Friend dbcc_reserved As Integer
        <MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.U1, sizeconst:=16)>
        Friend dbcc_classguid() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=255)>
        Friend dbcc_name() As Char
    End Class

    ''' <summary>
    ''' Read first to learn the message's device type and total size before the full structure is
    ''' read.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Friend Class DEV_BROADCAST_HDR
        Friend dbch_size As Integer
        Friend dbch_devicetype As Integer
        Friend dbch_reserved As Integer
    End Class

    ''' <summary>
    ''' cbSize must hold Marshal.SizeOf of this structure before every enumeration call.
    ''' </summary>
    Friend Structure SP_DEVICE_INTERFACE_DATA
        Friend cbSize As Integer
        Friend InterfaceClassGuid As System.Guid
        Friend Flags As Integer
        Friend Reserved As IntPtr
    End Structure

    Friend Structure SP_DEVICE_INTERFACE_DETAIL_DATA
        Friend cbSize As Integer
        Friend DevicePath As String
    End Structure

    Friend Structure SP_DEVINFO_DATA
        Friend cbSize As Integer
        Friend ClassGuid As System.Guid
        Friend DevInst As Integer
        Friend Reserved As Integer
    End Structure

#End Region

#Region "----- API Functions -----"

    ' ***** API functions required for device detection. *****

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function RegisterDeviceNotification(ByVal hRecipient As IntPtr, ByVal NotificationFilter As IntPtr, ByVal Flags As Integer) As IntPtr
    End Function

    <DllImport("setupapi.dll", SetLastError:=True)>
    Public Shared Function SetupDiCreateDeviceInfoList(ByRef ClassGuid As System.Guid, ByVal hwndParent As Integer) As Integer
    End Function

    <DllImport("setupapi.dll", SetLastError:=True)>
    Public Shared Function SetupDiDestroyDeviceInfoList(ByVal DeviceInfoSet As IntPtr) As Integer
    End Function

    <DllImport("setupapi.dll", SetLastError:=True)>
    Public Shared Function SetupDiEnumDeviceInterfaces(ByVal DeviceInfoSet As IntPtr, ByVal DeviceInfoData As IntPtr, ByRef InterfaceClassGuid As System.Guid, ByVal MemberIndex As Integer, ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA) As Boolean
    End Function

    <DllImport("setupapi.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function SetupDiGetClassDevs(ByRef ClassGuid As System.Guid, ByVal Enumerator As IntPtr, ByVal hwndParent As IntPtr, ByVal Flags As Integer) As IntPtr
    End Function

    <DllImport("setupapi.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function SetupDiGetDeviceInterfaceDetail(ByVal DeviceInfoSet As IntPtr, ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA, ByVal DeviceInterfaceDetailData As IntPtr, ByVal DeviceInterfaceDetailDataSize As Integer, ByRef RequiredSize As Integer, ByVal DeviceInfoData As IntPtr) As Boolean
    End Function

    <DllImport("user32.dll", SetLastError:=True)>
    Public Shared Function UnregisterDeviceNotification(ByVal Handle As IntPtr) As Boolean
    End Function

#End Region

#Region "----- Device Management Routines -----"

    ' Compares two device path names.
    ' Used to match the device path name of a device that raises a DBT_DEVICEARRIVAL or DBT_DEVICEREMOVECOMPLETE
    ' event with the device path name of a specific USB device attached to the system.
    ' Returns: True if the device path name extracted from the message matches the
    ' device path name of an attached USB device. Otherwise, returns False.

    Friend Function DeviceNameMatch(ByVal m As Message, ByVal mydevicePathName As String) As Boolean
        Dim deviceNameString As String = ""

        Try
            ' The LParam parameter of Message is a pointer to a DEV_BROADCAST_DEVICEINTERFACE structure.
            ' The dbcc_devicetype parameter indicates whether the message is for a device class 
            ' or for a specific device.
            ' Only compare the name if the message is for a specific device.
            Dim stringSize As Integer

            Dim deviceBroadcastDeviceInterface As New DEV_BROADCAST_DEVICEINTERFACE_1

            Dim deviceBroadcastHeader As New DEV_BROADCAST_HDR

            ' The LParam parameter of Message is a pointer to a DEV_BROADCAST_HDR structure.

            System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, deviceBroadcastHeader)

            ' Only interface-type messages are compared. For any other type, the result is never
            ' assigned and stays False.
            If deviceBroadcastHeader.dbch_devicetype = DBT_DEVTYP_DEVICEINTERFACE Then

                ' Subtracts 32 bytes for the fixed part and halves the rest for two-byte
                ' characters, so a dbch_size of 132 gives 50 characters. The name is cut to this
                ' length before comparing.
                stringSize = CInt((deviceBroadcastHeader.dbch_size - 32) / 2)
                ReDim deviceBroadcastDeviceInterface.dbcc_name(stringSize)

                ' The dbcc_name parameter of DEV_BROADCAST_DEVICEINTERFACE contains the device name. 
                'Trim dbcc_name to match the size of the string.

                System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, deviceBroadcastDeviceInterface)

                deviceNameString = New String(deviceBroadcastDeviceInterface.dbcc_name, 0, stringSize)

                ' Compare the name of the newly attached device with the name of the device 
                ' the program accessed (stored in MyDevicePathName after the program received a handle to the device).
                ' Because the Windows name contains uppercase and lowercase characters,
                ' do a case-insensitive comparison.

                If String.Compare(deviceNameString, mydevicePathName, True) = 0 Then
                    DeviceNameMatch = True
                Else
                    DeviceNameMatch = False
                End If

            End If

        Catch ex As Exception
            Throw
        End Try

    End Function

    ' FindDeviceFromGuid uses the Windows SetupDi API functions to retrieve the device path name
    ' of an attached device based on the device interface GUID.
    ' Inputs: 
    ' The device's interface GUID.
    ' Returns:
    ' True if the API found the device. False if the function didn't find the device.
    ' The device path name of the last attached device that matches the class GUID.
    ' Algorithm: Based on an example provided by Microsoft in the DDK documentation.

    Friend Function FindDeviceFromGuid(ByVal myGuid As System.Guid, ByRef devicePathName As String) As Boolean
        ' When several interfaces match, devicePathName ends holding the last one enumerated. If
        ' none match, it is left unchanged and False is returned.
        Dim bufferRequired As Integer
        Dim deviceInfoSet As IntPtr
        Dim deviceInterfaceDetailData As IntPtr
        Dim deviceFound As Boolean
        Dim lastDevice As Boolean
        Dim memberIndex As Integer
        Dim deviceInterfaceData As SP_DEVICE_INTERFACE_DATA

        Try
            ' ***
            ' API function: SetupDiGetClassDevs
            ' http://msdn.microsoft.com/library/default.asp?url=/library/en-us/hardware/hh/hardware/ff551069.asp
            ' Purpose: get a handle to a device information set that represents all installed devices that expose a specified interface class.
            ' Parameters:
            ' Interface class GUID.
            ' Null to retrieve information for all device instances.
            ' Optional handle to a top-level window (unused here).
            ' Flags to limit the returned information to currently present devices that expose the specified interface class.
            ' Returns: a handle to a device information set for the devices.
            ' ***

            deviceInfoSet = SetupDiGetClassDevs(myGuid, IntPtr.Zero, IntPtr.Zero, DIGCF_PRESENT Or DIGCF_DEVICEINTERFACE)
            deviceFound = False
            memberIndex = 0

            ' The detail buffer allocated below is freed in the same iteration, so at most one is
            ' live at a time.
            Do

                ' The cbSize element of the MyDeviceInterfaceData structure must be set to
                ' the structure's size in bytes. 
                ' The size is 28 bytes for 32-bit code and 32 bits for 64-bit code.

                deviceInterfaceData.cbSize = Marshal.SizeOf(deviceInterfaceData)

                ' Begin with 0 and increment through the device information set until
                ' no more devices are available.
                ' ***
                ' API function: SetupDiEnumDeviceInterfaces
                ' http://msdn.microsoft.com/library/default.asp?url=/library/en-us/hardware/hh/hardware/ff551015.asp
                ' Purpose: get a handle to a SP_DEVICE_INTERFACE_DATA structure for a device.
                ' Parameters:
                ' DeviceInfoSet returned by SetupDiGetClassDevs.
                ' Optional SP_DEVINFO_DATA structure that defines a device instance in the device information set.
                ' Device interface GUID.
                ' Index to specify a device in a device information set.
                ' Pointer to a handle to a SP_DEVICE_INTERFACE_DATA structure for a device.
                ' Returns: True on success.
                ' ***

                Dim success As Boolean

                success = SetupDiEnumDeviceInterfaces(deviceInfoSet, IntPtr.Zero, myGuid, memberIndex, deviceInterfaceData)

                If success = False Then

                    ' The function failed, either because all devices were returned or because
                    ' some other error occurred. In both cases, end the loop.

                    lastDevice = True

                Else

                    ' The function succeeded.
                    ' Call SetupDiGetInterfaceDeviceDetail twice.
                    ' First, get the required buffer size. 
                    ' Second, get the SP_DEVICE_INTERFACE_DETAIL_DATA structure.


                    ' Get the buffer size.
                    ' ***
                    ' API function: SetupDiGetDeviceInterfaceDetail
                    ' http://msdn.microsoft.com/library/default.asp?url=/library/en-us/hardware/hh/hardware/ff551120.asp
                    ' Purpose: get details about a device
                    ' Parameters: 
                    ' DeviceInfoSet returned by SetupDiGetClassDevs.
                    ' SP_DEVICE_INTERFACE_DATA structure returned by SetupDiEnumDeviceInterfaces.
                    ' A returned pointer to an SP_DEVICE_INTERFACE_DETAIL_DATA
                    ' Buffer size.
                    ' Set to Nothing because we don't want any more detail.
                    ' Pointer to a variable that will hold the returned buffer size.
                    ' Set to Nothing because we don't want any more detail.
                    ' Returns: a Boolean to indicate whether the call succeeds.
                    ' ***

                    SetupDiGetDeviceInterfaceDetail(deviceInfoSet, deviceInterfaceData, IntPtr.Zero, 0, bufferRequired, IntPtr.Zero)

                    ' Allocate memory for the SP_DEVICE_INTERFACE_DETAIL_DATA structure using the returned buffer size.

                    deviceInterfaceDetailData = Marshal.AllocHGlobal(bufferRequired)

                    ' Store cbSize in the first bytes of the array. The number of bytes varies with 32- and 64-bit systems.

                    Marshal.WriteInt32(deviceInterfaceDetailData, IIf(IntPtr.Size = 4, 4 + Marshal.SystemDefaultCharSize, 8))

                    ' Call SetupDiGetDeviceInterfaceDetail again.
                    ' This time, pass a pointer to DITAIL_DATA and the returned required buffer size.

                    success = SetupDiGetDeviceInterfaceDetail(deviceInfoSet, deviceInterfaceData, deviceInterfaceDetailData, bufferRequired, bufferRequired, IntPtr.Zero)

                    ' Skip over cbsize (4 bytes) to get the address of the devicePathName.

                    Dim pdevicePathName As New IntPtr(deviceInterfaceDetailData.ToInt64 + 4)

                    ' Get the String containing the devicePathName.

                    ' A failed second call leaves the buffer unfilled, so no path is read from it.
                    If success Then devicePathName = Marshal.PtrToStringAuto(pdevicePathName)

                    ' Debug output only; it is compiled out of Release builds.
                    Debug.WriteLine("DevicePathName: " + devicePathName)


                    ' Free the memory allocated previously by AllocHGlobal.

                    Marshal.FreeHGlobal(deviceInterfaceDetailData)

                    ' Set a flag to indicate that the device was found.
                    ' Don't return immediately because there might be more than one instance of the device attached.

                    If success Then deviceFound = True

                End If

                ' The index also advances after a failure, but the loop then ends, so that value
                ' is never used.
                memberIndex = memberIndex + 1

            Loop Until lastDevice = True

            ' Free the device information set.

            SetupDiDestroyDeviceInfoList(deviceInfoSet)

            ' Return a flag to indicate that the device was found.

            FindDeviceFromGuid = deviceFound

        Catch ex As Exception
            Throw ' Throw the exception for and deal with it in the main form.

        End Try

    End Function

#End Region

#Region "----- Notification Routines -----"

    ' Requests to receive a notification when a device is attached or removed.
    ' Parameters
    ' Handle to a window that will receive device events.
    ' Returns
    ' True if the registration succeeded; the device notification handle is returned in deviceNotificationHandle.

    Friend Function RegisterForDeviceNotifications(ByVal devicePathName As String, ByVal formHandle As IntPtr, ByVal classGuid As System.Guid, ByRef deviceNotificationHandle As IntPtr) As Boolean

        ' A DEV_BROADCAST_DEVICEINTERFACE header holds information about the request.

        Dim devBroadcastDeviceInterface As New DEV_BROADCAST_DEVICEINTERFACE
        ' The filter names only the interface class, so every device of that class raises
        ' notifications. DeviceNameMatch narrows them to one path. Events arrive as
        ' WM_DEVICECHANGE on the window behind formHandle. The handle returned must later go to
        ' StopReceivingDeviceNotifications.
        Dim devBroadcastDeviceInterfaceBuffer As IntPtr
        Dim size As Integer

        Try
            ' Set the parameters in the DEV_BROADCAST_DEVICEINTERFACE structure.

            ' Set the size.

            size = Marshal.SizeOf(devBroadcastDeviceInterface)
            ' This is the marshalled size of 32 bytes: a 12-byte header, a 16-byte GUID and the
            ' 2-byte name slot, padded to a 4-byte boundary.
            devBroadcastDeviceInterface.dbcc_size = size

            ' Request to receive notifications about a class of devices.

            devBroadcastDeviceInterface.dbcc_devicetype = DBT_DEVTYP_DEVICEINTERFACE

            ' Reserved, do not use.

            devBroadcastDeviceInterface.dbcc_reserved = 0

            ' Specify the interface class to receive notifications about.

            devBroadcastDeviceInterface.dbcc_classguid = classGuid

            ' Allocate memory for the buffer that holds the DEV_BROADCAST_DEVICEINTERFACE structure.

            devBroadcastDeviceInterfaceBuffer = Marshal.AllocHGlobal(size)

            ' Copy the DEV_BROADCAST_DEVICEINTERFACE structure to the buffer.
            ' Set fDeleteOld True to prevent memory leaks.

            Marshal.StructureToPtr(devBroadcastDeviceInterface, devBroadcastDeviceInterfaceBuffer, True)

            ' ***
            '  API function: 
            '  http://msdn.microsoft.com/library/default.asp?url=/library/en-us/hardware/hh/hardware/ff551032.asp
            ' RegisterDeviceNotification
            ' Purpose: Request to receive notification messages when a device in an interface class
            '  or the device specified in a file handle is attached or removed.
            ' Accepts: 
            '  A handle to the window that will receive device events.
            '  
            ' Returns:    Device notification handle or zero on failure.
            ' ***

            ' If RegisterDeviceNotification fails, the returned value is zero.
            ' Save the returned handle to use when unregistering for device events.

            deviceNotificationHandle = RegisterDeviceNotification(formHandle, devBroadcastDeviceInterfaceBuffer, DEVICE_NOTIFY_WINDOW_HANDLE)

            ' Marshal data from the unmanaged block back to the managed object.
            Marshal.PtrToStructure(devBroadcastDeviceInterfaceBuffer, devBroadcastDeviceInterface)

            ' Free the memory allocated previously by AllocHGlobal.

            Marshal.FreeHGlobal(devBroadcastDeviceInterfaceBuffer)

            ' A zero handle means registration failed and gives False. That zero handle is still
            ' passed back through the ByRef argument.
            If (deviceNotificationHandle.ToInt64 = IntPtr.Zero.ToInt64) Then
                RegisterForDeviceNotifications = False
            Else
                RegisterForDeviceNotifications = True
            End If

        Catch ex As Exception
            Throw
        End Try

    End Function

    ' Takes the return value from RegisterDeviceNotification to stop receiving event notification messages.
    ' Parameters
    ' Device notification handle returned by RegisterDeviceNotification when a window handle was specified

    Friend Sub StopReceivingDeviceNotifications(ByVal deviceNotificationHandle As IntPtr)

        ' UnregisterDeviceNotification's result is discarded, so a failed unregister raises
        ' nothing here.
        Try
            '  ***
            '  API function: UnregisterDeviceNotification
            ' http://msdn.microsoft.com/library/default.asp?url=/library/en-us/hardware/hh/hardware/ff551054.asp
            '  Purpose: Stop receiving notification messages.
            '  Accepts: The handled returned by RegisterDeviceNotification.
            '  Returns: True on success
            ' ***

            ' The handle was saved in RegisterDeviceNotification's return value.

            UnregisterDeviceNotification(deviceNotificationHandle)

        Catch ex As Exception
            Throw

        End Try

    End Sub

#End Region

End Class
