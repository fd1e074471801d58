// stand-in: the resource strings of this part (the .resx is missing); each key returns its own name.
namespace Brivelin.CyMath
{
    /// <summary>
    /// Every key is a static getter that builds its text on each read and shares no state with the
    /// others, so reading one never depends on or changes another; for example, Strings.TooBig
    /// yields "TooBig".
    /// </summary>
    internal static class Strings
    {
        /// <summary>
        /// The keys are in ordinal, case-sensitive name order: capital letters and the underscore
        /// sort before lower-case letters, which is why BB_ZeroSize and BBoxFormat come before
        /// BadCountOffset.
        /// </summary>
        public static string ArgumentTooBigThanArray { get { return "ArgumentTooBigThanArray"; } }
        public static string BB_ZeroSize { get { return "BB_ZeroSize"; } }
        public static string BBoxFormat { get { return "BBoxFormat"; } }
        public static string BadCountOffset { get { return "BadCountOffset"; } }
        public static string BelowCount { get { return "BelowCount"; } }
        public static string BeyondCount { get { return "BeyondCount"; } }
        /// <summary>
        /// Keys with similar meanings, such as CollectionModified and
        /// CollectionWasModifiedAfterEnumeratorWasInstantiated, are separate members, so each gives
        /// different text and a caller that compares message text will treat them as distinct.
        /// </summary>
        public static string CollectionModified { get { return "CollectionModified"; } }
        public static string CollectionWasModifiedAfterEnumeratorWasInstantiated { get { return "CollectionWasModifiedAfterEnumeratorWasInstantiated"; } }
        public static string CopyConstructorProblem { get { return "CopyConstructorProblem"; } }
        public static string CopyProblem { get { return "CopyProblem"; } }
        public static string DuplicatedValuesNotAllowed { get { return "DuplicatedValuesNotAllowed"; } }
        public static string EnumNotStarted { get { return "EnumNotStarted"; } }
        public static string EnumeratorNotStartedOrEnded { get { return "EnumeratorNotStartedOrEnded"; } }
        public static string Error { get { return "Error"; } }
        public static string GeometryInvalidReference { get { return "GeometryInvalidReference"; } }
        public static string GeometryUtilProblem { get { return "GeometryUtilProblem"; } }
        public static string InsertBadIndex { get { return "InsertBadIndex"; } }
        public static string InvalidOffset { get { return "InvalidOffset"; } }
        public static string ItemWasAlreadyAddedBeforeToUniqueSet { get { return "ItemWasAlreadyAddedBeforeToUniqueSet"; } }
        public static string ItemsNotUnique { get { return "ItemsNotUnique"; } }
        public static string MultidimensionalNotSupported { get { return "MultidimensionalNotSupported"; } }
        public static string MustBeSingleDimensional { get { return "MustBeSingleDimensional"; } }
        public static string NonNegative { get { return "NonNegative"; } }
        public static string OffsetPlusLengthDoesNotSpecifyValidRangeInTheCollection { get { return "OffsetPlusLengthDoesNotSpecifyValidRangeInTheCollection"; } }
        public static string RangeTooBigToCopy { get { return "RangeTooBigToCopy"; } }
        public static string ReadOnly { get { return "ReadOnly"; } }
        public static string ResultIsNull { get { return "ResultIsNull"; } }
        public static string ShapeNotOfType { get { return "ShapeNotOfType"; } }
        public static string ShapeNullBox { get { return "ShapeNullBox"; } }
        public static string ShapeNullDestination { get { return "ShapeNullDestination"; } }
        public static string ShapeNullSource { get { return "ShapeNullSource"; } }
        public static string SmallerCapacity { get { return "SmallerCapacity"; } }
        public static string TooBig { get { return "TooBig"; } }
        public static string ValueMustBeNonNegative { get { return "ValueMustBeNonNegative"; } }
        public static string VectorNullMax { get { return "VectorNullMax"; } }
        public static string VectorNullMin { get { return "VectorNullMin"; } }
        public static string VectorNullPoint { get { return "VectorNullPoint"; } }
    }
}
