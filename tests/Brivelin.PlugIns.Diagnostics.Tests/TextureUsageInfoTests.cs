using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo.IO;
using Xunit;

namespace Brivelin.PlugIns.Diagnostics.Tests
{
    /// <summary>The users of a texture are the materials in use that take it as base texture or normal map.</summary>
    public class TextureUsageInfoTests
    {
        [Fact]
        public void AMaterialTakingTheTextureAsBaseTextureAndNormalMapCountsOnce()
        {
            IOManager.Initialize();
            SceneManager.StartupInitialize();
            // the default texture factory's name comes from the hidden-string table (stand-in: the id as text)
            ITexture texture = SceneManager.CreateTexture("#17686");
            IMaterial both = SceneManager.CreateMaterial(SceneManager.DefaultMaterial.Factory.Name);
            IMaterial normalMapOnly = SceneManager.CreateMaterial(SceneManager.DefaultMaterial.Factory.Name);
            both.BaseTexture = texture;
            both.NormalMap = texture;
            normalMapOnly.NormalMap = texture;
            both.ReferenceCount++;
            normalMapOnly.ReferenceCount++;
            try
            {
                TextureUsageInfo info = new TextureUsageInfo(texture);
                info.FindUsers();

                Assert.Equal(2, info.Users.Count);
                Assert.True(info.Users.Contains(both));
                Assert.True(info.Users.Contains(normalMapOnly));
            }
            finally
            {
                both.ReferenceCount--;
                normalMapOnly.ReferenceCount--;
            }
        }
    }
}
