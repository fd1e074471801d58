using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using Brivelin.CyAEC;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.MeltaBex;

namespace Brivelin.CyAEC.Elements.Energy.Enev
{
    [Serializable]
    public class ZoneDataNorm : EnevBaseObject, ICopyable<ZoneDataNorm>, ICloneable, System.Runtime.Serialization.ISerializable
	{

		/// <summary>
		/// Enumeration for settings a indication of the norm for the heating loss of the zone
		/// </summary>
		///	<remarks>
		///	DIN_4108: "Deutsche Wärmschutzverordnung"
		/// =>standard calculating the heating loss over the walls,bottom and ceiling of the defined zone.
		/// DIN_18599: "Energetische Bewertung von Gebäuden"
		///	=>standard like DIN_4108, but also including cooling losses from natural ventilation and infiltration
		/// </remarks>
		public enum eEnergyNorm
		{
			DIN_4108,
			DIN_18599
		}
        private eEnergyNorm								normTyp;
        private BaseList<ZoneDataSet>					zoneList = new BaseList<ZoneDataSet>();


		/// <summary>
		/// Create Instance of class without any parameter support
		/// </summary>
        public ZoneDataNorm()
            : base()
        {
        }

		/// <summary>
		/// Create instance of class with copy values of given instance
		/// </summary>
		/// <param name="source">Source ZoneDataNorm instance</param>
        public ZoneDataNorm(ZoneDataNorm source)
        {
            // Reference fields are filled by CopyValuesTo, which clears and refills the list
            // created by the field initializer.
            source.CopyValuesTo(this);
        }

		/// <summary>
		/// Create instance of class with deserialize values from given SerializationInfo and StreamingContext instances
		/// </summary>
		/// <param name="info">SerializationInfo instance containing serialize values</param>
		/// <param name="context">StreamingContext instance for serialization</param>
        protected ZoneDataNorm(System.Runtime.Serialization.SerializationInfo info,
           System.Runtime.Serialization.StreamingContext context)
            : base()
        {
            // The norm is stored boxed as the enum, so it is read with GetValue and the enum type.
            normTyp						=(eEnergyNorm)info.GetValue("NormType",typeof(eEnergyNorm));
            // The as cast yields null if the stored object has another type; ZoneList is then null
            // and copies treat it as empty.
            zoneList					=info.GetValue("ZoneList", typeof(BaseList<ZoneDataSet>)) as BaseList<ZoneDataSet>;
        }


        /// <summary>
        /// Creates a deep copy of this ZoneDataNorm
        /// </summary>
        /// <returns>A copy of this zonedatanorm</returns>
        public override object Clone()
        {
            return new ZoneDataNorm(this);
        }

        /// <summary>
        /// Copy values of this ZoneDataNorm to given destination ZoneDataNorm [Interface: ICopyable&lt;ZoneDataNorm&gt;]
        /// </summary>
        /// <param name="des">Destination ZoneDataNorm</param>
        public void CopyValuesTo(ZoneDataNorm des)
        {
            try
            {
                des.normTyp			=normTyp;
                // The destination list is cleared first so a copy never keeps zones from before;
                // if des is this instance the source list is emptied too. A missing list on
                // either side counts as an empty one.
                if (des.zoneList == null)
                    des.zoneList = new BaseList<ZoneDataSet>();
                des.zoneList.Clear();
                // Each zone is copied with CloneUndo, which keeps the zone ID, so a copied norm
                // refers to the same zones as the source.
                if (zoneList != null)
                    foreach (ZoneDataSet item in zoneList)
                        des.zoneList.Add(item.CloneUndo() as ZoneDataSet);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
                throw;
            }
        }

        /// <summary>
        /// Copy values from given source ZoneDataNorm to this instance [Interface: ICopyable&lt;ZoneDataNorm&gt;]
        /// </summary>
        /// <param name="src">Source ZoneDataNorm</param>
        public void CopyValuesFrom(ZoneDataNorm src)
        {
            src.CopyValuesTo(this);
        }

        /// <summary>
        /// serialize zone data instance
        /// </summary>
		/// <param name="info">SerializationInfo instance containing serialize values</param>
		/// <param name="context">StreamingContext instance for serialization</param>
        public void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            info.AddValue("NormType",		normTyp);
            // The list is stored as one object, so its type must be serializable along with every
            // ZoneDataSet in it.
            info.AddValue("ZoneList",		zoneList);
        }
		
		/// <summary>
		/// norm of the energy balance
		/// </summary>
		/// <remarks>
		///	DIN_4108: "Deutsche Wärmschutzverordnung"
		/// => standard calculating the heating loss over the walls,bottom and ceiling of the defined zone.
		/// DIN_18599: "Energetische Bewertung von Gebäuden"
		///	=> standard like DIN_4108, this standard doesn't calculate the heating loss without
		/// any mechanical ventilation
		/// </remarks>
        public eEnergyNorm					EnergieNorm
		{
			get{return normTyp;}
			set{normTyp=value;}
		}

		/// <summary>
		/// List of the defined zones
		/// </summary>
        public BaseList<ZoneDataSet>		ZoneList
        {
            get { return zoneList; }
            // The setter replaces the reference; the list is shared with the caller and is not
            // copied.
            set { zoneList = value; }
        }
		
		/// <summary>
		/// selected norm as string
		/// </summary>
		public string NormName
		{
			get
			{
				switch(normTyp)
				{
					case eEnergyNorm.DIN_4108:
						return ResourceHelper.GetString("strDIN_4108");
					case eEnergyNorm.DIN_18599:
						return ResourceHelper.GetString("strDIN_18599");
					default:
						// Values with no resource entry fall back to the enum name.
						return normTyp.ToString();
				}
			}
		}
	}
}
