/*
 * Checks that a DocumentDataPage whose fill fails on an out-of-range date still fills once the
 * data holds a valid date. Page exposes the protected UpdateDialogData(false) as Fill. The page
 * keeps the same DocumentData it was handed, so a date changed between calls is read.
 */
using System;
using Brivelin.CyGUI.Base;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class DocumentDataPageTests
    {
        /// <summary>
        /// Taking the fixture makes xUnit start the shared core before the page is built.
        /// </summary>
        public DocumentDataPageTests(CoreFixture core) { }

        /// <summary>The page as its dialog drives it: data into the controls.</summary>
        private class Page : DocumentDataPage
        {
            public UpdateDialogDataResult Fill() { return UpdateDialogData(false); }
        }

        [Fact]
        public void APageThatFailedOnADateStillShowsTheNextData()
        {
            var data = new DocumentData();
            data.LastEditDate = DateTime.MinValue;
            using (var page = new Page())
            {
                page.SetDataReference(data);
                // the picker takes no date before 1753
                Assert.ThrowsAny<ArgumentException>(() => page.Fill());

                data.LastEditDate = new DateTime(2020, 5, 4);
                Assert.Equal(UpdateDialogDataResult.DialogUpdated, page.Fill());
            }
        }
    }
}
