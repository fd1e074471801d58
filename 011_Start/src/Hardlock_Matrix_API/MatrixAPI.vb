' Hides the process bitness from dongle code: the constructor checks the pointer size once, and
' each method forwards its arguments unchanged to Matrix32 or Matrix64 and returns that result.
' Callers open the API with Init_MatrixAPI, make their dongle calls and close it with
' Release_MatrixAPI, as Class_Lock does around each read. The only state is the bitness flag,
' fixed at construction.
Namespace Start.Hardlock_Matrix_API
Public Class MatrixAPI

#Region "VARIABLEN"
    ''' <summary>
    ''' True when the process uses 4-byte pointers; every method then calls Matrix32, otherwise
    ''' Matrix64.
    ''' </summary>
    Private _is64ibt As Boolean = False
#End Region

#Region "NEW"

    ''' <summary>
    ''' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the choice cannot change
    ''' during the instance's life.
    ''' </summary>
    Public Sub New()
        If IntPtr.Size = 4 Then
            _is64ibt = True
        End If
    End Sub

#End Region

#Region "API"

    ''' <summary>
    ''' Class_Lock calls this before every dongle read and pairs it with Release_MatrixAPI.
    ''' </summary>
    Public Function Init_MatrixAPI() As Short
        If _is64ibt = True Then
            Return Matrix32.Init_MatrixAPI
        Else
            Return Matrix64.Init_MatrixAPI
        End If
    End Function

    ''' <summary>
    ''' Closes what Init_MatrixAPI opened; Class_Lock calls it on error paths as well as on success.
    ''' </summary>
    Public Function Release_MatrixAPI() As Short
        If _is64ibt = True Then
            Return Matrix32.Release_MatrixAPI
        Else
            Return Matrix64.Release_MatrixAPI
        End If
    End Function

    ''' <summary>
    ''' Returns the API version number as reported by the library of the current bitness.
    ''' </summary>
    Public Function GetVersionAPI() As Integer
        If _is64ibt = True Then
            Return Matrix32.GetVersionAPI
        Else
            Return Matrix64.GetVersionAPI
        End If
    End Function

    ''' <summary>
    ''' Driver version from the library of the current bitness, returned unchanged.
    ''' </summary>
    Public Function GetVersionDRV() As Integer
        If _is64ibt = True Then
            Return Matrix32.GetVersionDRV
        Else
            Return Matrix64.GetVersionDRV
        End If
    End Function

    ''' <summary>
    ''' USB driver version, forwarded the same way as GetVersionDRV.
    ''' </summary>
    Public Function GetVersionDRV_USB() As Integer
        If _is64ibt = True Then
            Return Matrix32.GetVersionDRV_USB
        Else
            Return Matrix64.GetVersionDRV_USB
        End If
    End Function

    ''' <summary>
    ''' Forwarded as is; ResumePrinterActivity is its counterpart.
    ''' </summary>
    Public Function PausePrinterActivity() As Short
        If _is64ibt = True Then
            Return Matrix32.PausePrinterActivity
        Else
            Return Matrix64.PausePrinterActivity
        End If
    End Function

    ''' <summary>
    ''' Counterpart of PausePrinterActivity, forwarded to the same library.
    ''' </summary>
    Public Function ResumePrinterActivity() As Short
        If _is64ibt = True Then
            Return Matrix32.ResumePrinterActivity
        Else
            Return Matrix64.ResumePrinterActivity
        End If
    End Function

    ''' <summary>
    ''' Returns the address the native layer reports for DNG_Port.
    ''' </summary>
    Public Function GetPortAdr(ByVal DNG_Port As Short) As Short
        If _is64ibt = True Then
            Return Matrix32.GetPortAdr(DNG_Port)
        Else
            Return Matrix64.GetPortAdr(DNG_Port)
        End If
    End Function

    ''' <summary>
    ''' Takes no port or dongle number; the result code is returned unchanged.
    ''' </summary>
    Public Function Dongle_Find() As Short
        If _is64ibt = True Then
            Return Matrix32.Dongle_Find
        Else
            Return Matrix64.Dongle_Find
        End If
    End Function

    ''' <summary>
    ''' Class_Lock treats zero or less as "no dongle" and reuses a positive result as the dongle
    ''' number for later reads.
    ''' </summary>
    Public Function Dongle_Count(ByVal DNG_Port As Short) As Short
        If _is64ibt = True Then
            Return Matrix32.Dongle_Count(DNG_Port)
        Else
            Return Matrix64.Dongle_Count(DNG_Port)
        End If
    End Function

    ''' <summary>
    ''' Version of the dongle numbered DNG_Nummer on DNG_Port.
    ''' </summary>
    Public Function Dongle_Version(ByVal DNG_Nummer As Short,
                                   ByVal DNG_Port As Short) As Integer
        If _is64ibt = True Then
            Return Matrix32.Dongle_Version(DNG_Nummer, DNG_Port)
        Else
            Return Matrix64.Dongle_Version(DNG_Nummer, DNG_Port)
        End If
    End Function

    ''' <summary>
    ''' Model of the dongle selected by DNG_Nummer and DNG_Port.
    ''' </summary>
    Public Function Dongle_Model(ByVal DNG_Nummer As Short,
                                 ByVal DNG_Port As Short) As Short
        If _is64ibt = True Then
            Return Matrix32.Dongle_Model(DNG_Nummer, DNG_Port)
        Else
            Return Matrix64.Dongle_Model(DNG_Nummer, DNG_Port)
        End If
    End Function

    ''' <summary>
    ''' Memory size of the selected dongle, forwarded unchanged.
    ''' </summary>
    Public Function Dongle_MemSize(ByVal DNG_Nummer As Short,
                                   ByVal DNG_Port As Short) As Short
        If _is64ibt = True Then
            Return Matrix32.Dongle_MemSize(DNG_Nummer, DNG_Port)
        Else
            Return Matrix64.Dongle_MemSize(DNG_Nummer, DNG_Port)
        End If
    End Function

    ''' <summary>
    ''' DataIn is ByRef so the value read by the native layer reaches the caller; MaxVar goes
    ''' through as given.
    ''' </summary>
    Public Function Dongle_ReadData(ByVal UserCode As Integer,
                                    ByRef DataIn As Long,
                                    ByVal MaxVar As Short,
                                    ByVal DNG_Nummer As Short,
                                    ByVal DNG_Port As Short) As Short
        If _is64ibt = True Then
            Return Matrix32.Dongle_ReadData(UserCode,
                                            DataIn,
                                            MaxVar,
                                            DNG_Nummer,
                                            DNG_Port)
        Else
            Return Matrix64.Dongle_ReadData(UserCode,
                                            DataIn,
                                            MaxVar,
                                            DNG_Nummer,
                                            DNG_Port)
        End If
    End Function

    ''' <summary>
    ''' Like Dongle_ReadData with an extra Fpos; Class_Lock passes the variable number as Fpos and 1
    ''' as MaxVar.
    ''' </summary>
    Public Function Dongle_ReadDataEx(ByVal UserCode As Integer,
                                      ByRef DataIn As Long,
                                      ByVal Fpos As Short,
                                      ByVal MaxVar As Short,
                                      ByVal DNG_Nummer As Short,
                                      ByVal DNG_Port As Short) As Short
        If _is64ibt = True Then
            Return Matrix32.Dongle_ReadDataEx(UserCode,
                                              DataIn,
                                              Fpos,
                                              MaxVar,
                                              DNG_Nummer,
                                              DNG_Port)
        Else
            Return Matrix64.Dongle_ReadDataEx(UserCode,
                                              DataIn,
                                              Fpos,
                                              MaxVar,
                                              DNG_Nummer,
                                              DNG_Port)
        End If
    End Function

    ''' <summary>
    ''' Write counterpart of Dongle_ReadData; DataOut is passed ByRef as the native signature takes
    ''' it.
    ''' </summary>
    Public Function Dongle_WriteData(ByVal UserCode As Integer,
                                     ByRef DataOut As Long,
                                     ByVal MaxVar As Short,
                                     ByVal DNG_Nummer As Short,
                                     ByVal DNG_Port As Short) As Short
        If _is64ibt = True Then
            Return Matrix32.Dongle_WriteData(UserCode,
                                             DataOut,
                                             MaxVar,
                                             DNG_Nummer,
                                             DNG_Port)
        Else
            Return Matrix64.Dongle_WriteData(UserCode,
                                             DataOut,
                                             MaxVar,
                                             DNG_Nummer,
                                             DNG_Port)
        End If
    End Function

    ''' <summary>
    ''' Write counterpart of Dongle_ReadDataEx, with Fpos and MaxVar forwarded as given.
    ''' </summary>
    Public Function Dongle_WriteDataEx(ByVal UserCode As Integer,
                                       ByRef DataOut As Long,
                                       ByVal Fpos As Short,
                                       ByVal MaxVar As Short,
                                       ByVal DNG_Nummer As Short,
                                       ByVal DNG_Port As Short) As Short
        If _is64ibt = True Then
            Return Matrix32.Dongle_WriteDataEx(UserCode,
                                               DataOut,
                                               Fpos,
                                               MaxVar,
                                               DNG_Nummer,
                                               DNG_Port)
        Else
            Return Matrix64.Dongle_WriteDataEx(UserCode,
                                               DataOut,
                                               Fpos,
                                               MaxVar,
                                               DNG_Nummer,
                                               DNG_Port)
        End If
    End Function

    ''' <summary>
    ''' KeyData is passed ByRef to the native call, together with the user code and dongle
    ''' selection.
    ''' </summary>
    Public Function Dongle_WriteKey(ByVal UserCode As Integer,
                                    ByRef KeyData As Integer,
                                    ByVal DNG_Nummer As Short,
                                    ByVal DNG_Port As Short) As Short
        If _is64ibt = True Then
            Return Matrix32.Dongle_WriteKey(UserCode,
                                            KeyData,
                                            DNG_Nummer,
                                            DNG_Port)
        Else
            Return Matrix64.Dongle_WriteKey(UserCode,
                                            KeyData,
                                            DNG_Nummer,
                                            DNG_Port)
        End If
    End Function

    ''' <summary>
    ''' Returns the serial or a negative error code as Integer; Class_Lock treats any negative
    ''' result as failure and -26 without a message.
    ''' </summary>
    Public Function Dongle_ReadSerNr(ByVal UserCode As Integer,
                                     ByVal DNG_Nummer As Short,
                                     ByVal DNG_Port As Short) As Integer
        If _is64ibt = True Then
            Return Matrix32.Dongle_ReadSerNr(UserCode,
                                             DNG_Nummer,
                                             DNG_Port)
        Else
            Return Matrix64.Dongle_ReadSerNr(UserCode,
                                             DNG_Nummer,
                                             DNG_Port)
        End If
    End Function

    ''' <summary>
    ''' DataBlock is ByRef, so the result of the native call comes back through the same variable.
    ''' </summary>
    Public Function Dongle_EncryptData(ByVal UserCode As Integer,
                                       ByRef DataBlock As Integer,
                                       ByVal DNG_Nummer As Short,
                                       ByVal DNG_Port As Short) As Short
        If _is64ibt = True Then
            Return Matrix32.Dongle_EncryptData(UserCode,
                                               DataBlock,
                                               DNG_Nummer,
                                               DNG_Port)
        Else
            Return Matrix64.Dongle_EncryptData(UserCode,
                                               DataBlock,
                                               DNG_Nummer,
                                               DNG_Port)
        End If
    End Function

    ''' <summary>
    ''' Mirror of Dongle_EncryptData with the same ByRef DataBlock handling.
    ''' </summary>
    Public Function Dongle_DecryptData(ByVal UserCode As Integer,
                                       ByRef DataBlock As Integer,
                                       ByVal DNG_Nummer As Short,
                                       ByVal DNG_Port As Short) As Short
        If _is64ibt = True Then
            Return Matrix32.Dongle_DecryptData(UserCode,
                                               DataBlock,
                                               DNG_Nummer,
                                               DNG_Port)
        Else
            Return Matrix64.Dongle_DecryptData(UserCode,
                                               DataBlock,
                                               DNG_Nummer,
                                               DNG_Port)
        End If
    End Function

    ''' <summary>
    ''' Forwards nAccess and the file name string to the library of the current bitness.
    ''' </summary>
    Public Function SetConfig_MatrixNet(ByVal nAccess As Short,
                                        ByVal nFile As String) As Short
        If _is64ibt = True Then
            Return Matrix32.SetConfig_MatrixNet(nAccess,
                                                nFile)
        Else
            Return Matrix64.SetConfig_MatrixNet(nAccess,
                                                nFile)
        End If
    End Function

    ''' <summary>
    ''' Pairs with LogOut_MatrixNet, which takes the same user code, AppSlot and dongle number.
    ''' </summary>
    Public Function LogIn_MatrixNet(ByVal UserCode As Integer,
                                    ByVal AppSlot As Short,
                                    ByVal DNG_Nr As Short) As Short
        If _is64ibt = True Then
            Return Matrix32.LogIn_MatrixNet(UserCode,
                                            AppSlot,
                                            DNG_Nr)
        Else
            Return Matrix64.LogIn_MatrixNet(UserCode,
                                            AppSlot,
                                            DNG_Nr)
        End If
    End Function

    ''' <summary>
    ''' Counterpart of LogIn_MatrixNet; pass the same values used there.
    ''' </summary>
    Public Function LogOut_MatrixNet(ByVal UserCode As Integer,
                                     ByVal AppSlot As Short,
                                     ByVal DNG_Nr As Short) As Short
        If _is64ibt = True Then
            Return Matrix32.LogOut_MatrixNet(UserCode,
                                             AppSlot,
                                             DNG_Nr)
        Else
            Return Matrix64.LogOut_MatrixNet(UserCode,
                                             AppSlot,
                                             DNG_Nr)
        End If
    End Function


#End Region

End Class
End Namespace
