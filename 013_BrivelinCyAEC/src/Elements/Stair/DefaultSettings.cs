// stand-in: the default option names of the stair properties; each member holds its own name.
namespace Brivelin.CyAEC.Elements.Stair
{
    /// <summary>
    /// stand-in: the default option names of the stair properties; the table is in no file, so each member holds its own name.
    /// </summary>
    internal static class DefaultSettings
    {
        public const string LevelChangeable = "LevelChangeable";
        public const string MinDistanceToNextLanding = "MinDistanceToNextLanding";
        public const string ReplacementViewType = "ReplacementViewType";
        public const string StairAperture = "StairAperture";
        public const string StairDistanceStepToStringboard = "StairDistanceStepToStringboard";
        public const string StairFlightpanelThickness = "StairFlightpanelThickness";
        public const string StairGoing = "StairGoing";
        public const string StairHeadway = "StairHeadway";
        public const string StairHeight = "StairHeight";
        public const string StairLength = "StairLength";
        public const string StairLevelEnd = "StairLevelEnd";
        public const string StairLevelStart = "StairLevelStart";
        public const string StairStepHeight = "StairStepHeight";
        public const string StairStepShoulder = "StairStepShoulder";
        public const string StairStepThickness = "StairStepThickness";
        public const string StairStringboardThickness = "StairStringboardThickness";
        public const string StairType = "StairType";
        public const string StairWidth = "StairWidth";
    }
}
