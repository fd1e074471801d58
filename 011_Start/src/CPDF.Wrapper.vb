' Holds one native engine handle for the object's whole life: the constructor creates it and the
' finalizer releases it, so every wrapper call works on the same engine state, such as the open
' output file, the imported pages and the bookmarks. The enums and structures fix the numbers and
' the memory layout exchanged with the engine, so the order of their members is part of that
' exchange. The print path methods add no logic beyond converting Boolean arguments and results.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Namespace Start
''' <summary>
''' The part of the PDF wrapper that CPDF.vb and CPDF.SdkTypes.vb lack: the engine instance, the SDK types those files name
''' and the wrapper members the print path calls (merging the section PDFs into one file with bookmarks). Every
''' member passes m_Instance to the engine first; Boolean results are True for a nonzero engine result.
''' </summary>
Partial Friend Class CPDF

    ''' <summary>
    ''' Native engine handle; IntPtr.Zero means none was obtained or it has already been released.
    ''' The output file, the imported pages and the bookmarks all belong to this one handle, so one
    ''' CPDF object builds one merged document.
    ''' </summary>
    Private m_Instance As IntPtr

    ' The callbacks handed to the engine, kept here so that they live as long as the instance.
    Private m_AddrOnPageBreak As TOnPageBreakProc
    Private m_AddrEnumDocFonts As TEnumFontsProc2
    Private m_AddrEnumFonts As TEnumFontsProc
    Private m_AddrEnumFontsEx As TEnumFontsProcEx

    ' The colour value of maroon (red 128); the CMYK helper compares the cyan byte with it.
    Const PDF_MAROON As Integer = &H80

    ''' <summary>
    ''' The handle is stored as returned, with no check at this point.
    ''' </summary>
    Public Sub New()
        m_Instance = pdfNewPDF()
    End Sub

    ''' <summary>
    ''' Releases the handle during finalization. The zero check skips the delete for a handle that
    ''' was never obtained, and zeroing it afterwards means a repeated run deletes nothing.
    ''' </summary>
    Protected Overrides Sub Finalize()
        If m_Instance <> IntPtr.Zero Then pdfDeletePDF(m_Instance)
        m_Instance = IntPtr.Zero
        MyBase.Finalize()
    End Sub

#Region "SDK types"

    ''' <summary>
    ''' Enums without explicit values number their members from 0 in declaration order, and that
    ''' number is what the engine receives. For example, ptOpen is 0 and ptOwner is 1, so reordering
    ''' the members changes what the engine sees.
    ''' </summary>
    Enum TPwdType
        ptOpen
        ptOwner
    End Enum

    Enum TViewerPreference
        vpUseNone = 0
        ''' <summary>
        ''' &amp;H40 is 64; SetViewerPreferences forwards this value to the engine unchanged, just
        ''' like vpUseNone's 0.
        ''' </summary>
        vpDisplayDocTitle = &H40
    End Enum

    Enum TViewPrefAddVal
        avNone = 0
    End Enum

    ''' <summary>
    ''' Implicit numbering runs from fmFillNoClose = 0 to fmNoFill = 8; for example, fmFill is 3 and
    ''' fmFillEvOdd is 6.
    ''' </summary>
    Enum TPathFillMode
        fmFillNoClose
        fmStrokeNoClose
        fmFillStrokeNoClose
        fmFill
        fmStroke
        fmFillStroke
        fmFillEvOdd
        fmFillStrokeEvOdd
        fmNoFill
    End Enum

    Enum TRestrictions
        rsDenyNothing = 0
    End Enum

    Enum TPDFPixFormat
        pxf1Bit
        pxfGray
        pxfRGB
        pxfBGR
    End Enum

    Enum TBorderStyle
        bsSolid
        bsDashed
    End Enum

    Enum TBorderEffect
        beNone
        beCloudy
    End Enum

    Enum TAnnotType
        atText
        atLink
    End Enum

    Enum TSubmitFlags
        sfNone = 0
    End Enum

    Enum TStdPattern
        spHorizontal
        spVertical
    End Enum

    Enum TSpoolConvFlags
        spcDefault = 0
    End Enum

    Enum TSoftMaskType
        smtAlpha
        smtLuminosity
    End Enum

    Enum TShadingType
        stFunctionBased
        stAxial
        stRadial
    End Enum

    Enum T3DScaleType
        ds3dAbsolute
        ds3dRelative
    End Enum

    Enum T3DRenderingMode
        rm3dSolid
        rm3dWireframe
    End Enum

    Enum T3DProjType
        pt3dOrthographic
        pt3dPerspective
    End Enum

    Enum T3DNamedAction
        na3dNone
    End Enum

    Enum T3DLightingSheme
        ls3dArtwork
        ls3dNone
    End Enum

    ''' <summary>
    ''' The four coordinates are in Left, Bottom, Right, Top order, with Bottom before Top, as in
    ''' PDF's lower-left origin.
    ''' </summary>
    Structure TPDFRect
        Public Left As Double
        Public Bottom As Double
        Public Right As Double
        Public Top As Double
    End Structure

    ''' <summary>
    ''' These are the six numbers a b c d x y of a PDF transformation matrix: a to d scale, rotate
    ''' and skew, and x and y translate.
    ''' </summary>
    Structure TCTM
        Public a As Double
        Public b As Double
        Public c As Double
        Public d As Double
        Public x As Double
        Public y As Double
    End Structure

    Structure TPDFImage
        Public Width As Integer
        Public Height As Integer
    End Structure

    Structure TPDFExtGState
        Public FillAlpha As Single
        Public StrokeAlpha As Single
    End Structure

    ''' <summary>
    ''' Caller-facing signature settings with managed types. TPDFSigParms_I below is the flat
    ''' counterpart: it holds the byte arrays as pointer and length pairs and Encrypt as an Integer.
    ''' </summary>
    Structure TPDFSigParms
        Public ContactInfo As String
        Public Encrypt As Boolean
        Public HashType As THashType
        Public KeyLen As TKeyLen
        Public Location As String
        Public OpenPwd As String
        Public OwnerPwd As String
        Public PKCS7ObjLen As Integer
        Public Range1() As Byte
        Public Range2() As Byte
        Public Reason As String
        Public Restrict As TRestrictions
        Public Signer As String
    End Structure

    ''' <summary>
    ''' With sequential layout the fields sit in memory in declaration order, so neither the order
    ''' nor the types may change. The four text fields marshal as UTF-16 strings (LPWStr), while the
    ''' two passwords marshal as ANSI strings (LPStr).
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure TPDFSigParms_I
        Public StructSize As Integer
        Public PKCS7ObjLen As Integer
        Public HashType As THashType
        ''' <summary>
        ''' Range1 and Range2 each travel as a pointer plus a separate length, in place of the Byte
        ''' arrays of TPDFSigParms.
        ''' </summary>
        Public Range1 As IntPtr
        Public Range1Len As Integer
        Public Range2 As IntPtr
        Public Range2Len As Integer
        <MarshalAs(UnmanagedType.LPWStr)> Public ContactInfoW As String
        <MarshalAs(UnmanagedType.LPWStr)> Public LocationW As String
        <MarshalAs(UnmanagedType.LPWStr)> Public ReasonW As String
        <MarshalAs(UnmanagedType.LPWStr)> Public SignerW As String
        Public Encrypt As Integer
        <MarshalAs(UnmanagedType.LPStr)> Public OpenPwd As String
        <MarshalAs(UnmanagedType.LPStr)> Public OwnerPwd As String
        Public KeyLen As TKeyLen
        Public Restrict As TRestrictions
    End Structure

