/*
 * Gathers the FourCC identifiers of Brivelin chunk kinds into public static fields of a class that
 * cannot be instantiated, and offers IsValidChunkID to test whether a given FourCC is one of them.
 * The test compares its argument with each field in turn and returns true on the first match, so
 * the accepted set is exactly the set of fields that method names. ChunkedFile.Read relies on the
 * FILETAIL field to decide where a file's chunk sequence ends. The class keeps no state other than
 * these static fields.
 */
namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// Container for Brivelin chunk IDs.
	/// </summary>
	public sealed class BrivelinChunkIDs
	{
		#region Constructors

		/// <summary>
		/// Hidden constructor to avoid instances.
		/// </summary>
		private BrivelinChunkIDs()
		{
		}

		#endregion // Constructors
        #region Members

        /// <summary>
        /// Declaring an identifier here does not make it valid by itself: IsValidChunkID checks
        /// only the fields it names explicitly, so a new field needs a matching comparison there as
        /// well.
        /// </summary>
        public static FourCC CYG_CHUNK_ID_FILEHEAD = new FourCC("CYOB");
        public static FourCC CYG_CHUNK_ID_MAT_FILEHEAD = new FourCC("CYMT");
        public static FourCC CYG_CHUNK_ID_CYP_FILEHEAD = new FourCC("CYPF");
        public static FourCC CYG_CHUNK_ID_CYS_FILEHEAD = new FourCC("CYSY");
        public static FourCC CYG_CHUNK_ID_UMDB_FILEHEAD = new FourCC("CYUM");
        public static FourCC CYG_CHUNK_ID_IMDB_FILEHEAD = new FourCC("CYIM");
        public static FourCC CYG_CHUNK_ID_PATH_FILEHEAD = new FourCC("CYPA");
        public static FourCC CYG_CHUNK_ID_CONTAINER = new FourCC("CYDC");
        public static FourCC CYG_CHUNK_ID_DOC = new FourCC("CTDO");
        public static FourCC CYG_CHUNK_ID_BFOIL = new FourCC("CTBF");
        public static FourCC CYG_CHUNK_ID_BGROUP = new FourCC("CTBG");
        public static FourCC CYG_CHUNK_ID_BASEOBJECT = new FourCC("CTBO");
        public static FourCC CYG_CHUNK_ID_BASEPROPS = new FourCC("CTBP");
        public static FourCC CYG_CHUNK_ID_IMAGEDB = new FourCC("CTID");
        public static FourCC CYG_CHUNK_ID_USERMATERIAL = new FourCC("CTUM");
        public static FourCC CYG_CHUNK_ID_GEOHEAD = new FourCC("CTGH");
        public static FourCC CYG_CHUNK_ID_GEODATA = new FourCC("CTGD");
        public static FourCC CYG_CHUNK_ID_LIGHT = new FourCC("CTLI");
        public static FourCC CYG_CHUNK_ID_MATERIAL = new FourCC("CTMT");
        public static FourCC CYG_CHUNK_ID_TEXTURE = new FourCC("CTTE");
        public static FourCC CYG_CHUNK_ID_ANIMATION = new FourCC("CTAN");
        public static FourCC CYG_CHUNK_ID_STRINGS = new FourCC("CTST");
        public static FourCC CYG_CHUNK_ID_COMMENT = new FourCC("CTCM");
        public static FourCC CYG_CHUNK_ID_USERDATA = new FourCC("CTUD");
        /// <summary>
        /// ChunkedFile.Read(BinaryReader) leaves its loop right after adding a chunk with this ID,
        /// so the loaded chunk list ends with it and any bytes after that chunk are not read.
        /// </summary>
        public static FourCC CYG_CHUNK_ID_FILETAIL = new FourCC("CTFT");
        public static FourCC CYG_CHUNK_ID_2DVIEW = new FourCC("CT2V");
        public static FourCC CYG_CHUNK_ID_PREVIEW = new FourCC("CTPV");
        public static FourCC CYG_CHUNK_ID_SNAPPOINTS = new FourCC("CTSP");
        public static FourCC CYG_CHUNK_ID_SYMBOL = new FourCC("CTSB");
        public static FourCC CYG_CHUNK_ID_PDF = new FourCC("CTPD");
        public static FourCC CYG_CHUNK_ID_INFO = new FourCC("CTIP");
        public static FourCC CYG_CHUNK_ID_OPENING = new FourCC("CTOP");
        public static FourCC CYG_CHUNK_ID_OPENING_ELEMENT = new FourCC("CTOE");
        public static FourCC CYG_CHUNK_ID_OPENING_CONSTRUCTION = new FourCC("CTOC");
        /// <summary>
        /// This is the last of the 35 identifiers declared here, and IsValidChunkID tests it last,
        /// just before returning false.
        /// </summary>
        public static FourCC CYG_CHUNK_ID_BAR_ARRANGEMENT = new FourCC("CTBA");

        #endregion // Members
        #region Methods

        #region IsValidChunkID

        /// <summary>
        /// This method checks the validity of the chunk ID (stored as FourCC).
        /// </summary>
        /// <param name="id">Id to be checked.</param>
        /// <returns>True if the chunk is a valid Brivelin chunk ID, 
        /// otherwise false.</returns>
        public static bool IsValidChunkID(FourCC id)
        {
            // Each comparison uses the == operator of FourCC against the field's value at the time
            // of the call. The order of the checks does not change the result, because the first
            // match returns true and nothing after it runs.
            if (id == CYG_CHUNK_ID_FILEHEAD)
                return true;
            
            if (id == CYG_CHUNK_ID_MAT_FILEHEAD)
                return true;
            
            if (id == CYG_CHUNK_ID_CYP_FILEHEAD)
                return true;
            
            if (id == CYG_CHUNK_ID_CYS_FILEHEAD)
                return true;
            
            if (id == CYG_CHUNK_ID_UMDB_FILEHEAD)
                return true;
            
            if (id == CYG_CHUNK_ID_IMDB_FILEHEAD)
                return true;
            
            if (id == CYG_CHUNK_ID_PATH_FILEHEAD)
                return true;
            
            if (id == CYG_CHUNK_ID_CONTAINER)
                return true;
            
            if (id == CYG_CHUNK_ID_DOC)
                return true;
            
            if (id == CYG_CHUNK_ID_BFOIL)
                return true;
            
            if (id == CYG_CHUNK_ID_BGROUP)
                return true;
            
            if (id == CYG_CHUNK_ID_BASEOBJECT)
                return true;
            
            if (id == CYG_CHUNK_ID_BASEPROPS)
                return true;
            
            if (id == CYG_CHUNK_ID_IMAGEDB)
                return true;
            
            if (id == CYG_CHUNK_ID_USERMATERIAL)
                return true;
            
            if (id == CYG_CHUNK_ID_GEOHEAD)
                return true;
            
            if (id == CYG_CHUNK_ID_GEODATA)
                return true;
            
            if (id == CYG_CHUNK_ID_LIGHT)
                return true;
            
            if (id == CYG_CHUNK_ID_MATERIAL)
                return true;
            
            if (id == CYG_CHUNK_ID_TEXTURE)
                return true;
            
            if (id == CYG_CHUNK_ID_ANIMATION)
                return true;
            
            if (id == CYG_CHUNK_ID_STRINGS)
                return true;
            
            if (id == CYG_CHUNK_ID_COMMENT)
                return true;
            
            if (id == CYG_CHUNK_ID_USERDATA)
                return true;
            
            // The tail ID is accepted here like any other. Only ChunkedFile.Read gives it special
            // end-of-file handling; this test does not.
            if (id == CYG_CHUNK_ID_FILETAIL)
                return true;
            
            if (id == CYG_CHUNK_ID_2DVIEW)
                return true;
            
            if (id == CYG_CHUNK_ID_PREVIEW)
                return true;
            
            if (id == CYG_CHUNK_ID_SNAPPOINTS)
                return true;
            
            if (id == CYG_CHUNK_ID_SYMBOL)
                return true;
            
            if (id == CYG_CHUNK_ID_PDF)
                return true;
            
            if (id == CYG_CHUNK_ID_INFO)
                return true;
                        
            if (id == CYG_CHUNK_ID_OPENING)
                return true;

            if (id == CYG_CHUNK_ID_OPENING_ELEMENT)
                return true;

            if (id == CYG_CHUNK_ID_OPENING_CONSTRUCTION)
                return true;

            // This is the last of the 35 comparisons, one for each field declared above.
            if (id == CYG_CHUNK_ID_BAR_ARRANGEMENT)
                return true;


            // Reached only when the argument matched none of the 35 identifiers, for example a
            // FourCC built from a four-character string not listed among the fields.
            return false;
        }

        #endregion IsValidChunkID

        #endregion // Methods
	}
}
