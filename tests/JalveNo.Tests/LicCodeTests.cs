/*
 * Tests a licence-code reader through reflection. The helper creates the reader through a
 * constructor that may be non-public, calls GetLicCode, and hands back the error it reports. The
 * test expects the first line of an existing file with error 0, then an empty string and error 1
 * once that file is gone.
 */
using System;
using System.IO;
using System.Reflection;
using Xunit;

namespace JalveNo.Tests
{
    // JalveNo is internal: the licence-code reader is reached the way a loader reaches it, by reflection.
    public class LicCodeTests
    {
        static string GetLicCode(string fileName, out int error)
        {
            Type type = Type.GetType("JalveNo.JalveNo, JalveNo");
            object reader = Activator.CreateInstance(type, true);
            object[] args = { fileName, 0 };
            string code = (string)type.GetMethod("GetLicCode").Invoke(reader, args);
            // Invoke writes by-reference results back into the argument array, so the error is
            // read from args[1].
            error = (int)args[1];
            return code;
        }

        [Fact]
        public void ReadsTheFirstLineOrReportsAMissingFile()
        {
            string file = Path.GetTempFileName();
            File.WriteAllText(file, "CODE-1\nsecond line\n");
            int error;
            Assert.Equal("CODE-1", GetLicCode(file, out error));
            Assert.Equal(0, error);
            // Deleting the file leaves the same path missing for the second call.
            File.Delete(file);
            Assert.Equal(string.Empty, GetLicCode(file, out error));
            Assert.Equal(1, error);
        }
    }
}