#End Region

#Region "Print path"

    Public Function SetLicenseKey(ByVal Value As String) As Boolean
        Return pdfSetLicenseKey(m_Instance, Value) <> 0
    End Function

    Public Function SetOnErrorProc(ByVal ErrProc As TErrorProc) As Boolean
        ' IntPtr.Zero is passed as the second argument, and the result is reduced to a Boolean
        ' like the other setters.
        Return pdfSetOnErrorProc(m_Instance, IntPtr.Zero, ErrProc) <> 0
    End Function

    Public Function SetDocInfoA(ByVal DInfo As TDocumentInfo, ByVal Value As String) As Boolean
        Return pdfSetDocInfoA(m_Instance, DInfo, Value) <> 0
    End Function

    Public Function SetViewerPreferences(ByVal Value As TViewerPreference, ByVal AddVal As TViewPrefAddVal) As Boolean
        Return pdfSetViewerPreferences(m_Instance, Value, AddVal) <> 0
    End Function

    Public Function SetImportFlags(ByVal Flags As TImportFlags) As Boolean
        Return pdfSetImportFlags(m_Instance, Flags) <> 0
    End Function

    ''' <summary>
    ''' Returns the engine's Integer result unchanged rather than as a Boolean, so callers interpret
    ''' the value themselves.
    ''' </summary>
    Public Function OpenImportFileA(ByVal FileName As String, ByVal PwdType As TPwdType, ByVal Password As String) As Integer
        Return pdfOpenImportFileA(m_Instance, FileName, PwdType, Password)
    End Function

    Public Function GetPageCount() As Integer
        Return pdfGetPageCount(m_Instance)
    End Function

    ''' <summary>
    ''' Also returns the engine's Integer result as it is; DestPage, ScaleX and ScaleY are forwarded
    ''' without checks.
    ''' </summary>
    Public Function ImportPDFFile(ByVal DestPage As Integer, ByVal ScaleX As Double, ByVal ScaleY As Double) As Integer
        Return pdfImportPDFFile(m_Instance, DestPage, ScaleX, ScaleY)
    End Function

    ''' <summary>
    ''' Convert.ToInt32 maps True to 1 and False to 0, so the engine receives 1 for an open
    ''' bookmark. VB's CInt(True) would give -1 instead.
    ''' </summary>
    Public Function AddBookmarkA(ByVal Title As String, ByVal Parent As Integer, ByVal DestPage As Integer, ByVal Open As Boolean) As Integer
        Return pdfAddBookmarkA(m_Instance, Title, Parent, DestPage, Convert.ToInt32(Open))
    End Function

    Public Function HaveOpenDoc() As Boolean
        Return pdfHaveOpenDoc(m_Instance) <> 0
    End Function

    Public Function OpenOutputFileA(ByVal OutPDF As String) As Boolean
        Return pdfOpenOutputFileA(m_Instance, OutPDF) <> 0
    End Function

#End Region

End Class
End Namespace
