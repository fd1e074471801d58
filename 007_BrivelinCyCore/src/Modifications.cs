using System;

namespace Brivelin.CyCore
{

   /// <summary>
   /// Enumeration of ModificationFlags
   /// </summary>

   [Flags]
   public enum Modifications
   {
      /// <summary>
      /// Flags: combine with | and test single bits; each value is a distinct power of two.
      /// </summary>
      Delete             = 1,
      Copy               = 2,

      MoveX              = 4,
      MoveY              = 8,
      /// <summary>
      /// MoveX, MoveY and MoveZ are separate bits so an object can be movable along some axes only.
      /// </summary>
      MoveZ = 16,

      RotateX            = 32,
      RotateY            = 64,
      RotateZ            = 128,

      MirrorByAxis       = 256,
      MirrorByPlane      = 512,
      Transform          = 1024,

      ChangeDrawingPriority = 2048,

      AssignProperties = 4096,

   // consistent to plane modification
      RotateInViewPlane  = 8192,
      /// <summary>
      /// Names as written; these bits sit above RotateInViewPlane.
      /// </summary>
      MirrowX            = 16384,
      MirrowY            = 32768,
      CHOOSING           = 65536,
      Snapping           = 131072,
      // names of other versions the 013 files use: same-meaning values, the rest added at the end.
      AlignZAxisToNormal = 0x40000,
      CalculationChange = 0x80000,
      ChangeParent = 0x100000,
      Exchange = 0x200000,
      FaceElements = 0x400000,
      Fill = 0x800000,
      IsExtrudableObject = 0x1000000,
      LANGUAGE_CHANGE = 0x2000000,
      Merge = 0x4000000,
      ObjectAltering = 0x8000000,
      Resize = 0x10000000,
      Split = 0x20000000,
      StandTimberChange = 0x40000000,
      AnyModification = -1,
      Copying = Copy,
      Distort = Resize,
      Mirror = MirrorByAxis|MirrorByPlane,
      Move = MoveX|MoveY|MoveZ,
      PropertyAltering = AssignProperties,
      ResizeAll = Resize,
      ResizeX = Resize,
      ResizeY = Resize,
      Rotate = RotateX|RotateY|RotateZ,
      Scale = Resize,
      Stretch = Resize,
      TransformationChange = Transform,
      Undefined = 0,
      mExtend = Resize,
      mStretch = Resize,
      mTruncate = Resize,
      FaceMoveMod = Move,
      Moving = Move,
      NodeMoveMod = Move,
      ROTATED = Rotate,
      Rotating = Rotate,
      SegmentMoveMod = Move,
      SegmentRotMod = Rotate,
      TRANSLATED = Move,
      mMove = Move,
      mRotate = Rotate,
      positionalTransformations = Move|Rotate,

      // Named by the main program's modification buttons of another version (008 MDIParent.3.cs);
      // no object of this version allows them (every bit above is taken): they are no bit.
      None = Undefined,
      Combine = Undefined,
      ArteryHeartCouplingOut = Undefined,
      Geometry = Undefined,
      SelectionSimple = Undefined,
      SelectionGroup = Undefined,
      Combined = Undefined,
      MarkerA = Undefined,
      MarkerV = Undefined,
      All = Undefined,
      ID = Undefined,
      RelAll = Undefined,
      // modifications of another version that 006's beams name; the core has none of them
      Entry = Undefined,
      Screwing = Undefined,
      UniformOutset = Undefined,
      VariableOutset = Undefined,
      eNotificationFired = Undefined,
      RemoveMutator = Undefined,
      // names of another version 010 uses
      Rotated = Rotate,
      Mirrored = Mirror,
      Mirrorered = Mirror,
      MovedAlone = Move,
      Moved = Move,
      MovedExport = Move,
      Translate = Move,
      DimensionMoved = Move,
      Resized = Resize,
      DimensionResized = Resize,
      ChangeScale = Resize,
      ScaleChanged = Resize,
      Transformed = Transform,
      AssignGlobalMatrix = Transform,
      AssignPosture = Transform,
      Copied = Copy,
      Deletion = Delete,
      Cut = Split,
      MovingToAnotherSection = ChangeParent,
      Edit = ObjectAltering,
      SurfacesChanged = ObjectAltering,
      ConstructiveModifications = ObjectAltering,
      Properties = AssignProperties,
      MaterialsOnly = AssignProperties,
      AssignWrappingMat = AssignProperties,
      ChangeOfCompTypes = AssignProperties,
      StyleModifications = AssignProperties,
      AddedHole = Undefined,
      FlipNormal = Undefined,
      FlipQuad = Undefined,
      Repaired = Undefined,
      AffectsSelf = Undefined,
      AffectsTopology = Undefined,
      ConstructSolidGeometry = Undefined,
      FROM_UNDO_REDO = Undefined,
      UNDO_REDO = Undefined,
      Graphical = Undefined,
      IS_BY_PLUGIN = Undefined,
      Insert = Undefined,
      InvolveChildren = Undefined,
      KeepChildrenUnchangedButNotify = Undefined,
      MultipleSelection = Undefined,
      ReferenceElementModfied = Undefined,
      Selected = Undefined,
      // names of another version 024's detail uses (no bit is free): no bit
      Hand = Undefined,
      ModifySelection = Undefined,
      ViewNavigation = Undefined
   }
 
}
