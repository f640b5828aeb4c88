''' <summary>
''' Reads identifying values for disks in three separate ways: a volume serial number through
''' GetVolumeInformation, a SCSI identifier or serial number through registry reads on a
''' WScript.Shell object, and an IDE identify sector through DeviceIoControl. GetDiskInfo drives the
''' low-level path. OpenSMART picks a device name by OS platform, and a version query then reads the
''' drive map. DoEnableSMART may run next, and DoIDENTIFY fills a byte array whose payload is copied
''' into the module-level m_DiskInfo. DisplayIdInfo then swaps byte pairs in its text fields, and
''' m_DiskInfo is replaced with a fresh IDSECTOR on every GetDiskInfo call.
''' </summary>
Module 获取硬盘物理编号
    ''' <summary>
    ''' OpenSMART opens a physical drive on NT only for drive numbers below this bound, which
    ''' matches the four eumDiskNo values 0 to 3.
    ''' </summary>
    Private Const MAX_IDE_DRIVES As Long = 4
    Private Const READ_ATTRIBUTE_BUFFER_SIZE As Long = 512
    Private Const IDENTIFY_BUFFER_SIZE As Long = 512
    Private Const READ_THRESHOLD_BUFFER_SIZE As Long = 512
    ''' <summary>
    ''' Control codes handed to DeviceIoControl: GetDiskInfo uses the version query, DoEnableSMART
    ''' the send-command code and DoIDENTIFY the receive-data code.
    ''' </summary>
    Private Const DFP_GET_VERSION As Long = &H74080
    Private Const DFP_SEND_DRIVE_COMMAND As Long = &H7C084
    Private Const DFP_RECEIVE_DRIVE_DATA As Long = &H7C088
    Private Const CAP_IDE_ID_FUNCTION As Long = &H1
    Private Const CAP_IDE_ATAPI_ID As Long = &H2
    Private Const CAP_IDE_EXECUTE_SMART_FUNCTION As Long = &H4
    ''' <summary>
    ''' GetDiskInfo writes one of these two command bytes into the command register, choosing by a
    ''' bit of the drive map.
    ''' </summary>
    Private Const IDE_ATAPI_ID As Long = &HA1
    Private Const IDE_ID_FUNCTION As Long = &HEC
    Private Const IDE_EXECUTE_SMART_FUNCTION As Long = &HB0
    ''' <summary>
    ''' DoEnableSMART writes these into the cylinder low and high registers together with the SMART
    ''' function command.
    ''' </summary>
    Private Const SMART_CYL_LOW As Long = &H4F
    Private Const SMART_CYL_HI As Long = &HC2
    Private Const SMART_NO_ERROR As Long = &H0
    Private Const SMART_IDE_ERROR As Long = &H1
    Private Const SMART_INVALID_FLAG As Long = &H2
    Private Const SMART_INVALID_COMMAND As Long = &H3
    Private Const SMART_INVALID_BUFFER As Long = &H4
    Private Const SMART_INVALID_DRIVE As Long = &H5
    Private Const SMART_INVALID_IOCTL As Long = &H6
    Private Const SMART_ERROR_NO_MEM As Long = &H7
    Private Const SMART_INVALID_REGISTER As Long = &H8
    Private Const SMART_NOT_SUPPORTED As Long = &H9
    Private Const SMART_NO_IDE_DEVICE As Long = &HA
    Private Const SMART_READ_ATTRIBUTE_VALUES As Long = &HD0
    Private Const SMART_READ_ATTRIBUTE_THRESHOLDS As Long = &HD1
    Private Const SMART_ENABLE_DISABLE_ATTRIBUTE_AUTOSAVE As Long = &HD2
    Private Const SMART_SAVE_ATTRIBUTE_VALUES As Long = &HD3
    Private Const SMART_EXECUTE_OFFLINE_IMMEDIATE As Long = &HD4
    Private Const SMART_ENABLE_SMART_OPERATIONS As Long = &HD8
    Private Const SMART_DISABLE_SMART_OPERATIONS As Long = &HD9
    Private Const SMART_RETURN_SMART_STATUS As Long = &HDA
    Private Const ATTR_INVALID As Long = &H0
    Private Const ATTR_READ_ERROR_RATE As Long = &H1
    Private Const ATTR_THROUGHPUT_PERF As Long = &H2
    Private Const ATTR_SPIN_UP_TIME As Long = &H3
    Private Const ATTR_START_STOP_COUNT As Long = &H4
    Private Const ATTR_REALLOC_SECTOR_COUNT As Long = &H5
    Private Const ATTR_READ_CHANNEL_MARGIN As Long = &H6
    Private Const ATTR_SEEK_ERROR_RATE As Long = &H7
    Private Const ATTR_SEEK_TIME_PERF As Long = &H8
    Private Const ATTR_POWER_ON_HRS_COUNT As Long = &H9
    Private Const ATTR_SPIN_RETRY_COUNT As Long = &HA
    Private Const ATTR_CALIBRATION_RETRY_COUNT As Long = &HB
    Private Const ATTR_POWER_CYCLE_COUNT As Long = &HC
    Private Const PRE_FAILURE_WARRANTY As Long = &H1
    Private Const ON_LINE_COLLECTION As Long = &H2
    Private Const PERFORMANCE_ATTRIBUTE As Long = &H4
    Private Const ERROR_RATE_ATTRIBUTE As Long = &H8
    ''' <summary>
    ''' Besides its attribute-flag role, GetDiskInfo masks the shifted drive map with this value to
    ''' choose whether to enable SMART and which identify command to send.
    ''' </summary>
    Private Const EVENT_COUNT_ATTRIBUTE As Long = &H10
    Private Const SELF_PRESERVING_ATTRIBUTE As Long = &H20
    Private Const NUM_ATTRIBUTE_STRUCTS As Long = 30
    ''' <summary>
    ''' OpenSMART starts from -1 and returns it whenever it opens nothing, and GetDiskInfo compares
    ''' its result against this value.
    ''' </summary>
    Private Const INVALID_HANDLE_VALUE As Long = -1
    ''' <summary>
    ''' Values of dwPlatformId that OpenSMART's Select Case matches; any other platform id leaves
    ''' the handle at -1.
    ''' </summary>
    Private Const VER_PLATFORM_WIN32S As Long = 0
    Private Const VER_PLATFORM_WIN32_WINDOWS As Long = 1
    Private Const VER_PLATFORM_WIN32_NT As Long = 2
    Public Const CREATE_NEW As Long = 1
    Public Const GENERIC_READ As Long = &H80000000
    ''' <summary>
    ''' Receives the identify data; GetDiskInfo replaces it with a new IDSECTOR before each read, so
    ''' earlier results are lost.
    ''' </summary>
    Private m_DiskInfo As IDSECTOR
    Public Enum eumInfoType
        hdmodelsn
        hdOnlyModel
        hdOnlySN
    End Enum

    ''' <summary>
    ''' Bit 0 of these numbers selects the slave device in the drive-head register, so 1 and 3
    ''' address slaves and 0 and 2 address masters.
    ''' </summary>
    Public Enum eumDiskNo
        hdPrimaryMaster = 0
        hdPrimarySlave = 1
        hdSecondaryMaster = 2
        hdSecondarySlave = 3
    End Enum

    Private Structure DRIVEATTRIBUTE
        Dim bAttrID As Byte
        Dim wStatusFlags As Integer
        Dim bAttrValue As Byte
        Dim bWorstValue As Byte
        Dim bRawValue() As Byte
        Dim bReserved As Byte
    End Structure

    Private Structure ATTRTHRESHOLD
        Dim bAttrID As Byte
        Dim bWarrantyThreshold As Byte
        Dim bReserved() As Byte
    End Structure

    ''' <summary>
    ''' Eight register bytes sent with every drive command; DoIDENTIFY and DoEnableSMART fill all of
    ''' them before each call.
    ''' </summary>
    Private Structure IDEREGS
        Dim bFeaturesReg As Byte
        Dim bSectorCountReg As Byte
        Dim bSectorNumberReg As Byte
        Dim bCylLowReg As Byte
        Dim bCylHighReg As Byte
        Dim bDriveHeadReg As Byte
        Dim bCommandReg As Byte
        Dim bReserved As Byte
    End Structure

    Private Structure SENDCMDINPARAMS
        Dim cBufferSize As Long
        Dim irDriveRegs As IDEREGS
        Dim bDriveNumber As Byte
        Dim bReserved() As Byte
        Dim dwReserved() As Long
        Dim bBuffer() As Byte
    End Structure

    ''' <summary>
    ''' The array fields here carry no fixed length, so their sizes depend on how the structure is
    ''' filled.
    ''' </summary>
    Private Structure IDSECTOR
        Dim wGenConfig As Integer
        Dim wNumCyls As Integer
        Dim wReserved As Integer
        Dim wNumHeads As Integer
        Dim wBytesPerTrack As Integer
        Dim wBytesPerSector As Integer
        Dim wSectorsPerTrack As Integer
        Dim wVendorUnique() As Integer
        Dim sSerialNumber() As Byte
        Dim wBufferType As Integer
        Dim wBufferSize As Integer
        Dim wECCSize As Integer
        Dim sFirmwareRev() As Byte
        Dim sModelNumber() As Byte
        Dim wMoreVendorUnique As Integer
        Dim wDoubleWordIO As Integer
        Dim wCapabilities As Integer
        Dim wReserved1 As Integer
        Dim wPIOTiming As Integer
        Dim wDMATiming As Integer
        Dim wBS As Integer
        Dim wNumCurrentCyls As Integer
        Dim wNumCurrentHeads As Integer
        Dim wNumCurrentSectorsPerTrack As Integer
        Dim ulCurrentSectorCapacity() As Byte
        Dim wMultSectorStuff As Integer
        Dim ulTotalAddressableSectors() As Byte
        Dim wSingleWordDMA As Integer
        Dim wMultiWordDMA As Integer
        Dim bReserved() As Byte
    End Structure

    Private Structure DRIVERSTATUS
        Dim bDriverError As Byte
        Dim bIDEStatus As Byte
        Dim bReserved() As Byte
        Dim dwReserved() As Long
    End Structure

    Private Structure SENDCMDOUTPARAMS
        Dim cBufferSize As Long
        Dim drvStatus As DRIVERSTATUS
        Dim bBuffer() As Byte
    End Structure

    Public Structure OSVERSIONINFO
        Dim dwOSVersionInfoSize As Integer
        Dim dwMajorVersion As Integer
        Dim dwMinorVersion As Integer
        Dim dwBuildNumber As Integer
        Dim dwPlatformId As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> Dim szCSDVersion As String
    End Structure

    Private Structure GETVERSIONOUTPARAMS
        Dim bVersion As Byte
        Dim bRevision As Byte
        Dim bReserved As Byte
        Dim bIDEDeviceMap As Byte
        Dim fCapabilities As Long
        Dim dwReserved() As Long
    End Structure

    ''' <summary>
    ''' RtlMoveMemory copies cB bytes from src to dest.
    ''' </summary>
    Private Declare Function CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByVal dest As ValueType, ByVal src As ValueType, ByVal cB As Long) As Long
    Public Declare Function GetVersionEx Lib "kernel32" Alias "GetVersionExA" (ByRef lpVersionInformation As OSVERSIONINFO) As Integer
    Private Declare Function CreateFile Lib "kernel32" Alias "CreateFileA" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As IntPtr
    Public Declare Function DeviceIoControl Lib "kernel32" (ByVal hDevice As Long, ByVal dwIoControlCode As Long, ByVal lpInBuffer As ValueType, ByVal nInBufferSize As Long, ByVal lpOutBuffer As ValueType, ByVal nOutBufferSize As Long, ByVal lpBytesReturned As Long, ByVal lpOverlapped As Long) As Long
    Public Declare Function GetVolumeInformation Lib "kernel32" Alias "GetVolumeInformationA" ( _
        ByVal lpRootPathName As String, _
        ByVal lpVolumeNameBuffer As String, _
        ByVal nVolumeNameSize As Integer, _
        ByRef lpVolumeSerialNumber As Integer, _
        ByRef lpMaximumComponentLength As Integer, _
        ByRef lpFileSystemFlags As Integer, _
        ByVal lpFileSystemNameBuffer As String, _
        ByVal nFileSystemNameSize As Integer) As Integer
    ''' <summary>
    ''' The drive letter plus ":\" forms the root path. For a serial of &amp;H1A2B3C, Hex gives six
    ''' digits, padding makes "001A2B3C", and the result is "001A-2B3C". A negative serial such as
    ''' -1 gives "FFFF-FFFF".
    ''' </summary>
    Public Function GetDiskVolume(Optional ByVal strDiskName As Object = "C") As String
        Dim lpVolumeSerialNumber, lpMaximumComponentLength, lpFileSystemFlags As Integer
        ' Each buffer holds the 256 characters that the call is told it may write.
        Dim strVolumeNameBuffer As String = Space(256)
        Dim strFileSystemNameBuffer As String = Space(256)
        Dim I As Long = 0
        Dim strZero As String = ""
        Dim strVSN As String
        ' The return value is not checked; on failure the serial stays at its default 0, so the
        ' function returns an empty string.
        GetVolumeInformation(strDiskName & ":\", strVolumeNameBuffer, 256, lpVolumeSerialNumber, lpMaximumComponentLength, lpFileSystemFlags, strFileSystemNameBuffer, 256)
        If lpVolumeSerialNumber = 0 Then
            strVSN = ""
        Else
            strVSN = Hex(lpVolumeSerialNumber)
            ' Pads with leading zeros to eight digits; when Hex already gives eight digits the
            ' loop runs zero times.
            For I = 1 To 8 - Len(strVSN)
                strZero = strZero & "0"
            Next
            strVSN = strZero & strVSN
            ' Splits the eight digits into two groups of four around a hyphen.
            strVSN = Left(strVSN, 4) & "-" & Right(strVSN, 4)
        End If
        Return strVSN
    End Function
    ''' <summary>
    ''' Tries three registry values in order and moves to the next only when the previous read left
    ''' the result empty; if all three fail, the result stays unassigned.
    ''' </summary>
    Public Function GetHardDiskInfo() As String
        Dim HardDiskInfo As String
        ' A late-bound COM object, so regread is resolved at run time.
        Dim wscript = CreateObject("wscript.shell")
        On Error Resume Next
        HardDiskInfo = wscript.regread("HKEY_LOCAL_MACHINE\HARDWARE\DEVICEMAP\Scsi\Scsi Port 0\Scsi Bus 0\Target Id 0\Logical Unit Id 0\Identifier")
        ' This test is also true when a failed read skipped the assignment, because an unassigned
        ' String compares equal to "".
        If HardDiskInfo = "" Then
            On Error Resume Next
            HardDiskInfo = wscript.regread("HKEY_LOCAL_MACHINE\HARDWARE\DEVICEMAP\Scsi\Scsi Port 0\Scsi Bus 0\Target Id 0\Logical Unit Id 0\SerialNumber")
            If HardDiskInfo = "" Then
                On Error Resume Next
                HardDiskInfo = wscript.regread("HKEY_LOCAL_MACHINE\HARDWARE\DEVICEMAP\Scsi\Scsi Port 1\Scsi Bus 0\Target Id 0\Logical Unit Id 0\SerialNumber")
            End If
        End If
        wscript = Nothing
        Return HardDiskInfo
    End Function
    ''' <summary>
    ''' Returns a device handle, or -1 on Win32s, on NT for drive numbers of 4 and above, or on an
    ''' unknown platform.
    ''' </summary>
    Private Function OpenSMART(ByVal nDrive As Byte) As Long
        Dim strFileName As String
        Dim osvi As OSVERSIONINFO
        Dim hSMART As Long = -1
        osvi = New OSVERSIONINFO
        ' GetVersionEx needs the structure size set in the structure before the call.
        osvi.dwOSVersionInfoSize = Marshal.SizeOf(osvi)
        On Error Resume Next
        GetVersionEx(osvi)
        ' If the first call raised an error, retries once with a size computed by LenC from the
        ' structure's text.
        If Err.Number Then
            osvi.dwOSVersionInfoSize = LenC(osvi.ToString)
            On Error Resume Next
            GetVersionEx(osvi)
        End If
        Select Case osvi.dwPlatformId
            Case VER_PLATFORM_WIN32S
                Return hSMART
            Case VER_PLATFORM_WIN32_WINDOWS
                hSMART = CreateFile("\\.\SMARTVSD", 0, 0, 0, CREATE_NEW, 0, 0)
            Case VER_PLATFORM_WIN32_NT
                If nDrive < MAX_IDE_DRIVES Then
                    ' For nDrive 2 this builds "\\.\PhysicalDrive2".
                    strFileName = "\\.\PhysicalDrive" & nDrive
                    ' Opens with GENERIC_READ combined with a further access bit, share mode 3 and
                    ' creation disposition 3.
                    hSMART = CreateFile(strFileName, GENERIC_READ Or &H40000000, 3, 0, 3, 0, 0)
                End If
        End Select
        Return hSMART
    End Function
    ''' <summary>
    ''' Fills the register block for an identify command and sends the receive-data code with 32
    ''' input bytes and 528 output bytes, 16 more than the 512-byte identify buffer; a nonzero API
    ''' result becomes True.
    ''' </summary>
    Private Function DoIDENTIFY(ByVal hSMARTIOCTL As Long, ByVal pSCIP As SENDCMDINPARAMS, ByVal pSCOP() As Byte, ByVal bIDCmd As Byte, ByVal bDriveNum As Byte, ByVal lpcbBytesReturned As Long) As Boolean
        ' pSCIP is a structure passed ByVal, so these writes change only this method's copy.
        With pSCIP
            .cBufferSize = IDENTIFY_BUFFER_SIZE
            .irDriveRegs.bFeaturesReg = 0
            .irDriveRegs.bSectorCountReg = 1
            .irDriveRegs.bSectorNumberReg = 1
            .irDriveRegs.bCylLowReg = 0
            .irDriveRegs.bCylHighReg = 0
            ' For bDriveNum 3: 3 And 1 is 1, times &H10 gives &H10, and &HA0 Or &H10 gives &HB0.
            .irDriveRegs.bDriveHeadReg = &HA0 Or ((bDriveNum And 1) * &H10)
            .irDriveRegs.bCommandReg = bIDCmd
            .bDriveNumber = bDriveNum
            .cBufferSize = IDENTIFY_BUFFER_SIZE
        End With
        DoIDENTIFY = CBool(DeviceIoControl(hSMARTIOCTL, DFP_RECEIVE_DRIVE_DATA, pSCIP, 32, pSCOP(0), 528, lpcbBytesReturned, 0))
    End Function
    ''' <summary>
    ''' Sends the SMART-enable feature with the SMART command and signature cylinder values;
    ''' cBufferSize is 0 because no data sector moves.
    ''' </summary>
    Private Function DoEnableSMART(ByVal hSMARTIOCTL As Long, ByVal pSCIP As SENDCMDINPARAMS, ByVal pSCOP As SENDCMDOUTPARAMS, ByVal bDriveNum As Byte, ByVal lpcbBytesReturned As Long) As Boolean
        With pSCIP
            .cBufferSize = 0
            .irDriveRegs.bFeaturesReg = SMART_ENABLE_SMART_OPERATIONS
            .irDriveRegs.bSectorCountReg = 1
            .irDriveRegs.bSectorNumberReg = 1
            .irDriveRegs.bCylLowReg = SMART_CYL_LOW
            .irDriveRegs.bCylHighReg = SMART_CYL_HI
            .irDriveRegs.bDriveHeadReg = &HA0 Or ((bDriveNum And 1) * &H10)
            .irDriveRegs.bCommandReg = IDE_EXECUTE_SMART_FUNCTION
            .bDriveNumber = bDriveNum
        End With
        DoEnableSMART = CBool(DeviceIoControl(hSMARTIOCTL, DFP_SEND_DRIVE_COMMAND, pSCIP, Len(pSCIP) - 1, pSCOP, Len(pSCOP) - 1, lpcbBytesReturned, 0))
    End Function
    ''' <summary>
    ''' Swaps each adjacent byte pair in place: bytes B,A,D,C become A,B,C,D, which undoes the word
    ''' byte order of identify text fields. uscStrSize must be even and no larger than the array
    ''' length.
    ''' </summary>
    Private Sub ChangeByteOrder(ByVal szString() As Byte, ByVal uscStrSize As Integer)
        Dim I As Integer
        Dim temp As Byte
        ' Arrays are references, so the swaps reach the caller's array even though it is passed
        ' ByVal.
        For I = 0 To uscStrSize - 1 Step 2
            temp = szString(I)
            szString(I) = szString(I + 1)
            szString(I + 1) = temp
        Next
    End Sub
    ''' <summary>
    ''' Only the three text fields of pids are touched. Their arrays are shared with the caller's
    ''' structure, so m_DiskInfo sees the swapped bytes.
    ''' </summary>
    Private Sub DisplayIdInfo(ByVal pids As IDSECTOR, ByVal pSCIP As SENDCMDINPARAMS, ByVal bIDCmd As Byte, ByVal bDfpDriveMap As Byte, ByVal bDriveNum As Byte)
        ChangeByteOrder(pids.sModelNumber, UBound(pids.sModelNumber) + 1)
        ChangeByteOrder(pids.sFirmwareRev, UBound(pids.sFirmwareRev) + 1)
        ChangeByteOrder(pids.sSerialNumber, UBound(pids.sSerialNumber) + 1)
    End Sub
    ''' <summary>
    ''' Returns 0 on success, -1 when identify fails, -10 when no handle opened, or the error number
    ''' from HasError.
    ''' </summary>
    Public Function GetDiskInfo(ByVal nDrive As Byte) As Long
        On Error GoTo HasError
        Dim hSMARTIOCTL As Long
        Dim bIDCmd As Byte
        Dim lpcbBytesReturned As Long
        Dim GetVersionParams As GETVERSIONOUTPARAMS
        Dim SCIP As SENDCMDINPARAMS
        Dim SCOP As SENDCMDOUTPARAMS
        Dim SCOPArr() As Byte
        Dim bDfpDriveMap As Byte
        m_DiskInfo = New IDSECTOR
        hSMARTIOCTL = OpenSMART(nDrive)
        If hSMARTIOCTL <> INVALID_HANDLE_VALUE Then
            ' The version query fills GetVersionParams, whose bIDEDeviceMap drives the two tests
            ' below.
            DeviceIoControl(hSMARTIOCTL, DFP_GET_VERSION, 0, 0, GetVersionParams, LenC(GetVersionParams.ToString), lpcbBytesReturned, 0)
            ' Integer division by 2 ^ nDrive shifts the map right by nDrive. For map &H20 and
            ' nDrive 1 this gives &H10, so the mask is nonzero, enabling is skipped, and the next
            ' line picks IDE_ATAPI_ID.
            If ((GetVersionParams.bIDEDeviceMap \ (2 ^ nDrive)) And EVENT_COUNT_ATTRIBUTE) = 0 Then
                If DoEnableSMART(hSMARTIOCTL, SCIP, SCOP, nDrive, lpcbBytesReturned) Then
                    ' Records that SMART was enabled by setting bit nDrive; the map is handed to
                    ' DisplayIdInfo.
                    bDfpDriveMap = bDfpDriveMap Or (2 ^ nDrive)
                End If
            End If
            bIDCmd = IIf(((GetVersionParams.bIDEDeviceMap \ (2 ^ nDrive)) And EVENT_COUNT_ATTRIBUTE), IDE_ATAPI_ID, IDE_ID_FUNCTION)
            ' The output array holds the output structure plus the 512-byte identify buffer.
            ReDim SCOPArr(Len(SCOP) + IDENTIFY_BUFFER_SIZE - 1)
            If DoIDENTIFY(hSMARTIOCTL, SCIP, SCOPArr, bIDCmd, nDrive, lpcbBytesReturned) Then
                ' Copies Len(m_DiskInfo) bytes, taken from index Len(SCOP) - 4 of the output
                ' array, into m_DiskInfo.
                CopyMemory(m_DiskInfo, SCOPArr(Len(SCOP) - 4), Len(m_DiskInfo))
                ' From here errors are ignored, so the handle is still closed and 0 returned if
                ' the byte swapping throws.
                On Error Resume Next
                DisplayIdInfo(m_DiskInfo, SCIP, bIDCmd, bDfpDriveMap, nDrive)
                CloseHandle(hSMARTIOCTL)
                GetDiskInfo = SMART_NO_ERROR
            Else
                CloseHandle(hSMARTIOCTL)
                GetDiskInfo = -1
            End If
        Else
            ' OpenSMART returned -1, so there is no handle to close.
            GetDiskInfo = -10
        End If
        Exit Function
HasError:
        ' Any error before error handling switches off lands here and returns its number.
        GetDiskInfo = Err.Number
    End Function
End Module
