/*
 * An abstract, serializable base for component properties. It holds a manual status bit set made
 * of ComponentManuelFlags, together with a texture transform, and serializes both by name next to
 * the base data. It reads and writes dialog default materials through the user material store,
 * falling back to the beam defaults material. It also presents the first entry of the material
 * list as Material, falling back to AECMaterial.Default when the list is empty.
 */
using System;
using System.Windows.Forms;
using System.Runtime.Serialization;


using Brivelin.CyCore;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Guides;
using Brivelin.CyCore.Tools;

using Brivelin.CyMath;

using Brivelin.CyGUI.Base;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Materials;

using Brivelin.CySolid;

using Brivelin.CyNcStruct;

namespace Brivelin.AECPlus.Elements.Common
{
    [Serializable]
    public abstract class ComponentBaseProperties : Brivelin.CyAEC.Elements.AECProperties, ICyDialogDefaultsProvider
    {

        #region Variables
        /// <summary>
        /// A bit set of ComponentManuelFlags values. A value of 0 means no part of the component is
        /// marked as manual.
        /// </summary>
        int manuelStatus = 0;

        Transform3D texTransform = new Transform3D();

        #endregion

        #region Public Methods

        #region Constructors
        public ComponentBaseProperties(Type baseObjectType, int subType) : base(baseObjectType, subType)
        { }

        public ComponentBaseProperties(ComponentBaseProperties source) : base(source) { this.CopyValuesFrom(source); }

		/// <summary>
		/// The keys "TextureTransform" and "manuelStatus" must match GetObjectData, or stored data
		/// will no longer load.
		/// </summary>
		protected ComponentBaseProperties(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            texTransform = (Transform3D)info.GetValue("TextureTransform", typeof(Transform3D));
            manuelStatus = (int)info.GetValue("manuelStatus", typeof(int));
        }

		#endregion Constructors

		#region ISerializable Members

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

            info.AddValue("TextureTransform", texTransform);
            info.AddValue("manuelStatus", manuelStatus);
		}

		#endregion ISerializable Members

		#region ICloneable Members

		public override abstract object Clone();

		#endregion ICloneable Members

		#region CyDialogData Members

		public override void CopyValuesFrom(CyDialogData source)
		{
            // The type is checked before the base copy, so a null source or one of the wrong type
            // throws and nothing is changed.
            ComponentBaseProperties p = source as ComponentBaseProperties;
            if (p == null) throw new BaseArgumentException("source", "invalid type");

            base.CopyValuesFrom(source);

            this.ManuelStatus = p.ManuelStatus;
		}
        #endregion CyDialogData Members

        #region ICyDialogDefaultsProvider Members

        /// <summary>
        /// When a config category is given, this appends the user material stored under the item
        /// name, the subtype and 0. If no such material exists, it appends a new one built from the
        /// beam defaults name. Without a category it returns false. On every path it ends with at
        /// least one material by calling CreateDefaultMaterials when the list is empty.
        /// </summary>
        public virtual bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory configCategory = eventArgs.ConfigCategory;

            bool read = true;

            if (configCategory != null)
            {
                AECMaterial m = AECManager.UserMaterials[configCategory.ItemName, this.BaseObjectSubType, 0];

                if (m == null)
                {
                    m = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(Resource.strBeamDialogDefaults), false, true);
                }

                int i = this.materials.Add(m);
            }
            else
                read = false;
            if (materials.Count == 0)
            {
                this.CreateDefaultMaterials();
            }

            return read;
        }

        /// <summary>
        /// Only the first material is stored, under the same item name, subtype and 0 key that
        /// ReadDefaults uses, and the store is then written. An empty list writes nothing but still
        /// returns true. Only a missing category returns false.
        /// </summary>
        public virtual bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool writen = true;
             
            CyConfigCategory configCategory = eventArgs.ConfigCategory;

            if (configCategory != null)
            {
                if (materials.Count > 0)
                {
                    AECManager.UserMaterials.Add(new AECMaterialContainerElement(configCategory.ItemName, this.BaseObjectSubType, 0, materials[0] as AECMaterial));
                    AECManager.UserMaterials.Write();
                }
            }
            else
                writen = false;

            return writen;
        }

        #endregion ICyDialogDefaultsProvider Members

        #endregion Public Methods

        #region Public Properties
        public int ManuelStatus
        {
            get { return manuelStatus; }
            set { manuelStatus = value; }
        }
        public Transform3D  TextureTransform
        {
            get { return texTransform; }
        }
        [AssignableProperty(typeof(ResourceHelper), "strTransmitMaterial", AssignablePropertyType.selectable)]
        public IAECMaterial Material
        {
            get
            {
                if (this.Materials.Count > 0)
                    return this.Materials[0];
                else
                    return AECMaterial.Default;
            }
            // On an empty list the assigned value is added as the first material.
            set
            {
                if (this.Materials.Count > 0)
                    this.Materials[0] = value;
                else
                {
                    int i = this.Materials.Add(value as AECMaterial);
                }
            }
        }

        #endregion Public Properties

        #region Public Methods


        public void SetManuelFlag(ComponentManuelFlags flag)
        {
            // The flag is set directly on the field by reference.
            FlagSet.SetFlag(ref manuelStatus, (int)flag);
        }
        public void RemoveManuelFlag(ComponentManuelFlags flag)
        {
            int x = manuelStatus;
            FlagSet.RemoveFlag(ref x, (int)flag);
            manuelStatus = x;
        }
        /// <summary>
        /// Clears the geometrical, rotated, transformed and removed_CNC flags one at a time. The
        /// material flag is kept.
        /// </summary>
        public void RemoveAllGeometricalFlags()
        {
            this.RemoveManuelFlag(ComponentManuelFlags.geometrical);
            this.RemoveManuelFlag(ComponentManuelFlags.rotated);
            this.RemoveManuelFlag(ComponentManuelFlags.transformed);
            this.RemoveManuelFlag(ComponentManuelFlags.removed_CNC);
        }

        /// <summary>
        /// Passes the flag's integer value to FlagSet.AnyFlagsSet, the same test that
        /// FindChildrenOnlyNotManuel uses.
        /// </summary>
        public bool IsManuel(ComponentManuelFlags flag)
        {
            return FlagSet.AnyFlagsSet(manuelStatus, (int)flag);
        }

        public override void CreateDefaultMaterials()
        {
            // Existing materials have their visual materials disposed before the list is cleared.
            if (materials.Count > 0)
            {
                materials.DisposeVisuMaterials();
                materials.Clear();
            }

            string s = ResourceHelper.GetString(Resource.strBeamDialogDefaults);

            AECMaterial m = AECManager.MaterialDatabase.CreateMaterial(s, false, true);

            // If the database returns null, the list stays empty, and the Material getter then
            // falls back to AECMaterial.Default.
            if (m != null)
            {
                int i = this.materials.Add(m);
            }
        }
        #endregion Public Methods

    }
}
