' Declares the managed side of the native enkysl dongle interface: status codes, bit-flag
' constants, interop structures and Declare entry points, plus one user32 call. Every native
' function returns an Integer status that callers compare with SL_SUCCESS. Every SL function other
' than SLEnum and SLOpen takes as its first argument the UInt32 handle that SLOpen writes out, so
' a device must be opened before anything else is done with it. Byte buffers are passed ByRef as
' their first element, so the native side works on the caller's array in place. Structures are
' passed ByRef, either as input or to be filled.
Namespace Start

''' <summary>
''' Holds only constants, nested structures and Declare statements, so it keeps no state between
''' calls.
''' </summary>
Public Class SLApi
    ''' <summary>
    ''' Status codes run upward from &amp;H80000000 with the high bit set, so success is not zero
    ''' and results must be compared with SL_SUCCESS, never with 0. As Integer literals these values
    ''' are negative; for example, &amp;H80000001 is -2147483647.
    ''' </summary>
    Public Const SL_SUCCESS As Integer = &H80000000
    Public Const SL_INVALID_PARAMETER As Integer = &H80000001
    Public Const SL_NO_KEY As Integer = &H80000002
    Public Const SL_OPEN_FAILED As Integer = &H80000003
    Public Const SL_KEY_BUSY As Integer = &H80000004
    Public Const SL_INVALID_HANDLE As Integer = &H80000005
    Public Const SL_INSUFFICIENT_BUFFER As Integer = &H80000006
    Public Const SL_ACCESS_DENIED As Integer = &H80000007
    Public Const SL_OUT_OF_RANGE As Integer = &H80000008
    Public Const SL_WRONG_PWD As Integer = &H80000009
    Public Const SL_INVALID_LICENSE As Integer = &H8000000A
    Public Const SL_LICENSE_NOT_ACTIVE As Integer = &H8000000B
    Public Const SL_BAD_UPDATE_PKG As Integer = &H8000000C
    Public Const SL_COMM_ERROR As Integer = &H8000000D
    Public Const SL_EEPROM_ERROR As Integer = &H8000000E
    Public Const SL_LICENSE_EXPIRED As Integer = &H8000000F
    Public Const SL_TIME_ERROR As Integer = &H80000010
    Public Const SL_NOT_SET_PID As Integer = &H80000011
    Public Const SL_EXCHAGE_KEY_FAILED As Integer = &H80000012
    Public Const SL_PWD_LOCKED As Integer = &H80000013
    Public Const SL_PID_SET_COUNT_OVERFLOW As Integer = &H80000014
    Public Const SL_CLK_NOT_SUPPORT As Integer = &H80000015
    Public Const SL_MEMORY_ERROR As Integer = &H80000016
    Public Const SL_SYNC_ERROR As Integer = &H80000017
    Public Const SL_VERIFY_DEVICE_FAILED As Integer = &H80000018
    Public Const SL_ALG_NOT_SUPPORTED As Integer = &H80000019
    Public Const SL_INVALID_SEED_SIZE As Integer = &H8000001A
    Public Const SL_NOT_OPENED As Integer = &H8000001B
    Public Const SL_DATA_INVALID As Integer = &H8000001C
    ''' <summary>
    ''' This is the one code outside the consecutive run from &amp;H80000000 to &amp;H8000001C.
    ''' </summary>
    Public Const SL_UNKNOWN_ERROR As Integer = &H800000FF

    Public Const SL_MEM_BLOCK_NUM As Integer = 2
    ''' <summary>
    ''' Memory permission flags are separate bits from &amp;H8000 down to &amp;H400, so several can
    ''' be combined with Or and tested with And.
    ''' </summary>
    Public Const MEM_ADMIN_READ As Integer = &H8000
    Public Const MEM_ADMIN_WRITE As Integer = &H4000
    Public Const MEM_USER_READ As Integer = &H2000
    Public Const MEM_USER_WRITE As Integer = &H1000
    Public Const MEM_ANONYMOUS_READ As Integer = &H800
    Public Const MEM_ANYOYMOUS_WRITE As Integer = &H400

    ''' <summary>
    ''' Device types are bit values; the helper tests devicetype And &amp;H1, which picks out
    ''' SL_DEVICE_TYPE_MASTER.
    ''' </summary>
    Public Const SL_DEVICE_TYPE_NORMAL As Integer = 0
    Public Const SL_DEVICE_TYPE_MASTER As Integer = 1
    Public Const SL_DEVICE_TYPE_CLOCK As Integer = 2      ' Not support yet
    Public Const SL_DEVICE_TYPE_NETWORK As Integer = 4

    ''' <summary>
    ''' Algorithm identifiers are distinct bits. SL_ALG_AES_128 is also passed, narrowed to a Byte,
    ''' as the algorithm flag of SLEncrypt.
    ''' </summary>
    Public Const SL_ALG_AES_128 As Integer = &H1
    Public Const SL_ALG_AES_256 As Integer = &H4
    Public Const SL_ALG_RSA_1024 As Integer = &H100
    Public Const SL_ALG_RSA_2048 As Integer = &H200
    Public Const SL_ALG_MD5 As Integer = &H10000
    Public Const SL_ALG_SHA1 As Integer = &H20000

    ''' <summary>
    ''' License flags are distinct bits of SL_LICENSE.Flag, which is why GenActCodeString can
    ''' combine them with Xor. ACTIVE Xor TRIAL_DAY gives &amp;HA000, and adding EXC_COUNT gives
    ''' &amp;HE000.
    ''' </summary>
    Public Const SL_LIC_FLAG_ACTIVE As Integer = &H8000
    Public Const SL_LIC_FLAG_EXC_COUNT As Integer = &H4000
    Public Const SL_LIC_FLAG_TRIAL_DAY As Integer = &H2000
    Public Const SL_LIC_FLAG_EXP_DATE As Integer = &H1000
    Public Const SL_LIC_FLAG_USED As Integer = &H800

    Public Const SL_UPT_ACTIVE_CODE As Integer = 1
    Public Const SL_UPT_TIME As Integer = 2
    Public Const SL_UPT_MEMORY As Integer = 4


    ''' <summary>
    ''' Lower and upper bounds for a seed length; the helper's message for SL_INVALID_SEED_SIZE
    ''' reports a seed size out of range.
    ''' </summary>
    Public Const SL_MAX_SEED_LEN As Integer = 30
    Public Const SL_MIN_SEED_LEN As Integer = 16

    Public Const SL_LED_ON As Integer = 0
    Public Const SL_LED_OFF As Integer = 1
    Public Const SL_LED_FLASH As Integer = 2

    ''' <summary>
    ''' Password type selector, passed as the Byte type argument of SLVerifyPwd and SLChangePwd.
    ''' </summary>
    Public Const SL_PWD_TYPE_DEV As Integer = 0
    Public Const SL_PWD_TYPE_USER As Integer = 1
    Public Const SL_PWD_SIZE As Integer = 16

    ''' <summary>
    ''' Declared without a type, these take Integer from their literals. Callers pass them to the
    ''' Byte mode argument of SLOpen, where &amp;H40 and &amp;H80 still fit.
    ''' </summary>
    Public Const FLAG_OPEN_SHARE = &H40
    Public Const FLAG_OPEN_EXCLUSIVE = &H0
    Public Const FLAG_OPEN_FORCE = &H80

    Public Const SL_AES_128 As Integer = 1

    ''' <summary>
    ''' VB array bounds are upper bounds, so the helper's DeviceList(MAX_DEVICE_NUMBER) arrays have
    ''' 17 slots, 0 through 16.
    ''' </summary>
    Public Const MAX_DEVICE_NUMBER = 16
    Public Const CONTEXT_SIZE = 20
    Public Const DONGLE_TYPE_USER = 0
    Public Const DONGLE_TYPE_MASTER = 1

    Public Const DEMO_RODATA_LEN = 100
    ''' <summary>
    ''' Standard Windows close message, for use with PostMessage below.
    ''' </summary>
    Public Const WM_CLOSE = &H10

    ''' <summary>
    ''' Layout of one enumerated device: five UInt32 fields, 20 bytes in all, which is why
    ''' GetSLDeviceList divides the byte length returned by SLEnum by 20.
    ''' </summary>
    Public Structure SLDevice
        Dim devicetype As UInt32
        Dim developerId As UInt32
        Dim productId As UInt32
        Dim serialHi As UInt32
        Dim serialLo As UInt32
    End Structure

    ''' <summary>
    ''' Calendar date as three 16-bit fields, embedded in SL_LICENSE as the expiry date.
    ''' </summary>
    Public Structure SL_DATE
        Dim syear As Int16
        Dim smonth As Int16
        Dim sday As Int16
    End Structure

    ''' <summary>
    ''' License record passed to SLWriteLicense, SLQueryLicense and SLGenActivationCode. Flag marks
    ''' which limit fields apply; GenActCodeString sets the EXC_COUNT bit together with count.
    ''' </summary>
    Public Structure SL_LICENSE
        Dim Flag As UInt16
        Dim count As UInt16
        Dim trialDay As UInt16
        Dim expiredDate As SL_DATE
        Dim maxNetworkUsage As UInt16
    End Structure

    Public Structure SLMemAttr
        Dim size As Int16
        Dim attribute As UInt32
    End Structure

    Public Structure SLDeviceInfo
        Dim version As UInt32
        Dim type As UInt32
        Dim developerId As UInt32
        Dim productId As UInt32
        Dim serialHi As UInt32
        Dim serialLo As UInt32
        Dim algs As UInt32
        Dim maxLicenseNum As UInt32
        Dim maxNetworkUserNum As UInt32
        Dim memBlockNum As UInt32
        ''' <summary>
        ''' The attribute marks attrs for marshalling as an embedded structure inside SLDeviceInfo,
        ''' which SLGetDeviceInfo fills.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)> _
        Public attrs As SLMemAttr
    End Structure

#Region "Public DllImport"
    ''' <summary>
    ''' GetSLDeviceList passes DeviceList(0) here and reads the number of bytes written back from
    ''' refulSize.
    ''' </summary>
    Declare Function SLEnum Lib "enkysl" (ByVal ulDeveloperID As UInt32, ByVal ulProductID As UInt32, ByRef refSLDevice As SLDevice, ByRef refulSize As UInt32, ByVal ucFlag As Byte) As Integer
    ''' <summary>
    ''' The new handle is written to pulSLHandle, and ucMode takes a FLAG_OPEN_* value.
    ''' </summary>
    Declare Function SLOpen Lib "enkysl" (ByRef pulSLHandle As UInt32, ByVal ulDeveloperID As UInt32, ByVal ulProductID As UInt32, ByVal ulSerialHi As UInt32, ByVal ulSerialLo As UInt32, ByVal ucMode As Byte, ByVal ucFlag As Byte) As Integer
    Declare Function SLClose Lib "enkysl" (ByVal ulSLHandle As UInt32) As Integer
    Declare Function SLGetDeviceInfo Lib "enkysl" (ByVal SLHandle As UInt32, ByRef Deviceinfo As SLDeviceInfo) As Integer
    Declare Function SLReset Lib "enkysl" (ByVal Hanlde As UInt32) As Integer
    Declare Function SLLedCtrl Lib "enkysl" (ByVal ulHandle As UInt32, ByVal ulLEDStatus As UInt32, ByVal ulVal As UInt32) As Integer
    Declare Function SLVerifyPwd Lib "enkysl" (ByVal SLHandle As UInt32, ByRef Passwd As Byte, ByVal ucPwdType As Byte, ByRef RetryTimes As UInt32) As Integer
    Declare Function SLChangePwd Lib "enkysl" (ByVal SLHanlde As UInt32, ByRef Passwd As Byte, ByVal PwdType As Byte) As Integer
    Declare Function SLWriteLicense Lib "enkysl" (ByVal SLHandle As UInt32, ByVal LicenseId As UInt32, ByRef License As SL_LICENSE) As Integer
    Declare Function SLQueryLicense Lib "enkysl" (ByVal SLHandle As UInt32, ByVal LicenseId As UInt32, ByRef License As SL_LICENSE) As Integer
    Declare Function SLGetLicense Lib "enkysl" (ByVal SLHandle As UInt32, ByVal LicenseId As UInt32, ByRef LicSesData As UInt32) As Integer
    Declare Function SLFreeLicense Lib "enkysl" (ByVal SLHanlde As UInt32, ByVal LicSesData As UInt32) As Integer
    ''' <summary>
    ''' The buffer is given as its first Byte ByRef plus an explicit length, so the length must not
    ''' exceed the array the caller passes.
    ''' </summary>
    Declare Function SLWriteMemory Lib "enkysl" (ByVal SLHandle As UInt32, ByVal Address As UInt32, ByRef ReadOnlyData As Byte, ByVal DadaLen As UInt32) As Integer
    Declare Function SLReadMemory Lib "enkysl" (ByVal SLHandle As UInt32, ByVal Address As UInt32, ByRef ReadOnlyData As Byte, ByVal DataLen As UInt32) As Integer
    Declare Function SLEncrypt Lib "enkysl" (ByVal ulSLHandle As UInt32, ByVal ulLicenseId As UInt32, ByRef pucPlaintext As Byte, ByRef pucCiphertext As Byte, ByVal ucAlgoFlag As Byte) As Integer
    Declare Function SLDecrypt Lib "enkysl" (ByVal ulSLHandle As UInt32, ByVal ulLicenseId As UInt32, ByRef pucCiphertext As Byte, ByRef pucPlaintext As Byte, ByVal ucAlgoFlag As Byte) As Integer
    Declare Function SLUpdate Lib "enkysl" (ByVal SLHanlde As UInt32, ByRef UpdateBuffer As Byte, ByVal Flag As Byte, ByVal bufferLen As UInt32) As Integer
    Declare Function SLSetProductId Lib "enkysl" (ByVal ulSLHandle As UInt32, ByRef pucSeed As Byte, ByVal ulSeedLen As UInt32, ByRef refPid As UInt32) As Integer

    ''' <summary>
    ''' The helpers pass the size ByRef starting at 0 and call again when the first call returns
    ''' SL_INSUFFICIENT_BUFFER.
    ''' </summary>
    Declare Function SLGenActivationCode Lib "enkysl" (ByVal ulSLHandle As UInt32, ByVal ulSerialHi As UInt32, ByVal ulSerialLo As UInt32, ByVal ulLicenseId As UInt32, ByRef refLicense As SL_LICENSE, ByRef refActivationCode As Byte, ByRef refSize As UInt32) As Integer
    Declare Function SLGenTimeSyncCode Lib "enkysl" (ByVal ulSLHandle As UInt32, ByVal ulSerialHi As UInt32, ByVal ulSerialLo As UInt32, ByRef refTimeSyncCode As Byte, ByRef refulSize As UInt32) As Integer
    Declare Function SLGenMemoryUptPkg Lib "enkysl" (ByVal ulSLHandle As UInt32, ByVal ulSerialHi As UInt32, ByVal ulSerialLo As UInt32, ByRef pucData As Byte, ByVal ulDataSize As UInt32, ByRef pucMemPkg As Byte, ByRef pulSize As UInt32) As Integer
    ''' <summary>
    ''' PostMessageA from user32, declared with 32-bit arguments.
    ''' </summary>
    Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As UInt32, ByVal wMsg As UInt32, ByVal wParam As UInt32, ByVal lParam As UInt32) As Integer

#End Region
End Class
End Namespace
