// stand-in: the material database's texts; the table is in no file, so each message is its own
// name (the name format follows from the code that strips it again).
namespace Brivelin.CyAEC.Materials
{
    /// <summary>
    /// stand-in: the messages and name format of the material database.
    /// </summary>
    internal static class Txt
    {
        /// <summary>
        /// The user prefix, then the name: StripPrefix takes the prefix off the front again, and
        /// AddPrefix tests a prefixed name by StartsWith(USER_PREFIX).
        /// </summary>
        internal const string _AddUserExpression = "{0}{1}";
        internal const string _FailOpeningBuiltInMaterialDB = "_FailOpeningBuiltInMaterialDB";
        internal const string _FailOpeningUserMaterialDB = "_FailOpeningUserMaterialDB";
        internal const string _Failureread_DatabaseInResourceStream = "_Failureread_DatabaseInResourceStream";
        internal const string _ForNamingConventionYoucannotUse = "_ForNamingConventionYoucannotUse";
        internal const string _OpenMaterialDatabasePersistenceFailure = "_OpenMaterialDatabasePersistenceFailure";
        internal const string _Since = "_Since";
        internal const string _TopLevelUserCategory = "_TopLevelUserCategory";
        internal const string _UserDefinedMaterialPathNotFoundFailover = "_UserDefinedMaterialPathNotFoundFailover";
    }
}
