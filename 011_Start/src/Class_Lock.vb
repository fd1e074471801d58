' Decides whether the calling program may run, by two routes that fill the same result fields. The
' dongle route reads a licence bit mask and an optional expiry day from the dongle through
' MatrixAPI. The key-file route loads a key file into one shared sevLock instance, then weighs
' registration, module bits, the machine's volume ID and days used. Both routes write
' DLL_Lizenznummer and DLL_Restlaufzeit, which callers then read through the public properties.
' Each dongle helper opens and releases the Matrix API on its own, so they can be called in any
' order. Reversible digit-based string encoding and Base64 image helpers sit alongside.
Imports Start.Hardlock_Matrix_API
Imports System.IO
Imports sevSoft

Namespace Start
Public Class Class_Lock

    ''' <summary>
    ''' Backing fields for the public properties; the check methods write DLL_Benutzername,
    ''' DLL_Lizenznummer and DLL_Restlaufzeit directly, so the properties show the outcome of the
    ''' last check.
    ''' </summary>
    Private DLL_Key As String
    Private DLL_Programmnummer As Integer
    Private DLL_Benutzername As String
    Private DLL_Lizenznummer As String
    ''' <summary>
    ''' Remaining days; both check routes use 10000 for "no time limit", and the dongle route uses 0
    ''' for an expiry day already passed.
    ''' </summary>
    Private DLL_Restlaufzeit As Integer
    Private DLL_Laufzeit As Date
    ''' <summary>
    ''' Only the Ergebnis property reads or writes this; no check method here sets it.
    ''' </summary>
    Private DLL_Ergebnis As Boolean

    ''' <summary>
    ''' Last Matrix return code; only Hardlock_Variable_lesen tests it, elsewhere each call simply
    ''' overwrites it.
    ''' </summary>
    Private RetCode As Short
    Private DNG_Count As Short
    ''' <summary>
    ''' Set from Dongle_Count, so reads address the dongle whose number equals the count found on
    ''' DNG_Port.
    ''' </summary>
    Private DNG_Nummer As Short

    Private DNG_SerNr As Integer
    ''' <summary>
    ''' Port selector handed to every Matrix call in this class.
    ''' </summary>
    Private DNG_Port As Short = 85
    ''' <summary>
    ''' Passed to each dongle read; the reads succeed only when it matches what the dongle expects.
    ''' </summary>
    Private UserCode As Integer = 4163305

    '--------OLD--------'
    Private matrix As MatrixAPI
    '------------------'

    '--------NEU--------'
    Private oLock As sevLock
    ''' <summary>
    ''' Values taken from the key file and this machine by Pruefen_Lizenz_Datei; each call
    ''' overwrites them.
    ''' </summary>
    Private oLock_AppID As String
    Private oLock_Name As String
    Private oLock_Lizenznummer As String
    Private oLock_Module As String
    ''' <summary>
    ''' SOLL is the volume ID stored in the key file's user-code field, IST the one read from drive
    ''' C:; a registered licence is accepted only when the two strings are equal.
    ''' </summary>
    Private oLock_VolumenID_SOLL As String
    Private oLock_VolumenID_IST As String
    Private oLock_Anzahl_Tage As Integer


