using DraraLio.Fem2DHeat;


namespace A
{
	/// <summary>
    /// MaterialPropertyTable is an internal slice of material tables
	/// for 2D Fem problems.
	/// </summary>
	internal class MaterialPropertyTable : IFemMaterialTable
	{
		/// <summary>
		/// One entry per material; entry i belongs to material number i+1.
		/// </summary>
		int cnt_mats;
		double[] KX, KY, KZ, Rho, Cp;
		bool alreadyInitialized;

		/// <summary>
		/// Constructor.
		/// </summary>
		public MaterialPropertyTable() 
		{
		}

		~MaterialPropertyTable()
		{
			KX = null; KY = null; KZ = null; Rho = null; Cp = null;
		}

		/// <summary>
		/// Copies material properties from another material source.
		/// </summary>
		/// <param name="matsrc">Material to copy from.</param>
		public void CopyFrom(MaterialPropertyTable matsrc) 
		{
			// Marks the table as filled so a later Allocate leaves the copy intact.
			alreadyInitialized = true;

			cnt_mats = matsrc.cnt_mats;
			KX = new double[cnt_mats]; KY = new double[cnt_mats]; KZ = new double[cnt_mats]; Rho = new double[cnt_mats]; Cp  = new double[cnt_mats];

			for(int a = 0; a<cnt_mats;a++)
			{
				KX[a] = matsrc.KX[a];
				KY[a] = matsrc.KY[a];
				KZ[a] = matsrc.KZ[a]; 
				Rho[a] = matsrc.Rho[a];
				Cp[a] = matsrc.Cp[a];
			}

		}

		/// <summary>
		/// Allocates memory for the materials property table.
		/// </summary>
		/// <param name="cnt_mats">Number of material properties.</param>
		public void Allocate(int cnt_mats) 
		{
			// Repeated Allocate calls are ignored and keep the first size.
			if (alreadyInitialized)
				return;
			
			alreadyInitialized = true;
			this.cnt_mats = cnt_mats;
            KX = new double[cnt_mats]; 

            KY = new double[cnt_mats]; 
            KZ = new double[cnt_mats]; Rho = new double[cnt_mats]; Cp = new double[cnt_mats];
			for (int a = 0; a<cnt_mats; a++)
			{
				// -1e300 marks a conductivity that was never set; Rho and Cp start at 0.
				KX[a] = -1e300;
				KY[a] = -1e300;
				KZ[a] = -1e300;
				Rho[a] = 0;
				Cp[a] = 0;
			}
		}
		
		/// <summary>
		/// Sets material properties.
		/// </summary>
		/// <param name="matIndex">The index of the material 1 ... CntMaterial.</param>
		/// <param name="p">Value for potential P or Thermal Conductivity KX</param>
		/// <param name="S">Value for Sigma or Thermal Conductivity KY</param>
		public void SetMaterial(int matIndex,double p, double S) 
		{
			// Indices outside 1..cnt_mats are ignored, and KZ keeps its previous value.
			if(matIndex > cnt_mats || matIndex < 1)
				return;
            KX[matIndex - 1] = p;
			KY[matIndex - 1] = S;
		}

		/// <summary>
		/// Sets material properties.
		/// </summary>
		/// <param name="matIndex">The index of the material 1 ... CntMaterial.</param>
		/// <param name="par1">Value for potential P or Thermal Conductivity KX</param>
		/// <param name="par2">Value for Sigma or Thermal Conductivity KY</param>
		/// <param name="par3">Value for Sigma or Thermal Conductivity KZ</param>
		public void SetMaterial(int matIndex, double par1, double par2, double par3) 
		{
			if(matIndex > cnt_mats || matIndex < 1)
				return;
            KX[matIndex - 1] = par1;
			KY[matIndex - 1] = par2;
			KZ[matIndex - 1] = par3;
		}

		/// <summary>
		/// Gets X-Potential parameter.
		/// </summary>
		/// <param name="matArea">Material number.</param>
		/// <returns></returns>
		public double lamXX(int matArea)
		{
            // No range check: an index outside 1..CntMaterials throws IndexOutOfRangeException.
            return KX[matArea-1];
		}
	
		/// <summary>
		/// Gets Y-Potential parameter.
		/// </summary>
		/// <param name="matID">Material number.</param>
		/// <returns></returns>
		public double lamYY(int matID)
		{
            return KY[matID - 1];
		}

		/// <summary>
		/// Get Z-Potential parameter.
		/// </summary>
		/// <param name="matIndex">Material number.</param>
		/// <returns></returns>
		public double KZZ(int matIndex) 
		{
			return KZ[matIndex - 1];
		}


		/// <summary>
		/// Gets Rho parameter.
		/// </summary>
		/// <param name="matIndex">Material number.</param>
		/// <returns></returns>
		public double getRho(int matIndex) 
		{
			return Rho[matIndex-1];
		}

		/// <summary>
		/// Gets Cp parameter.
		/// </summary>
		/// <param name="number"></param>
		/// <returns></returns>
		public double getCp(int number) 
		{
			return Cp[number-1];
		}

		/// <summary>
		/// Number of materials.
		/// </summary>
		public int CntMaterials
		{
			get { return cnt_mats; }
		}


	}

}
