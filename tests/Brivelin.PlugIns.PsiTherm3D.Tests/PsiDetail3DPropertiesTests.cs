using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Xunit;

namespace Brivelin.PlugIns.PsiTherm3D.Tests
{
    /// <summary>
    /// The settings of a detail as the detail takes them: its constructor keeps a copy of the given properties.
    /// </summary>
    public class PsiDetail3DPropertiesTests
    {
        // A detail made with its collision solids hidden keeps them hidden.
        [Fact]
        public void DetailKeepsCollisionSolidsHidden()
        {
            PsiDetail3DProperties props = new PsiDetail3DProperties();
            props.DrawCollisionSolids = false;

            PsiDetail3DElement detail = new PsiDetail3DElement(null, props);

            Assert.False(detail.DetailProps.DrawCollisionSolids);
        }
    }
}
