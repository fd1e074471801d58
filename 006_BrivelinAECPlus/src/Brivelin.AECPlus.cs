/*
 * Event descriptions for AEC event arguments, and the nine anchor positions a text can take,
 * ordered row by row from top-left to bottom-right. eNothing is zero, so a default description
 * carries none.
 */
using System.Windows.Forms;

namespace Brivelin.AECPlus;

public enum eAECEventArgsDescription
{
    eNothing,
    eBeforeConstructGeometrie,
    eAddCustomTask,
    eInsertedRep2D,
    eRoofStyleCncJointsAutomatic,
    eCheckBatiCarpentryPlugInExist,
    eTimberListOutputSelection,
    eMachineListOutputSelection,
    eGetCurrentPositionNumber,
    eGetTimberDetailsRestrict,
    eGetIgnoreWallClipping,
    eCheckObjectType,
    eCheckObjectForPosNumbers,
    eCheckRoofeditorPlugInExist,
    DrawingClass,
    LineProperties,
    // names of another version 010 uses
    RenderObject
}

public enum eTextLocation
{
    eTopLeft,
    eTopCenter,
    eTopRight,
    eCenterLeft,
    eCenterCenter,
    eCenterRight,
    eBottomLeft,
    eBottomCenter,
    eBottomRight
}
