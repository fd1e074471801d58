using System;

namespace Brivelin.AECPlus.Elements.Beams;

public enum eBeamCutType
{
    CutBeam,
    CutAlongBeam,
    CutTrimCut = CutBeam
}

/// <summary>
/// Drawing class for a beam.
/// </summary>
public enum eBeamDrawingType
{
    eBaseNcBeam,
    eBeamAngleValley,
    eBeamPurlin,
    eBeamRafter,
    eBeamTiePiece,
    eBeamTrimmerJoint,
    eBeamValleyBoard,
    eBaseSteelGirder,
    ePanelElement,
    eBeamDoubleRafter
}

/// <summary>
/// Beam orientation and how its vertical end cut is made.
/// </summary>
public enum eBeamOrientation
{
    @global,
    right_angeled,
    vertikal_full_cut,
    vertikal_middle_cut,
    vertikal_not_cut
}

public enum eBeamPositionType
{
    eTimberPartsList,
    eTimberJoineryMachineList,
    eJobCardMeasurements
}

/// <summary>
/// Bit flags; values can be combined.
/// </summary>
[Flags]
public enum eBeamViewType
{
    noDetailSolid = 1,
    systemAxis = 2,
    placeAxis = 4
}

public enum eCustomTask
{
    eChangeSuppHeight,
    eChangeGroundDis
}

public enum eDivideType
{
    between_variable,
    between_invariable,
    flex = between_variable
}

/// <summary>
/// Kinds of NC beam.
/// </summary>
public enum eNcBeamTypes
{
    FreeTimber,
    RoofBattens
}

public enum eParts
{
    Start,
    Middle,
    End
}

/// <summary>
/// Side on which a trimmer sits; unknow is the default value 0.
/// </summary>
public enum eTrimmerLocation
{
    unknow,
    left,
    right,
    top,
    bottom
}

/// <summary>
/// Corner of a beam's cross section (x, y in the section), as the cross-section reference points
/// of AECNcNodeElementProperties.GetCrosssectionCenterMovement number them.
/// </summary>
public enum enumNodeWaypointIndex
{
    minusX_minusY = 4
}

/// <summary>
/// Node types a hip or valley beam sets on its node (timber range 10000 to 10199, beside the
/// rafter's 10006 and the purlin's 10008) and reads on its clients.
/// </summary>
public enum eClientType
{
    Solid = 1,
    Wire = 2,
    HipBeam = 10003,
    ValleyBeam = 10004
}
