using System.IO;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;
using Xunit;

namespace Brivelin.PlugIns.PsiTherm3D.Tests
{
    /// <summary>
    /// Properties of the plug-in saved and loaded again through the program's formatter
    /// (Serialization.Util.DefaultFormatter), as a document stores them.
    /// </summary>
    public class SavedPropertiesTests
    {
        static T SavedAndLoaded<T>(T props)
        {
            var formatter = Brivelin.PrilaZo.Serialization.Util.DefaultFormatter;
            using (var stream = new MemoryStream())
            {
                formatter.Serialize(stream, props);
                stream.Position = 0;
                return (T)formatter.Deserialize(stream);
            }
        }

        // An inside boundary whose floor entry is adiabatic and ceiling entry free inside: each entry keeps its type.
        [Fact]
        public void BoundaryKeepsTheTypeOfEachOfItsThreeEntries()
        {
            BoundaryPropertries3D bound = new BoundaryPropertries3D(typeof(PsiDetail3DElement), 0, BoundaryType.inside);
            bound.GetData(1).type = BoundaryType.adiabat;
            bound.GetData(2).type = BoundaryType.insideFree;

            BoundaryPropertries3D loaded = SavedAndLoaded(bound);

            Assert.Equal(BoundaryType.inside, loaded.GetData(0).type);
            Assert.Equal(BoundaryType.adiabat, loaded.GetData(1).type);
            Assert.Equal(BoundaryType.insideFree, loaded.GetData(2).type);
        }

        // The plot with its material and boundary legends switched off keeps them off.
        [Fact]
        public void PlotKeepsItsLegendsSwitchedOff()
        {
            Plot2DProperties plot = new Plot2DProperties(typeof(Plot2DElement), 0);
            plot.DrawMaterialLegend = false;
            plot.DrawBoundaryLegend = false;

            Plot2DProperties loaded = SavedAndLoaded(plot);

            Assert.False(loaded.DrawMaterialLegend);
            Assert.False(loaded.DrawBoundaryLegend);
        }
    }
}
