using System;
using System.Collections;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Xml.Serialization;
using System.ComponentModel;
using TypeConverter=System.ComponentModel.TypeConverter;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Globalization;
using Brivelin.CyCore;
using Brivelin.CyAEC.Collections;
using YL = A;
using DictionaryEntry = System.Collections.DictionaryEntry;

namespace Brivelin.CyAEC.Materials
{
	/// <summary>
	/// Defines a material for which the relevant calculation properties are defined 
	/// and a visualization material is attached. <see cref="AECMaterial"/> implements the <see cref="IAECMaterial"/> interface. </summary>
	/// <remarks> All <see cref="AECMaterial"/> objects are managed by a collection class, the <see cref="AECMaterialDatabase"/>.
	/// Do not create <b>AECMaterial</b> instances outside this database.</remarks>
	[Serializable()]
	public class AECMaterial : CyDialogObject, Materials.IAECMaterial, ICloneable, IDisposable, IMaterialInfo, ICopyable<AECMaterial>, IAssignableObject
	{
		/// <summary> The default AEC material. </summary>
		/// <remarks> This material contains the default <see cref="Brivelin.MeltaBex.Public.IMaterial"/> and the 
		/// default <see cref="Brivelin.CyAEC.Materials.AECMaterialData"/>. </remarks>
		public static readonly AECMaterial Default = new AECMaterial(string.Empty, YL.YL.L(9367252), true);

		Guid materialGuid;
		AECMaterialData materialData;
		IMaterial visuMaterial;
		string visuMaterialFile;
		int visuMaterialIndex;
		FillProperties fillProperties;
		FillPropertiesSchematicRep fillSchematicRep;
		Hashtable customParams;
		Guid visuMaterialGuid;

		bool disposed = false;

		/// <summary> Initializes a new instance of the <b>AECMaterial</b> class. </summary>
		internal AECMaterial() : this(string.Empty, YL.YL.L(9367252), false)
		{
		}

		/// <summary> Initializes a new instance of the <b>AECMaterial</b> class. </summary>
		/// <param name="name"> The name of the new instance. </param>
		public AECMaterial(string name) : this(name, YL.YL.L(9367252))
		{
		}

		/// <summary> Initializes a new instance of the <b>AECMaterial</b> class. </summary>
		/// <param name="name"> The name of the new instance. </param>
		/// <param name="token"> The description to track the material, must be unique. </param>
		public AECMaterial(string name, string token) : this(name, token, true)
		{
		}

		/// <summary> Initializes a new instance of the <b>AECMaterial</b> class. </summary>
		/// <param name="data"> The material data. </param>
		public AECMaterial(AECMaterialData data) : this(data.Name, data.Token, true)
		{
			materialData.CopyValuesFrom(data);
		}

		private AECMaterial(string name, string token, bool createVisuMaterial)
		{
			// Each new material gets a fresh identity guid that is independent of its name, token
			// and data.
			materialGuid = Guid.NewGuid();
			materialData = new AECMaterialData(name, token);

			// Every visualization material held here is expected to carry LockDispose so that only
			// DisposeVisuMaterial releases it.
			visuMaterial = (createVisuMaterial) ? SceneManager.CreateBaseMaterial() : null;
			visuMaterialFile = string.Empty;
			// -1 marks that the material has not been placed in a MaterialList yet.
			visuMaterialIndex = -1;

			fillProperties = new FillProperties(FillProperties.Default);
			fillSchematicRep = new FillPropertiesSchematicRep(FillProperties.Default);

			customParams = new Hashtable();
		}

		/// <summary> Initializes a new instance of the <see cref="AECMaterial"/> class. </summary>
		/// <param name="source"> The source for copying values. </param>
		public AECMaterial(AECMaterial source) : base(source)
		{
			// These members are created empty here and then filled by CopyValuesFrom, which copies
			// into existing instances and needs them non-null.
			materialData = new AECMaterialData(string.Empty);
			fillProperties = new FillProperties();
			fillSchematicRep = new FillPropertiesSchematicRep();
			customParams = new Hashtable();

			CopyValuesFrom(source);
		}

