Imports System.Runtime.InteropServices

Namespace WinUSB

    ''' <summary>
    ''' WinUSB の呼び出しをまとめたクラス。デバイスを開き、バルク IN/OUT パイプとベンダーリクエストで
    ''' コントローラーとやり取りする。WinUSB の結果はそのまま呼び出し元へ返す。
    ''' </summary>
    Friend NotInheritable Class WinUsbDevice

        Private Const GENERIC_READ As UInteger = &H80000000UI
        Private Const GENERIC_WRITE As UInteger = &H40000000UI
        Private Const FILE_SHARE_READ As UInteger = 1
        Private Const FILE_SHARE_WRITE As UInteger = 2
        Private Const OPEN_EXISTING As UInteger = 3
        Private Const FILE_ATTRIBUTE_NORMAL As UInteger = &H80
        ''' <summary>
        ''' The value matches GENERIC_WRITE, but it goes in dwFlagsAndAttributes of CreateFile
        ''' rather than the access mask, so the two do not collide.
        ''' </summary>
        Private Const FILE_FLAG_OVERLAPPED As UInteger = &H40000000
        ''' <summary>
        ''' 2 is the bulk member of the WinUSB pipe type enumeration (control 0, isochronous 1, bulk
        ''' 2, interrupt 3), compared with PipeType in InitializeDevice.
        ''' </summary>
        Private Const UsbdPipeTypeBulk As Integer = 2
        ''' <summary>
        ''' bmRequestType bits: bit 7 gives direction, bits 6..5 = 10 mean vendor, and the low bits
        ''' 0 select the device as recipient. &amp;H40 is host-to-device and &amp;HC0 is
        ''' device-to-host.
        ''' </summary>
        Private Const VENDOR_OUT As Byte = &H40
        Private Const VENDOR_IN As Byte = &HC0
        ''' <summary>
        ''' CreateFile returns this value on failure, so GetDeviceHandle compares against it instead
        ''' of IntPtr.Zero.
        ''' </summary>
        Private ReadOnly INVALID_HANDLE_VALUE As New IntPtr(-1)

        ''' <summary>
        ''' Pack 1 keeps the nine single-byte fields at the 9-byte layout of a USB interface
        ''' descriptor, which WinUSB fills in place.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure USB_INTERFACE_DESCRIPTOR
            Friend bLength As Byte
            Friend bDescriptorType As Byte
            Friend bInterfaceNumber As Byte
            Friend bAlternateSetting As Byte
            Friend bNumEndpoints As Byte
            Friend bInterfaceClass As Byte
            Friend bInterfaceSubClass As Byte
            Friend bInterfaceProtocol As Byte
            Friend iInterface As Byte
        End Structure

        <StructLayout(LayoutKind.Sequential)>
        Private Structure WINUSB_PIPE_INFORMATION
            Friend PipeType As Integer
            Friend PipeId As Byte
            Friend MaximumPacketSize As UShort
            Friend Interval As Byte
        End Structure

        ''' <summary>
        ''' Packed so the setup packet is exactly 8 bytes: two bytes, then wValue, wIndex and
        ''' wLength as 16-bit fields.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure WINUSB_SETUP_PACKET
            Friend RequestType As Byte
            Friend Request As Byte
            Friend Value As UShort
            Friend Index As UShort
            Friend Length As UShort
        End Structure

        ''' <summary>
        ''' CharSet.Auto binds to the Unicode CreateFileW on current Windows, so device paths are
        ''' passed as wide strings.
        ''' </summary>
        <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
        Private Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As UInteger, ByVal dwShareMode As UInteger, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As UInteger, ByVal dwFlagsAndAttributes As UInteger, ByVal hTemplateFile As IntPtr) As IntPtr
        End Function

        <DllImport("kernel32.dll", SetLastError:=True)>
        Private Shared Function CloseHandle(ByVal hObject As IntPtr) As Boolean
        End Function

        <DllImport("winusb.dll", SetLastError:=True)>
        Private Shared Function WinUsb_Initialize(ByVal DeviceHandle As IntPtr, ByRef InterfaceHandle As IntPtr) As Boolean
        End Function

        <DllImport("winusb.dll", SetLastError:=True)>
        Private Shared Function WinUsb_Free(ByVal InterfaceHandle As IntPtr) As Boolean
        End Function

        <DllImport("winusb.dll", SetLastError:=True)>
        Private Shared Function WinUsb_QueryInterfaceSettings(ByVal InterfaceHandle As IntPtr, ByVal AlternateInterfaceNumber As Byte, ByRef UsbAltInterfaceDescriptor As USB_INTERFACE_DESCRIPTOR) As Boolean
        End Function

        <DllImport("winusb.dll", SetLastError:=True)>
        Private Shared Function WinUsb_QueryPipe(ByVal InterfaceHandle As IntPtr, ByVal AlternateInterfaceNumber As Byte, ByVal PipeIndex As Byte, ByRef PipeInformation As WINUSB_PIPE_INFORMATION) As Boolean
        End Function

        <DllImport("winusb.dll", SetLastError:=True)>
        Private Shared Function WinUsb_ControlTransfer(ByVal InterfaceHandle As IntPtr, ByVal SetupPacket As WINUSB_SETUP_PACKET, ByVal Buffer() As Byte, ByVal BufferLength As UInteger, ByRef LengthTransferred As UInteger, ByVal Overlapped As IntPtr) As Boolean
        End Function

        <DllImport("winusb.dll", SetLastError:=True)>
        Private Shared Function WinUsb_WritePipe(ByVal InterfaceHandle As IntPtr, ByVal PipeID As Byte, ByVal Buffer() As Byte, ByVal BufferLength As UInteger, ByRef LengthTransferred As UInteger, ByVal Overlapped As IntPtr) As Boolean
        End Function

        ''' <summary>
        ''' Out makes the marshaller copy the bytes read natively back into the caller's array.
        ''' </summary>
        <DllImport("winusb.dll", SetLastError:=True)>
        Private Shared Function WinUsb_ReadPipe(ByVal InterfaceHandle As IntPtr, ByVal PipeID As Byte, <Out()> ByVal Buffer() As Byte, ByVal BufferLength As UInteger, ByRef LengthTransferred As UInteger, ByVal Overlapped As IntPtr) As Boolean
        End Function

        ''' <summary>
        ''' Set by GetDeviceHandle and needed by InitializeDevice, which derives winUsbHandle from
        ''' it. Calls must run in that order before any transfer.
        ''' </summary>
        Private deviceHandle As IntPtr
        Private winUsbHandle As IntPtr
        Private bulkOutPipe As Byte
        ''' <summary>
        ''' Friend so callers can pass it to ReadViaBulkTransfer. It stays 0 until InitializeDevice
        ''' finds a bulk IN endpoint.
        ''' </summary>
        Friend bulkInPipe As Byte

        ''' <summary>
        ''' デバイスパスを開く。開けたら True。
        ''' </summary>
        Friend Function GetDeviceHandle(ByVal devicePathName As String) As Boolean
            ' Read-write access with shared read and write, opening only an existing device path
            ' and never creating one.
            deviceHandle = CreateFile(devicePathName, GENERIC_WRITE Or GENERIC_READ, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL Or FILE_FLAG_OVERLAPPED, IntPtr.Zero)
            Return deviceHandle <> INVALID_HANDLE_VALUE
        End Function

        Friend Sub CloseDeviceHandle()
            ' The WinUSB handle is freed before the file handle it was created from is closed.
            ' Neither return value is checked.
            WinUsb_Free(winUsbHandle)
            CloseHandle(deviceHandle)
        End Sub

        ''' <summary>
        ''' WinUSB を初期化し、インターフェースのバルク IN と OUT のパイプを探す。
        ''' </summary>
        Friend Function InitializeDevice() As Boolean
            Dim ifaceDescriptor As New USB_INTERFACE_DESCRIPTOR
            Dim pipeInfo As New WINUSB_PIPE_INFORMATION
            If Not WinUsb_Initialize(deviceHandle, winUsbHandle) Then Return False
            ' Only alternate setting 0 of the first interface is queried, and the endpoint scan
            ' below uses the same setting.
            If Not WinUsb_QueryInterfaceSettings(winUsbHandle, 0, ifaceDescriptor) Then Return False
            ' With zero endpoints the loop does not run, both pipe IDs stay 0, and the function
            ' still returns True.
            For i As Integer = 0 To ifaceDescriptor.bNumEndpoints - 1
                WinUsb_QueryPipe(winUsbHandle, 0, CByte(i), pipeInfo)
                If pipeInfo.PipeType = UsbdPipeTypeBulk Then
                    ' Bit 7 of the endpoint address marks an IN endpoint, e.g. &H81 is IN and &H02
                    ' is OUT. If several bulk endpoints share a direction, the last one scanned is
                    ' kept.
                    If (pipeInfo.PipeId And &H80) = &H80 Then
                        bulkInPipe = pipeInfo.PipeId
                    Else
                        bulkOutPipe = pipeInfo.PipeId
                    End If
                End If
            Next
            Return True
        End Function

        Friend Function SendViaBulkTransfer(ByVal buffer() As Byte, ByVal bytesToWrite As UInteger) As Boolean
            Dim bytesWritten As UInteger
            ' The byte count written is discarded, so callers learn only whether WinUSB reported
            ' success.
            Return WinUsb_WritePipe(winUsbHandle, bulkOutPipe, buffer, bytesToWrite, bytesWritten, IntPtr.Zero)
        End Function

        ''' <summary>
        ''' MainForm の ReadFromDeviceDelegate から非同期に呼ばれるバルク IN 読み出し。
        ''' </summary>
        Friend Sub ReadViaBulkTransfer(ByVal pipeID As Byte, ByVal bufferLength As UInteger, ByRef buffer() As Byte, ByRef lengthTransferred As UInteger, ByRef success As Boolean)
            ' Reports its outcome through ByRef parameters instead of a return value, so it fits a
            ' Sub-shaped delegate invoked asynchronously.
            success = WinUsb_ReadPipe(winUsbHandle, pipeID, buffer, bufferLength, lengthTransferred, IntPtr.Zero)
        End Sub

        ''' <summary>
        ''' データなしのベンダーリクエスト（ホストからデバイス）。
        ''' </summary>
        Friend Function Do_Control_VendorRequest(ByVal request As Byte, ByVal value As UShort, Optional ByVal index As UShort = 0, Optional ByVal length As UShort = 0) As Boolean
            ' Passes no buffer, so with the default length 0 the request has no data stage.
            Return ControlTransfer(VENDOR_OUT, request, value, index, Nothing, length)
        End Function

        ''' <summary>
        ''' データ付きのベンダーリクエスト（デバイスからホスト）。結果は呼び出し元のバッファに入る。
        ''' </summary>
        Friend Function Do_Control_Read_Transfer(ByVal buffer() As Byte, ByVal request As Byte, ByVal value As UShort, ByVal index As UShort, ByVal length As UShort) As Boolean
            ' The caller's buffer must hold at least length bytes, since WinUSB writes up to that
            ' many into it.
            Return ControlTransfer(VENDOR_IN, request, value, index, buffer, length)
        End Function

        Private Function ControlTransfer(ByVal requestType As Byte, ByVal request As Byte, ByVal value As UShort, ByVal index As UShort, ByVal buffer() As Byte, ByVal length As UShort) As Boolean
            Dim setupPacket As New WINUSB_SETUP_PACKET
            Dim bytesReturned As UInteger
            setupPacket.RequestType = requestType
            setupPacket.Request = request
            setupPacket.Value = value
            setupPacket.Index = index
            setupPacket.Length = length
            ' length serves both as the setup packet's wLength and as the buffer length given to
            ' WinUSB, so the two always agree.
            Return WinUsb_ControlTransfer(winUsbHandle, setupPacket, buffer, length, bytesReturned, IntPtr.Zero)
        End Function

    End Class

End Namespace
