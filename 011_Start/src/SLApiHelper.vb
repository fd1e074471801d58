' Wraps the SLApi native calls in Boolean helpers for a dongle tool. The helpers count attached
' keys, open one by position, by master or end-user type, or by developer and product id, generate
' activation and time-sync codes as strings, and produce a hex signature by encrypting a fixed
' block. GetSLDeviceList is the shared enumeration step that the counting and opening methods
' build on. The handle an open method returns is what the generation methods take. Every
' non-success status from a native call is shown through MsgBox with the text from GetApiErrorMsg.
Namespace Start

Public Class SLApiHelper

    ''' <summary>
    ''' Maps a status code to a message, and a code with no Case returns an empty string. For
    ''' SL_UNKNOWN_ERROR the code is appended in hex, so &amp;H800000FF yields "SLAPI unknown error.
    ''' Error Code = 800000FF".
    ''' </summary>
    Public Shared Function GetApiErrorMsg(ByVal ulError As Integer) As String
        Dim strError As String
        strError = ""
        Select Case ulError
            Case SLApi.SL_SUCCESS
                strError = "Succeed."
            Case SLApi.SL_INVALID_PARAMETER
                strError = "Invalid parameter."
            Case SLApi.SL_NO_KEY
                strError = "Kein Hardlock gefunden."
            Case SLApi.SL_OPEN_FAILED
                strError = "Failed to open the key."
            Case SLApi.SL_KEY_BUSY
                strError = "The key has been open in exclusive mode."
            Case SLApi.SL_INVALID_HANDLE
                strError = "Invalid Handle."
            Case SLApi.SL_INSUFFICIENT_BUFFER
                strError = "Insufficient buffer."
            Case SLApi.SL_ACCESS_DENIED
                strError = "Access denied."
            Case SLApi.SL_OUT_OF_RANGE
                strError = "Data address exceeds boundary."
            Case SLApi.SL_WRONG_PWD
                strError = "Incorrect password."
            Case SLApi.SL_INVALID_LICENSE
                strError = "License module is invalid."
            Case SLApi.SL_LICENSE_NOT_ACTIVE
                strError = "License is not activated."
            Case SLApi.SL_BAD_UPDATE_PKG
                strError = "Invalid package/code data. May be expired or in wrong format."
            Case SLApi.SL_COMM_ERROR
                strError = "Failed to communicate with the key."
            Case SLApi.SL_EEPROM_ERROR
                strError = "EEPROM error."
            Case SLApi.SL_LICENSE_EXPIRED
                strError = "License expired."
            Case SLApi.SL_TIME_ERROR
                strError = "Time mismatch error."
            Case SLApi.SL_NOT_SET_PID
                strError = "Product ID hasn't been customized."
            Case SLApi.SL_EXCHAGE_KEY_FAILED
                strError = "Failed to exchange communication key."
            Case SLApi.SL_PWD_LOCKED
                strError = "Password has been locked."
            Case SLApi.SL_PID_SET_COUNT_OVERFLOW
                strError = "Product ID has been locked."
            Case SLApi.SL_CLK_NOT_SUPPORT
                strError = "Internal clock is unsupported."
            Case SLApi.SL_MEMORY_ERROR
                strError = "SLAPI allocating memory failed."
            Case SLApi.SL_SYNC_ERROR
                strError = "Synchronization error."
            Case SLApi.SL_VERIFY_DEVICE_FAILED
                strError = "Verification error when opening device."
            Case SLApi.SL_ALG_NOT_SUPPORTED
                strError = "Unsupported algorithm."
            Case SLApi.SL_INVALID_SEED_SIZE
                strError = "Seed size is out of range."
            Case SLApi.SL_NOT_OPENED
                strError = "Device is not opened or has been reset."
            Case SLApi.SL_DATA_INVALID
                strError = "Inner data has wrong format or value."

            Case SLApi.SL_UNKNOWN_ERROR
                strError = "SLAPI unknown error. Error Code = " + Format(ulError, "X")
        End Select
        GetApiErrorMsg = strError
    End Function

    ''' <summary>
    ''' Returns the number of keys that enumeration reports, or 0 when it fails or finds none. Any
    ''' enumeration error has already been shown by GetSLDeviceList.
    ''' </summary>
    Public Shared Function AnzahlDongle() As Integer
        Dim DeviceList(SLApi.MAX_DEVICE_NUMBER) As SLApi.SLDevice '1.满足用户当前查询dongle数目 2.是用户最多可以插入dongle数目
        Dim DeviceNum As UInt32
        If GetSLDeviceList(DeviceList(0), DeviceNum) = False Then
            AnzahlDongle = 0
            Exit Function
        ElseIf DeviceNum < 1 Then
            AnzahlDongle = 0
            Exit Function
        End If

        AnzahlDongle = DeviceNum
    End Function

    ''' <summary>
    ''' Opens the key at a 1-based position in enumeration order, so DongleNummer 1 selects
    ''' DeviceList(0). The key is opened with FLAG_OPEN_SHARE, and refHandle is set only on success.
    ''' </summary>
    Public Shared Function OpenDongle(ByVal nType As Short, ByRef refHandle As UInt32, ByRef DongleNummer As Integer) As Boolean
        Dim DeviceList(SLApi.MAX_DEVICE_NUMBER) As SLApi.SLDevice '1.满足用户当前查询dongle数目 2.是用户最多可以插入dongle数目
        Dim DeviceNum As UInt32
        Dim pv_ulError As Integer
        Dim pv_ulHandle As UInt32

        If GetSLDeviceList(DeviceList(0), DeviceNum) = False Then
            OpenDongle = False
            Exit Function
        ElseIf DeviceNum < 1 Then
            MsgBox("No Key is found.", vbExclamation)
            OpenDongle = False
            Exit Function
        End If
        Dim I As Short
        Dim MasterKey As Boolean
        I = DongleNummer - 1
        MasterKey = DeviceList(I).devicetype And &H1

        pv_ulError = SLApi.SLOpen(pv_ulHandle, DeviceList(I).developerId, DeviceList(I).productId, DeviceList(I).serialHi, DeviceList(I).serialLo, SLApi.FLAG_OPEN_SHARE, 0)

        If pv_ulError <> SLApi.SL_SUCCESS Then
            MsgBox(GetApiErrorMsg(pv_ulError), vbExclamation)
            OpenDongle = False
            Exit Function
        End If

        refHandle = pv_ulHandle
        OpenDongle = True
    End Function

    ''' <summary>
    ''' Opens the first enumerated key whose low devicetype bit equals nType: 0 for an end-user key,
    ''' 1 for a master key.
    ''' </summary>
    Public Shared Function OpenDongle(ByVal nType As Short, ByRef refHandle As UInt32) As Boolean
        Dim DeviceList(SLApi.MAX_DEVICE_NUMBER) As SLApi.SLDevice '1.满足用户当前查询dongle数目 2.是用户最多可以插入dongle数目
        Dim I As Int16
        Dim DeviceNum As UInt32
        Dim pv_ulError As Integer
        Dim pv_ulHandle As UInt32

        If GetSLDeviceList(DeviceList(0), DeviceNum) = False Then
            OpenDongle = False
            Exit Function
        ElseIf DeviceNum < 1 Then
            MsgBox("No Key is found.", vbExclamation)
            OpenDongle = False
            Exit Function
        End If

        For I = 0 To DeviceNum - 1
            If nType = (DeviceList(I).devicetype And &H1) Then
                Exit For
            End If
        Next I

        If I >= DeviceNum Then
            If nType = 0 Then
                MsgBox("No valid Enduser Key is found.", vbExclamation)
            Else
                MsgBox("No valid Master Key is found.", vbExclamation)
            End If

            OpenDongle = False
            Exit Function
        End If

        pv_ulError = SLApi.SLOpen(pv_ulHandle, DeviceList(I).developerId, DeviceList(I).productId, DeviceList(I).serialHi, DeviceList(I).serialLo, SLApi.FLAG_OPEN_SHARE, 0)

        If pv_ulError <> SLApi.SL_SUCCESS Then
            MsgBox(GetApiErrorMsg(pv_ulError), vbExclamation)
            OpenDongle = False
            Exit Function
        End If

        refHandle = pv_ulHandle
        OpenDongle = True
    End Function

    ''' <summary>
    ''' Fills the array whose first element is passed as DeviceList and sets DeviceNum to the count
    ''' found. pv_ulLen starts at 0 and is passed ByRef, so the retry on SL_INSUFFICIENT_BUFFER
    ''' reuses the length the first call left.
    ''' </summary>
    Public Shared Function GetSLDeviceList(ByRef DeviceList As SLApi.SLDevice, ByRef DeviceNum As UInt32) As Boolean
        Dim pv_bSuccess As Boolean
        Dim pv_ulLen As UInt32
        Dim pv_ulError As Integer

        DeviceNum = 1
        pv_ulLen = 0
        pv_ulError = SLApi.SLEnum(0, 0, DeviceList, pv_ulLen, 0)
        If pv_ulError = SLApi.SL_INSUFFICIENT_BUFFER Then
            pv_ulError = SLApi.SLEnum(0, 0, DeviceList, pv_ulLen, 0)
        End If

        If pv_ulError <> SLApi.SL_SUCCESS Then
            MsgBox(GetApiErrorMsg(pv_ulError), vbExclamation)
            pv_bSuccess = False
        Else
            pv_bSuccess = True
        End If

        ' SLEnum reports bytes and each SLDevice is 20 bytes, so 40 bytes means 2 devices. Zero
        ' devices makes the result False even after a successful call, and no message is shown.
        DeviceNum = pv_ulLen / 20
        If DeviceNum = 0 Then pv_bSuccess = False
        GetSLDeviceList = pv_bSuccess
    End Function

    ''' <summary>
    ''' Uses only the given developer and product ids, with zero for both serial halves, and writes
    ''' the handle straight into refHandle.
    ''' </summary>
    Public Shared Function OpenSpecifiedDongle(ByVal ulDeveloperID As UInt32, ByVal ulProductID As UInt32, ByRef refHandle As UInt32) As Boolean
        Dim pv_ulError As Integer
        pv_ulError = SLApi.SLOpen(refHandle, ulDeveloperID, ulProductID, 0, 0, SLApi.FLAG_OPEN_SHARE, 0)
        If pv_ulError <> SLApi.SL_SUCCESS Then
            MsgBox(GetApiErrorMsg(pv_ulError), vbExclamation)
            OpenSpecifiedDongle = False
            Exit Function
        End If
        OpenSpecifiedDongle = True
    End Function

    ''' <summary>
    ''' Builds a trial license for license id 1 and returns the activation code for the key with
    ''' serial ulSN1/ulSN2 as one character per byte.
    ''' </summary>
    Public Shared Function GenActCodeString(ByVal ulHandle As UInt32, ByVal ulSN1 As UInt32, ByVal ulSN2 As UInt32, ByVal ulCount As UInt32, ByVal ulTrialDays As UInt32, ByRef strActCode As String) As Boolean
        Dim pv_ulError As Integer
        Dim pv_ulSize As UInt32
        Dim pv_ulLicenseId As UInt32
        Dim pv_sActCode(38) As Byte
        Dim pv_sLicense As SLApi.SL_LICENSE

        ' The flag bits are distinct, so Xor sets them; Flag starts at &HA000, active with trial
        ' days.
        pv_sLicense.Flag = SLApi.SL_LIC_FLAG_ACTIVE Xor SLApi.SL_LIC_FLAG_TRIAL_DAY
        pv_sLicense.trialDay = ulTrialDays
        ' A count that fits in 16 bits also sets the execution-count bit: ulCount 5 gives Flag
        ' &HE000 and count 5, while ulCount 70000 leaves Flag &HA000 and count 0.
        If ulCount <= UInt16.MaxValue Then
            pv_sLicense.Flag = pv_sLicense.Flag Xor SLApi.SL_LIC_FLAG_EXC_COUNT
            pv_sLicense.count = ulCount
        Else
            pv_sLicense.count = 0
        End If
        pv_ulSize = 0
        pv_ulLicenseId = 1
        ' pv_sActCode has 39 bytes, 0 to 38. The size starts at 0, and the call is repeated once
        ' on SL_INSUFFICIENT_BUFFER with the size the first call left.
        pv_ulError = SLApi.SLGenActivationCode(ulHandle, ulSN1, ulSN2, pv_ulLicenseId, pv_sLicense, pv_sActCode(0), pv_ulSize)
        If pv_ulError = SLApi.SL_INSUFFICIENT_BUFFER Then
            pv_ulError = SLApi.SLGenActivationCode(ulHandle, ulSN1, ulSN2, pv_ulLicenseId, pv_sLicense, pv_sActCode(0), pv_ulSize)
        End If

        If pv_ulError <> SLApi.SL_SUCCESS Then
            MsgBox(GetApiErrorMsg(pv_ulError), vbExclamation)
            GenActCodeString = False
            Exit Function
        End If

        ' Only the first pv_ulSize bytes written by the native call become the string.
        strActCode = SLApiCommon.GetStringOfBytes(pv_sActCode, pv_ulSize)
        GenActCodeString = True
    End Function

    ''' <summary>
    ''' Uses the same size-query pattern as GenActCodeString, here for a time-sync code in a 39-byte
    ''' buffer.
    ''' </summary>
    Public Shared Function GenSyncCodeString(ByVal ulHandle As UInt32, ByVal ulSnHi As UInt32, ByVal ulSnLo As UInt32, ByRef strSyncCode As String) As Boolean
        Dim pv_ulError As Integer
        Dim pv_ulLen As UInt32
        Dim pv_sSyncCode(38) As Byte
        pv_ulLen = 0
        pv_ulError = SLApi.SLGenTimeSyncCode(ulHandle, ulSnHi, ulSnLo, pv_sSyncCode(0), pv_ulLen)
        If pv_ulError = SLApi.SL_INSUFFICIENT_BUFFER Then
            pv_ulError = SLApi.SLGenTimeSyncCode(ulHandle, ulSnHi, ulSnLo, pv_sSyncCode(0), pv_ulLen)
        End If

        If pv_ulError <> SLApi.SL_SUCCESS Then
            MsgBox(GetApiErrorMsg(pv_ulError), vbExclamation)
            GenSyncCodeString = False
            Exit Function
        End If

        strSyncCode = SLApiCommon.GetStringOfBytes(pv_sSyncCode, pv_ulLen)
        GenSyncCodeString = True
    End Function

    ''' <summary>
    ''' Encrypts the 16-byte ASCII block "demotooldemotool" with AES-128 under license id 0 and
    ''' returns the result as a comma-separated &amp;H list.
    ''' </summary>
    Public Shared Function GenerateSignature(ByVal ulHandle As UInt32, ByRef strSignature As String) As Boolean
        Dim pv_ulError As Integer
        Dim pv_sSignature(16) As Byte
        Dim pv_sEncryptData() As Byte
        pv_sEncryptData = System.Text.Encoding.ASCII.GetBytes("demotooldemotool")

        ' The input is exactly one 16-byte AES block. pv_sSignature has 17 slots, 0 to 16, of
        ' which the first 16 are formatted.
        pv_ulError = SLApi.SLEncrypt(ulHandle, 0, pv_sEncryptData(0), pv_sSignature(0), (SLApi.SL_ALG_AES_128))
        If pv_ulError <> SLApi.SL_SUCCESS Then
            MsgBox(GetApiErrorMsg(pv_ulError), vbExclamation)
            GenerateSignature = False
            Exit Function
        End If
        strSignature = SLApiCommon.GetHexStringOfBytes(pv_sSignature, 16)
        GenerateSignature = True
    End Function
End Class
End Namespace
