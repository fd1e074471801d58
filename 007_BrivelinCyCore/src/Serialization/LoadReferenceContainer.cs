/*
 * Holds the materials and string entries gathered during one chunk pass of DocumentLoader, and
 * resolves them once all chunks are read. Texture references are looked up among the textures the
 * loader has already added to SceneManager, name strings are copied into Dictionary, and each
 * material is then registered. Both passes report through the loader's progress dialog and can be
 * cancelled from it.
 */
namespace Brivelin.CyCore.Serialization
{
	#region uses

	using System;
	using Brivelin.MeltaBex.Public;
	using Brivelin.PrilaZo.Globalization;
	using Brivelin.CyCore.Collections;

	using System.Collections;

	#endregion

	/// <summary>
	/// Summary description for LoadReferenceContainer.
	/// </summary>
	internal class LoadReferenceContainer
	{
		#region members

		/// <summary>
		/// Its elements are LoadMaterialAndReferences instances, added by DocumentLoader in file
		/// order.
		/// </summary>
		private readonly ArrayList            referencedMaterials;
		/// <summary>
		/// Null until the first string chunk arrives; Reset clears the list but keeps it, so later
		/// loads append to it.
		/// </summary>
		private DictionaryEntryList dictionaryEntries;
		
		#endregion

		#region construction

		internal LoadReferenceContainer()
		{
			referencedMaterials        = new ArrayList();
			dictionaryEntries         = null;
		}
		
		#endregion

		#region properties

		internal ArrayList ReferencedMaterials
		{
			get 
			{
				return referencedMaterials;
			}
		}
		
		internal DictionaryEntryList DictionaryEntries
		{
			get 
			{
				return dictionaryEntries;
			}
			set 
			{
				dictionaryEntries = value;
			}
		}
		
		#endregion

		#region methods

		internal void Reset()
		{
			referencedMaterials.Clear();
			if (dictionaryEntries != null)
			{
				dictionaryEntries.Clear();
			}
		}

		/// <summary>
		/// Needs a running load, because it uses the loader's ProgressDialog. An empty GUID means
		/// no reference, a texture GUID that is not found leaves that slot unchanged, and entries
		/// without a material are skipped while the counter still advances.
		/// </summary>
		internal void ReconstructMaterialAndTextureReferences(Document doc, DocumentLoader loader)
		{
			int loadCounter = 1;
			loader.ProgressDialog.OverallMaximum = ReferencedMaterials.Count;
			loader.CheckAbortLoading();

			foreach (LoadMaterialAndReferences refs in ReferencedMaterials)
			{
				loader.ProgressDialog.OverallText = String.Format(
					ResourceHelper.GetString("PRD_PassReading"),
					ResourceHelper.GetString("LDR_MaterialsCaption"),
					loadCounter,
					ReferencedMaterials.Count
					);
				loader.CheckAbortLoading();
				loader.ProgressDialog.OverallValue = loadCounter;
				loader.CheckAbortLoading();

				if (refs != null && refs.Mat != null)
				{
					if (refs.SecondTextureRef != Guid.Empty)
					{
						ITexture tex = SceneManager.FindTexture(refs.SecondTextureRef);
						if (tex != null)
						{
							refs.Mat.BaseTexture = tex;
						}
					}

					if (refs.NormalMapRef != Guid.Empty)
					{
						ITexture tex = SceneManager.FindTexture(refs.NormalMapRef);
						if (tex != null)
						{
							refs.Mat.NormalMap = tex;
						}
					}

					if (DictionaryEntries != null)
					{
						foreach (Brivelin.PrilaZo.Globalization.DictionaryEntry kvp in DictionaryEntries)
						{
							// Every entry matching the material's name GUID is added again under
							// the material's own NameGUID, keeping each entry's culture.
							if (kvp.EntryGuid == refs.MaterialNameRef)
							{
								Dictionary.AddEntry(refs.Mat.NameGUID, kvp.EntryValue, kvp.EntryCultureLCID);
							}
						}
					}
					SceneManager.AddMaterial(refs.Mat);
				}
				++loadCounter;
			}
		}

		/// <summary>
		/// Calls InsertAllObjects on the ViewMan behind each non-null view, stepping the progress
		/// once per view.
		/// </summary>
		internal static void ForceViewingLoadedObjects(Document doc, DocumentLoader loader)
		{
			int loadCounter = 1;
			loader.ProgressDialog.OverallMaximum = doc.Views.Count;
			loader.CheckAbortLoading();

			IIViewEnumerator enumerator = doc.Views.GetEnumerator();
			while (enumerator.MoveNext())
			{
				loader.ProgressDialog.OverallText = String.Format(
					ResourceHelper.GetString("PRD_PassReading"),
					ResourceHelper.GetString("LDR_FinalizingViews"),
					loadCounter,
					doc.Views.Count
					);
				loader.CheckAbortLoading();
				loader.ProgressDialog.OverallValue = loadCounter;
				loader.CheckAbortLoading();

				if (enumerator.Current != null)
				{
					enumerator.Current.ViewMap.ViewMan.InsertAllObjects();
				}
				++loadCounter;
			}
		}
		
		#endregion
	}
}
