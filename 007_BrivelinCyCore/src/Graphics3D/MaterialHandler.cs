/*
 * Wraps one material for editing in a dialog. It loads the material from a file or takes a given
 * instance, mirrors it into a BaseMaterialData entry, and once the dialog applies changes copies
 * that data back into the material and, when a file path is known, writes the material to that
 * file.
 */
using System;
using System.IO;
using System.Collections;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore.Graphics3D
{
    public class MaterialHandler : CyDialogObject
    {
        private string path;
        private IMaterial material;

        /// <summary>
        /// Falls back to a new base material with an empty path when path is null, the file does
        /// not exist, or loading returns null; an empty path later turns off writing.
        /// </summary>
        public MaterialHandler(string path)
        {
            if (path != null)
            {
                if (File.Exists(path))
                {
                    this.path = path;
                    material = SceneManager.LoadMaterial(path);
                }
            }
            if (material == null)
            {
                this.path = String.Empty;
                material = SceneManager.CreateBaseMaterial();
            }

            // The dialog edits this copy, not the material; Apply copies the copy back.
            BaseMaterialData bmd = new BaseMaterialData();
            bmd.Parent = this;
            bmd.CopyValuesFrom(material);
            dataObjects.Add(bmd);
        }
        /// <summary>
        /// A material passed in is edited in memory only, because its path stays empty.
        /// </summary>
        public MaterialHandler(IMaterial material)
        {
            if (material == null)
                throw new BaseArgumentNullException("material");
            this.path = String.Empty;
            this.material = material;
            BaseMaterialData bmd = new BaseMaterialData();
            bmd.Parent = this;
            bmd.CopyValuesFrom(material);
            dataObjects.Add(bmd);
        }

        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            args.PageDialog.Text = ResourceHelper.GetString("materials");
            args.PageDialog.DataEventHandling = PageEventHandlingType.None;
            args.PageDialog.DefaultsEventHandling = PageEventHandlingType.None;
            args.PageDialog.PreviewEventHandling = PageEventHandlingType.None;
            return base.PreparePageDialog(args);
        }
        public override bool ApplyDataToObject(IList dataObjects, CyDialogChangeEventArgs eventArgs)
        {
            // Apply runs only when the base step returned true, because && short-circuits.
            return base.ApplyDataToObject(dataObjects, eventArgs) && Apply();
        }
        public override bool ApplyDataToObject(CyDialogData data, CyDialogChangeEventArgs eventArgs)
        {
            return base.ApplyDataToObject(data, eventArgs) && Apply();
        }
        private bool Apply()
        {
            BaseMaterialData bmd = dataObjects.GetTypedObject(typeof(BaseMaterialData)) as BaseMaterialData;
            if (bmd == null || material == null) return false;
            bmd.CopyValuesTo(material);
            // Without a path the in-memory update counts as success and nothing is written.
            if (path == null || path.Length < 1) return true;
            bool result = false;
            try
            {
                // An exception while writing is logged and reported as false, the same result as a
                // failed write.
                result = SceneManager.WriteMaterial(material, path);
            }
            catch (Exception ex)
            {
                Logging.Log(this, "writing material: ", ex.ToString(), LoggingType.Error);
            }
            return result;
        }
    }
}