#Region "Lizenzknacker_Lock"

    ''' <summary>
    ''' Creates the dongle wrapper and the single sevLock instance that Pruefen_Lizenz_Datei and
    ''' Lizenz_Datei_Lesen share, so key data loaded by one is seen by the other.
    ''' </summary>
    Public Sub New()
        matrix = New MatrixAPI
        oLock = New sevLock("<sevLock-Lizenzschluessel>")
    End Sub

    '------------------

    <System.ComponentModel.Category("Key")>
    Public Property Key() As String
        Get
            Return DLL_Key
        End Get
        Set(ByVal Value As String)
            DLL_Key = Value
        End Set
    End Property


    <System.ComponentModel.Category("Programmnummer")>
    Public Property Programmnummer() As Integer
        Get
            Return DLL_Programmnummer
        End Get
        Set(ByVal Value As Integer)
            DLL_Programmnummer = Value
        End Set
    End Property


    <System.ComponentModel.Category("Benutzername")>
    Public Property Benutzername() As String
        Get
            Return DLL_Benutzername
        End Get
        Set(ByVal Value As String)
            DLL_Benutzername = Value
        End Set
    End Property


    <System.ComponentModel.Category("Lizenznummer")>
    Public Property Lizenznummer() As String
        Get
            Return DLL_Lizenznummer
        End Get
        Set(ByVal Value As String)
            DLL_Lizenznummer = Value
        End Set
    End Property


    ''' <summary>
    ''' The checks never set this; it holds only what a caller assigns.
    ''' </summary>
    <System.ComponentModel.Category("Laufzeit")>
    Public Property Laufzeit() As Date
        Get
            Return DLL_Laufzeit
        End Get
        Set(ByVal Value As Date)
            DLL_Laufzeit = Value
        End Set
    End Property


    <System.ComponentModel.Category("Restlaufzeit")>
    Public Property Restlaufzeit() As Integer
        Get
            Return DLL_Restlaufzeit
        End Get
        Set(ByVal Value As Integer)
            DLL_Restlaufzeit = Value
        End Set
    End Property


    <System.ComponentModel.Category("Ergebnis")>
    Public Property Ergebnis() As Boolean
        Get
            Return DLL_Ergebnis
        End Get
        Set(ByVal Value As Boolean)
            DLL_Ergebnis = Value
        End Set
    End Property
#End Region

#Region "Passive DNG_Lock"


    ''' <summary>
    ''' Returns True only when a dongle is present, the program's bit is set in dongle variable 5,
    ''' and variable 6 holds either no expiry day or one not yet passed; every other path keeps the
    ''' initial False. Numbers 115, 121, 131 and 141 map to bit positions 1 to 4; any other number
    ''' is used as the bit position itself and must lie in 1 to 32.
    ''' </summary>
    Public Function Pruefen_Hardlock_Matrix(ByVal Programmnummer As Integer) As Boolean

        Pruefen_Hardlock_Matrix = False

        If Programmnummer = 115 Then
            Programmnummer = 1
        End If
        If Programmnummer = 121 Then
            Programmnummer = 2
        End If
        If Programmnummer = 131 Then
            Programmnummer = 3
        End If
        If Programmnummer = 141 Then
            Programmnummer = 4
        End If

        If Dongles_vorhanden() = True Then
            ' The serial is stored even when the licence bit later turns out to be missing.
            DLL_Lizenznummer = Hardlock_Seriennummer_lesen()
            If Hardlock_Matrix_Auswertung_Lizenz(Hardlock_Variable_lesen(5), Programmnummer) = True Then
                ' A stored value of 2000 or less means no expiry day, reported as 10000 remaining
                ' days.
                If Hardlock_Matrix_Auswertung_Laufzeit_Checked(Hardlock_Variable_lesen(6)) = False Then
                    Pruefen_Hardlock_Matrix = True
                    DLL_Restlaufzeit = 10000
                Else
                    ' DateDiff with "d" counts day boundaries from now to the expiry day; a
                    ' negative count means that day is already behind.
                    If DateDiff("d", Now, Hardlock_Matrix_Auswertung_Laufzeit(Hardlock_Variable_lesen(6))) < 0 Then
                        Pruefen_Hardlock_Matrix = False
                        DLL_Restlaufzeit = 0
                    Else
                        Pruefen_Hardlock_Matrix = True
                        ' The +1 counts the expiry day itself: expiry tomorrow gives DateDiff 1
                        ' and 2 remaining days, expiry today gives 1.
                        DLL_Restlaufzeit = 1 + DateDiff("d", Now, Hardlock_Matrix_Auswertung_Laufzeit(Hardlock_Variable_lesen(6)))
                    End If
                End If
            End If
        Else
            Pruefen_Hardlock_Matrix = False
        End If
    End Function

    ''' <summary>
    ''' Opens the API, counts dongles on DNG_Port and releases again; a count of zero and a negative
    ''' error code both yield False.
    ''' </summary>
    Public Function Dongles_vorhanden() As Boolean

        RetCode = matrix.Init_MatrixAPI()
        DNG_Count = matrix.Dongle_Count(DNG_Port)

        If DNG_Count <= 0 Then
            Dongles_vorhanden = False
        Else
            Dongles_vorhanden = True
        End If

        RetCode = matrix.Release_MatrixAPI()

    End Function

    ''' <summary>
    ''' Returns the serial of the dongle numbered by the current count as text, or "" on a negative
    ''' result; error -26 passes silently, any other is shown first.
    ''' </summary>
    Public Function Hardlock_Seriennummer_lesen() As String
        Hardlock_Seriennummer_lesen = ""

        RetCode = matrix.Init_MatrixAPI()

        DNG_Nummer = matrix.Dongle_Count(DNG_Port)

        DNG_SerNr = matrix.Dongle_ReadSerNr(UserCode, DNG_Nummer, DNG_Port)
        If DNG_SerNr < 0 Then
            Select Case DNG_SerNr

                Case Is = -26 '= ERR_MATRIX_ID
                Case Else
                    MsgBox("Fehler " & CStr(DNG_SerNr) & " beim Lesen der Dongle-Seriennummer!")
            End Select

            ' Released on the error path too, because every helper opens its own session.
            RetCode = matrix.Release_MatrixAPI()


            Exit Function
        End If

        Hardlock_Seriennummer_lesen = DNG_SerNr.ToString


        RetCode = matrix.Release_MatrixAPI()


    End Function

    ''' <summary>
    ''' Reads the single value at position Nummer (MaxVar 1) and returns it; a failed read returns
    ''' 0, which the caller sees like a stored 0.
    ''' </summary>
    Public Function Hardlock_Variable_lesen(ByVal Nummer As Integer) As Long


        Dim DataIn As Long
        Hardlock_Variable_lesen = 0

        RetCode = matrix.Init_MatrixAPI()

        DNG_Nummer = matrix.Dongle_Count(DNG_Port)

        ' DataIn goes ByRef so the wrapper can write the read value back into it.
        RetCode = matrix.Dongle_ReadDataEx(UserCode, DataIn, Nummer, 1, DNG_Nummer, DNG_Port)
        If RetCode < 0 Then
            Select Case RetCode

                Case Is = -26 '= ERR_MATRIX_ID
                Case Else
                    MsgBox("Fehler " & CStr(RetCode) & " beim Lesen der Dongle-Daten!")
            End Select

            RetCode = matrix.Release_MatrixAPI()


            Exit Function
        End If

        Hardlock_Variable_lesen = DataIn


        RetCode = matrix.Release_MatrixAPI()

    End Function

    ''' <summary>
    ''' Tests bit Nummer-1 of Lizenz through the table of powers of two. Example: Nummer 3 gives
    ''' mask 4, and Lizenz 6 (binary 110) And 4 is 4, so True. Nummer outside 1 to 32 raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function Hardlock_Matrix_Auswertung_Lizenz(ByVal Lizenz As Long, ByVal Nummer As Integer) As Boolean
        Hardlock_Matrix_Auswertung_Lizenz = False
        Dim Potenz_Decimal() As Long = {1, 2, 4, 8, 16, 32, 64, 128, 256, 512, 1024, 2048, 4096, 8192, 16384, 32768,
                                        65536, 131072, 262144, 524288, 1048576, 2097152, 4194304, 8388608, 16777216,
                                        33554432, 67108864, 134217728, 268435456, 536870912, 1073741824, 2147483648L}
        ' The If treats any non-zero Long from And as True.
        If (Lizenz And Potenz_Decimal(Nummer - 1)) Then
            Hardlock_Matrix_Auswertung_Lizenz = True
        Else
            Hardlock_Matrix_Auswertung_Lizenz = False
        End If

    End Function

    ''' <summary>
    ''' Reads the value as year-day digits: the first four digits give the year, the rest the day
    ''' within it, so a day part of 032 yields 1 January of that year plus 31 days. Values of 2000
    ''' or less return the fallback date literal instead.
    ''' </summary>
    Public Function Hardlock_Matrix_Auswertung_Laufzeit(ByVal JulianischesDatum As Integer) As Date
        Dim I As Integer = 1
        Dim Jahr As Integer
        Dim Tag As Integer
        Dim Datum As Date = "01.01.1900"

        If JulianischesDatum > 2000 Then
            ' Left and Mid turn the Integer into its decimal text implicitly, and assignment
            ' converts the pieces back to Integer.
            Jahr = Microsoft.VisualBasic.Left(JulianischesDatum, 4)
            Tag = Microsoft.VisualBasic.Mid(JulianischesDatum, 5)
            ' The "01.01." & Jahr text is converted to Date using the current culture, so it
            ' relies on a day.month.year format.
            Datum = DateAdd("d", Tag - 1, "01.01." & Jahr)
            Hardlock_Matrix_Auswertung_Laufzeit = Datum
        Else
            Hardlock_Matrix_Auswertung_Laufzeit = "01.01.1900"
        End If

    End Function

    ''' <summary>
    ''' Same threshold as Hardlock_Matrix_Auswertung_Laufzeit; True means an expiry day is stored.
    ''' </summary>
    Public Function Hardlock_Matrix_Auswertung_Laufzeit_Checked(ByVal JulianischesDatum As Integer) As Boolean
        Hardlock_Matrix_Auswertung_Laufzeit_Checked = False

        If JulianischesDatum > 2000 Then
            Hardlock_Matrix_Auswertung_Laufzeit_Checked = True
        Else
            Hardlock_Matrix_Auswertung_Laufzeit_Checked = False
        End If

    End Function
