/*
 * Loads application branding text and images from a resource file, preferring the copy under
 * GlobalConfig.AppCulturePath and otherwise using GlobalConfig.AppDataPath. Initialize reads the
 * whole file once into static fields that the read-only properties expose; unknown keys are
 * skipped and absent ones leave their field null. Separately, ReadOpen, ReadValue and ReadClose
 * share one static open reader for looking up named values: ReadOpen must come first, ReadValue
 * may then be called any number of times, and ReadClose releases the file. All state is static and
 * shared across the process.
 */
using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Resources;

namespace Brivelin.PrilaZo
{
    public sealed class VersionResources
    {
        static VersionResources()
        {
        }

        public VersionResources()
        {
        }

        public static void Initialize()
        {
            // The file name is resolved at each call, so the culture folder is checked afresh each
            // time; a file missing from both folders makes the ResourceReader constructor throw.
            ResourceReader reader = new ResourceReader( ResourceFilename );
            IDictionaryEnumerator enumerator = reader.GetEnumerator();
            while( enumerator.MoveNext() )
            {
                // Keys are matched with String.Compare, which is case-sensitive; a key stored
                // twice leaves the value of its last occurrence. Text values are cast directly, so
                // a non-string under a text key throws InvalidCastException, while images and the
                // icon use as and become null on a type mismatch.
                if( String.Compare( (string)enumerator.Key, "Caption" ) == 0 )
                    m_Caption = (string)enumerator.Value;
                else if( String.Compare( (string)enumerator.Key, "Icon" ) == 0 )
                    m_AppIcon = enumerator.Value as Icon;
                else if( String.Compare( (string)enumerator.Key, "Background" ) == 0 )
                    m_Background = enumerator.Value as Image;
                else if( String.Compare( (string)enumerator.Key, "Splash" ) == 0 )
                    m_Splash = enumerator.Value as Image;
                else if( String.Compare( (string)enumerator.Key, "AboutPageIcon" ) == 0 )
                    m_AboutPageIcon = enumerator.Value as Image;
                else if( String.Compare( (string)enumerator.Key, "AboutPageLogo" ) == 0 )
                    m_AboutPageLogo = enumerator.Value as Image;
                else if( String.Compare( (string)enumerator.Key, "AboutPageCaption" ) == 0 )
                    m_AboutPageCaption = (string)enumerator.Value;
                else if( String.Compare( (string)enumerator.Key, "AboutPageHrefLinks" ) == 0 )
                    m_AboutPageHrefLinks = (string)enumerator.Value;
                else if( String.Compare( (string)enumerator.Key, "AboutPageApplicationInfo" ) == 0 )
                    m_AboutPageApplicationInfo = (string)enumerator.Value;
                else if( String.Compare( (string)enumerator.Key, "AboutPageMailToLink" ) == 0 )
                    m_AboutPageMailToLink = (string)enumerator.Value;
                else if( String.Compare( (string)enumerator.Key, "SupportPageCaption" ) == 0 )
                    m_SupportPageCaption = (string)enumerator.Value;
                else if( String.Compare( (string)enumerator.Key, "SupportPageHtml" ) == 0 )
                    m_SupportPageHtml = (string)enumerator.Value;
                else if( String.Compare( (string)enumerator.Key, "LicenseBuyOnlineText" ) == 0 )
                    m_LicenseBuyOnlineText = (string)enumerator.Value;
                else if( String.Compare( (string)enumerator.Key, "LicenseBuyOnlineURL" ) == 0 )
                    m_LicenseBuyOnlineURL = (string)enumerator.Value;
            }
            // The reader is released once every entry has been read, so no file stays open after
            // Initialize returns normally.
            reader.Close();
            reader.Dispose();
        }

        public static void ReadOpen()
        {
            // Any reader left open by an earlier ReadOpen is closed first, so at most one reader
            // is held.
            if( m_ResourceReader != null )
                ReadClose();
            m_ResourceReader = new ResourceReader( ResourceFilename );
        }

