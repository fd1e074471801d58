' Declares the enumerations, callback delegate signatures and data structures that the CPDF class
' uses to exchange values with an underlying PDF library through interop. Each enumeration is
' either an ordinal list, whose values come from declaration order, or a set of bit flags to be
' combined with Or and tested with And. Every delegate takes an IntPtr Data as its first parameter
' and receives text only as raw pointers. Several public structures that hold managed strings and
' arrays are paired with a private _I structure that holds the same data as pointers, counts and
' reserved slots. Under sequential layout, the _I field order fixes the memory layout.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Namespace Start
Partial Friend Class CPDF

#Region " SDK Enumerations "

    ''' <summary>
    ''' Bit flags. Every member except coDefault is a single bit, so options combine with Or; for
    ''' example, coEmbedSubsets Or coDeleteSignatures = &amp;H201.
    ''' </summary>
    Enum TCheckOptions As Integer
        ''' <summary>
        ''' coDefault sets the low 16 bits. That covers every member from &amp;H1 to &amp;H1000, but
        ''' not coReplCCITTFaxWithFlate (&amp;H10000) or coNoFontEmbedding (&amp;H10000000), which
        ''' must be Or'ed in separately.
        ''' </summary>
        coDefault = &HFFFF
        coEmbedSubsets = &H1
        coDeleteTransferFuncs = &H2
        coDeleteMultiMediaContents = &H4
        coDeleteActionsAndScripts = &H8
        coDeleteInvRenderingIntent = &H10
        coFlattenFormFields = &H20
        coReplaceV4ICCProfiles = &H40
        coDeleteEmbeddedFiles = &H80
        coDeleteOPIComments = &H100
        coDeleteSignatures = &H200
        coDeletePostscript = &H400
        coDeleteAlternateImages = &H800
        coReComprJPEG2000Images = &H1000
        coReplCCITTFaxWithFlate = &H10000
        coNoFontEmbedding = &H10000000
    End Enum

    ''' <summary>
    ''' There are no explicit values, so members number from 0 in declaration order (cmEvenOdd = 0,
    ''' cmWinding = 1); inserting or reordering members changes every later value.
    ''' </summary>
    Enum TClippingMode
        cmEvenOdd
        cmWinding
    End Enum

    '--- Code pages
    Enum TCodepage
        ''' <summary>
        ''' Ordinal from 0. The nine Windows pages take 0 to 8 and the thirteen ISO 8859 pages take
        ''' 9 to 21, so cpSymbol is 22 and cpUnicode is 39. Adding a member anywhere before the end
        ''' shifts every value after it.
        ''' </summary>
        cp1250
        cp1251
        cp1252
        cp1253
        cp1254
        cp1255
        cp1256
        cp1257
        cp1258
        cp8859_2
        cp8859_3
        cp8859_4
        cp8859_5
        cp8859_6
        cp8859_7
        cp8859_8
        cp8859_9
        cp8859_10
        cp8859_13
        cp8859_14
        cp8859_15
        cp8859_16
        cpSymbol
        cp437
        cp737
        cp775
        cp850
        cp852
        cp855
        cp857
        cp860
        cp861
        cp862
        cp863
        cp864
        cp865
        cp866
        cp869
        cp874
        cpUnicode
        cpCJK_Big5_Uni
        cpCJK_EUC_JP_Uni
        cpCJK_EUC_KR_Uni
        cpCJK_EUC_TW_Uni
        cpCJK_GBK_Uni
        cpCJK_GB12345_Uni
        cpCJK_HZ_Uni
        cpCJK_2022_CN_Uni
        cpCJK_2022_JP_Uni
        cpCJK_2022_KR_Uni
        cpCJK_646_CN_Uni
        cpCJK_646_JP_Uni
        cpCJK_IR_165_Uni
        cpCJK_932_Uni
        cpCJK_949_Uni
        cpCJK_950_Uni
        cpCJK_JOHAB_Uni
        cpShiftJIS
        cpBig5
        cpGB2312
        cpWansung
        cpJohab
        cpMacRoman
        cpAdobeStd
        cpInternal
        cpGlyphIndexes
        cpPDFDocEnc
        cpExtCMap
        cpDingbats
        cpMacExpert
        cpRoman8
    End Enum

    Enum TColColumnType
        cisCreationDate
        cisDescription
        cisFileName
        cisModDate
        cisSize
        cisCustomDate
        cisCustomNumber
        cisCustomString
    End Enum

    ''' <summary>
    ''' civNotSet is the first member and so equals 0, which means a default or zeroed TColView
    ''' reads as civNotSet.
    ''' </summary>
    Enum TColView
        civNotSet
        civDetails
        civTile
        civHidden
        civCustom
    End Enum

    Enum TColorConvFlags
        ccfBW_To_Gray
        ccfRGB_To_Gray
        ccfToGrayAdjust
    End Enum

    Enum TColorMode
        cmFill
        cmStroke
        cmFillStroke
    End Enum

    Enum TCompBBoxFlags
        ''' <summary>
        ''' cbfNone is 0, so it cannot be detected with And; test for it by equality.
        ''' </summary>
        cbfNone = 0
        cbfIgnoreWhiteAreas = 1
        cbfParse1BitImages = 2
        cbfParseGrayImages = 4
        cbfParseColorImages = 8
        ''' <summary>
        ''' cbfParseAllImages is the union 2 Or 4 Or 8 = 14, so it is the same as setting all three
        ''' image flags. cbfIgnoreWhiteAreas still has to be added separately.
        ''' </summary>
        cbfParseAllImages = 14
    End Enum

    '--- Compression filters
    Enum TCompressionFilter
        cfFlate
        cfJPEG
        cfCCITT3
        cfCCITT4
        cfLZW
        cfLZWBW
        cfFlateBW
        cfJP2K
    End Enum

    Enum TCompressionLevel
        clNone
        clDefault
        clFastest
        clMax
    End Enum

    Enum TConformanceType
        ctPDFA_1b_2005
        ctNormalize
    End Enum

    Enum TDateType
        dtCreationDate
        dtModeDate
    End Enum

    '--- Decode filters in PDF object dictionary
    Enum TDecodeFilter
        ''' <summary>
        ''' dfNone comes first and is 0, so a default or zeroed value reads as dfNone.
        ''' </summary>
        dfNone
        dfASCII85Decode
        dfASCIIHexDecode
        dfCCITTFaxDecode
        dfDCTDecode
        dfFlateDecode
        dfJBIG2Decode
        dfJPXDecode
        dfLZWDecode
        dfRunLengthDecode
    End Enum

    Enum TDecSeparator
        dsCommaDot                      '1,234,567.89
        dsNoneDot                       '1234567.89
        dsDotComma                      '1.234.567,89
        dsNoneComma                     '1234567,89
    End Enum

    Enum TDestType
        ''' <summary>
        ''' This enumeration shares the dt prefix with TDateType, and dtXY_Zoom and dtCreationDate
        ''' are both 0, so always qualify members with the enum name.
        ''' </summary>
        dtXY_Zoom
        dtFit
        dtFitH_Top
        dtFitV_Left
        dtFit_Rect
        dtFitB
        dtFitBH_Top
        dtFitBV_Left
    End Enum

    '--- Document info entries
    Enum TDocumentInfo
        ''' <summary>
        ''' Ordinal from 0. diCustom sits at 8, between diPDFX_Ver (7) and diPDFX_Conf (9), and the
        ''' two dates follow at 10 and 11. Any reordering renumbers everything after the moved
        ''' member.
        ''' </summary>
        diAuthor
        diCreator
        diKeywords
        diProducer
        diSubject
        diTitle
        diCompany
        diPDFX_Ver
        diCustom
        diPDFX_Conf
        diCreationDate
        diModDate
    End Enum

    Enum TDrawDirection
        ddCounterClockwise
        ddClockwise
    End Enum

    Enum TDrawMode
        dmNormal
        dmStroke
        dmFillStroke
        dmInvisible
        dmFillClip
        dmStrokeClip
        dmFillStrokeClip
        dmClipping
    End Enum

    Enum TDuplexMode
        dpmNone
        dpmSimplex
        dpmFlipShortEdge
        dpmFlipIntegerEdge
    End Enum

    Enum TEmbFileLocation
        eflChild
        eflChildAnnot
        eflExternal
        eflExternalAnnot
        eflParent
        eflParentAnnot
    End Enum

    Enum TEnumFontProcFlags
        ''' <summary>
        ''' efpAnsiPath is 0, so it only means the efpUnicodePath bit is clear. With Flags = 6
        ''' (efpEmbeddable Or efpEditable), Flags = efpAnsiPath is False, whereas (Flags And
        ''' efpUnicodePath) = 0 is True.
        ''' </summary>
        efpAnsiPath = 0
        efpUnicodePath = 1
        efpEmbeddable = 2
        efpEditable = 4
    End Enum

    '--- Error modes
    Enum TErrMode As Integer
        ''' <summary>
        ''' emIgnoreAll is 0, meaning no error classes are selected; the following four entries are
        ''' single bits.
        ''' </summary>
        emIgnoreAll = 0
        emSyntaxError = 1
        emValueError = 2
        emWarning = 4
        emFileError = 8
        emFontError = 16
        ''' <summary>
        ''' emAllErrors sets the low 16 bits, which covers every class from 1 to 16 but neither
        ''' emNoFuncNames nor emUseErrLog. For example, emAllErrors Or emUseErrLog = &amp;H2000FFFF.
        ''' </summary>
        emAllErrors = &HFFFF
        emNoFuncNames = &H10000000
        emUseErrLog = &H20000000
    End Enum

    '--- Extended color spaces
    Enum TExtColorSpace
        esDeviceRGB
        esDeviceCMYK
        esDeviceGray
        esCalGray
        esCalRGB
        esLab
        esICCBased
        esPattern
        esIndexed
        esSeparation
        esDeviceN
        esNChannel
    End Enum

    Enum TFieldColor
        fcBackColor
        fcBorderColor
        fcTextColor
    End Enum

    '--- Form field flags
    Enum TFieldFlags As Integer
        ''' <summary>
        ''' Each member is one distinct bit, but the list is not in numeric order: ffRadioIsUnion
        ''' (&amp;H2000000) and ffCommitOnSelCh (&amp;H4000000) appear before ffEdit (&amp;H40000).
        ''' Check the hex values, not the positions, before adding a flag.
        ''' </summary>
        ffReadOnly = &H1
        ffRequired = &H2
        ffNoExport = &H4
        ffInvisible = &H8
        ffHidden = &H10
        ffPrint = &H20
        ffNoZoom = &H40
        ffNoRotate = &H80
        ffNoView = &H100
        ffMultiline = &H1000
        ffPassword = &H2000
        ffNoToggleToOff = &H4000
        ffRadioIsUnion = &H2000000
        ffCommitOnSelCh = &H4000000
        ffEdit = &H40000
        ffSorted = &H80000
        ffFileSelect = &H100000
        ffMultiSelect = &H200000
        ffDoNotSpellCheck = &H400000
        ffDoNotScroll = &H800000
        ffComb = &H1000000
    End Enum

    '--- Form field types
    Enum TFieldType
        ''' <summary>
        ''' Both ftButton here and ftMMType1 in TFontType are 0, and both enums use the ft prefix,
        ''' so qualify each member with its enum name.
        ''' </summary>
        ftButton
        ftCheckBox
        ftRadioBtn
        ftComboBox
        ftListBox
        ftText
        ftSignature
        ftGroup
    End Enum

    Enum TFileAttachIcon
        faiGraph
        faiPaperClip
        faiPushPin
        faiTag
        faiUserDefined
    End Enum

    Enum TFileOP
        foOpen
        foPrint
    End Enum

    Enum TFlushPageFlags
        fpfDefault = 0
        fpfImagesOnly = 1
        fpfExclLastPage = 2
    End Enum

    Enum TFontBaseType
        ''' <summary>
        ''' The numbering differs from TFontType: fbtTrueType is 0 here, while TFontType.ftTrueType
        ''' is 1. A value of one type cannot be converted to the other by an integer cast.
        ''' </summary>
        fbtTrueType
        fbtType1
        fbtOpenType
        fbtStdFont
        fbtDisabled
    End Enum

    Enum TFontFileSubtype As Integer
        ''' <summary>
        ''' Only the first member has an explicit value; the rest count up from it, so
        ''' ffsCIDFontType2 = 4 and the four reserved members take 5 to 8.
        ''' </summary>
        ffsType1C = 0
        ffsCIDFontType0C
        ffsOpenType
        ffsOpenTypeC
        ffsCIDFontType2
        ffsReserved1
        ffsReserved2
        ffsReserved3
        ffsReserved4
    End Enum

    Enum TFontSelMode
        smFamilyName
        smPostScriptName
        smFullName
    End Enum

    Enum TFontType
        ftMMType1
        ftTrueType
        ftType0
        ftType1
        ftType3
    End Enum

    '--- Font styles
    Enum TFStyle As Integer
        ''' <summary>
        ''' This is a mixed encoding. Slope and decoration members are single bits that combine with
        ''' Or, while width and weight are numbers held in separate bit fields. Two width members or
        ''' two weight members must therefore not be Or'ed together.
        ''' </summary>
        fsNone = 0
        ' Slope
        fsItalic = &H1
        ' Decoration
        fsUnderlined = &H4&
        fsStriked = &H8&
        fsVerticalMode = &H10
        ' Compress
        fsUltraCondensed = &H100
        fsExtraCondensed = &H200
        ''' <summary>
        ''' fsCondensed (&amp;H300) equals fsUltraCondensed Or fsExtraCondensed, which shows that
        ''' the width members are a number from 1 to 9 in bits 8 to 11, with fsNormal at 5. (style
        ''' And &amp;HF00) &gt;&gt; 8 extracts that number.
        ''' </summary>
        fsCondensed = &H300
        fsSemiCondensed = &H400
        ' Width
        fsNormal = &H500
        fsSemiExpanded = &H600
        fsExpanded = &H700
        fsExtraExpanded = &H800
        fsUltraExpanded = &H900
        ' Weight
        fsThin = &H6400000
        fsExtraLight = &HC800000
        fsLight = &H12C00000
        fsRegular = &H19000000
        fsMedium = &H1F400000
        fsDemiBold = &H25800000
        fsBold = &H2BC00000
        fsExtraBold = &H32000000
        fsBlack = &H38400000
        fsUltraBlack = &H3E800000
    End Enum

    Enum TGStateFlags
        ''' <summary>
        ''' gfCompatible is the empty set; the other members are single bits, so for example
        ''' gfRealTopDownCoords Or gfAnsiStringIsUTF8 = &amp;H22.
        ''' </summary>
        gfCompatible = 0
        gfRestorePageCoords = 1         ' Restores Y-Flip ...
        gfRealTopDownCoords = 2         ' Uses up-down coordinate system. No Y-flip ...
        gfUseImageColorSpace = 8
        gfIgnoreICCProfiles = 16        ' 0x10 - supresses ICC profiles
        gfAnsiStringIsUTF8 = 32         ' 0x20 - interprets ANSI string as UTF-8 code
        gfRealPassThrough = &H40&       ' 0x40
        gfNoBitmapAlpha = &H80&         ' 0x80
        gfNoImageDuplCheck = &H100&     ' 0x100
    End Enum

    '--- Hash algorithms
    Enum THashType
        htDetached
        htSHA1
    End Enum

    Enum THighlightMode
        hmNone
        hmInvert
        hmOutline
        hmPush
        hmPushUpd
    End Enum

    Enum TICCProfileType
        ictGray                 ' Device gray
        ictRGB                  ' Device RGB
        ictCMYK                 ' Device CMYK
        ictLab                  ' CIE L*a*b
    End Enum

    Enum TImageConversionFlags
        icNone = 0
        icUseCCITT4 = 1 ' if 1-bit per pixel and B&W images
    End Enum

    '--- Image formats
    Enum TImageFormat
        ''' <summary>
        ''' ifmReserved holds the value 3, which keeps ifmBMP at 4 and ifmJPC at 5. Removing it
        ''' would renumber both.
        ''' </summary>
        ifmTIFF
        ifmJPEG
        ifmPNG
        ifmReserved
        ifmBMP
        ifmJPC                  ' J2K codestream
    End Enum

    '--- Import flags
    Enum TImportFlags As Integer
        ''' <summary>
        ''' &amp;HFFFFFFE sets bits 1 to 27. It therefore includes every annotation bit,
        ''' ifEmbeddedFiles and ifFileCollections, but excludes ifNoContent (bit 0) and the four
        ''' flags from &amp;H10000000 upward.
        ''' </summary>
        ifImportAll = &HFFFFFFE
        ''' <summary>
        ''' ifContentOnly is 0, so Or'ing it into a set changes nothing; it stands for the absence
        ''' of every other flag.
        ''' </summary>
        ifContentOnly = 0
        ifNoContent = &H1
        ''' <summary>
        ''' As an Integer, &amp;H80000000 is the sign bit, so any set containing it is negative
        ''' (ifImportAsPage alone is -2147483648). Test it with And, not with a comparison against
        ''' zero.
        ''' </summary>
        ifImportAsPage = &H80000000
        ifCatalogAction = &H2
        ifPageActions = &H4
        ifBookmarks = &H8
        ifArticles = &H10
        ifPageLabels = &H20
        ifThumbs = &H40
        ifTranspGroups = &H80
        ifSeparationInfo = &H100
        ifBoxColorInfo = &H200
        ifStructureTree = &H400
        ifTransition = &H800
        ifSearchIndex = &H1000
        ifJavaScript = &H2000
        ifJSActions = &H4000
        ifDocInfo = &H8000
        ifEmbeddedFiles = &H200000
        ifFileCollections = &H400000
        ''' <summary>
        ''' This value is &amp;H10000 + &amp;H20000 + &amp;H40000 + &amp;H80000 + &amp;H100000 +
        ''' &amp;H800000, the six annotation bits. It skips &amp;H200000 and &amp;H400000, which
        ''' belong to ifEmbeddedFiles and ifFileCollections.
        ''' </summary>
        ifAllAnnots = &H9F0000
        ifFreeText = &H10000
        ifTextAnnot = &H20000
        ifLink = &H40000
        ifStamp = &H80000
        if3DAnnot = &H100000
        ifOtherAnnots = &H800000
        ifFormFields = &H1000000
        ifPrepareForPDFA = &H10000000
        ifEnumFonts = &H20000000
        ifAllPageObjects = &H40000000
    End Enum

    Enum TImportFlags2 As Integer
        ''' <summary>
        ''' These values overlap with TImportFlags (if2MergeLayers and ifNoContent are both 1), so
        ''' never Or a member of one set into the other.
        ''' </summary>
        if2MergeLayers = 1
        if2Normalize = 2
        if2UseProxy = 4
        if2NoMetadata = 8
        if2DuplicateCheck = 16
    End Enum

    Enum TInitCacheFlags
        icfDefault = 0
        icfIgnoreOpenAction = 1
        icfIgnorePageLayout = 2
    End Enum

    '--- Encryption key lengths
    Enum TKeyLen
        kl40bit
        kl128bit
        kl128bitEx
        klAES128
        klAES256
        klAESRev6
    End Enum

    Enum TLineCapStyle
        csButtCap
        csRoundCap
        csSquareCap
    End Enum

    Enum TLineCaptionPos
        cpInline
        cpTop
    End Enum

    Enum TLineEndStyle
        leNone
        leButt
        leCircle
        leClosedArrow
        leDiamond
        leOpenArrow
        leRClosedArrow
        leROpenArrow
        leSlash
        leSquare
    End Enum

    Enum TLineJoinStyle
        jsMiterJoin
        jsRoundJoin
        jsBevelJoin
    End Enum

    Enum TLoadCMapFlags
        lcmDefault = 0
        lcmRecursive = 1
        lcmDelayed = 2
    End Enum

    Enum TMeasureLblPos
        mlpSuffix
        mlpPrefix
    End Enum

    Enum TMeasureNumFormat
        mnfDecimal
        mnfFractional
        mnfRound
        mnfTruncate
    End Enum

    '--- Metafile conversion flags
    Enum TMetaFlags As Integer
        ''' <summary>
        ''' Every member other than mfDefault is a distinct single bit, and together they use each
        ''' of bits 0 to 27 exactly once.
        ''' </summary>
        mfDefault = 0
        mfDebug = &H1
        mfShowBounds = &H2
        mfNoTextScaling = &H4
        mfClipView = &H8
        mfUseRclBounds = &H10
        mfNoClippingRgn = &H40
        mfNoFontEmbedding = &H80
        mfNoImages = &H100
        mfNoStdPatterns = &H200
        mfNoBmpPatterns = &H400
        mfNoText = &H800
        mfUseUnicode = &H1000
        mfUseTextScaling = &H4000
        mfNoUnicode = &H8000
        mfFullScale = &H10000
        mfUseRclFrame = &H20000
        mfDefBkModeTransp = &H40000
        mfApplyBidiAlgo = &H80000
        mfGDIFontSelection = &H100000
        mfRclFrameEx = &H200000
        mfNoTextClipping = &H400000
        mfSrcCopy_Only = &H800000
        mfClipRclBounds = &H1000000
        mfDisableRasterEMF = &H2000000
        mfNoBBoxCheck = &H4000000
        mfIgnoreEmbFonts = &H8000000
        ''' <summary>
        ''' These two are declared last, but their values fill the gaps between &amp;H10 and
        ''' &amp;H40 and between &amp;H1000 and &amp;H4000.
        ''' </summary>
        mfUseSpacingArray = &H20
        mfIntersectClipRect = &H2000
    End Enum

    '--- PDF Metadata objects
    Enum TMetadataObj As Integer
        ''' <summary>
        ''' Only mdoCatalog is explicit; the rest follow it as 1 to 4.
        ''' </summary>
        mdoCatalog = 0
        mdoFont
        mdoImage
        mdoPage
        mdoTemplate
    End Enum

    '--- Named actions
    Enum TNamedAction
        ''' <summary>
        ''' Ordinal from 0 to 15, with naUserDefined at 15. The na prefix is shared with TNewAlign,
        ''' where naUnchanged is also 0.
        ''' </summary>
        naFirstPage
        naLastPage
        naNexPage
        naPrevPage
        naGoBack
        naOpenDlg
        naPrintDlg
        naGeneralInfo
        naFontsInfo
        naSaveAs
        naSecurityInfo
        naFitPage
        naFullScreen
        naDeletePages
        naQuit
        naUserDefined
    End Enum

    Enum TNegativeStyle
        nsMinusBlack
        nsRed
        nsParensBlack
        nsParensRed
    End Enum

    Enum TNewAlign
        naUnchanged
        naLeft
        naCenter
        naRight
        naJustify
    End Enum

    Enum TOCAppEvent
        ''' <summary>
        ''' There is no member for 0, so a default TOCAppEvent matches no named value.
        ''' </summary>
        aeExport = 1
        aePrint = 2
        aeView = 4
    End Enum

    '--- OCG (Layers) purpose
    Enum TOCGIntent
        ''' <summary>
        ''' The values start at 2, so neither 0 nor 1 is a named member, and a default TOCGIntent
        ''' matches none of them.
        ''' </summary>
        oiDesign = 2
        oiView = 4
        oiAll = 8
        oiEmpty = 16
        oiVisible = 32
    End Enum

    '--- OCG (Layers) use
    Enum TOCGUsageCategory
        ''' <summary>
        ''' oucNone is 0 and the other members are single bits that can be combined.
        ''' </summary>
        oucNone = 0
        oucExport = 1
        oucLanguage = 2
        oucPrint = 4
        oucUser = 8
        oucView = 16
        oucZoom = 32
    End Enum

    '--- Objects in page content 
    Enum TOCObject
        ooAnnotation
        ooField
        ooImage
        ooTemplate
    End Enum

    Enum TOCPageElement
        ''' <summary>
        ''' peNone is last and equals 4. A default or zeroed value therefore reads as
        ''' peBackgroundImage, not peNone.
        ''' </summary>
        peBackgroundImage
        peForegroundImage
        peHeaderFooter
        peLogo
        peNone
    End Enum

    Enum TOCUserType
        ''' <summary>
        ''' utNotSet is last (3), so a default value is utIndividual, unlike TColView, where the
        ''' unset member is 0.
        ''' </summary>
        utIndividual
        utOrganization
        utTitle
        utNotSet
    End Enum

    '--- Objects visibility
    Enum TOCVisibility
        ''' <summary>
        ''' ovNotSet is last (4), so a default value reads as ovAllOff.
        ''' </summary>
        ovAllOff
        ovAllOn
        ovAnyOff
        ovAnyOn
        ovNotSet
    End Enum

    '--- Object events
    Enum TObjEvent As Integer
        ''' <summary>
        ''' oeOnOpen is 1, and counting up from it makes oeOnValidate 12.
        ''' </summary>
        oeNoEvent = 0
        oeOnOpen = 1
        oeOnClose
        oeOnMouseUp
        oeOnMouseEnter
        oeOnMouseExit
        oeOnMouseDown
        oeOnFocus
        oeOnBlur
        oeOnKeyStroke
        oeOnFormat
        oeOnCalc
        oeOnValidate
        ''' <summary>
        ''' The explicit 13 equals what counting already gives. It pins oeOnPageVisible and the
        ''' eight members after it (14 to 21) even if earlier members are inserted or removed.
        ''' </summary>
        oeOnPageVisible = 13
        oeOnPageInVisible
        oeOnPageOpen
        oeOnPageClose
        oeOnBeforeClosing
        oeOnBeforeSaving
        oeOnAfterSaving
        oeOnBeforePrinting
        oeOnAfterPrinting
    End Enum

    '--- Types of PDF objects
    Enum TObjType As Integer
        ''' <summary>
        ''' Every value from 0 to 6 is written out, so reordering these members does not change
        ''' their numbers.
        ''' </summary>
        otAction = 0
        otAnnotation = 1
        otBookmark = 2
        otCatalog = 3
        otField = 4
        otPage = 5
        otPageLink = 6
    End Enum

    Enum TOrigin
        ''' <summary>
        ''' orDownLeft is 0 and is therefore the value of a default TOrigin.
        ''' </summary>
        orDownLeft
        orTopLeft
    End Enum

    '--- Structure tags
    Enum TPDFBaseTag
        ''' <summary>
        ''' Ordinal from 0, with btH at 12 and btH1 to btH6 directly after it. For a level n from 1
        ''' to 6, btH + n gives the matching heading tag; for example, btH + 3 = 15 = btH3.
        ''' </summary>
        btArt
        btArtifact
        btAnnot
        btBibEntry
        btBlockQuote
        btCaption
        btCode
        btDiv
        btDocument
        btFigure
        btForm
        btFormula
        btH
        btH1
        btH2
        btH3
        btH4
        btH5
        btH6
        btIndex
        btLink
        btList
        btListElem
        btListText
        btNote
        btP
        btPart
        btQuote
        btReference
        btSection
        btSpan
        btTable
        btTableDataCell
        btTableHeader
        btTableRow
        btTOC
        btTOCEntry
    End Enum

    Enum TPDFBidiMode
        ''' <summary>
        ''' bmNone is last (2), so a default value reads as bmLeftToRight.
        ''' </summary>
        bmLeftToRight
        bmRightToLeft
        bmNone
    End Enum

#End Region ' SDK Enumerations 

#Region " SDK Callbacks "

    ''' <summary>
    ''' Text arrives in these signatures only as IntPtr, so a handler must convert it itself with
    ''' Marshal, using the encoding the caller supplies. When an instance is handed to unmanaged
    ''' code, the managed side must keep a reference to it for as long as it may be called.
    ''' </summary>
    Delegate Function TClipPath(ByVal Data As IntPtr, ByVal Obj As IntPtr, ByVal EvenOdd As Integer, ByVal Mode As TPathFillMode) As Integer
    Delegate Function TClosePath(ByVal Data As IntPtr, ByVal Obj As IntPtr, ByVal Mode As TPathFillMode) As Integer
    Delegate Function TDrawShading(ByVal Data As IntPtr, ByVal Obj As IntPtr, ByVal [Type] As TShadingType, ByVal Shading As IntPtr) As Integer
    Delegate Sub TEndPattern(ByVal Data As IntPtr)
    Delegate Sub TEndTemplate(ByVal Data As IntPtr)
    Delegate Function TEnumFontsProc(ByVal Data As IntPtr, ByVal FamilyName As IntPtr, ByVal PostScriptName As IntPtr, ByVal Style As Integer) As Integer
    ''' <summary>
    ''' Embedded and IsFormFont are passed as Integer rather than Boolean, so test them numerically.
    ''' </summary>
    Delegate Function TEnumFontsProc2(ByVal Data As IntPtr, ByVal PDFFont As IntPtr, ByVal FontType As Integer, ByVal BaseFont As IntPtr, ByVal FontName As IntPtr, ByVal Embedded As Integer, ByVal IsFormFont As Integer, ByVal Flags As Integer) As Integer
    Delegate Function TEnumFontsProcEx(ByVal Data As IntPtr, ByVal FamilyName As IntPtr, ByVal PostScriptName As IntPtr, ByVal Style As Integer, ByVal BaseType As TFontBaseType, ByVal Flags As TEnumFontProcFlags, ByVal FilePath As IntPtr) As Integer
    Delegate Function TErrorProc(ByVal Data As IntPtr, ByVal ErrCode As Integer, ByVal ErrMessage As IntPtr, ByVal ErrType As Integer) As Integer
    Delegate Sub TInitProgress(ByVal Data As IntPtr, ByVal ProgType As Integer, ByVal MaxCount As Integer)
    ''' <summary>
    ''' Image is declared ByRef, so the caller passes the structure by address rather than by value.
    ''' </summary>
    Delegate Function TInsertImage(ByVal Data As IntPtr, ByRef Image As TPDFImage) As Integer
    Delegate Function TLineTo(ByVal Data As IntPtr, ByVal Obj As IntPtr, ByVal x As Double, ByVal y As Double) As Integer
    Delegate Function TMoveTo(ByVal Data As IntPtr, ByVal Obj As IntPtr, ByVal x As Double, ByVal y As Double) As Integer
    Delegate Sub TMulMatrix(ByVal Data As IntPtr, ByVal Obj As IntPtr, ByRef M As TCTM)
    ''' <summary>
    ''' Style is a packed TFStyle value, so its width and weight are read with the masks described
    ''' on that enumeration rather than by equality with a single member.
    ''' </summary>
    Delegate Function TOnFontNotFoundProc(ByVal Data As IntPtr, ByVal PDFFont As IntPtr, ByVal FontName As IntPtr, ByVal Style As TFStyle, ByVal StdFontIndex As Integer, ByVal IsSymbolFont As Integer) As Integer
    Delegate Function TOnPageBreakProc(ByVal Data As IntPtr, ByVal LastPosX As Double, ByVal LastPosY As Double, ByVal PageBreak As Integer) As Integer
    Delegate Function TOnReplaceICCProfile(ByVal Data As IntPtr, ByVal [Type] As TICCProfileType, ByVal ColorSpace As Integer) As Integer
    ''' <summary>
    ''' Area is ByRef and points to a TIntRect of four Integer values in the order x1, y1, x2, y2.
    ''' </summary>
    Delegate Function TOnUpdateWindow(ByVal Data As IntPtr, ByRef Area As TIntRect) As Integer

#End Region ' SDK Callbacks 

#Region " SDK Structures "

    ''' <summary>
    ''' This form holds managed arrays of any length, but its _I counterpart holds at most 8
    ''' colorant pointers and 32 separations. Longer arrays do not fit the fixed layout.
    ''' </summary>
    Structure TDeviceNAttributes
        Public IProcessColorSpace As IntPtr
        Public ProcessColorants() As String
        Public Separations() As IntPtr
        Public IMixingHints As IntPtr
    End Structure

    ''' <summary>
    ''' Structures use sequential layout, so the field order and the four reserved pointers fix each
    ''' field's offset and the total size. Removing or reordering fields shifts everything after
    ''' them.
    ''' </summary>
    Private Structure TDeviceNAttributes_I
        Public IProcessColorSpace As IntPtr
        ''' <summary>
        ''' ByValArray embeds eight pointer slots directly in the structure instead of a pointer to
        ''' an array. ProcessColorantsCount follows it as a separate field.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Public ProcessColorants() As IntPtr
        Public ProcessColorantsCount As Integer
        ''' <summary>
        ''' Likewise, this embeds 32 slots inline, followed by SeparationsCount.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)>
        Public Separations() As IntPtr
        Public SeparationsCount As Integer
        Public IMixingHints As IntPtr
        Public Reserved01 As IntPtr
        Public Reserved02 As IntPtr
        Public Reserved03 As IntPtr
        Public Reserved04 As IntPtr
    End Structure

    Structure TFltPoint
        Public x As Single
        Public y As Single
    End Structure

    ''' <summary>
    ''' The field order is Left, Bottom, Right, Top, which differs from the common left, top, right,
    ''' bottom order. Set the fields by name, not by position.
    ''' </summary>
    Structure TFltRect
        Public Left As Single
        Public Bottom As Single
        Public Right As Single
        Public Top As Single
    End Structure

    Structure TIntRect
        Public x1 As Integer
        Public y1 As Integer
        Public x2 As Integer
        Public y2 As Integer
    End Structure

    ''' <summary>
    ''' BorderWidth is Double here but Single in TPDFAnnotationEx, so copying from this type into
    ''' the extended one narrows the value.
    ''' </summary>
    Structure TPDFAnnotation
        Public AnnotType As TAnnotType
        Public Deleted As Boolean
        Public BBox As TPDFRect
        Public BorderWidth As Double
        Public BorderColor As Integer
        Public BorderStyle As TBorderStyle
        Public BackColor As Integer
        Public Handle As Integer
        Public Author As String
        Public Content As String
        Public Name As String
        Public Subject As String
        Public PageNum As Integer
        Public HighlightMode As THighlightMode
    End Structure

    ''' <summary>
    ''' QuadPoints, DashPattern, Vertices and InkList are managed arrays here. In TPDFAnnotationEx_I
    ''' each becomes a pointer with a separate count field.
    ''' </summary>
    Structure TPDFAnnotationEx
        Public AnnotType As TAnnotType
        Public Deleted As Boolean
        Public BBox As TPDFRect
        Public BorderWidth As Single
        Public BorderColor As Integer
        Public BorderStyle As TBorderStyle
        Public BackColor As Integer
        Public Handle As Integer
        Public Author As String
        Public Content As String
        Public Name As String
        Public Subject As String
        Public PageNum As Integer
        Public HighlightMode As THighlightMode
        Public DestPage As Integer
        Public DestPos As TPDFRect
        Public DestType As TDestType
        Public DestFile As String
        Public Icon As Integer
        Public StampName As String
        Public AnnotFlags As Integer
        Public CreateDate As String
        Public ModDate As String
        Public Grouped As Boolean
        Public Open As Boolean
        Public Parent As Integer
        Public PopUp As Integer
        Public State As String
        Public StateModel As String
        Public EmbeddedFile As Integer
        Public Subtype As String
        Public PageIndex As Integer
        Public MarkupAnnot As Boolean
        Public Opacity As Single
        Public QuadPoints() As Single
        Public DashPattern() As Single
        Public Intent As String
        Public LE1 As TLineEndStyle
        Public LE2 As TLineEndStyle
        Public Vertices() As Single
        Public Caption As Boolean
        Public CaptionOffsetX As Single
        Public CaptionOffsetY As Single
        Public CaptionPos As TLineCaptionPos
        Public LeaderLineLen As Single
        Public LeaderLineExtend As Single
        Public LeaderLineOffset As Single
        Public BorderEffect As TBorderEffect
        Public InkList() As IntPtr
        Public RichStyle As String
        Public RichText As String
    End Structure

    ''' <summary>
    ''' Deleted, Grouped, Open and Caption are Integer here but Boolean in the public structure, and
    ''' the enum-typed fields are mostly plain Integer, so copying between the two types converts
    ''' each of them.
    ''' </summary>
    Private Structure TPDFAnnotationEx_I
        Public AnnotType As Integer
        Public Deleted As Integer
        Public BBox As TPDFRect
        Public BorderWidth As Single
        Public BorderColor As Integer
        Public BorderStyle As Integer
        Public BackColor As Integer
        Public Handle As Integer
        ''' <summary>
        ''' Each public String field corresponds to two pointer fields here, suffixed A and W, like
        ''' the LPStr and LPWStr pairs in TPDFCMap.
        ''' </summary>
        Public AuthorA As IntPtr
        Public AuthorW As IntPtr
        Public ContentA As IntPtr
        Public ContentW As IntPtr
        Public NameA As IntPtr
        Public NameW As IntPtr
        Public SubjectA As IntPtr
        Public SubjectW As IntPtr
        Public PageNum As Integer
        Public HighlightMode As Integer
        Public DestPage As Integer
        Public DestPos As TPDFRect
        Public DestType As TDestType
        Public DestFile As IntPtr
        Public Icon As Integer
        Public StampName As IntPtr
        Public AnnotFlags As Integer
        Public CreateDate As IntPtr
        Public ModDate As IntPtr
        Public Grouped As Integer
        Public Open As Integer
        Public Parent As Integer
        Public PopUp As Integer
        Public State As IntPtr
        Public StateModel As IntPtr
        Public EmbeddedFile As Integer
        Public Subtype As IntPtr
        Public PageIndex As Integer
        Public MarkupAnnot As Boolean
        Public Opacity As Single
        ''' <summary>
        ''' Each array is stored as a pointer followed by its own count, in the same order for
        ''' QuadPoints, DashPattern, Vertices and InkList.
        ''' </summary>
        Public QuadPoints As IntPtr
        Public QuadPointsCount As Integer
        Public DashPattern As IntPtr
        Public DashPatternCount As Integer
        Public Intent As IntPtr
        Public LE1 As TLineEndStyle
        Public LE2 As TLineEndStyle
        Public Vertices As IntPtr
        Public VerticesCount As Integer
        Public Caption As Integer
        Public CaptionOffsetX As Single
        Public CaptionOffsetY As Single
        Public CaptionPos As TLineCaptionPos
        Public LeaderLineLen As Single
        Public LeaderLineExtend As Single
        Public LeaderLineOffset As Single
        Public BorderEffect As TBorderEffect
        ''' <summary>
        ''' RichStyle and RichText come before InkList here, whereas the public structure declares
        ''' InkList first, so any copy must match fields by name.
        ''' </summary>
        Public RichStyle As IntPtr
        Public RichText As IntPtr
        Public InkList As IntPtr
        Public InkListCount As Integer
        Public Reserved01 As IntPtr
        Public Reserved02 As IntPtr
        Public Reserved03 As IntPtr
    End Structure

    ''' <summary>
    ''' The leading fields match TPDFAnnotationEx_I except that BorderWidth is Double. Every offset
    ''' after it therefore differs, and one layout cannot be read through the other.
    ''' </summary>
    Private Structure TPDFAnnotation_I
        Public AnnotType As Integer
        Public Deleted As Integer
        Public BBox As TPDFRect
        Public BorderWidth As Double
        Public BorderColor As Integer
        Public BorderStyle As Integer
        Public BackColor As Integer
        Public Handle As Integer
        Public AuthorA As IntPtr
        Public AuthorW As IntPtr
        Public ContentA As IntPtr
        Public ContentW As IntPtr
        Public NameA As IntPtr
        Public NameW As IntPtr
        Public SubjectA As IntPtr
        Public SubjectW As IntPtr
        Public PageNum As Integer
        Public HighlightMode As Integer
    End Structure

    Structure TPDFBarcode
        Public Caption As String
        Public ECC As Single
        Public Height As Single
        Public nCodeWordCol As Single
        Public nCodeWordRow As Single
        Public Resolution As Integer
        Public Symbology As String
        Public Version As Single
        Public Width As Single
        Public XSymHeight As Single
        Public XSymWidth As Single
    End Structure

    ''' <summary>
    ''' StructSize comes first and has no counterpart in the public structure, so its value comes
    ''' from whoever builds the _I instance. Caption has an A and W pointer pair, but Symbology has
    ''' only a single pointer.
    ''' </summary>
    Private Structure TPDFBarcode_I
        Public StructSize As Integer
        Public CaptionA As IntPtr
        Public CaptionW As IntPtr
        Public ECC As Single
        Public Height As Single
        Public nCodeWordCol As Single
        Public nCodeWordRow As Single
        Public Resolution As Integer
        Public Symbology As IntPtr
        Public Version As Single
        Public Width As Single
        Public XSymHeight As Single
        Public XSymWidth As Single
    End Structure

    ''' <summary>
    ''' This structure has no _I counterpart. Buffer is a raw pointer, so the memory it addresses
    ''' lives outside this value and is not managed by it.
    ''' </summary>
    Structure TPDFBitmap
        Public StructSize As Integer
        Public Buffer As IntPtr
        Public BufSize As Integer
        Public DestX As Integer
        Public DestY As Integer
        Public Height As Integer
        Public Stride As Integer
        Public Width As Integer
    End Structure

    ''' <summary>
    ''' This structure has no _I counterpart; instead, MarshalAs tells the marshaller how to convert
    ''' each String field. A fields are converted as LPStr and W fields as LPWStr.
    ''' </summary>
    Structure TPDFCMap
        Public StructSize As Integer
        <MarshalAs(UnmanagedType.LPStr)>
        Public BaseCMap As String
        Public CIDCount As Integer
        <MarshalAs(UnmanagedType.LPStr)>
        Public CMapName As String
        Public CMapType As Integer
        Public CMapVersion As Single
        <MarshalAs(UnmanagedType.LPStr)>
        Public DSCBaseCMap As String
        Public DSCCMapVersion As Single
        <MarshalAs(UnmanagedType.LPStr)>
        Public DSCResName As String
        <MarshalAs(UnmanagedType.LPStr)>
        Public DSCTitle As String
        <MarshalAs(UnmanagedType.LPStr)>
        Public FileNameA As String
        <MarshalAs(UnmanagedType.LPWStr)>
        Public FileNameW As String
        <MarshalAs(UnmanagedType.LPStr)>
        Public FilePathA As String
        <MarshalAs(UnmanagedType.LPWStr)>
        Public FilePathW As String
        <MarshalAs(UnmanagedType.LPStr)>
        Public Ordering As String
        <MarshalAs(UnmanagedType.LPStr)>
        Public Registry As String
        Public Supplement As Integer
        Public WritingMode As Integer
    End Structure

    Structure TPDFChoiceValue
        Public ExpValue As String
        Public Value As String
        Public Selected As Boolean
    End Structure

    ''' <summary>
    ''' Each string is held as an A pointer, a W pointer and a separate Len field. Selected is an
    ''' Integer here, while the public structure uses Boolean.
    ''' </summary>
    Private Structure TPDFChoiceValue_I
        Public StructSize As Integer
        Public ExpValueA As IntPtr
        Public ExpValueW As IntPtr
        Public ExpValueLen As Integer
        Public ValueA As IntPtr
        Public ValueW As IntPtr
        Public ValueLen As Integer
        Public Selected As Integer
    End Structure

#End Region ' SDK Structures 
End Class
End Namespace
