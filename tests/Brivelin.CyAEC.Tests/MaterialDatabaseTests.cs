/*
 * Exercises the AEC material database and the material data behind it. Most tests add a material
 * under the root's first category, the user tree, write the database, and then build a second
 * database with Reread to see what was actually stored. Tests that change the shared
 * AECManager.MaterialDatabase remove their material and write again, so the saved database ends as
 * it began. Other tests cover the formatter round trip of material data, the default made for an
 * unknown name, the backslash check in UserValidation, and filling a material page.
 */
using System;
using Brivelin.CyAEC.Materials;
using Brivelin.PrilaZo.IO;
using Brivelin.CyGUI.Base;
using Xunit;

namespace Brivelin.CyAEC.Tests
{
    [Collection("aec")]
    public class MaterialDatabaseTests
    {
        private readonly AecFixture aec;

        public MaterialDatabaseTests(AecFixture aec)
        {
            this.aec = aec;
        }

        /// <summary>
        /// A new database reads from storage, so the checks see what WriteDatabase wrote and not
        /// the objects held in memory.
        /// </summary>
        private static AECMaterialDatabase Reread()
        {
            AECMaterialDatabase reread = new AECMaterialDatabase();
            reread.ReadDatabase();
            return reread;
        }

        [Fact]
        public void ANewUserMaterialIsSavedAndReadBackAndRemovedAgain()
        {
            AECMaterialDatabase database = AECManager.MaterialDatabase;
            // The "N" format gives 32 hex digits with no hyphens, so each run's name is new and
            // cannot match a material left by an earlier run.
            string name = "test material " + Guid.NewGuid().ToString("N");
            AECMaterialData data = new AECMaterialData(name);
            data.ThermalConductivity = 0.035;
            // the user tree is the root's first category
            AECMaterialCategory user = database.Root.Children[0];
            Assert.True(user.IsUserMaterial);
            AECMaterial material = new AECMaterial(data);
            user.Materials.Add(material);

            database.WriteDatabase();
            AECMaterialDatabase reread = Reread();

            AECMaterial found = reread.FindMaterial(name);
            Assert.NotNull(found);
            Assert.Equal(0.035, found.ThermalConductivity, 9);
            // The material is found again in the user category, not just somewhere in the tree.
            Assert.True(reread.Root.Children[0].Materials.Contains(found));

            user.Materials.Remove(material);
            database.WriteDatabase();
            Assert.Null(Reread().FindMaterial(name));
        }

        [Fact]
        public void AUserMaterialIsSavedToTheUserMaterialFolderItIsReadFrom()
        {
            string folder = System.IO.Path.Combine(aec.Folder, "user materials");
            System.IO.Directory.CreateDirectory(folder);
            // A minimal config file, named from the UserMaterialDatabaseName resource plus the
            // default config extension, with one configuration named "user", gives the folder a
            // database to read.
            System.IO.File.WriteAllText(System.IO.Path.Combine(folder, ResourceHelper.GetString("UserMaterialDatabaseName")
                + Brivelin.PrilaZo.Configuration.CyConfig.DefaultConfigExtension), "<cyconfig><configuration name=\"user\" /></cyconfig>");
            string name = "test material " + Guid.NewGuid().ToString("N");
            // UserMaterialPath is global state. It is set back to an empty string in the finally
            // block, so later tests read from the default place even if this one fails.
            Brivelin.PrilaZo.GlobalConfig.UserMaterialPath = folder;
            try
            {
                AECMaterialDatabase database = Reread();
                database.Root.Children[0].Materials.Add(new AECMaterial(new AECMaterialData(name)));
                database.WriteDatabase();

                Assert.NotNull(Reread().FindMaterial(name));
            }
            finally
            {
                Brivelin.PrilaZo.GlobalConfig.UserMaterialPath = string.Empty;
            }
        }

