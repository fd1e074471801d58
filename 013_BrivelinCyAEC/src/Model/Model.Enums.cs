using System;

namespace Brivelin.CyAEC.Model
{
  #region Enumerations
  /// <summary>
  /// Describes the level where a find should search
  /// </summary>
  public enum ObjectSearchScope
  {
    /// <summary>
    /// Explicit values 0 to 5. Document is 0, so an unset scope reads as Document.
    /// </summary>
    Document        = 0,
    Environment     = 1,
    CurrentBuilding = 2,
    CurrentStory    = 3,
    CurrentFoil     = 4,
    GivenObject     = 5,
  }

  /// <summary>
  /// Describes the type of the story level. 
  /// If story level type is FinishedFloor, the reference point shows the
  /// top of the finished floor.
  /// </summary>
  public enum StoryLevelType
  {
    /// <summary>
    /// UnfinishedFloor is 0 and the default. Only FinishedFloor is described as placing the
    /// reference point on top of the finished floor.
    /// </summary>
    UnfinishedFloor = 0,
    FinishedFloor   = 1,
    FinishedCeiling = 2,
    UnfinishedCeiling = 3,
    StoryTopLevel     = 4,
  }
  #endregion
}
