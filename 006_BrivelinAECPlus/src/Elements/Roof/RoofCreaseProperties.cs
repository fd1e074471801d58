/*
 * Dialog properties of a roof crease that hold a BatiRoof.Crease object. The main constructor
 * keeps the passed object, copies get their own clone through the static Clone helper, and
 * serialization stores the object under the key "data".
 */
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.AECPlus;

using System;
using System.Runtime.Serialization;

using Brivelin.AECPlus.BatiRoof;



namespace Brivelin.AECPlus.Elements.Roof
{
	/// <summary>
	/// RoofCreaseProperties contains all the settings for a RoofCrease.
	/// </summary>
	///

	[Serializable]
	public class RoofCreaseProperties : AECRoofPartialProperties
	{
		/// <summary>
		/// Replaces D's crease data with a Crease.Clone of S's data, so copies do not share it;
		/// when D.Equals(S), nothing is copied.
		/// </summary>
		static void Clone(RoofCreaseProperties D, RoofCreaseProperties S)
		{
			if (D.Equals(S))
			{
				return;
			}
			D.data = S.data.Clone() as Brivelin.AECPlus.BatiRoof.Crease;




		}
		#region Konstruktoren


		public RoofCreaseProperties(
			Type baseObjectType,
			Brivelin.AECPlus.BatiRoof.Crease data,
			int subType)
			: base(baseObjectType, subType, false)
		{


			// The passed crease is stored as given, so the caller and these properties share the
			// same object.
			this.data = data;
		}

		public RoofCreaseProperties(RoofCreaseProperties source)
			: base(source)
		{

			Clone(this, source);
		}
		#endregion





		#region Serialization relevant stuff
		protected RoofCreaseProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Reads the same "data" key that GetObjectData writes; both must stay in step.
			this.data = (Brivelin.AECPlus.BatiRoof.Crease)info.GetValue("data", typeof(Brivelin.AECPlus.BatiRoof.Crease));

		}

		public override object Clone()
		{
			return new RoofCreaseProperties(this);
		}



		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

			info.AddValue("data", data);
		}
		#endregion // Serialization relevant stuff



		private Brivelin.AECPlus.BatiRoof.Crease data;

		public Brivelin.AECPlus.BatiRoof.Crease Data
		{
			get
			{
				return this.data;
			}

		}


	}

}
