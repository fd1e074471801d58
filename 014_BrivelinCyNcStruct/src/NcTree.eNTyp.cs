namespace Brivelin.CyNcStruct
{
    public partial class NcTree
    {
        /// <summary>
        /// Knotentypen des Baumes.
        /// </summary>
        public enum eNTyp
        {
            /// <summary>
            /// Fremdbauteil: immer zentriert; seine Bezugsseite dreht die seiner Kinder mit.
            /// </summary>
            eExternalComponent = 20100
        }
    }
}
