/*
 * Provides two LogWriter implementations: one whose methods do nothing, and one that appends
 * entries to a log file in the local storage folder. For the file writer, InitializeLogEntries
 * opens the stream, WriteLine formats each entry through Logging.LogEntryToString, and
 * FinalizeLogEntries flushes and closes it. Entries written before initialization or after
 * finalization are dropped.
 */
using System;
using System.IO;
using System.Windows.Forms;

using Microsoft.Win32;

namespace Brivelin.PrilaZo
{
    public class LogDebugWriter : LogWriter
    {
        public LogDebugWriter()
        {
        }

        public override void InitializeLogEntries()
        {
            //No action
        }

        public override void WriteLine(string logEntry)
        {
            
        }

        public override void FinalizeLogEntries()
        {
            //No action
        }
    }

    public class LogFileWriter : LogWriter
    {
        private StreamWriter _sw;
        private const string _logFileName = "caadOne.log";

        public LogFileWriter()
        {
        }
        
        public static string GetLogFileName()
        {
            return Path.Combine(
                GlobalConfig.GetLocalStoragePath(true), _logFileName);
        }

        /// <summary>
        /// Returns without opening anything when the file can't be found or created, so later
        /// WriteLine calls are ignored. Calling it again closes the open stream before reopening.
        /// </summary>
        public override void InitializeLogEntries()
        {
            string fileName = getFileName();

            if ((fileName == null) || (fileName.Length == 0))
            {
                return;
            }

            if (_sw != null)
            {
                _sw.Flush();
                _sw.Close();
            }

            // true makes the writer append to an existing file.
            _sw = new StreamWriter(fileName, true);
        }

        public override void WriteLine(string logEntry)
        {
            if (_sw != null)
            {
                _sw.WriteLine(Logging.LogEntryToString(logEntry));
            }
        }

        public override void FinalizeLogEntries()
        {
            if (_sw != null)
            {
                _sw.Flush();
                _sw.Close();
                _sw = null;
            }
        }

        /// <summary>
        /// Creates an empty file when none exists; any exception yields an empty string.
        /// </summary>
        private static string getFileName()
        {
            try
            {
                string _logFile = LogFileWriter.GetLogFileName();

                if (File.Exists(_logFile))
                {
                    return _logFile;
                }
                else
                {
                    FileStream fs = new FileStream(_logFile, FileMode.OpenOrCreate, FileAccess.ReadWrite);
                    fs.Close();
                    return _logFile;
                }

            }
            catch (Exception)
            {
                return string.Empty;
            }

        }

    }

}
