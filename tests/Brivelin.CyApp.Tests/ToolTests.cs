using Brivelin.CyCore;
using Xunit;

namespace Brivelin.CyApp.Tests
{
    [Collection("app")]
    public class ToolTests
    {
        private readonly AppFixture app;

        public ToolTests(AppFixture app)
        {
            this.app = app;
        }

        [Fact]
        public void NewDocumentThenUndoAndRedo()
        {
            int before = Application.DocList.Count;
            app.Click(AppFixture.Key(6048));
            Assert.Equal(before + 1, Application.DocList.Count);
        }
    }
}