		public AECMaterial(AECMaterial source, string materialName) : this(source)
		{
			materialData.Name = materialName;
		}

		/// <summary>Constructor of serializable classes.</summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The serialization context.</param>
		protected AECMaterial(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			materialGuid = (Guid) info.GetValue(YL.YL.L(9367115), typeof(Guid));
			materialData = (AECMaterialData) info.GetValue(YL.YL.L(9367156), typeof(AECMaterialData));

			// The visualization material is not stored in the stream, only its guid;
			// OnReconstructReferences resolves that guid to a scene material after
			// deserialization.
			visuMaterial = null;
			visuMaterialGuid = (Guid) info.GetValue(YL.YL.L(9367185), typeof(Guid));
			visuMaterialIndex = -1;

			fillProperties = (FillProperties) info.GetValue(YL.YL.L(9367213), typeof(FillProperties));
			// A binary stream written before the schematic fill existed has no such entry, so
			// GetValue throws; the catch falls back to the default schematic fill instead of
			// failing the whole load.
			try // fillSchematicRep may be missing in older binary configs.
			{
				fillSchematicRep = (FillPropertiesSchematicRep) info.GetValue(YL.YL.L(9367346), typeof(FillPropertiesSchematicRep));
			}
			catch
			{
				fillSchematicRep = new FillPropertiesSchematicRep(FillProperties.Default);
			}

			// The custom parameters are stored flat, as a count followed by entries keyed "0",
			// "1", ... in enumeration order; GetObjectData writes the same layout.
			int customCount = (int) info.GetValue(YL.YL.L(9367396), typeof(int));
			// A zero count still yields a table with capacity 1.
			customParams = new Hashtable(customCount > 0 ? customCount : 1);
			for (int i = 0; i < customCount; i++)
			{
				DictionaryEntry elem = (DictionaryEntry) info.GetValue(i.ToString(), typeof(DictionaryEntry));
				customParams.Add(elem.Key, elem.Value);
			}

			visuMaterialFile = string.Empty;
		}
		/// <summary> Initializes a new instance of the <b>AECMaterial</b> class. </summary>
		/// <param name="name"> The name of the new instance. </param>
		/// <param name="createVisuMaterial"> Specifies whether a visualization material should be created. </param>
		public AECMaterial(string name, bool createVisuMaterial) : this(name, YL.YL.L(9367252), createVisuMaterial)
		{
		}

