/*
 * Keeps display facts for the process in static fields: whether desktop composition is on and the
 * screen DPI. Initialize must run first, because it sets the OS check that UpdateDwmComposition
 * relies on. After that, OnDisplayChanged refreshes the DPI and OnDwmCompositionChanged refreshes
 * the composition flag. Until then every value reads false or 0.
 */
using System;
using System.IO;
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.PrilaZo
{
    public sealed class SystemConfig
    {
        private static bool isVistaOrHigher = false;
        private static bool isDwmCompositionEnabled = false;

        private static float screenDpiX = 0;
        private static float screenDpiY = 0;

        //---- Ctor ----

		/// <summary>
		/// Private so no one can instantiate us.
		/// </summary>
        private SystemConfig()
        {
        }

        public static bool IsDwmCompositionEnabled { get { return( isDwmCompositionEnabled ); } }
        public static float ScreenDpiX { get { return( screenDpiX ); } }
        public static float ScreenDpiY { get { return( screenDpiY ); } }

        public static void Initialize( Form form )
        {
            isVistaOrHigher = false;

            if ( System.Environment.OSVersion.Platform == PlatformID.Win32NT )
            {
                // The check passes only on Windows NT with major version 6 or higher, and only if
                // a file named by a string resource exists in the system directory. Any exception
                // during the check is logged and counts as a failed check.
                if ( System.Environment.OSVersion.Version.Major >= 6 )
                {
                    try
                    {
                        isVistaOrHigher = 
                            File.Exists( Path.Combine( 
                                System.Environment.SystemDirectory, 
                                Strings.Model.L(4483) ) );
                    }
                    catch ( Exception exc )
                    {
                        Logging.Log( null, Strings.Model.L(4504), 
                            exc.Message, LoggingType.ExceptionCaught );

                        isVistaOrHigher = false;
                    }
                }
            }

            UpdateDwmComposition();

            UpdateScreenDpi( form );
        }

        public static void OnDisplayChanged( Form form )
        {
            UpdateScreenDpi( form );
        }

        public static void OnDwmCompositionChanged()
        {
            UpdateDwmComposition();
        }

        /// <summary>
        /// A null form leaves the previous DPI values in place, and those start at 0.
        /// </summary>
        static void UpdateScreenDpi( Form form )
        {
            if ( form != null )
            {
                Graphics graphics = form.CreateGraphics();
                screenDpiX = graphics.DpiX;
                screenDpiY = graphics.DpiY;

                graphics.Dispose();
            }
        }

        static void UpdateDwmComposition()
        {
            // When the OS check has not passed, the composition flag keeps its last value.
            if ( isVistaOrHigher )
            {
                int enabled = 0;
                int dwmerror = Win32.DwmApi.DwmIsCompositionEnabled( ref enabled );

                // Any positive value the call writes into enabled counts as enabled.
                isDwmCompositionEnabled = ( enabled > 0 );
            }
        }
    }
}