        public static TValue ReadValue<TValue>(string name, TValue defaultValue)
        {
            // Calling before ReadOpen, or after ReadClose, throws instead of returning
            // defaultValue.
            if( m_ResourceReader == null )
                throw new BaseInvalidOperationException("ReadValue(): ReadOpen(...) not called.");
            // Each call enumerates the file from the start and returns the first entry whose key
            // matches exactly; ReadValue<string>("Caption", "Untitled") gives the stored caption,
            // or "Untitled" when that key is absent. A stored value of another type makes the
            // (TValue) cast throw, and that exception, like any raised while enumerating, is
            // logged before defaultValue is returned.
            try
            {
                IDictionaryEnumerator enumerator = m_ResourceReader.GetEnumerator();
                while( enumerator.MoveNext() )
                {
                    if( String.Compare((string)enumerator.Key, name) == 0 )
                        return (TValue)enumerator.Value;
                }
            }
            catch(Exception e)
            {
                Logging.Log(null, "VersionResources::ReadValue():", e, LoggingType.ExceptionCaught);
            }
            // Reached both when the key is absent and after a logged failure, so a caller cannot
            // tell the two apart.
            return defaultValue;
        }

        public static void ReadClose()
        {
            // Does nothing when no reader is open, so calling it twice or without ReadOpen has no
            // effect; clearing the field makes later ReadValue calls throw until ReadOpen runs
            // again.
            if( m_ResourceReader != null )
            {
                m_ResourceReader.Close();
                m_ResourceReader.Dispose();
                m_ResourceReader = null;
            }
        }

        /// <summary>
        /// Each property returns what Initialize stored, which is null before Initialize runs or
        /// when the file lacks the key.
        /// </summary>
        public static string Caption				{ get { return m_Caption; } }
        public static string AboutDialogCaption		{ get { return m_AboutPageCaption; } }
        public static string AboutPageCaption		{ get { return m_AboutPageHrefLinks; } }
        public static string AboutPageHomepageLink	{ get { return m_AboutPageApplicationInfo; } }
        public static string AboutPageMailToLink	{ get { return m_AboutPageMailToLink; } }
        public static string SupportPageCaption		{ get { return m_SupportPageCaption; } }
        public static string SupportPageHtml		{ get { return m_SupportPageHtml; } }
        public static string LicenseBuyOnlineText	{ get { return m_LicenseBuyOnlineText; } }
        public static string LicenseBuyOnlineURL	{ get { return m_LicenseBuyOnlineURL; } }

        public static Image	Background				{ get { return m_Background; } }
        public static Image	Splash					{ get { return m_Splash; } }
        public static Image AboutPageIcon			{ get { return m_AboutPageIcon; } }
        public static Image AboutPageLogo			{ get { return m_AboutPageLogo; } }

        public static Icon	AppIcon					{ get { return m_AppIcon; } }

        /// <summary>
        /// Reader shared by ReadOpen, ReadValue and ReadClose; it is null whenever no file is open.
        /// </summary>
        private static IResourceReader	m_ResourceReader;        
        private static string			m_Caption;
        private static Icon				m_AppIcon;
        private static Image			m_Background;
        private static Image			m_Splash;
        private static Image			m_AboutPageIcon;
        private static Image			m_AboutPageLogo;

        private static string			m_AboutPageCaption;
        private static string			m_AboutPageHrefLinks;
        private static string			m_AboutPageApplicationInfo;
        private static string			m_AboutPageMailToLink;

        private static string			m_SupportPageCaption;
        private static string			m_SupportPageHtml;

        private static string			m_LicenseBuyOnlineText;
        private	static string			m_LicenseBuyOnlineURL;

		private static string			ResourceFilename
		{
			get
			{
				// The culture-specific file wins when it exists; otherwise the AppDataPath name is
				// returned without checking that it exists, which leaves that failure to the
				// reader.
				string filename = Path.Combine( GlobalConfig.AppCulturePath, "CyUtilResources.dat" );
				if( !File.Exists( filename ) )
					filename = Path.Combine( GlobalConfig.AppDataPath, "CyUtilResources.dat" );
				return filename;
			}
		}
    } // VersionResources

} // namespace Brivelin.CyUtil
