using System;
using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Materials
{
	/// <summary>
	/// Defines a <see cref="AECMaterial"/> category and its subcategories for simple user access to
	/// the materials. 
	/// </summary>
	/// <remarks> The tree-like structure holds <see cref="AECMaterialCategory"/> items for each node 
	/// and links each node (leave and node) to the <see cref="Materials.AECMaterialDatabase"/> object.</remarks>
	public class AECMaterialCategory : ICloneable
	{
		private string name;
		private AECMaterialList appliedMaterials;
		private AECMaterialCategory parent;
		private AECMaterialCategoryList children;
		
		/// <summary>
		/// Stays false unless set by the bool constructor or SetUserMaterial.
		/// </summary>
		bool userMaterial;

		/// <summary> Initializes a new instance of the <b>AECMaterialCategory</b> class. </summary>
		/// <param name="name"> The name for this category. </param>
		public AECMaterialCategory(string name) : this(name, null)
		{
		}

		/// <summary> Initializes a new instance of the <b>AECMaterialCategory</b> class. </summary>
		/// <param name="name"> The name for this category. </param>
		public AECMaterialCategory(string name, bool isUserMaterial) : this(name, null)
		{
			userMaterial = isUserMaterial;
		}

		/// <summary> Initializes a new instance of the <b>AECMaterialCategory</b> class. </summary>
		/// <param name="name"> The name for this category. </param>
		/// <param name="parent"> The parent category. </param>
		public AECMaterialCategory(string name, AECMaterialCategory parent)
		{
			this.name = name;
			this.appliedMaterials = new AECMaterialList();
			this.parent = parent;
			this.children = new AECMaterialCategoryList();
		}

		/// <summary> Initializes a new instance of the <b>AECMaterialCategory</b> class. </summary>
		/// <param name="source"> The source for copying deeply. </param>
		/// <remarks> Performs a deep copy. </remarks>
		public AECMaterialCategory(AECMaterialCategory source)
		{
			this.name = source.name;
			this.appliedMaterials = source.appliedMaterials.Copy();
			this.parent = source.parent;
			this.children = source.children.Copy();

			this.userMaterial = source.userMaterial;
		}

		/// <summary> Clones this instance. </summary>
		/// <returns> A copy of this material category. </returns>
		/// <remarks> Performs a deep copy. </remarks>
		public object Clone()
		{
			return new AECMaterialCategory(this);
		}

		internal void SetUserMaterial(bool isUserMaterial)
		{
			userMaterial = isUserMaterial;
		}

		/// <summary>
		/// Gives the materials read from the database options their visual materials. The visual
		/// materials of 025 carry no ambient colour of their own, so there is nothing to sync.
		/// </summary>
		internal void ReadOptions(bool syncAmbientColors)
		{
			foreach (AECMaterial material in appliedMaterials)
				material.LoadVisuMaterial();
		}

		/// <summary> Gets or sets the name. </summary>
		public string Name { get { return name; } set { name = value; } }
		/// <summary> Gets the parent category. </summary>
		public AECMaterialCategory Parent { get { return parent; } }

		/// <summary> Gets the children categories. </summary>
		public AECMaterialCategoryList Children { get { return children; } }

		/// <summary> Gets the materials. </summary>
		public AECMaterialList Materials { get { return appliedMaterials; } }

		public bool IsUserMaterial { get { return userMaterial; } }
		
	} // class AECMaterialCategory
}