#End Region

#Region "Active_LIZ_Lock"

	''' <summary>
	''' Checks the key file for this computer. A registered file must carry this machine's volume
	''' ID; module bit 32 then unlocks program numbers 115, 121, 131 and 141 with 10000 remaining
	''' days. Otherwise days used are weighed against Anzahl_Tage as a trial period. Exceptions are
	''' shown and yield False.
	''' </summary>
	Public Function Pruefen_Lizenz_Datei(ByVal Hersteller As String,
									ByVal Lizenzdatei As String,
									ByVal Anzahl_Tage As Integer,
									ByVal Programmnummer As Integer) As Boolean
		Try

			Dim meinLock As sevLock

			' Only a second reference to the shared oLock, so settings made here stay on oLock
			' after the call.
			meinLock = oLock

			meinLock.UserMode = sevLock.sevLockUserMode.sevULocal
			meinLock.AppId = Hersteller
			' The error code is captured before the key file is read and tested at the end; 7
			' leads to the date-reset warning and marks the lock expired.
			Dim F = meinLock.ErrCode
			' Cleared first so an Expired flag from an earlier call does not carry over.
			meinLock.Expired = False
			Lizenz_Datei_Lesen(Lizenzdatei)

			oLock_AppID = meinLock.AppId
			oLock_Name = meinLock.UserData(sevLock.sevLockUserData.sevuUsername)
			oLock_Lizenznummer = meinLock.UserData(sevLock.sevLockUserData.sevuSerial)
			oLock_Module = meinLock.UserData(sevLock.sevLockUserData.sevuModules)
			' The hardware ID comes from drive C: only.
			oLock_VolumenID_IST = meinLock.VolumeID("C:").ToString
			oLock_VolumenID_SOLL = meinLock.UserData(sevLock.sevLockUserData.sevuUsercode)
			oLock_Anzahl_Tage = Val(meinLock.DaysUsed)

			If meinLock.IsRegistered = True Then
				If oLock_VolumenID_SOLL = oLock_VolumenID_IST Then
					DLL_Benutzername = oLock_Name
					DLL_Lizenznummer = oLock_Lizenznummer
					DLL_Restlaufzeit = 10000

					' Val stops at the first non-numeric character, so an empty modules field
					' gives 0 and skips the module check.
					Dim Modulwert As Integer = Val(oLock_Module)
					' A Modulwert of 0 or less, or an unlisted program number, leaves the result
					' False and falls through to the day count below.
					Select Case Modulwert
						Case Is > 0
							Select Case Programmnummer
								Case 115 'Modul Krankenhausbehandlung
									If Modulwert And 32 Then
										Pruefen_Lizenz_Datei = True
									Else
										Pruefen_Lizenz_Datei = False
									End If
								Case 121 'Modul Heimdatesnübermittlung
									If Modulwert And 32 Then
										Pruefen_Lizenz_Datei = True
									Else
										Pruefen_Lizenz_Datei = False
									End If
								Case 131 'Modul GEG
									If Modulwert And 32 Then
										Pruefen_Lizenz_Datei = True
									Else
										Pruefen_Lizenz_Datei = False
									End If
								Case 141 'Modul Ambulantedatensätze
									If Modulwert And 32 Then
										Pruefen_Lizenz_Datei = True
									Else
										Pruefen_Lizenz_Datei = False
									End If
							End Select

					End Select

					If Pruefen_Lizenz_Datei = False Then
						' Example: Anzahl_Tage 30 with 10 days used gives 30 + 1 - 10 = 21; 31
						' days used exceed 30 and end as expired.
						DLL_Restlaufzeit = Anzahl_Tage + 1 - oLock_Anzahl_Tage
						If oLock_Anzahl_Tage > Anzahl_Tage Then
							Pruefen_Lizenz_Datei = False
							meinLock.Expired = True
							MsgBox("Die Lizenzzeit ist abgelaufen!" & vbCrLf & vbCrLf _
								  & "Die Software wird beendet. Dieser Computer hat die Hardware ID: " _
								  & "GEG-" & oLock_VolumenID_IST)

						Else
							' A trial length of exactly 20 returns False even inside the period,
							' while the remaining days are still reported.
							If Anzahl_Tage = 20 Then
								Pruefen_Lizenz_Datei = False
							Else
								Pruefen_Lizenz_Datei = True
							End If


						End If
					End If

				Else
					MsgBox("Die Freischaltdatei ist für eine andere Hardware ID erstellt worden. Dieser Computer hat die Hardware ID: " _
						   & "GEG-" & oLock_VolumenID_IST)

					' A key file made for another machine is deleted, so the next call takes the
					' unregistered path.
					If File.Exists(Lizenzdatei) = True Then
						Kill(Lizenzdatei)
					End If
				End If

			Else
				' Unregistered: the licence number becomes this computer's volume ID, and the same
				' day-count rule decides.
				DLL_Restlaufzeit = Anzahl_Tage + 1 - oLock_Anzahl_Tage
				DLL_Lizenznummer = oLock_VolumenID_IST
				If oLock_Anzahl_Tage > Anzahl_Tage Then
					Pruefen_Lizenz_Datei = False
					meinLock.Expired = True
					MsgBox("Die Lizenzzeit ist abgelaufen!" & vbCrLf & vbCrLf _
						  & "Die Software wird beendet. Dieser Computer hat die Hardware ID: " _
						  & "GEG-" & oLock_VolumenID_IST)

				Else
					If Anzahl_Tage = 20 Then
						Pruefen_Lizenz_Datei = False
					Else
						Pruefen_Lizenz_Datei = True
					End If


				End If
			End If

			If F = 7 Then
				MsgBox("ACHTUNG! Systemdatum wurde zurückgesetzt!")
				meinLock.Expired = True
			End If
			' Clears only the local reference; oLock keeps its state.
			meinLock = Nothing


		Catch ex As Exception
			' Inside the Catch, Err.Number and Err.Description describe the caught exception.
			MsgBox("Es ist ein Fehler aufgetreten!" & vbCrLf & vbCrLf &
			"Fehlernummer: " + CStr(Err.Number) + vbCrLf +
			Err.Description + vbCrLf +
			ex.StackTrace + vbCrLf +
			ex.Source, MsgBoxStyle.Critical, "Fehler")
			Pruefen_Lizenz_Datei = False
		End Try


    End Function

    ''' <summary>
    ''' Loads the key file into the shared oLock and does nothing when the path does not exist. A
    ''' failed ReadKeyFile is shown with its error code; exceptions with error numbers 5 or 57 are
    ''' reported as a wrong key file.
    ''' </summary>
    Private Sub Lizenz_Datei_Lesen(ByVal Lizenzdatei As String)
		Static sfile As String
		Try
			If File.Exists(Lizenzdatei) = True Then
				If Len(Lizenzdatei) > 0 Then
					sfile = IO.Path.GetFullPath(Lizenzdatei)
					With oLock
						' The empty Then branch means success needs no action; the loaded data is
						' read later through oLock.
						If .ReadKeyFile(Lizenzdatei, False) = True Then
						Else
							MsgBox("Fehler beim Einlesen des KeyFiles!" & vbNewLine &
								   "Fehlercode: " & .ErrCode & " - " & .ErrCode.ToString,
								   MsgBoxStyle.Critical)
						End If
					End With

				End If
			End If

		Catch ex As Exception
			Select Case Err.Number
				Case Is = 5, 57
					MsgBox("Bei dieser Datei handelt es sich nicht um die richtige Key Datei!" & vbCrLf & vbCrLf &
							   "Bitte laden Sie die richtige Key Datei.", MsgBoxStyle.Critical, "Fehler")
				Case Else
					MsgBox("Es ist ein Fehler aufgetreten!" & vbCrLf & vbCrLf &
						   "Fehlernummer: " & CStr(Err.Number) & vbCrLf &
						   Err.Description & vbCrLf &
						   ex.StackTrace, MsgBoxStyle.Critical, "Fehler")
			End Select
		End Try
    End Sub

    ''' <summary>
    ''' Writes each character's ASCII code as decimal digits preceded by one digit giving their
    ''' count, so "AB" becomes "265266". With AlphaEncoding each digit d is then replaced by Chr(d +
    ''' 147), one character per digit.
    ''' </summary>
    Public Function EncryptString(ByVal StringToEncrypt As String, Optional ByVal AlphaEncoding As Boolean = False) As String

        Dim EncryptedString As String
        EncryptedString = ""

        Dim AscText As String
        Dim LengthAsText As String

        For I = 1 To Len(StringToEncrypt)

            'Als erstes wird der Ascii Wert des Zeichen ermittelt
            AscText = Asc(Mid(StringToEncrypt, I, 1))

            'Als nächstes ermittelt man die Anzahl der Buchstaben die die
            'erhaltene Zahl, als Text Dargestellt, besitz, anschließend
            'wird dieser Wert noch addiert
            LengthAsText = CStr(Len(AscText))
            EncryptedString = EncryptedString & LengthAsText & AscText

        Next

        If AlphaEncoding = True Then
            StringToEncrypt = EncryptedString
            EncryptedString = ""

            For I = 1 To Len(StringToEncrypt)
                EncryptedString = EncryptedString & Chr(CDbl(Mid(StringToEncrypt, I, 1)) + 147)
            Next
        End If


        EncryptString = EncryptedString

    End Function

    ''' <summary>
    ''' Reverses EncryptString: with AlphaDecoding each character becomes its code minus 147, then
    ''' the loop takes a one-digit length and that many digits as one character code. "265266"
    ''' yields 65 and 66, so "AB". The loop body runs before its test, so the input must hold at
    ''' least one encoded character.
    ''' </summary>
    Public Function DecryptString(ByVal StringToDecrypt As String, Optional ByVal AlphaDecoding As Boolean = False) As String

        Dim DecryptedString As String
        Dim TempString1 As String


        If AlphaDecoding = True Then
            TempString1 = StringToDecrypt
            StringToDecrypt = ""

            For I = 1 To Len(TempString1)
                StringToDecrypt = StringToDecrypt & CStr(Asc(Mid(TempString1, I, 1)) - 147)
            Next


        End If


        Dim ActualAmountOfCharacters As Integer
        Dim ActualAmountOfCharactersAsText As String

        DecryptedString = ""

        Do
            'Ermittelt die Angabe über die Länge des Textes einer Ascii Zahl
            ActualAmountOfCharacters = CInt(Left(StringToDecrypt, 1))
            StringToDecrypt = Mid(StringToDecrypt, 2)

            'Ermittelt mit diesem Wert die Ascii Zahl
            ActualAmountOfCharactersAsText = Left(StringToDecrypt, ActualAmountOfCharacters)

            'Kürzt den StringToDecrypt um die Anzahl der Zeichen, die die Ascii
            'Zahl hat, sowie die Anzahl der Zeichen um die Länge anzugeben
            StringToDecrypt = Mid(StringToDecrypt, Len(ActualAmountOfCharactersAsText) + 1)

            'Wandelt die Ascii Zahl in ein Zeichen um und fügt diese hinzu
            DecryptedString = DecryptedString & Chr(CInt(ActualAmountOfCharactersAsText))
        Loop Until StringToDecrypt = ""

        DecryptString = DecryptedString

    End Function

    ''' <summary>
    ''' Converts an image to Base64 text with line breaks inserted; returns Nothing for a Nothing
    ''' image, or after showing the error when conversion fails.
    ''' </summary>
    Public Function StringFromImage(ByVal image As System.Drawing.Image) As String
        Dim base64String As String

        Try

            If Not image Is Nothing Then
                Dim converter As New System.Drawing.ImageConverter
                ' ImageConverter produces the image's bytes in its encoded image format.
                Dim imageBytes() As Byte = CType(converter.ConvertTo(image, GetType(Byte())), Byte())
                base64String = Convert.ToBase64String(imageBytes, Base64FormattingOptions.InsertLineBreaks)
                Return base64String

            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reverses StringFromImage; Convert.FromBase64String skips the inserted line breaks. Invalid
    ''' Base64 or image data shows the message and returns Nothing.
    ''' </summary>
    Public Function ImageFromString(ByVal base64String As String) As System.Drawing.Image
        Try

            Dim imageBytes() As Byte = Convert.FromBase64String(base64String)

            If Not imageBytes Is Nothing Then
                Dim converter As New System.Drawing.ImageConverter
                Dim image As System.Drawing.Image = TryCast(converter.ConvertFrom(imageBytes), System.Drawing.Image)
                Return image
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function
#End Region


End Class
End Namespace