        [Fact]
        public void AUserMaterialKeepsAShippedVisualMaterialAndLoadsIt()
        {
            AECMaterialDatabase database = AECManager.MaterialDatabase;
            string name = "test material " + Guid.NewGuid().ToString("N");
            AECMaterial material = new AECMaterial(new AECMaterialData(name));
            // a visual material shipped under Catalog/Materials, kept relative to the material paths
            // as the editor's file dialog keeps it
            string file = System.IO.Path.Combine(Brivelin.PrilaZo.GlobalConfig.CatalogPath, "Materials", "Concrete.cym");
            // Stored relative to the material file type's default paths, as the editor's dialog
            // stores it.
            material.VisuMaterialFile = IOManager.IORegistry[CyFileType.Material].DefaultPaths.GetRelativePath(file);
            AECMaterialCategory user = database.Root.Children[0];
            user.Materials.Add(material);

            database.WriteDatabase();
            AECMaterial found = Reread().FindMaterial(name);
            // The material is removed and the database written before the asserts, so the shared
            // database is restored even when a check fails.
            user.Materials.Remove(material);
            database.WriteDatabase();

            Assert.Equal(material.VisuMaterialFile, found.VisuMaterialFile);
            // The visual material is loaded from the stored relative path, and the shipped file's
            // material is named "Concrete".
            Assert.Equal("Concrete", found.VisuMaterial.Name);
        }

        [Fact]
        public void AMaterialSavedAndReadAgainKeepsItsYConductivityAndKindOfUse()
        {
            AECMaterialData data = new AECMaterialData("air layer");
            data.ThermalConductivity = 0.5;
            data.ThermalConductivityY = 0.2;
            data.MaterialKindOfUse = eAECMaterialKindOfuse.air_static;
            var stream = new System.IO.MemoryStream();
            Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Serialize(stream, data);
            // The stream is rewound before reading. Left at its end, Deserialize would have no
            // bytes to read.
            stream.Position = 0;

            var read = (AECMaterialData)Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Deserialize(stream);

            Assert.Equal(0.2, read.ThermalConductivityY, 9);
            Assert.Equal(eAECMaterialKindOfuse.air_static, read.MaterialKindOfUse);
        }

        [Fact]
        public void AnUnknownMaterialIsMadeOnlyWhenTheDefaultIsAskedFor()
        {
            AECMaterialDatabase database = AECManager.MaterialDatabase;
            string unknown = "no such material " + Guid.NewGuid().ToString("N");

            // With the last argument false an unknown name yields null; with true it yields a
            // material named by the DefaultMaterialName resource.
            Assert.Null(database.CreateMaterial(unknown, false, false));
            AECMaterial made = database.CreateMaterial(unknown, false, true);
            Assert.Equal(ResourceHelper.GetString("DefaultMaterialName"), made.Name);
        }

        [Fact]
        public void ANameWithABackslashFailsTheWriteCheck()
        {
            // A database of its own, so the invalid name never reaches the shared one; it passes
            // validation first, so the later failure comes from the added name.
            AECMaterialDatabase database = new AECMaterialDatabase();
            database.ReadDatabase();
            Assert.True(database.UserValidation(false));
            AECMaterialCategory user = database.Root.Children[0];
            user.Materials.Add(new AECMaterial(new AECMaterialData(@"in\valid")));

            Assert.False(database.UserValidation(false));
        }

        /// <summary>
        /// Subclass only to reach UpdateDialogData through Fill.
        /// </summary>
        private class MaterialPage : AECMaterialDataPage
        {
            public MaterialPage() : base(false) { }
            public UpdateDialogDataResult Fill() { return UpdateDialogData(false); }
        }

        [Fact]
        public void AMaterialPageBuiltAtOnceShowsItsMaterial()
        {
            using (MaterialPage page = new MaterialPage())
            {
                page.SetDataReference(new AECMaterialData("brick"));
                // The page is filled straight after construction, without being shown, and must
                // report that its controls were updated.
                Assert.Equal(UpdateDialogDataResult.controlsUpdated, page.Fill());
            }
        }
    }
}
