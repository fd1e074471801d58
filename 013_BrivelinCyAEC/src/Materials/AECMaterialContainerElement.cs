using Brivelin.MeltaBex.Public;

namespace Brivelin.CyAEC.Materials
{
	/// <summary>
	/// AECMaterialElement class.
	/// </summary>
	public class AECMaterialContainerElement
	{
		#region private fields
		private string		objFullTypeName;
		private int			objSubType;
		private int			matId;
		private AECMaterial	material;
		#endregion

		#region constructor/destructor
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="objFullTypeName">Full name of the type object.</param>
		/// <param name="objSubType">Subtype of the wall object.</param>
		/// <param name="matID">Material Identification defined inside of the type object.</param>
		/// <param name="material">AECMaterial instance.</param>
		public AECMaterialContainerElement(string objFullTypeName, int objSubType, int matID, AECMaterial material)
		{
			this.objFullTypeName = objFullTypeName;
			this.objSubType = objSubType;
			this.matId = matID;
			this.material = material;
		}
		#endregion

		#region public properties
		/// <summary>
		/// Full Name of the type object.
		/// </summary>
		public string TypeFullName
		{
			get
			{
				return objFullTypeName;
			}
		}

		/// <summary>
		/// Subtype of the specified type object.
		/// </summary>
		public int SubType
		{
			get
			{
				return objSubType;
			}
		}

		/// <summary>
		/// Material ID of the specified type object.
		/// </summary>
		public int MatID
		{
			get
			{
				return matId;
			}
		}

		/// <summary>
		/// AECMaterial instance.
		/// </summary>
		public AECMaterial Material
		{
			get
			{
				return material;
			}
		}
		#endregion
	}
}
