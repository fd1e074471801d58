using System.Globalization;
using System.Reflection;
using System.Threading;
using Brivelin.PrilaZo.Win32;
using Xunit;

namespace Startup.Tests
{
    public class LauncherTests
    {
        static string GetString(int offset)
        {
            MethodInfo get = Assembly.Load("Startup").GetType("Startup.StringTable")
                .GetMethod("GetString", BindingFlags.Static | BindingFlags.NonPublic);
            return (string)get.Invoke(null, new object[] { offset });
        }

        /// <summary>
        /// The launcher's language step as Main runs it: the table has no blob, so the key is the
        /// offset as text, and with no value stored under it the culture stays as it is.
        /// </summary>
        [Fact]
        public void LanguageStepWithEmptyStringTableKeepsCulture()
        {
            string before = Thread.CurrentThread.CurrentUICulture.Name;
            string key = GetString(1);
            Assert.Equal("#1", key);
            string cultureName = RegistryAccess.GetStringRegistryValue(key, before);
            Assert.Equal(before, cultureName);
            Assert.Equal(before, Thread.CurrentThread.CurrentUICulture.Name);
        }
    }
}
