' Wraps the SiUSBXp.dll USB interface for a file-transfer program. It declares the DLL entry
' points with their flag, return-code and queue-status constants, plus the handle and byte buffers
' the rest of the program shares. SI_Open's handle must be stored in hUSBDevice before DeviceWrite
' or DeviceRead are called, because both pass that shared handle on and report True only when the
' DLL returns SI_SUCCESS. ConvertToVBString turns a zero-terminated byte buffer, such as one
' filled by SI_GetProductString, into a string. MemSet and FileRead prepare byte buffers for
' sending.
Option Strict Off
Option Explicit On
Module modFileTransfer
    '////////////////////////////////////////////////////////////////////////////////////////
    'SIUSB Header File
    'Required To Use SIUSB.DLL
    'Si Version 1.1
    '07/30/2002 Initial data check via PC-> Target-> PC
    'CP210x Version 1.1
    ' Function calls to dll used in application
    Declare Function SI_GetNumDevices Lib "SiUSBXp.dll" (ByRef lpwdNumDevices As Integer) As Short
    ''' <summary>
    ''' dwFlags takes one of the SI_RETURN_ constants below to choose which device string is copied
    ''' into memory starting at lpvDeviceString.
    ''' </summary>
    Declare Function SI_GetProductString Lib "SiUSBXp.dll" (ByVal dwDeviceNum As Integer, ByRef lpvDeviceString As Byte, ByVal dwFlags As Integer) As Short
    Declare Function SI_Open Lib "SiUSBXp.dll" (ByVal dwDevice As Integer, ByRef cyHandle As Integer) As Short
    Declare Function SI_Close Lib "SiUSBXp.dll" (ByVal cyHandle As Integer) As Short
    Declare Function SI_Read Lib "SiUSBXp.dll" (ByVal cyHandle As Integer, ByRef lpBuffer As Byte, ByVal dwBytesToRead As Integer, ByRef lpdwBytesReturned As Integer, ByVal lpOverlapped As Integer) As Short
    Declare Function SI_Write Lib "SiUSBXp.dll" (ByVal cyHandle As Integer, ByRef lpBuffer As Byte, ByVal dwBytesToWrite As Integer, ByRef lpdwBytesWritten As Integer, ByVal lpOverlapped As Integer) As Short
    Declare Function SI_SetTimeouts Lib "SiUSBXp.dll" (ByVal dwReadTimeout As Integer, ByVal dwWriteTimeout As Integer) As Short
    Declare Function SI_GetTimeouts Lib "SiUSBXp.dll" (ByRef lpdwReadTimeout As Integer, ByRef lpdwWriteTimeout As Integer) As Short
    Declare Function SI_CheckRXQueue Lib "SiUSBXp.dll" (ByVal cyHandle As Integer, ByRef lpdwNumBytesInQueue As Integer, ByRef lpdwQueueStatus As Integer) As Short
    Declare Function SI_SetBaudRate Lib "SiUSBXp.dll" (ByVal cyHandle As Integer, ByVal Baud_rate As Integer) As Short
    Declare Function SI_FlushBuffers Lib "SiUSBXp.dll" (ByVal cyHandle As Integer, ByVal Flush_tx As Byte, ByVal Flush_Rx As Byte) As Short
    'Status Types
    Public Const SI_RETURN_SERIAL_NUMBER As Integer = &H0
    Public Const SI_RETURN_DESCRIPTION As Integer = &H1
    Public Const SI_RETURN_LINK_NAME As Integer = &H2
    Public Const SI_RETURN_VID As Integer = &H3
    Public Const SI_RETURN_PID As Integer = &H4

    'Return Codes
    Public Const SI_SUCCESS As Integer = &H0
    Public Const SI_DEVICE_NOT_FOUND As Integer = &HFF
    Public Const SI_INVALID_HANDLE As Integer = &H1
    Public Const SI_READ_ERROR As Integer = &H2
    Public Const SI_RX_QUEUE_NOT_READY As Integer = &H3
    Public Const SI_WRITE_ERROR As Integer = &H4
    Public Const SI_RESET_ERROR As Integer = &H5
    Public Const SI_INVALID_BUFFER As Integer = &H6
    Public Const SI_INVALID_REQUEST_LENGTH As Integer = &H7
    Public Const SI_DEVICE_IO_FAILED As Integer = &H8

    'RX Queue Status
    Public Const SI_QUEUE_NO_OVERRUN As Integer = &H0
    Public Const SI_QUEUE_OVERRUN As Integer = &H1
    Public Const SI_QUEUE_READY As Integer = &H2

    '////////////////////////////////////////////////////////////////////////////////////////////
    'Global Definitions
    Public Const SI_MAX_DEVICE_STRLEN As Short = 256
    Public Const SI_MAX_READ_SIZE As Integer = &H10000
    Public Const SI_MAX_WRITE_SIZE As Short = 4096
    Public Const INVALID_HANDLE_VALUE As Integer = 65535

    '/////////////////////////////////////////////////////////////////////////////////
    '///   Global Definitions are in modFileTransfer Module 	
    '/////////////////////////////////////////////////////////////////////////////////

    Public Const MAX_PACKET_SIZE_WRITE As Short = 1024
    Public Const MAX_PACKET_SIZE_READ As Short = 4096
    Public Const FT_READ_MSG As Integer = 0
    Public Const FT_WRITE_MSG As Integer = 1
    Public Const FT_READ_ACK As Integer = 2
    Public Const FT_MSG_SIZE As Integer = 1
    Public Const MAX_WRITE_PKTS As Short = 1
   
    Public hUSBDevice As Object
    ''' <summary>
    ''' The declared bound is the upper index, so Buf_W holds 2001 bytes, indexes 0 to 2000.
    ''' </summary>
    Public Buf_W(2000) As Byte

    Public Status As Object
    Public TempString As Object
    Public File_data_downloaded As Boolean
    Public Const IOBufSize As Short = 12
    ''' <summary>
    ''' IOBufSize is used as the upper bound, not the length, so IOBuf holds 13 bytes.
    ''' </summary>
    Public IOBuf(IOBufSize) As Byte

    Public Function ConvertToVBString(ByRef Buffer As Object) As Object
        'VB string operations are less likely to have memory problems

        Dim VBStr As String
        Dim cpCounter As Short

        VBStr = ""
        cpCounter = 0
        ' Stops at the first zero byte or after SI_MAX_DEVICE_STRLEN (256) bytes, whichever comes
        ' first; bytes 72, 105, 0 give "Hi". The bound test comes first so AndAlso never reads
        ' past index 255.
        Do While cpCounter < SI_MAX_DEVICE_STRLEN AndAlso Buffer(cpCounter) <> 0
            VBStr = VBStr & Chr(Buffer(cpCounter))
            cpCounter = cpCounter + 1
        Loop

        ConvertToVBString = VBStr

    End Function

    Public Function DeviceWrite(ByRef Buffer() As Byte, ByRef dwSize As Integer, ByRef lpdwBytesWritten As Integer) As Boolean

        Dim s As Short

        ' Buffer(0) is passed ByRef so the DLL receives the address of the array's first byte,
        ' which means dwSize must not exceed the array length. Passing 0 for lpOverlapped uses no
        ' overlapped structure.
        s = SI_Write(hUSBDevice, Buffer(0), dwSize, lpdwBytesWritten, 0)
        If s = SI_SUCCESS Then
            DeviceWrite = True
        Else
            DeviceWrite = False
        End If
    End Function

    Public Function DeviceRead(ByRef Buffer() As Byte, ByRef dwSize As Integer, ByRef lpdwBytesRead As Integer) As Boolean


        Dim s As Short


        'read the data from the serial port
        s = SI_Read(hUSBDevice, Buffer(0), dwSize, lpdwBytesRead, 0)
        ' The count actually read comes back in lpdwBytesRead and may be smaller than dwSize.
        If s = SI_SUCCESS Then
            DeviceRead = True
        Else
            DeviceRead = False
        End If
    End Function
    Public Sub MemSet(ByRef Buffer() As Byte, ByRef Value As Byte, ByRef Amount As Integer)
        Dim Index As Object
        ' An Amount of 0 or less runs no iterations; an Amount beyond the array's upper bound
        ' raises an index error.
        For Index = 0 To Amount - 1
            Buffer(Index) = Value
        Next Index
    End Sub
    Public Sub FileRead(ByRef FileNum As Short, ByRef Buffer() As Byte, ByRef NumberOfBytes As Integer)

        Dim Byte_read As Object
        Dim ByteIndex As Object

        For ByteIndex = 0 To NumberOfBytes - 1

            'get a byte
            If EOF(FileNum) = False Then
                Byte_read = InputString(FileNum, 1)

                ' Asc turns the one-character string into its character code, and an empty read
                ' stores 0 instead.
                If Byte_read <> "" Then
                    Buffer(ByteIndex) = Asc(Byte_read)
                Else
                    Buffer(ByteIndex) = 0
                End If
            End If

        Next ByteIndex

    End Sub
End Module
