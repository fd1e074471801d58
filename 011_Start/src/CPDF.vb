' Wraps a native PDF library behind instance methods of the partial class CPDF. Almost every
' method forwards its arguments, together with the instance handle m_Instance, to a matching pdf-
' or ras-prefixed native function. Where a Boolean is returned, any nonzero native result becomes
' True; Int32 and IntPtr results such as handles pass through unchanged. A few members do
' marshaling of their own: CloseAndSignFileExt and CreateBarcodeField fill interop structures, and
' CopyIntPtrArray and ConvToUnicode read unmanaged memory. The font enumeration overloads keep
' their callback delegates in fields, and CMYK is plain managed arithmetic that packs four bytes
' into one Int32.
Imports System.Runtime.InteropServices


Namespace Start
Partial Friend Class CPDF

#Region "Public methods"
    ''' <summary>
    ''' The native result is reduced to a flag: zero gives False, and every other value gives True.
    ''' </summary>
    Public Function ClearAutoTemplates() As Boolean

        Return pdfClearAutoTemplates(m_Instance) <> 0

    End Function

    ''' <summary>
    ''' Being a Sub, it returns nothing to the caller, whatever the native function does.
    ''' </summary>
    Overloads Sub ClearErrorLog()

        pdfClearErrorLog(m_Instance)

    End Sub

    ''' <summary>
    ''' Same nonzero-to-True conversion as the other Boolean wrappers; no error detail reaches the
    ''' caller.
    ''' </summary>
    Public Function ClearHostFonts() As Boolean

        Return pdfClearHostFonts(m_Instance) <> 0

    End Function

    ''' <summary>
    ''' ClipMode and FillMode are handed on as enum values without checks; the result is True only
    ''' for a nonzero native return.
    ''' </summary>
    Overloads Function ClipPath(ByVal ClipMode As TClippingMode, ByVal FillMode As TPathFillMode) As Boolean

        Return pdfClipPath(m_Instance, ClipMode, FillMode) <> 0

    End Function

    ''' <summary>
    ''' The certificate file, password, reason and location strings are forwarded as they are, and
    ''' the whole signing runs inside the single native call.
    ''' </summary>
    Public Overloads Function CloseAndSignFile(ByVal CertFile As String, ByVal Password As String, ByVal Reason As String,
                                               ByVal Location As String) As Boolean

        Return pdfCloseAndSignFile(m_Instance, CertFile, Password, Reason, Location) <> 0

    End Function

    ''' <summary>
    ''' Takes the encryption arguments of CloseFileEx, followed by the signing arguments of
    ''' CloseAndSignFile, in one call. The argument order must match the native declaration:
    ''' passwords, key length and restrictions first, then certificate data.
    ''' </summary>
    Public Overloads Function CloseAndSignFileEx(ByVal OpenPwd As String, ByVal OwnerPwd As String, ByVal KeyLen As TKeyLen,
                                               ByVal Restrict As TRestrictions, ByVal CertFile As String,
                                               ByVal Password As String, ByVal Reason As String, ByVal Location As String) As Boolean

        Return pdfCloseAndSignFileEx(m_Instance, OpenPwd, OwnerPwd, KeyLen, Restrict, CertFile, Password, Reason, Location) <> 0

    End Function

    ''' <summary>
    ''' Signs through an interop structure instead of separate arguments. SigParms is ByRef because,
    ''' on success, the byte arrays Range1 and Range2 are written back into it.
    ''' </summary>
    Overloads Function CloseAndSignFileExt(ByRef SigParms As TPDFSigParms) As Boolean

        ' TPDFSigParms_I is the layout that crosses to native code; it is filled field by field
        ' from the managed SigParms, so a new field in either structure must be copied here too.
        Dim Args As New TPDFSigParms_I
        ' StructSize is taken from Marshal.SizeOf of the structure itself, so it follows any
        ' change to the TPDFSigParms_I layout without editing this line.
        Args.StructSize = Marshal.SizeOf(Args)
        Args.ContactInfoW = SigParms.ContactInfo
        ' The managed Boolean becomes 1 for True or 0 for False, because the interop field is an
        ' integer.
        Args.Encrypt = Convert.ToInt32(SigParms.Encrypt)
        Args.HashType = SigParms.HashType
        Args.KeyLen = SigParms.KeyLen
        Args.LocationW = SigParms.Location
        Args.OpenPwd = SigParms.OpenPwd
        Args.OwnerPwd = SigParms.OwnerPwd
        Args.PKCS7ObjLen = SigParms.PKCS7ObjLen
        Args.ReasonW = SigParms.Reason
        Args.SignerW = SigParms.Signer
        Args.Restrict = SigParms.Restrict
        ' A zero native result returns False at once and leaves SigParms.Range1 and Range2 as the
        ' caller passed them.
        If pdfCloseAndSignFileExt(m_Instance, Args) = 0 Then
            Return False
        Else
            'bytes which come out of the internal signing process
            ReDim SigParms.Range1(Args.Range1Len - 1)
            ' Range1 is sized by ReDim to Range1Len elements (ReDim takes the upper bound, hence
            ' the minus one) and then filled from the unmanaged pointer Args.Range1; for Range1Len
            ' = 100 the array gets indexes 0 to 99.
            Marshal.Copy(Args.Range1, SigParms.Range1, 0, Args.Range1Len)
            ' Range2 is copied the same way only when its length is positive; otherwise the
            ' managed field is set to Nothing, so callers must test it for Nothing before use.
            If Args.Range2Len > 0 Then
                ReDim SigParms.Range2(Args.Range2Len - 1)
                Marshal.Copy(Args.Range2, SigParms.Range2, 0, Args.Range2Len)
            Else
                SigParms.Range2 = Nothing
            End If
            Return True
        End If

    End Function

    ''' <summary>
    ''' Forwards to pdfCloseFile and turns a nonzero result into True.
    ''' </summary>
    Overloads Function CloseFile() As Boolean

        Return pdfCloseFile(m_Instance) <> 0


    End Function

    ''' <summary>
    ''' Like CloseFile, but also passes the open and owner passwords, key length and restrictions to
    ''' the native close call.
    ''' </summary>
    Overloads Function CloseFileEx(ByVal OpenPwd As String, ByVal OwnerPwd As String, ByVal KeyLen As TKeyLen,
                                   ByVal Restrict As TRestrictions) As Boolean

        Return pdfCloseFileEx(m_Instance, OpenPwd, OwnerPwd, KeyLen, Restrict) <> 0


    End Function

    ''' <summary>
    ''' Forwards to pdfCloseImage; only nonzero counts as success.
    ''' </summary>
    Overloads Function CloseImage() As Boolean

        Return pdfCloseImage(m_Instance) <> 0

    End Function
    ''' <summary>
    ''' Takes no handle, unlike CloseImportFileEx, which names the import file to close.
    ''' </summary>
    Overloads Function CloseImportFile() As Boolean

        Return pdfCloseImportFile(m_Instance) <> 0


    End Function

    ''' <summary>
    ''' Handle is an Int32 value handed unchanged to pdfCloseImportFileEx.
    ''' </summary>
    Overloads Function CloseImportFileEx(ByVal Handle As Int32) As Boolean

        Return pdfCloseImportFileEx(m_Instance, Handle) <> 0


    End Function

    ''' <summary>
    ''' FillMode is passed as an enum; the native call decides how the current path is closed and
    ''' filled.
    ''' </summary>
    Overloads Function ClosePath(ByVal FillMode As TPathFillMode) As Boolean

        Return pdfClosePath(m_Instance, FillMode) <> 0

    End Function


    ''' <summary>
    ''' Forwards to pdfCloseTag; True only for a nonzero return.
    ''' </summary>
    Overloads Function CloseTag() As Boolean

        Return pdfCloseTag(m_Instance) <> 0


    End Function


    ''' <summary>
    ''' Packs C, M, Y and K into one Int32: K in bits 0 to 7, Y in bits 8 to 15, M in bits 16 to 23,
    ''' and C in bits 24 to 31. Multiplication stands in for shifting and binds tighter than Or.
    ''' </summary>
    Function CMYK(ByVal C As Byte, ByVal M As Byte, ByVal Y As Byte, ByVal K As Byte) As Int32

        ' In this branch the top bit of C is cleared before the multiply and bit 31 is set
        ' separately with &H80000000. This keeps the product inside the Int32 range, so the result
        ' comes out negative instead of overflowing.
        If C >= PDF_MAROON Then
            ' Worked case for this branch: C = &HFF, M = 0, Y = 0, K = 0 gives (&HFF And &H7F) *
            ' &H1000000 = &H7F000000, and Or &H80000000 gives &HFF000000.
            Return K Or Y * &H100 Or M * &H10000 Or (C And &H7F) * &H1000000 Or &H80000000
        Else
            ' Worked case for this branch: C = 1, M = 2, Y = 3, K = 4 gives 4 Or &H300 Or &H20000
            ' Or &H1000000 = &H01020304.
            Return K Or Y * &H100 Or M * &H10000 Or C * &H1000000
        End If


    End Function

    ''' <summary>
    ''' BBox is ByRef and passed straight to the native call, which is where any computed rectangle
    ''' comes from; the wrapper itself neither reads nor changes it.
    ''' </summary>
    Public Function ComputeBBox(ByRef BBox As TPDFRect, ByVal Flags As TCompBBoxFlags) As Boolean

        Return pdfComputeBBox(m_Instance, BBox, Flags) <> 0

    End Function

    ''' <summary>
    ''' Connecting passes the delegate held in m_AddrOnPageBreak; disconnecting passes Nothing in
    ''' its place. The second argument is Nothing in both cases.
    ''' </summary>
    Public Sub ConnectPageBreakEvent(ByVal Connect As Boolean)

        If Connect Then
            pdfSetOnPageBreakProc(m_Instance, Nothing, m_AddrOnPageBreak)
        Else
            ' Clearing the callback with Nothing stops further page-break notifications for this
            ' instance.
            pdfSetOnPageBreakProc(m_Instance, Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' The only wrapper here that does not pass m_Instance; the native result is returned as is.
    ''' </summary>
    Public Overloads Function ConvColor(ByVal Color As IntPtr, ByVal NumComps As Integer, ByVal SourceCS As TExtColorSpace,
                                        ByVal IColorSpace As IntPtr, ByVal DestCS As TExtColorSpace) As Integer

        Return pdfConvColor(Color, NumComps, SourceCS, IColorSpace, DestCS)


    End Function

    ''' <summary>
    ''' Add is optional with a default of 0.0F, and the Boolean result follows the nonzero rule.
    ''' </summary>
    Public Function ConvertColors(ByVal Flags As TColorConvFlags, Optional ByVal Add As Single = 0.0F) As Boolean

        ' The single Add value is placed in a one-element array, because the native function takes
        ' an array of Single.
        Dim a(0) As Single
        a(0) = Add
        Return pdfConvertColors(m_Instance, Flags, a) <> 0

    End Function

    ''' <summary>
    ''' Returns the Int32 native result unchanged instead of converting it to a Boolean.
    ''' </summary>
    Overloads Function ConvertEMFSpool(ByVal SpoolFile As String, ByVal LeftMargin As Double, ByVal TopMargin As Double,
                                       ByVal Flags As TSpoolConvFlags) As Int32

        Return pdfConvertEMFSpool(m_Instance, SpoolFile, LeftMargin, TopMargin, Flags)


    End Function

    ''' <summary>
    ''' Converts through native code and then copies the result into a managed string.
    ''' </summary>
    Overloads Function ConvToUnicode(ByVal AString As String, ByVal CP As TCodepage) As String

        Dim s As String

        Dim src As IntPtr = pdfConvToUnicode(m_Instance, AString, CP)
        ' PtrToStringUni reads UTF-16 characters up to the first null and returns Nothing for a
        ' zero pointer. The pointer is only read here and never freed by this method.
        s = Marshal.PtrToStringUni(src)
        Return s

    End Function

    ''' <summary>
    ''' Copies Count pointer-sized values from unmanaged memory at Source into a new managed IntPtr
    ''' array.
    ''' </summary>
    Function CopyIntPtrArray(ByVal Source As IntPtr, ByVal Count As Int32) As IntPtr()

        ' A Count of zero or less returns Nothing rather than an empty array, and Source is then
        ' never touched.
        If Count < 1 Then Return Nothing
        Dim r() As IntPtr
        ReDim r(Count - 1)
        ' The byte count scales with the process bitness: Count = 3 copies 24 bytes when
        ' IntPtr.Size is 8, and 12 bytes when it is 4.
        pdfCopyMemIntPtr(Source, r, Count * IntPtr.Size)
        Return r

    End Function

    ''' <summary>
    ''' The result is set through the function name instead of Return; the native handle is passed
    ''' through unchanged.
    ''' </summary>
    Public Overloads Function Create3DAnnot(ByVal PosX As Double, ByVal PosY As Double, ByVal Width As Double,
                                            ByVal Height As Double, ByVal Author As String, ByVal Name As String,
                                            ByVal U3DFile As String, ByVal ImageFile As String) As Int32

        Create3DAnnot = pdfCreate3DAnnot(m_Instance, PosX, PosY, Width, Height, Author, Name, U3DFile, ImageFile)


    End Function

    ''' <summary>
    ''' IView is an IntPtr from Create3DView, and BackColor is a packed Int32 color.
    ''' </summary>
    Public Overloads Function Create3DBackground(ByVal IView As IntPtr, ByVal BackColor As Int32) As Boolean

        Return pdfCreate3DBackground(m_Instance, IView, BackColor) <> 0

    End Function

    ''' <summary>
    ''' Returns the native Int32 action handle; IView and Named are forwarded without checks.
    ''' </summary>
    Public Overloads Function Create3DGotoViewAction(ByVal Base3DAnnot As Int32, ByVal IView As IntPtr, ByVal Named As T3DNamedAction) As Int32

        Return pdfCreate3DGotoViewAction(m_Instance, Base3DAnnot, IView, Named)

    End Function


    ''' <summary>
    ''' Diameter and FOV are forwarded as Doubles, alongside the projection and scale types.
    ''' </summary>
    Public Overloads Function Create3DProjection(ByVal IView As IntPtr, ByVal ProjType As T3DProjType,
                                                 ByVal ScaleType As T3DScaleType, ByVal Diameter As Double,
                                                 ByVal FOV As Double) As Boolean

        Return pdfCreate3DProjection(m_Instance, IView, ProjType, ScaleType, Diameter, FOV) <> 0


    End Function

    ''' <summary>
    ''' Returns the native IntPtr for the new view, which Create3DBackground, Create3DProjection and
    ''' Create3DGotoViewAction take as IView.
    ''' </summary>
    Public Overloads Function Create3DView(ByVal Base3DAnnot As Int32, ByVal Name As String, ByVal SetAsDefault As Boolean,
                                           ByRef Matrix() As Double, ByVal CamDistance As Double,
                                           ByVal RM As T3DRenderingMode, ByVal LS As T3DLightingSheme) As IntPtr
        Try
            ' UBound below 11 means fewer than twelve elements, so the matrix is dropped and
            ' Nothing is sent instead of a short array.
            If UBound(Matrix) < 11 Then
                Create3DView = pdfCreate3DView(m_Instance, Base3DAnnot, Name, SetAsDefault, Nothing, CamDistance, RM, LS)
            Else
                Create3DView = pdfCreate3DView(m_Instance, Base3DAnnot, Name, SetAsDefault, Matrix, CamDistance, RM, LS)
            End If
        Catch
            ' Any exception in the Try, including UBound on a Nothing array, lands here. The view
            ' is then created again without a matrix, so a missing Matrix never reaches the native
            ' side.
            Create3DView = pdfCreate3DView(m_Instance, Base3DAnnot, Name, SetAsDefault, Nothing, CamDistance, RM, LS)
        End Try

    End Function

    ''' <summary>
    ''' Forwards the annotation handle and returns the native Int32 result as is.
    ''' </summary>
    Public Overloads Function CreateAnnotAP(ByVal Annot As Int32) As Int32

        Return pdfCreateAnnotAP(m_Instance, Annot)


    End Function

    ''' <summary>
    ''' Uses the A-suffixed native entry point; CreateArticleThreadW below differs only in which
    ''' native function it calls.
    ''' </summary>
    Overloads Function CreateArticleThreadA(ByVal ThreadName As String) As Int32

        Return pdfCreateArticleThreadA(m_Instance, ThreadName)

    End Function

    Overloads Function CreateArticleThreadW(ByVal ThreadName As String) As Int32

        Return pdfCreateArticleThreadW(m_Instance, ThreadName)

    End Function

    ''' <summary>
    ''' Start and end points, SCenter, both colors and both extend flags go to the native call in
    ''' this order; the extend flags are plain Int32 values, not Booleans.
    ''' </summary>
    Public Overloads Function CreateAxialShading(ByVal sx As Double, ByVal sy As Double, ByVal eX As Double,
                                       ByVal eY As Double, ByVal SCenter As Double, ByVal SColor As Int32,
                                       ByVal EColor As Int32, ByVal Extend1 As Int32, ByVal Extend2 As Int32) As Int32

        Return pdfCreateAxialShading(m_Instance, sx, sy, eX, eY, SCenter, SColor, EColor, Extend1, Extend2)


    End Function

    ''' <summary>
    ''' Builds a TPDFBarcode_I from the managed Barcode, because the native call takes unmanaged
    ''' string pointers in place of .NET strings.
    ''' </summary>
    Function CreateBarcodeField(ByVal Name As String, ByVal Parent As Int32, ByVal PosX As Double, ByVal PosY As Double,
                                 ByVal Width As Double, ByVal Height As Double, ByRef Barcode As TPDFBarcode) As Int32

        Dim Bc As New TPDFBarcode_I

        ' StructSize is derived from the interop structure, so it follows layout changes.
        Bc.StructSize = Marshal.SizeOf(Bc)

        ' Caption is copied into unmanaged memory as UTF-16, and Symbology as ANSI; these two
        ' allocations must be freed after the call.
        Bc.CaptionW = Marshal.StringToHGlobalUni(Barcode.Caption)
        Bc.ECC = Barcode.ECC
        Bc.Height = Barcode.Height
        Bc.nCodeWordCol = Barcode.nCodeWordCol
        Bc.nCodeWordRow = Barcode.nCodeWordRow
        Bc.Resolution = Barcode.Resolution
        Bc.Symbology = Marshal.StringToHGlobalAnsi(Barcode.Symbology)
        Bc.Version = Barcode.Version
        Bc.Width = Barcode.Width
        Bc.XSymHeight = Barcode.XSymHeight
        Bc.XSymWidth = Barcode.XSymWidth

        Dim NewHandle As Int32 = pdfCreateBarcodeField(m_Instance, Name, Parent, PosX, PosY, Width, Height, Bc)
        ' Both unmanaged strings are released right after the native call returns, so the pointers
        ' are valid only for the duration of that call.
        Marshal.FreeHGlobal(Bc.CaptionW) : Marshal.FreeHGlobal(Bc.Symbology)
        Return NewHandle

    End Function

    ''' <summary>
    ''' The A variant forwards to its own native entry point, unchanged.
    ''' </summary>
    Overloads Function CreateButtonA(ByVal Name As String, ByVal Caption As String, ByVal Parent As Int32,
                        ByVal PosX As Double, ByVal PosY As Double, ByVal Width As Double, ByVal Height As Double) As Int32

        Return pdfCreateButtonA(m_Instance, Name, Caption, Parent, PosX, PosY, Width, Height)


    End Function

    ''' <summary>
    ''' Same arguments as CreateButtonA, sent to the W-suffixed native function.
    ''' </summary>
    Overloads Function CreateButtonW(ByVal Name As String, ByVal Caption As String, ByVal Parent As Int32,
                        ByVal PosX As Double, ByVal PosY As Double, ByVal Width As Double, ByVal Height As Double) As Int32

        Return pdfCreateButtonW(m_Instance, Name, Caption, Parent, PosX, PosY, Width, Height)


    End Function

    ''' <summary>
    ''' Checked is passed as a Boolean directly, while CreateRadioButton takes its Checked argument
    ''' as an Int32.
    ''' </summary>
    Public Function CreateCheckBox(ByVal Name As String, ByVal ExpValue As String, ByVal Checked As Boolean,
                                   ByVal Parent As Int32, ByVal PosX As Double, ByVal PosY As Double,
                                   ByVal Width As Double, ByVal Height As Double) As Int32

        Return pdfCreateCheckBox(m_Instance, Name, ExpValue, Checked, Parent, PosX, PosY, Width, Height)

    End Function

    ''' <summary>
    ''' The four Single arrays are passed ByRef to the native call with no length checks in the
    ''' wrapper.
    ''' </summary>
    Public Function CreateCIEColorSpace(ByVal Base As TExtColorSpace, ByRef WhitePoint() As Single,
                                       ByRef BlackPoint() As Single, ByRef Gamma() As Single,
                                       ByRef Matrix() As Single) As Int32

        Return pdfCreateCIEColorSpace(m_Instance, Base, WhitePoint, BlackPoint, Gamma, Matrix)

    End Function


    ''' <summary>
    ''' Forwards View as an enum and turns the native result into a flag.
    ''' </summary>
    Public Function CreateCollection(ByVal View As TColView) As Boolean

        Return pdfCreateCollection(m_Instance, View) <> 0

    End Function

    ''' <summary>
    ''' Visible and Editable are passed as Booleans without Convert.ToInt32, unlike
    ''' CreateGoToEActionA.
    ''' </summary>
    Overloads Function CreateCollectionFieldA(ByVal ColType As TColColumnType, ByVal Column As Int32, ByVal Name As String,
                                              ByVal Key As String, ByVal Visible As Boolean, ByVal Editable As Boolean) As Int32

        Return pdfCreateCollectionFieldA(m_Instance, ColType, Column, Name, Key, Visible, Editable)

    End Function

    Overloads Function CreateCollectionFieldW(ByVal ColType As TColColumnType, ByVal Column As Int32, ByVal Name As String,
                                              ByVal Key As String, ByVal Visible As Boolean, ByVal Editable As Boolean) As Int32

        Return pdfCreateCollectionFieldW(m_Instance, ColType, Column, Name, Key, Visible, Editable)

    End Function

    ''' <summary>
    ''' DateVal is an Int32 that goes to the native side unchanged, together with the embedded-file
    ''' handle, key and prefix.
    ''' </summary>
    Public Function CreateColItemDate(ByVal EmbFile As Int32, ByVal Key As String, ByVal DateVal As Int32,
                                       ByVal Prefix As String) As Boolean

        Return pdfCreateColItemDate(m_Instance, EmbFile, Key, DateVal, Prefix) <> 0

    End Function

    ''' <summary>
    ''' Value goes out as a Double; nonzero means success.
    ''' </summary>
    Public Function CreateColItemNumber(ByVal EmbFile As Int32, ByVal Key As String, ByVal Value As Double,
                                       ByVal Prefix As String) As Boolean

        Return pdfCreateColItemNumber(m_Instance, EmbFile, Key, Value, Prefix) <> 0

    End Function

    ''' <summary>
    ''' The A and W variants differ only in the native function they call.
    ''' </summary>
    Public Overloads Function CreateColItemStringA(ByVal EmbFile As Int32, ByVal Key As String, ByVal Value As String,
                                                   ByVal Prefix As String) As Boolean

        Return pdfCreateColItemStringA(m_Instance, EmbFile, Key, Value, Prefix) <> 0

    End Function

    Public Overloads Function CreateColItemStringW(ByVal EmbFile As Int32, ByVal Key As String, ByVal Value As String,
                                                   ByVal Prefix As String) As Boolean

        Return pdfCreateColItemStringW(m_Instance, EmbFile, Key, Value, Prefix) <> 0

    End Function

    ''' <summary>
    ''' Sort is an Int32 value, not a Boolean.
    ''' </summary>
    Public Function CreateComboBox(ByVal Name As String, ByVal Sort As Int32, ByVal Parent As Int32, ByVal PosX As Double,
                                   ByVal PosY As Double,
                                   ByVal Width As Double, ByVal Height As Double) As Int32

        Return pdfCreateComboBox(m_Instance, Name, Sort, Parent, PosX, PosY, Width, Height)

    End Function

    ''' <summary>
    ''' The colorant count is taken from Colorants.Length, so passing Nothing raises an exception
    ''' before any native call.
    ''' </summary>
    Public Function CreateDeviceNColorSpace(ByRef Colorants() As String, ByVal PostScriptFunc As String,
                                       ByVal Alternate As TExtColorSpace, ByVal Handle As Int32) As Int32

        Return pdfCreateDeviceNColorSpace(m_Instance, Colorants, Colorants.Length, PostScriptFunc, Alternate, Handle)

    End Function

    ''' <summary>
    ''' GS is ByRef and handed straight to the native function; the handle comes back as an Int32.
    ''' </summary>
    Public Function CreateExtGState(ByRef GS As TPDFExtGState) As Int32

        Return pdfCreateExtGState(m_Instance, GS)

    End Function

    ''' <summary>
    ''' DestType and the four values a to d are forwarded in order without checks.
    ''' </summary>
    Public Function CreateGoToAction(ByVal DestType As TDestType, ByVal PageNum As Int32, ByVal a As Double,
                                   ByVal b As Double, ByVal C As Double, ByVal d As Double) As Int32

        Return pdfCreateGoToAction(m_Instance, DestType, PageNum, a, b, C, d)

    End Function

    ''' <summary>
    ''' Takes a named-destination handle, such as the one returned by CreateNamedDestA or
    ''' CreateNamedDestW.
    ''' </summary>
    Public Function CreateGoToActionEx(ByVal NamedDest As Int32) As Int32

        Return pdfCreateGoToActionEx(m_Instance, NamedDest)

    End Function

    ''' <summary>
    ''' NewWindow is converted to 1 or 0 with Convert.ToInt32 before the call.
    ''' </summary>
    Overloads Function CreateGoToEActionA(ByVal Location As TEmbFileLocation, ByVal Source As String, ByVal SrcPage As Int32,
                             ByVal Target As String, ByVal DestName As String, ByVal DestPage As Int32,
                             ByVal NewWindow As Boolean) As Int32

        Return pdfCreateGoToEActionA(m_Instance, Location, Source, SrcPage, Target, DestName, DestPage, Convert.ToInt32(NewWindow))

    End Function

    Overloads Function CreateGoToEActionW(ByVal Location As TEmbFileLocation, ByVal Source As String, ByVal SrcPage As Int32,
                             ByVal Target As String, ByVal DestName As String, ByVal DestPage As Int32,
                             ByVal NewWindow As Boolean) As Int32

        Return pdfCreateGoToEActionW(m_Instance, Location, Source, SrcPage, Target, DestName, DestPage, Convert.ToInt32(NewWindow))

    End Function

    ''' <summary>
    ''' Forwards FileName and PageNum to pdfCreateGoToRAction.
    ''' </summary>
    Overloads Function CreateGoToRAction(ByVal FileName As String, ByVal PageNum As Int32) As Int32

        Return pdfCreateGoToRAction(m_Instance, FileName, PageNum)

    End Function

    ''' <summary>
    ''' Same as CreateGoToRAction, but through the W-suffixed native function.
    ''' </summary>
    Overloads Function CreateGoToRActionW(ByVal FileName As String, ByVal PageNum As Int32) As Int32

        Return pdfCreateGoToRActionW(m_Instance, FileName, PageNum)

    End Function

    ''' <summary>
    ''' This one and the three variants below pass NewWindow as a Boolean directly, with no
    ''' Convert.ToInt32; each calls a different native entry point.
    ''' </summary>
    Function CreateGoToRActionExA(ByVal FileName As String, ByVal DestName As String, ByVal NewWindow As Boolean) As Int32

        Return pdfCreateGoToRActionExA(m_Instance, FileName, DestName, NewWindow)

    End Function

    Function CreateGoToRActionExW(ByVal FileName As String, ByVal DestName As String, ByVal NewWindow As Boolean) As Int32

        Return pdfCreateGoToRActionExW(m_Instance, FileName, DestName, NewWindow)

    End Function

    Function CreateGoToRActionExUA(ByVal FileName As String, ByVal DestName As String, ByVal NewWindow As Boolean) As Int32

        Return pdfCreateGoToRActionExUA(m_Instance, FileName, DestName, NewWindow)

    End Function

    Function CreateGoToRActionExUW(ByVal FileName As String, ByVal DestName As String, ByVal NewWindow As Boolean) As Int32

        Return pdfCreateGoToRActionExUW(m_Instance, FileName, DestName, NewWindow)

    End Function

    ''' <summary>
    ''' Parent is forwarded as an Int32 handle along with the name.
    ''' </summary>
    Function CreateGroupField(ByVal Name As String, ByVal Parent As Int32) As Int32

        Return pdfCreateGroupField(m_Instance, Name, Parent)

    End Function


    ''' <summary>
    ''' Hide is an Int32 rather than a Boolean here.
    ''' </summary>
    Function CreateHideAction(ByVal Field As Int32, ByVal Hide As Int32) As Int32

        Return pdfCreateHideAction(m_Instance, Field, Hide)

    End Function

    ''' <summary>
    ''' The profile is given as a file name string; the A and W variants call separate native
    ''' functions.
    ''' </summary>
    Overloads Function CreateICCBasedColorSpaceA(ByVal ICCProfile As String) As Int32

        Return pdfCreateICCBasedColorSpaceA(m_Instance, ICCProfile)

    End Function

    Overloads Function CreateICCBasedColorSpaceW(ByVal ICCProfile As String) As Int32

        Return pdfCreateICCBasedColorSpaceW(m_Instance, ICCProfile)

    End Function

    ''' <summary>
    ''' The buffer length is taken from Buffer.Length, so a Nothing buffer raises an exception
    ''' before the native call.
    ''' </summary>
    Overloads Function CreateICCBasedColorSpaceEx(ByRef Buffer() As Byte) As Int32

        Return pdfCreateICCBasedColorSpaceEx(m_Instance, Buffer, Buffer.Length)

    End Function

    ''' <summary>
    ''' Format selects the image type; the Boolean follows the nonzero rule.
    ''' </summary>
    Public Overloads Function CreateImageA(ByVal FileName As String, ByVal Format As TImageFormat) As Boolean

        Return pdfCreateImageA(m_Instance, FileName, Format) <> 0

    End Function

    Public Overloads Function CreateImageW(ByVal FileName As String, ByVal Format As TImageFormat) As Boolean

        Return pdfCreateImageW(m_Instance, FileName, Format) <> 0

    End Function

    ''' <summary>
    ''' Forwards DataFile and returns the native Int32 handle.
    ''' </summary>
    Overloads Function CreateImpDataActionA(ByVal DataFile As String) As Int32

        Return pdfCreateImpDataActionA(m_Instance, DataFile)

    End Function

    Overloads Function CreateImpDataActionW(ByVal DataFile As String) As Int32

        Return pdfCreateImpDataActionW(m_Instance, DataFile)

    End Function

    ''' <summary>
    ''' NumColors comes from the caller rather than from ColorTable.Length, unlike
    ''' CreateICCBasedColorSpaceEx, so the two must agree.
    ''' </summary>
    Overloads Function CreateIndexedColorSpace(ByVal Base As TExtColorSpace, ByVal Handle As Int32, ByRef ColorTable() As Byte,
                                      ByVal NumColors As Int32) As Int32

        Return pdfCreateIndexedColorSpace(m_Instance, Base, Handle, ColorTable, NumColors)

    End Function


    ''' <summary>
    ''' The script text is forwarded unchanged to the A-suffixed function; CreateJSActionW uses the
    ''' W-suffixed one.
    ''' </summary>
    Overloads Function CreateJSActionA(ByVal Script As String) As Int32

        Return pdfCreateJSActionA(m_Instance, Script)

    End Function

    Overloads Function CreateJSActionW(ByVal Script As String) As Int32

        Return pdfCreateJSActionW(m_Instance, Script)

    End Function

    ''' <summary>
    ''' NewWindow is converted to 1 or 0 before the call.
    ''' </summary>
    Public Overloads Function CreateLaunchAction(ByVal OP As TFileOP, ByVal FileName As String, ByVal DefDir As String,
                                                 ByVal Param As String, ByVal NewWindow As Boolean) As Int32

        Return pdfCreateLaunchAction(m_Instance, OP, FileName, DefDir, Param, Convert.ToInt32(NewWindow))

    End Function

    ''' <summary>
    ''' Shorter form that takes only the file name and the window flag, converted to 1 or 0.
    ''' </summary>
    Overloads Function CreateLaunchActionExA(ByVal FileName As String, ByVal NewWindow As Boolean) As Int32

        Return pdfCreateLaunchActionExA(m_Instance, FileName, Convert.ToInt32(NewWindow))

    End Function

    Overloads Function CreateLaunchActionExW(ByVal FileName As String, ByVal NewWindow As Boolean) As Int32

        Return pdfCreateLaunchActionExW(m_Instance, FileName, Convert.ToInt32(NewWindow))

    End Function

    ''' <summary>
    ''' Same argument shape as CreateComboBox, sent to pdfCreateListBox.
    ''' </summary>
    Public Overloads Function CreateListBox(ByVal Name As String, ByVal Sort As Int32, ByVal Parent As Int32,
                                            ByVal PosX As Double, ByVal PosY As Double,
                                            ByVal Width As Double, ByVal Height As Double) As Int32

        Return pdfCreateListBox(m_Instance, Name, Sort, Parent, PosX, PosY, Width, Height)

    End Function

    ''' <summary>
    ''' Action is passed as a TNamedAction enum value.
    ''' </summary>
    Public Overloads Function CreateNamedAction(ByVal Action As TNamedAction) As Int32

        Return pdfCreateNamedAction(m_Instance, Action)

    End Function

    ''' <summary>
    ''' The meaning of a to d is left to DestType and the native call; the wrapper passes them as
    ''' given.
    ''' </summary>
    Overloads Function CreateNamedDestA(ByVal Name As String, ByVal DestPage As Int32, ByVal DestType As TDestType,
                               ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double) As Int32

        Return pdfCreateNamedDestA(m_Instance, Name, DestPage, DestType, a, b, c, d)

    End Function

    Overloads Function CreateNamedDestW(ByVal Name As String, ByVal DestPage As Int32, ByVal DestType As TDestType,
                               ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double) As Int32

        Return pdfCreateNamedDestW(m_Instance, Name, DestPage, DestType, a, b, c, d)

    End Function

    ''' <summary>
    ''' OutPDF is forwarded to the A-suffixed native function; the W variant below differs only in
    ''' the entry point.
    ''' </summary>
    Overloads Function CreateNewPDFA(ByVal OutPDF As String) As Boolean

        Return pdfCreateNewPDFA(m_Instance, OutPDF) <> 0


    End Function

    Overloads Function CreateNewPDFW(ByVal OutPDF As String) As Boolean

        Return pdfCreateNewPDFW(m_Instance, OutPDF) <> 0

    End Function

    ''' <summary>
    ''' DisplayInUI and Visible are passed as Booleans, with Intent as an enum.
    ''' </summary>
    Overloads Function CreateOCGA(ByVal Name As String, ByVal DisplayInUI As Boolean, ByVal Visible As Boolean,
                            ByVal Intent As TOCGIntent) As Int32

        Return pdfCreateOCGA(m_Instance, Name, DisplayInUI, Visible, Intent)

    End Function

    Overloads Function CreateOCGW(ByVal Name As String, ByVal DisplayInUI As Boolean, ByVal Visible As Boolean,
                            ByVal Intent As TOCGIntent) As Int32

        Return pdfCreateOCGW(m_Instance, Name, DisplayInUI, Visible, Intent)


    End Function

    ''' <summary>
    ''' The OCG count comes from OCGs.Length, so OCGs must not be Nothing.
    ''' </summary>
    Function CreateOCMD(ByVal Visibility As TOCVisibility, ByVal OCGs() As Int32) As Int32

        CreateOCMD = pdfCreateOCMD(m_Instance, Visibility, OCGs, OCGs.Length)


    End Function

    ''' <summary>
    ''' Like CreateAxialShading, but with a radius after each center point.
    ''' </summary>
    Overloads Function CreateRadialShading(ByVal sx As Double, ByVal sy As Double, ByVal R1 As Double, ByVal eX As Double,
                                     ByVal eY As Double, ByVal R2 As Double, ByVal SCenter As Double, ByVal SColor As Int32,
                                     ByVal EColor As Int32, ByVal Extend1 As Int32, ByVal Extend2 As Int32) As Int32

        Return pdfCreateRadialShading(m_Instance, sx, sy, R1, eX, eY, R2, SCenter, SColor, EColor, Extend1, Extend2)

    End Function

    ''' <summary>
    ''' Checked is an Int32 here, unlike CreateCheckBox.
    ''' </summary>
    Function CreateRadioButton(ByVal Name As String, ByVal ExpValue As String, ByVal Checked As Int32,
                                  ByVal Parent As Int32, ByVal PosX As Double, ByVal PosY As Double,
                                  ByVal Width As Double, ByVal Height As Double) As Int32

        Return pdfCreateRadioButton(m_Instance, Name, ExpValue, Checked, Parent, PosX, PosY, Width, Height)

    End Function

    ''' <summary>
    ''' One of two ras-prefixed constructors; it returns the native rasterizer pointer that
    ''' DeleteRasterizer later releases.
    ''' </summary>
    Overloads Function CreateRasterizer(ByVal Rows As IntPtr, ByVal Buffer As IntPtr, ByVal Width As Int32,
                                        ByVal Height As Int32, ByVal ScanlineLen As Int32,
                                        ByVal PixFmt As TPDFPixFormat) As IntPtr

        Return rasCreateRasterizer(m_Instance, Rows, Buffer, Width, Height, ScanlineLen, PixFmt)


    End Function

    ''' <summary>
    ''' Takes a device context handle instead of row and buffer pointers.
    ''' </summary>
    Overloads Function CreateRasterizerEx(ByVal DC As IntPtr, ByVal Width As Int32, ByVal Height As Int32,
                ByVal PixFmt As TPDFPixFormat) As IntPtr

        Return rasCreateRasterizerEx(m_Instance, DC, Width, Height, PixFmt)

    End Function

    ''' <summary>
    ''' Takes no arguments besides the instance and returns the action handle.
    ''' </summary>
    Function CreateResetAction() As Int32

        Return pdfCreateResetAction(m_Instance)

    End Function


    ''' <summary>
    ''' Colorant, alternate space, handle and color are forwarded in order.
    ''' </summary>
    Overloads Function CreateSeparationCS(ByVal Colorant As String, ByVal Alternate As TExtColorSpace, ByVal Handle As Int32, ByVal Color As Int32) As Int32

        Return pdfCreateSeparationCS(m_Instance, Colorant, Alternate, Handle, Color)

    End Function

    ''' <summary>
    ''' Any of the three arrays may be Nothing; its length then stays 0, the default of the Dim, and
    ''' the array is still passed as Nothing.
    ''' </summary>
    Function CreateSetOCGStateAction(ByVal _On() As Int32, ByVal Off() As Int32, ByVal Toggle() As Int32, ByVal PreserveRB As Boolean) As Int32

        Dim LenOn, LenOff, LenToggle As Int32
        If Not IsNothing(_On) Then LenOn = _On.Length
        If Not IsNothing(Off) Then LenOff = Off.Length
        If Not IsNothing(Toggle) Then LenToggle = Toggle.Length

        ' Each array goes with its own length, and PreserveRB becomes 1 or 0.
        Return pdfCreateSetOCGStateAction(m_Instance, _On, LenOn, Off, LenOff, Toggle, LenToggle, Convert.ToInt32(PreserveRB))

    End Function

    ''' <summary>
    ''' Creates the field and returns the native Int32 handle.
    ''' </summary>
    Overloads Function CreateSigField(ByVal Name As String, ByVal Parent As Int32, ByVal PosX As Double,
                                      ByVal PosY As Double, ByVal Width As Double, ByVal Height As Double) As Int32

        Return pdfCreateSigField(m_Instance, Name, Parent, PosX, PosY, Width, Height)


    End Function

    ''' <summary>
    ''' Takes the handle of a field such as one from CreateSigField.
    ''' </summary>
    Function CreateSigFieldAP(ByVal SigField As Int32) As Int32

        Return pdfCreateSigFieldAP(m_Instance, SigField)

    End Function

    ''' <summary>
    ''' MaskType is declared without ByVal, which Visual Basic treats as ByVal by default.
    ''' </summary>
    Public Function CreateSoftMask(ByVal TranspGroup As Int32, MaskType As TSoftMaskType, ByVal BackColor As Int32) As Int32

        Return pdfCreateSoftMask(m_Instance, TranspGroup, MaskType, BackColor)

    End Function

    ''' <summary>
    ''' LineWidth, Distance and both colors are forwarded in order with the pattern enum.
    ''' </summary>
    Overloads Function CreateStdPattern(ByVal Pattern As TStdPattern, ByVal LineWidth As Double, ByVal Distance As Double,
                            ByVal LineColor As Int32, ByVal BackColor As Int32) As Int32

        Return pdfCreateStdPattern(m_Instance, Pattern, LineWidth, Distance, LineColor, BackColor)


    End Function

    ''' <summary>
    ''' Forwards to pdfCreateStructureTree and reports success as True.
    ''' </summary>
    Function CreateStructureTree() As Boolean

        Return pdfCreateStructureTree(m_Instance) <> 0


    End Function

    ''' <summary>
    ''' Flags and URL are forwarded; the Int32 action handle comes back unchanged.
    ''' </summary>
    Overloads Function CreateSubmitAction(ByVal Flags As TSubmitFlags, ByVal URL As String) As Int32

        Return pdfCreateSubmitAction(m_Instance, Flags, URL)


    End Function

    ''' <summary>
    ''' Multiline and MaxLen are both Int32 values, forwarded in order.
    ''' </summary>
    Public Overloads Function CreateTextField(ByVal Name As String, ByVal Parent As Int32, ByVal Multiline As Int32,
                                              ByVal MaxLen As Int32, ByVal PosX As Double, ByVal PosY As Double,
                                              ByVal Width As Double, ByVal Height As Double) As Int32

        Return pdfCreateTextField(m_Instance, Name, Parent, Multiline, MaxLen, PosX, PosY, Width, Height)

    End Function

    ''' <summary>
    ''' Returns the native handle for the URI action.
    ''' </summary>
    Function CreateURIAction(ByVal URL As String) As Int32

        Return pdfCreateURIAction(m_Instance, URL)

    End Function

    ''' <summary>
    ''' The Int32 native result is returned as is, not reduced to a Boolean.
    ''' </summary>
    Public Overloads Function DecryptPDFA(ByVal FileName As String, ByVal PwdType As TPwdType, ByVal Password As String) As Int32

        Return pdfDecryptPDFA(m_Instance, FileName, PwdType, Password)


    End Function

    Overloads Function DecryptPDFW(ByVal FileName As String, ByVal PwdType As TPwdType, ByVal Password As String) As Int32

        Return pdfDecryptPDFW(m_Instance, FileName, PwdType, Password)


    End Function

    ''' <summary>
    ''' A Sub, so the caller gets no result.
    ''' </summary>
    Sub DeleteAcroForm()

        pdfDeleteAcroForm(m_Instance)

    End Sub

    ''' <summary>
    ''' Identifies the action by its handle, while DeleteActionFromObjEx below uses an index into
    ''' the object's actions.
    ''' </summary>
    Function DeleteActionFromObj(ByVal ObjType As TObjType, ByVal ActHandle As Int32, ByVal ObjHandle As Int32) As Boolean

        Return pdfDeleteActionFromObj(m_Instance, ObjType, ActHandle, ObjHandle) <> 0

    End Function

    Function DeleteActionFromObjEx(ByVal ObjType As TObjType, ByVal ObjHandle As Int32, ByVal ActIndex As Int32) As Boolean

        Return pdfDeleteActionFromObjEx(m_Instance, ObjType, ObjHandle, ActIndex) <> 0

    End Function

    ''' <summary>
    ''' Forwards the annotation handle; nonzero means deleted.
    ''' </summary>
    Public Overloads Function DeleteAnnotation(ByVal Handle As Int32) As Boolean

        Return pdfDeleteAnnotation(m_Instance, Handle) <> 0

    End Function

    ''' <summary>
    ''' Returns the Int32 native result unchanged.
    ''' </summary>
    Public Function DeleteBookmark(ByVal ABmk As Int32) As Int32

        Return pdfDeleteBookmark(m_Instance, ABmk)

    End Function


    Public Function DeleteEmbeddedFile(ByVal Handle As Int32) As Boolean

        Return pdfDeleteEmbeddedFile(m_Instance, Handle) <> 0

    End Function

    ''' <summary>
    ''' Removes a field by handle; DeleteFieldEx does the same by name.
    ''' </summary>
    Public Overloads Function DeleteField(ByVal Field As Int32) As Boolean

        Return pdfDeleteField(m_Instance, Field) <> 0


    End Function

    Public Overloads Function DeleteFieldEx(ByVal Name As String) As Boolean

        Return pdfDeleteFieldEx(m_Instance, Name) <> 0


    End Function
    ''' <summary>
    ''' The flag is converted to 1 or 0 before the call.
    ''' </summary>
    Sub DeleteJavaScripts(ByVal DelJavaScriptActions As Boolean)

        pdfDeleteJavaScripts(m_Instance, Convert.ToInt32(DelJavaScriptActions))

    End Sub

    ''' <summary>
    ''' DelCategoryOnly becomes 1 or 0; Events and Categories are enums forwarded unchanged.
    ''' </summary>
    Function DeleteOCGFromAppEvent(ByVal Handle As Int32, ByVal Events As TOCAppEvent, ByVal Categories As TOCGUsageCategory,
                                  ByVal DelCategoryOnly As Boolean) As Boolean

        Return pdfDeleteOCGFromAppEvent(m_Instance, Handle, Events, Categories, Convert.ToInt32(DelCategoryOnly)) <> 0

    End Function

    ''' <summary>
    ''' Returns the Int32 result rather than a flag.
    ''' </summary>
    Public Function DeleteOutputIntent(ByVal Index As Int32) As Int32

        Return pdfDeleteOutputIntent(m_Instance, Index)

    End Function


    ''' <summary>
    ''' Also returns the Int32 native result directly.
    ''' </summary>
    Function DeletePage(ByVal PageNum As Int32) As Int32

        Return pdfDeletePage(m_Instance, PageNum)

    End Function

    Public Sub DeletePageLabels()

        pdfDeletePageLabels(m_Instance)

    End Sub

    ''' <summary>
    ''' RasPtr is taken ByRef and handed on; the wrapper itself neither checks it nor clears it.
    ''' </summary>
    Overloads Sub DeleteRasterizer(ByRef RasPtr As IntPtr)

        rasDeleteRasterizer(RasPtr)


    End Sub

    ''' <summary>
    ''' AllPages is passed as a Boolean directly.
    ''' </summary>
    Function DeleteSeparationInfo(ByVal AllPages As Boolean) As Boolean

        Return pdfDeleteSeparationInfo(m_Instance, AllPages) <> 0

    End Function

    ''' <summary>
    ''' Deletes by handle, while DeleteTemplateEx deletes by index.
    ''' </summary>
    Overloads Function DeleteTemplate(ByVal Handle As Int32) As Boolean

        Return pdfDeleteTemplate(m_Instance, Handle) <> 0

    End Function

    Public Function DeleteTemplateEx(ByVal Index As Int32) As Boolean

        Return pdfDeleteTemplateEx(m_Instance, Index) <> 0

    End Function

    Sub DeleteXFAForm()

        pdfDeleteXFAForm(m_Instance)

    End Sub

    ''' <summary>
    ''' Position, radius and both angles are forwarded in order.
    ''' </summary>
    Public Function DrawArc(ByVal PosX As Double, ByVal PosY As Double, ByVal Radius As Double, ByVal StartAngle As Double,
                            ByVal EndAngle As Double) As Boolean

        Return pdfDrawArc(m_Instance, PosX, PosY, Radius, StartAngle, EndAngle) <> 0

    End Function

    ''' <summary>
    ''' Like DrawArc, but takes a width and height instead of one radius.
    ''' </summary>
    Public Function DrawArcEx(ByVal PosX As Double, ByVal PosY As Double, ByVal Width As Double, ByVal Height As Double,
                              ByVal StartAngle As Double, ByVal EndAngle As Double) As Boolean

        Return pdfDrawArcEx(m_Instance, PosX, PosY, Width, Height, StartAngle, EndAngle) <> 0

    End Function

    ''' <summary>
    ''' DrawChord and DrawPie share the same argument list and differ only in the native call.
    ''' </summary>
    Public Function DrawChord(ByVal PosX As Double, ByVal PosY As Double, ByVal Width As Double, ByVal Height As Double,
                              ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal FillMode As TPathFillMode) As Boolean

        Return pdfDrawChord(m_Instance, PosX, PosY, Width, Height, StartAngle, EndAngle, FillMode) <> 0

    End Function

    ''' <summary>
    ''' FillMode decides how the native side paints the circle.
    ''' </summary>
    Overloads Function DrawCircle(ByVal PosX As Double, ByVal PosY As Double, ByVal Radius As Double,
                        ByVal FillMode As TPathFillMode) As Boolean

        Return pdfDrawCircle(m_Instance, PosX, PosY, Radius, FillMode) <> 0

    End Function

    Public Function DrawPie(ByVal PosX As Double, ByVal PosY As Double, ByVal Width As Double, ByVal Height As Double,
                            ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal FillMode As TPathFillMode) As Boolean

        Return pdfDrawPie(m_Instance, PosX, PosY, Width, Height, StartAngle, EndAngle, FillMode) <> 0

    End Function

    ''' <summary>
    ''' Forwards PageNum to pdfEditPage and reports success as a Boolean.
    ''' </summary>
    Overloads Function EditPage(ByVal PageNum As Int32) As Boolean

        Return pdfEditPage(m_Instance, PageNum) <> 0

    End Function

    ''' <summary>
    ''' Opens a template by index, while EditTemplate2 uses a handle.
    ''' </summary>
    Overloads Function EditTemplate(ByVal Index As Int32) As Boolean

        Return pdfEditTemplate(m_Instance, Index) <> 0

    End Function

    Overloads Function EditTemplate2(ByVal Handle As Int32) As Boolean

        Return pdfEditTemplate2(m_Instance, Handle) <> 0

    End Function

    ''' <summary>
    ''' Forwards the ellipse's position, size and fill mode to the native call.
    ''' </summary>
    Public Function Ellipse(ByVal PosX As Double, ByVal PosY As Double, ByVal Width As Double, ByVal Height As Double,
                            ByVal FillMode As TPathFillMode) As Boolean

        Return pdfEllipse(m_Instance, PosX, PosY, Width, Height, FillMode) <> 0

    End Function

    ''' <summary>
    ''' Returns the Int32 native result, like DecryptPDFA.
    ''' </summary>
    Overloads Function EncryptPDFA(ByVal FileName As String, ByVal OpenPwd As String,
                                            ByVal OwnerPwd As String, ByVal KeyLen As TKeyLen,
                                            ByVal Restrict As TRestrictions) As Int32

        Return pdfEncryptPDFA(m_Instance, FileName, OpenPwd, OwnerPwd, KeyLen, Restrict)

    End Function

    Overloads Function EncryptPDFW(ByVal FileName As String, ByVal OpenPwd As String,
                                            ByVal OwnerPwd As String, ByVal KeyLen As TKeyLen,
                                            ByVal Restrict As TRestrictions) As Int32

        Return pdfEncryptPDFW(m_Instance, FileName, OpenPwd, OwnerPwd, KeyLen, Restrict)

    End Function


    ''' <summary>
    ''' Each End method here forwards to its own native function and returns True for a nonzero
    ''' result.
    ''' </summary>
    Public Function EndContinueText() As Boolean

        Return pdfEndContinueText(m_Instance) <> 0

    End Function

    Public Overloads Function EndPage() As Boolean

        Return pdfEndPage(m_Instance) <> 0

    End Function

    Function EndLayer() As Boolean

        Return pdfEndLayer(m_Instance) <> 0

    End Function

    Function EndPattern() As Boolean

        Return pdfEndPattern(m_Instance) <> 0

    End Function

    Public Function EndTemplate() As Boolean

        Return pdfEndTemplate(m_Instance) <> 0

    End Function

    ''' <summary>
    ''' Reuses whatever delegate is stored in m_AddrEnumDocFonts, so the overload that takes a
    ''' callback must have run first.
    ''' </summary>
    Overloads Function EnumDocFonts() As Int32

        Return pdfEnumDocFonts(m_Instance, IntPtr.Zero, m_AddrEnumDocFonts)

    End Function

    ''' <summary>
    ''' Storing the delegate in a field keeps it reachable by the garbage collector while native
    ''' code calls it back, and lets the parameterless overload reuse it.
    ''' </summary>
    Overloads Function EnumDocFonts(ByVal EnumProc As TEnumFontsProc2) As Int32

        m_AddrEnumDocFonts = EnumProc
        Return pdfEnumDocFonts(m_Instance, IntPtr.Zero, m_AddrEnumDocFonts)


    End Function

    ''' <summary>
    ''' Passes IntPtr.Zero as the second argument, with the stored m_AddrEnumFonts as the callback.
    ''' </summary>
    Overloads Function EnumHostFonts() As Int32

        Return pdfEnumHostFonts(m_Instance, IntPtr.Zero, m_AddrEnumFonts)

    End Function

    ''' <summary>
    ''' Stores EnumProc in m_AddrEnumFonts, replacing any earlier delegate, before enumerating.
    ''' </summary>
    Overloads Function EnumHostFonts(ByVal EnumProc As TEnumFontsProc) As Int32

        m_AddrEnumFonts = EnumProc
        Return pdfEnumHostFonts(m_Instance, IntPtr.Zero, m_AddrEnumFonts)

    End Function

    ''' <summary>
    ''' Uses the Ex callback field m_AddrEnumFontsEx, which is separate from m_AddrEnumFonts.
    ''' </summary>
    Overloads Function EnumHostFontsEx() As Int32

        Return pdfEnumHostFontsEx(m_Instance, IntPtr.Zero, m_AddrEnumFontsEx)

    End Function

    ''' <summary>
    ''' Stores EnumProc in m_AddrEnumFontsEx before the call, for the same reason as the other
    ''' enumeration overloads.
    ''' </summary>
    Overloads Function EnumHostFontsEx(ByVal EnumProc As TEnumFontsProcEx) As Int32

        m_AddrEnumFontsEx = EnumProc
        Return pdfEnumHostFontsEx(m_Instance, IntPtr.Zero, m_AddrEnumFontsEx)


    End Function

    ''' <summary>
    ''' Both bookmark handles are forwarded; nonzero means the swap succeeded.
    ''' </summary>
    Function ExchangeBookmarks(ByVal Bmk1 As Int32, ByVal Bmk2 As Int32) As Boolean

        Return pdfExchangeBookmarks(m_Instance, Bmk1, Bmk2) <> 0


    End Function

    ''' <summary>
    ''' First and Second are page numbers passed as Int32.
    ''' </summary>
    Function ExchangePages(ByVal First As Int32, ByVal Second As Int32) As Boolean

        Return pdfExchangePages(m_Instance, First, Second) <> 0

    End Function

    ''' <summary>
    ''' Compress is passed as a Boolean directly; the A and W variants call different native entry
    ''' points.
    ''' </summary>
    Overloads Function FileAttachAnnotA(ByVal PosX As Double, ByVal PosY As Double, ByVal Icon As TFileAttachIcon,
                             ByVal Author As String, ByVal Desc As String, ByVal AFile As String,
                             ByVal Compress As Boolean) As Int32

        Return pdfFileAttachAnnotA(m_Instance, PosX, PosY, Icon, Author, Desc, AFile, Compress)

    End Function

    Overloads Function FileAttachAnnotW(ByVal PosX As Double, ByVal PosY As Double,
                                        ByVal Icon As TFileAttachIcon,
                             ByVal Author As String, ByVal Desc As String, ByVal AFile As String,
                             ByVal Compress As Boolean) As Int32

        Return pdfFileAttachAnnotW(m_Instance, PosX, PosY, Icon, Author, Desc, AFile, Compress)

    End Function

    ''' <summary>
    ''' Position, size and file path go out in order; the Int32 result is passed back unchanged.
    ''' </summary>
    Overloads Function FileLinkA(ByVal PosX As Double, ByVal PosY As Double, ByVal Width As Double, ByVal Height As Double,
                  ByVal AFilePath As String) As Int32

        Return pdfFileLinkA(m_Instance, PosX, PosY, Width, Height, AFilePath)

    End Function

    Overloads Function FileLinkW(ByVal PosX As Double, ByVal PosY As Double, ByVal Width As Double, ByVal Height As Double,
                  ByVal AFilePath As String) As Int32

        Return pdfFileLinkW(m_Instance, PosX, PosY, Width, Height, AFilePath)

    End Function

#End Region

End Class


End Namespace