		/// <summary>
		/// Only the first call with disposing set releases the visualization material; the base
		/// class is disposed even if that release throws.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (!disposed)
				{
					if (disposing)
						DisposeVisuMaterial();
				}
				disposed = true;
			}
			finally
			{
				base.Dispose(disposing);
			}
		} // Dispose(bool)

		/// <summary> Gets the unique guid of the material, not linked to changes of data. </summary>
		public Guid MaterialGuid { get { return materialGuid; } }

		/// <summary> Gets or sets the name of the material. </summary>
		public string Name
		{ 
			get { return materialData.Name; }
			// The database prefix is stripped so names are always stored without it.
			set { materialData.Name = AECMaterialDatabase.StripPrefix(value); }
		}

		/// <summary> Gets the token of the material. </summary>
		/// <remarks> The token must be unique for identification purposes. </remarks>
		public string Token { get { return materialData.Token; } }

		/// <summary> Gets or sets the visualization material. </summary>
		public Brivelin.MeltaBex.Public.IMaterial VisuMaterial
		{
			get { return visuMaterial; }
			set
			{
				// A null assignment is ignored, so the current material stays in place.
				if (value != null)
				{
					visuMaterial = value;
					visuMaterial.LockDispose = true;

					// A newly assigned material is not tied to a file or a list slot, so both are
					// reset.
					visuMaterialFile = string.Empty;
					visuMaterialIndex = -1;
				}
			}
		}

		public int VisuMaterialIndex { get { return visuMaterialIndex; } }

		/// <summary> Gets the fill style. </summary>
		public FillProperties FillStyle { get { return fillProperties; } }

		/// <summary> Gets the fill style for schematic representation. </summary>
		public FillPropertiesSchematicRep FillStyleSchematicRep { get { return fillSchematicRep; } }


		/// <summary>Gets the raw density of the material in units of mass per unit volume. </summary>
		public double RawDensity { get { return materialData.RawDensity; } }

		/// <summary>Gets the weight density of the material in units of force per unit volume. </summary>
		public double WeightDensity { get { return materialData.WeightDensity; } }


		/// <summary>Gets the (uniform) thermal conductivity of the material. </summary>
		public double ThermalConductivity { get { return materialData.ThermalConductivity; } }

		/// <summary>Gets the thermal conductivity of the material in y-direction. </summary>
		public double ThermalConductivityY { get { return materialData.ThermalConductivityY; } }

		/// <summary>Gets the thermal conductivity of the material in z-direction. </summary>
		public double ThermalConductivityZ { get { return materialData.ThermalConductivityZ; } }

		/// <summary>Gets the specific thermal capacity of the material. </summary>
		public double SpecificThermalCapacity { get { return materialData.SpecificThermalCapacity; } }

		/// <summary> Gets the minimal diffusion resistance in dry environments (no capillary humidity transfer). </summary>
		public double DiffusionResistanceMin { get { return materialData.DiffusionResistanceMin; } }

		/// <summary>Gets the maximal diffusion resistance in wet environments (no capillary humidity transfer). </summary>
		public double DiffusionResistanceMax { get { return materialData.DiffusionResistanceMax; } }


		/// <summary>Gets the compressive strength. </summary>
		public double CompressiveStrength { get { return materialData.CompressiveStrength; } }

		/// <summary>Gets the tensile strength. </summary>
		public double TensileStrength { get { return materialData.TensileStrength; } }

		/// <summary> Gets the yield point, e.g. resistance in tension and compression. </summary>
		public double YieldPoint { get { return materialData.YieldPoint; } }


		/// <summary> Gets the elastic modulus (in x-direction). </summary>
		public double ElasticModulus { get { return materialData.ElasticModulus; } }

		/// <summary> Gets the shear modulus (in x-direction). </summary>
		public double ShearModulus { get { return materialData.ShearModulus; } }

		/// <summary> Gets the Poisson ratio. </summary>
		public double PoissonRatio { get { return materialData.PoissonRatio; } }

		/// <summary>Gets the temperature strain ratio. </summary>
		public double TemperatureStrainRatio { get { return materialData.TemperatureStrainRatio; } }


		/// <summary>Gets the hashtable with user-specified parameters assigned to the material. </summary>
		public Hashtable CustomParameters { get { return customParams; } }


		/// <summary>Clones the visual material. </summary>
		public void CloneVisuMaterial()
		{
			// The clone replaces the shared instance and the previous one is left as it is, since
			// other materials may still reference it.
			IMaterial newVisu = this.visuMaterial;
			if (newVisu != null)
			{
				visuMaterial = newVisu.Clone(false);
				visuMaterial.LockDispose = true;
			}
		}

		/// <summary>Releases the visual material referenced by this material. </summary>
		public void DisposeVisuMaterial()
		{
			if (visuMaterial != null)
			{
				// LockDispose must be cleared first, otherwise the scene manager would keep the
				// material alive.
				visuMaterial.LockDispose = false;
				SceneManager.DisposeMaterial(visuMaterial);
				visuMaterial = null;
			}
		}

		/// <summary>Updates the visualization materials. </summary>
		/// <param name="visuMaterials"> The visualization materials. </param>
		public void UpdateVisuMaterials(MaterialList visuMaterials)
		{
			if(visuMaterials == null || visuMaterial == null)
				return;

			// A negative index means this material has no slot in the list yet: reuse an entry
			// with the same guid if one exists, otherwise append.
			if(this.visuMaterialIndex < 0)
			{
				// load from existing collection entry tracked by same guid
				IMaterial supposed = visuMaterials.FindMaterial(this.visuMaterial.GUID);
				if (supposed != null)
				{
					this.visuMaterialIndex = visuMaterials.IndexOf(supposed);
				}
				else
					this.visuMaterialIndex = visuMaterials.Add(this.visuMaterial);
			}
			else if(this.visuMaterialIndex >= visuMaterials.Count)
			{
				visuMaterials.Insert(this.visuMaterialIndex, this.visuMaterial);
			}
			else if(this.visuMaterial.GUID != visuMaterials[visuMaterialIndex].GUID)
			{
				// fix to prevent possible memory leak, Visu.MaterialList does not check if old item has LockDispose
				visuMaterials[visuMaterialIndex].LockDispose = false;
				SceneManager.DisposeMaterial(visuMaterials[visuMaterialIndex]);
				visuMaterials[this.visuMaterialIndex] = this.visuMaterial;
			}
		} // UpdateVisuMaterials(SceneManager.MaterialList)

		/// <summary>
		/// Points the visual material at the entry of the given list at its index (the list of
		/// an element copied with its materials).
		/// </summary>
		public void RestoreVisuMaterialReferences(MaterialList visuMaterials)
		{
			if (visuMaterials == null || visuMaterialIndex < 0 || visuMaterialIndex >= visuMaterials.Count || visuMaterials[visuMaterialIndex] == null)
				return;
			visuMaterial = visuMaterials[visuMaterialIndex];
			visuMaterial.LockDispose = true;
		}

		public void ResetVisuMaterialIndex()
		{
			visuMaterialIndex = -1;
		}

		/// <summary> Copies the values from a source material to this instance. </summary>
		/// <param name="sourceMaterial"> The source material containing the values. </param>
		/// <remarks> Insensitive to self-copying and self-deleting. </remarks>
		public void CopyValuesFrom(AECMaterial sourceMaterial)
		{
			if(sourceMaterial == null)
				throw new BaseArgumentNullException(YL.YL.L(9367299));

			// Returning here keeps the clear-and-refill of customParams below from emptying the
			// very table being read.
			if(sourceMaterial == this) // Self-copying, change target, not this!
				return;

			// The guid is copied as well, so a copy compares equal to its source under Equals as
			// long as data and visualization material match.
			this.materialGuid = sourceMaterial.materialGuid;

			materialData.CopyValuesFrom(sourceMaterial.materialData);

			this.visuMaterialFile = sourceMaterial.visuMaterialFile;
			// The visualization material is shared by reference, not cloned; CloneVisuMaterial or
			// OnAssignedProperties give the copy its own instance.
			this.visuMaterial = sourceMaterial.visuMaterial;
			this.visuMaterialIndex = sourceMaterial.visuMaterialIndex;

			fillProperties.CopyValuesFrom(sourceMaterial.fillProperties);
			fillSchematicRep.CopyValuesFrom(sourceMaterial.fillSchematicRep);

			// Existing parameters are discarded first so the result mirrors the source exactly,
			// not a merge of both tables.
			customParams.Clear();
			IDictionaryEnumerator cpEnum = sourceMaterial.customParams.GetEnumerator();
			while (cpEnum.MoveNext())
				customParams.Add(cpEnum.Key, cpEnum.Value);
		} // CopyValuesFrom(AECMaterial)

		/// <summary> Copies the values from this instance to a destination material. </summary>
		/// <param name="destinationMaterial"> The destination material. </param>
		/// <remarks> Insensitive to self-copying and self-deleting. </remarks>
		public void CopyValuesTo(AECMaterial destinationMaterial)
		{
			if(destinationMaterial == null)
				throw new BaseArgumentNullException(YL.YL.L(9367272));

			if(destinationMaterial == this) // Self-copying, no need!
				return;
			
			destinationMaterial.CopyValuesFrom(this);
		} // CopyValuesTo(AECMaterial)

		public object Clone()
		{
			return new AECMaterial(this);
		} // Clone()

		/// <summary>This method is a <see cref="ISerializable"/> interface member method. </summary>
		/// <param name="info">The information for serialization.</param>
		/// <param name="context">The context for serialization.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

			info.AddValue(YL.YL.L(9367115), materialGuid);
			info.AddValue(YL.YL.L(9367156), materialData); // AECMaterialData is Serializable

			// Only the guid is written, and Guid.Empty when there is no visualization material,
			// which OnReconstructReferences turns back into null.
			info.AddValue(YL.YL.L(9367185), visuMaterial == null ? Guid.Empty : visuMaterial.GUID);

			info.AddValue(YL.YL.L(9367213), fillProperties); // FillProperties is Serializable
			info.AddValue(YL.YL.L(9367346), fillSchematicRep); // FillPropertiesSchematicRep is Serializable

			info.AddValue(YL.YL.L(9367396), customParams.Count);
			IDictionaryEnumerator cpEnum = customParams.GetEnumerator();
			// Entry names are the running index as text, so a table with 3 parameters writes "0",
			// "1" and "2"; the deserialization constructor reads them back by the same names.
			for (int i = 0; cpEnum.MoveNext(); i++)
				info.AddValue(i.ToString(), cpEnum.Entry);
		} // GetObjectData(SerializationInfo, StreamingContext)

		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			args.PageDialog.Text = ResourceHelper.GetString(YL.YL.L(9367395));
			args.PageDialog.DataEventHandling = PageEventHandlingType.ModeB | PageEventHandlingType.ModuleA;
			args.PageDialog.DefaultsEventHandling = PageEventHandlingType.ModeB | PageEventHandlingType.ModuleA;
			args.PageDialog.PreviewEventHandling = PageEventHandlingType.ModeA | PageEventHandlingType.ModuleF;
			return base.PreparePageDialog (args);
		} // PreparePageDialog(CyDialogPageArgs)

		public override IList GetDataFromObject(bool deepCopyDataObjects)
		{
			IList visuMaterialDataObjects = null;
			if (visuMaterial != null)
			{
				visuMaterialDataObjects = new Brivelin.CyCore.Graphics3D.MaterialHandler(visuMaterial).GetDataFromObject(deepCopyDataObjects);
				if (visuMaterialDataObjects.Count > 0)
				{
					ICyDialogPageCustomizer itemBaseCustomizer = visuMaterialDataObjects[0] as ICyDialogPageCustomizer;
					if (itemBaseCustomizer != null && itemBaseCustomizer.PageCount > 0)
					{
						itemBaseCustomizer.CustomizeText(0, ResourceHelper.GetString(YL.YL.L(9367426)));
						itemBaseCustomizer.CustomizeImage(0, ResourceHelper.LoadBitmap(YL.YL.L(9367561)), null);
					}
				}
			}
			// The list holds material data at 0, fill at 1, schematic fill at 2, then the
			// visualization pages from 3 on; ApplyDataToObject relies on these positions.
			int dataObjectCount = 2 + (visuMaterialDataObjects != null ? visuMaterialDataObjects.Count : 0);
															 
			CyDialogDataList objects = new CyDialogDataList(this, dataObjectCount);
			// Without deepCopyDataObjects the dialog edits the live members directly.
			objects.Add(deepCopyDataObjects ? (CyDialogData) this.materialData.Clone() : this.materialData);
			
			CyDialogData fp = deepCopyDataObjects ? (FillProperties) this.fillProperties.Clone() : this.fillProperties;
			ICyDialogPageCustomizer fpCustomizer = fp as ICyDialogPageCustomizer;
			if (fpCustomizer != null && fpCustomizer.PageCount > 0)
			{
				fpCustomizer.CustomizeText(0, ResourceHelper.GetString(YL.YL.L(9357875)));
			}
			objects.Add(fp);
			
			CyDialogData fpsr = deepCopyDataObjects ? (FillPropertiesSchematicRep) this.fillSchematicRep.Clone() : this.fillSchematicRep;
			ICyDialogPageCustomizer fpsrCustomizer = fpsr as ICyDialogPageCustomizer;
			if (fpsrCustomizer != null && fpsrCustomizer.PageCount > 0)
			{
				fpsrCustomizer.CustomizeText(0, ResourceHelper.GetString(YL.YL.L(9358012)));
			}
			objects.Add(fpsr);
			
			if (visuMaterialDataObjects != null && visuMaterialDataObjects is CyDialogDataList)
				objects.AddRange(visuMaterialDataObjects as CyDialogDataList);
			
			return objects;
		} // GetDataFromObject(bool)

		public override bool ApplyDataToObject(IList modifiedDataObjects, CyDialogChangeEventArgs eventArgs)
		{
			if (modifiedDataObjects.Count < 2)
				return false;

			materialData.CopyValuesFrom(modifiedDataObjects[0] as CyDialogData);
			this.fillProperties.CopyValuesFrom(modifiedDataObjects[1] as CyDialogData);
			this.fillSchematicRep.CopyValuesFrom(modifiedDataObjects[2] as CyDialogData);
			
			if (modifiedDataObjects.Count > 3)
			{
				Brivelin.CyCore.Graphics3D.BaseMaterialData visuMaterialItemData = modifiedDataObjects[3] as Brivelin.CyCore.Graphics3D.BaseMaterialData;
				if (visuMaterialItemData != null)
					visuMaterialItemData.CopyValuesTo(this.visuMaterial);
			}
			
			return true;
		} // ApplyDataToObject(IList, CyDialogChangeEventArgs)

		public override bool ApplyDataToObject(CyDialogData data, CyDialogChangeEventArgs eventArgs)
		{
			if (data == null)
				return false;

			// DataIndex follows the order built in GetDataFromObject: 0 material data, 1 fill, 2
			// schematic fill, 3 visualization material.
			switch (data.DataIndex)
			{
				case 0 :
					materialData.CopyValuesFrom(data);
					break;
				case 1 :
					this.fillProperties.CopyValuesFrom(data);
					break;
				case 2 :
					this.fillSchematicRep.CopyValuesFrom(data);
					break;
				case 3 :
					Brivelin.CyCore.Graphics3D.BaseMaterialData visuMaterialItemData = data as Brivelin.CyCore.Graphics3D.BaseMaterialData;
					if (visuMaterialItemData != null)
						visuMaterialItemData.CopyValuesTo(this.visuMaterial);
					break;
				default :
					return false;
			}
			return true;
		} // ApplyDataToObject(CyDialogData, CyDialogChangeEventArgs)


		public virtual void OnReconstructReferences()
		{
			if (visuMaterialGuid == Guid.Empty)
				this.visuMaterial = null;
			else
				this.visuMaterial = SceneManager.FindMaterial(visuMaterialGuid);
		}

		/// <summary>Reads settings from the CyConfig configuration database.</summary>
		/// <param name="configCategory">The pCyConfig category containing the options.</param>
		/// <returns>True if the method succeeds, false if it fails (config will not be changed).</returns>
		public bool ReadFromConfig(CyConfigCategory configCategory)
		{
			// An empty category counts as failure and leaves the material untouched.
			if (configCategory == null || configCategory.Options.Count < 1)
				return false;

			bool success = true; // until one of the read options fails

			if (!materialData.ReadFromConfig(configCategory))
				success = false;
			
			// read visuMaterial
			CyConfigOption cfgOption = configCategory.Options[YL.YL.L(9367185)];
			if (cfgOption != null)
			{
			    if (cfgOption.Value != null)
				    visuMaterialFile = (string) cfgOption.Value;
                else
    				success = false;
			}
			else
				success = false;
			
			// read custom settings
			CyDialogDefaultsEventArgs args = new CyDialogDefaultsEventArgs();
			args.ConfigCategory = configCategory.Categories[YL.YL.L(9367213)];
			if (args.ConfigCategory != null && !this.fillProperties.ReadDefaults(args)) // ReadDefaults(CyDialogDefaultsEventArgs)
				success = false;
			
			args = new CyDialogDefaultsEventArgs();
			args.ConfigCategory = configCategory.Categories[YL.YL.L(9367419)];
			if (args.ConfigCategory != null && !this.fillSchematicRep.ReadDefaults(args)) // ReadDefaults(CyDialogDefaultsEventArgs)
				success = false;
			
			return success;
		} // ReadFromConfig(CyConfigCategory)

		/// <summary>Writes settings to the CyConfig configuration database.</summary>
		/// <param name="configCategory">The CyConfig category for settings.</param>
		/// <returns>True if the method succeeds, false if it fails (config will not be changed).</returns>
		public bool WriteToConfig(CyConfigCategory configCategory)
		{
			if(configCategory == null)
				return false;

			bool success = true; // until one of the write options fails

			if (!materialData.WriteToConfig(configCategory))
				success = false;
			
			// write visuMaterial
			CyConfigOption cfgOption = configCategory.Options[YL.YL.L(9367185), true];
			if (cfgOption != null)
			    cfgOption.Value = visuMaterialFile;
            else
                success = false;
			
			// write custom settings
			if (this.fillProperties != FillProperties.Default)
			{
				CyDialogDefaultsEventArgs args = new CyDialogDefaultsEventArgs();
				args.ConfigCategory = configCategory.Categories[YL.YL.L(9367213), true];
				if (args.ConfigCategory != null && !this.fillProperties.WriteDefaults(args)) // WriteDefaults(CyDialogDefaultsEventArgs)
					success = false;
			}
            if (this.fillSchematicRep != FillProperties.Default)
            {
				CyDialogDefaultsEventArgs args = new CyDialogDefaultsEventArgs();
				args.ConfigCategory = configCategory.Categories[YL.YL.L(9367419), true];
				if (args.ConfigCategory != null && !this.fillSchematicRep.WriteDefaults(args)) // WriteDefaults(CyDialogDefaultsEventArgs)
					success = false;
            }

		    return success;
		} // WriteToConfig(CyConfigCategory)

		/// <summary>Loads the visual material from resource.</summary>
		public void LoadVisuMaterial()
		{
			// When the file is empty, unresolved or absent, any current material is kept, and a
			// base material is created only if there is none.
			if (visuMaterialFile != null && visuMaterialFile.Length > 0)
			{
				string path = IOManager.IORegistry[CyFileType.Material].DefaultPaths.GetAbsolutePath(visuMaterialFile);
				if (path != null && path.Length > 0 && System.IO.File.Exists(path))
				{
					// The old material is released before loading so that its locked instance is
					// not leaked.
					DisposeVisuMaterial();
					visuMaterial = SceneManager.LoadMaterial(path); 
					visuMaterial.LockDispose = true;
				}
			}
			if (visuMaterial == null)
			{
				visuMaterial = SceneManager.CreateBaseMaterial();
				visuMaterial.LockDispose = true;
			}
		}//LoadVisuMaterial()

		public void CreateDefaultVisuMaterial()
		{
			DisposeVisuMaterial();
			visuMaterial = SceneManager.CreateBaseMaterial();
			visuMaterial.LockDispose = true;
		}

		/// <summary>Collects all visual items of this material (visu materials + textures).</summary>
		public void CollectItems(MaterialList materials, TextureList textures, DictionaryEntryList strings)
		{
			if (visuMaterial != null)
			{
				// A material already in the list is skipped entirely, so its strings and textures
				// are collected only once.
				if (materials.IndexOf(visuMaterial) < 0)
				{
					materials.Add(visuMaterial);
					strings.AddRange(Dictionary.GetEntries(visuMaterial.NameGUID));

					ITexture t = visuMaterial.BaseTexture; // Texture.BaseTexture --> TextureList.ITexture
					if (t != null && textures.IndexOf(t) < 0)
						textures.Add(t);
					t = visuMaterial.NormalMap; // Texture.NormalMap --> TextureList.ITexture
					if (t != null && textures.IndexOf(t) < 0)
						textures.Add(t);
				}
			}
		}//CollectItems(MaterialList, TextureList, DictionaryEntryList)

		/// <summary>Sets the thermal conductivity.</summary>
		/// <param name="lambda">Thermal conductivity of the material.</param>
		public void SetThermalConductivity(double lambda)
		{
			// Setting one value makes the material isotropic: x, y and z all get the same
			// conductivity.
			this.materialData.ThermalConductivity = lambda;
			this.materialData.ThermalConductivityY = lambda;
			this.materialData.ThermalConductivityZ = lambda;
		}

		/// <summary>Sets the internal token.</summary>
		/// <param name="token">Internal token of the material.</param>
		public void SetToken(string token)
		{
			this.materialData.Token = token;
		}

		/// <summary> Gets or sets the file of the visu material. </summary>
		public string VisuMaterialFile
		{
		    get { return visuMaterialFile; }
			set { visuMaterialFile = value; }
		}


		internal void SetVisuMaterialIndex(int index)
		{
			visuMaterialIndex = index;
		}
		internal void AssignVisuMaterial(MaterialList materials)
		{
			// Out-of-range or negative indices leave the current visualization material unchanged.
			if(materials != null && visuMaterialIndex >= 0 && visuMaterialIndex < materials.Count)
				visuMaterial = materials[visuMaterialIndex];
		}
		
		#region implementation of operators and comparison

		/// <summary> Compares two <see cref="AECMaterial"/> instances. </summary>
		/// <param name="mat1"> First material. </param>
		/// <param name="mat2"> Second material. </param>
		/// <returns> True if the materials are identical, false if they are different. </returns>
		public static bool operator == (AECMaterial mat1, AECMaterial mat2)
		{
			// Reference check first handles both null; the object casts avoid recursing into this
			// operator.
			if(System.Object.ReferenceEquals(mat1, mat2)) 
			{
				return true;
			}
			else if(((object) mat1 == null) || ((object) mat2 == null)) 
			{
				return false;
			}
			else
				return mat1.Equals(mat2);
		}

		/// <summary> Compares two <see cref="AECMaterial"/> instances for not being unidentical. </summary>
		/// <param name="mat1"> First material. </param>
		/// <param name="mat2"> Second material. </param>
		/// <returns> True if the materials are not identical, false if they are identical. </returns>
		public static bool operator != (AECMaterial mat1, AECMaterial mat2)
		{
			return !(mat1 == mat2);
		}

		/// <returns data-type="Boolean"> True if the materials are identical, false if they are different. </returns>
		/// <remarks> This is used for reasons of compatibility. Use the equal operator instead. </remarks>
		public override bool Equals(object obj)
		{
			if(obj == null)
				return false;
			
			AECMaterial mat = obj as AECMaterial;
			if(mat != null)
			{
				// Visu.Material as member, but not in AECMaterialData; thus check explicitly while not implementing full hashcode
				bool experiment = (mat.materialGuid == this.materialGuid) && (mat.materialData == this.materialData);
				// Two missing visualization materials count as equal, one missing and one present
				// as different.
				bool visuMat = mat.visuMaterial == null && this.visuMaterial == null;
				if (mat.visuMaterial != null && this.visuMaterial != null)
					visuMat = (mat.visuMaterial.GUID == this.visuMaterial.GUID);
				return experiment && visuMat;
			}
			return false;
		} // Equals(object)

		/// <summary>Serves as hashfuction for this material. </summary>
		/// <returns>A hash code for the current material.</returns>
		public override int GetHashCode()
		{
			return materialGuid.GetHashCode() ^ materialData.GetHashCode()
				^ (visuMaterial == null ? 0 : visuMaterial.GUID.GetHashCode());
		} // GetHashCode()
		#endregion implementation

		public void OnAssignedProperties(params object[] parameters)
		{
			// Gives this instance its own copy so later edits do not change the material it was
			// assigned from.
			if (visuMaterial != null)
				visuMaterial = visuMaterial.Clone(false);
		}
	} // class AECMaterial
}
