using System;
using System.Drawing;
using System.Linq;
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
	/// <summary>
	/// This class acts as a layer for managing data
	/// of defined zones through the cyAEC interface.
	/// The class itself is internally held as a list within
	/// the AECElement ZoneDefinationElement which is
	/// automatically created in every cad document.
	/// The design was adopted cause of the fact that
	/// undo/redo must be handled on a per instance
	/// basis by the dialog framework.
	/// </summary>
    [Serializable]
    public class ZoneDataSet : EnevBaseObject, ICopyable<ZoneDataSet>, ICloneable, System.Runtime.Serialization.ISerializable
    {
		/// <summary>
		/// Initialized to empty so a new zone never has a null name; a null set through Name or
		/// restored from a stream is kept.
		/// </summary>
		private string					name = string.Empty;
        private bool					isUnheated = false;
        private bool					isCellar = false;
		private Guid					zoneID = Guid.Empty;
		private Color					zoneColor = Color.Empty;

		/// <summary>
		/// Initializes a new instance of the ZoneDataSet class
		/// </summary>
		public ZoneDataSet()
		{
		}

		/// <summary>
		/// Initializes a new instance of the ZoneDataSet class
		/// </summary>
		/// <param name="source">Source ZoneDataSet whose values are copied</param>
		public ZoneDataSet(ZoneDataSet source)
		{
			CopyValuesFrom(source);
		}

		/// <summary>
		/// Initializes a new instance of the ZoneDataSet and specify serialized informations
		/// </summary>
		/// <param name="info">serialization information</param>
		/// <param name="context">serialization context</param>
		protected ZoneDataSet(System.Runtime.Serialization.SerializationInfo info,
			System.Runtime.Serialization.StreamingContext context)
		{
			// The keys must match those written in GetObjectData; a missing key throws, as nothing
			// here catches it.
			zoneID		=(Guid)info.GetValue("ZoneID", typeof(Guid));
			isUnheated	=(bool)info.GetValue("Unheated", typeof(bool));
			isCellar	=(bool)info.GetValue("Cellar", typeof(bool));
			zoneColor	=(Color)info.GetValue("ZoneColor", typeof(Color));
			name		=(string)info.GetValue("strName", typeof(string));
		}

        /// <summary>
        /// Creates a deep copy of this ZoneDataSet
        /// </summary>
        /// <returns>A copy of this ZoneDataSet</returns>
        public override object Clone()
        {
            // Clone makes a new zone with a fresh ID, while CloneUndo keeps the ID so undo can
            // restore the same zone.
            return new ZoneDataSet(this) { zoneID = Guid.NewGuid() };
        }

        /// <summary>
        /// Copy values from source to destination with construct new destination
        /// </summary>
        /// <returns>New copied instance of this ZoneDataSet</returns>
        public object CloneUndo()
        {
			// Keeps zoneID, so the copy is the same zone for undo and for the norm list copy.
			return new ZoneDataSet(this);
        }

        /// <summary>
        /// Copy values of this ZoneDataSet to given destination ZoneDataSet [Interface: ICopyable&lt;ZoneDataSet&gt;]
        /// </summary>
        /// <param name="des">Destination ZoneDataSet</param>
        public void CopyValuesTo(ZoneDataSet des)
        {
            try
            {
                // Reads through the property, which returns the same field, so the value is
                // unchanged.
                des.zoneID         = ZoneID;
                des.isUnheated     = isUnheated;
                des.isCellar       = isCellar;
                des.zoneColor      = zoneColor;
				des.name			= name;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }
        }

        /// <summary>
        /// Copy values from given source ZoneDataSet to this instance [Interface: ICopyable&lt;ZoneDataSet&gt;]
        /// </summary>
        /// <param name="source">Source ZoneDataSet</param>
        public void CopyValuesFrom(ZoneDataSet source)
        {
            source.CopyValuesTo(this);
        }

		/// <summary>
		/// serialization method used to serialize the cad zone information
		/// </summary>
		/// <param name="info">serialization information</param>
		/// <param name="context">streaming context</param>
		public void GetObjectData(System.Runtime.Serialization.SerializationInfo info,
 			System.Runtime.Serialization.StreamingContext context)
		{
			info.AddValue("ZoneID",			zoneID);
			info.AddValue("Unheated",		isUnheated);
			info.AddValue("Cellar",			isCellar);
			info.AddValue("ZoneColor",		zoneColor);
			info.AddValue("strName",		name);
		}

		/// <summary>
		/// Id of the zone stored
		/// </summary>
        public Guid							ZoneID
		{
			// The ID defaults to Guid.Empty until it is set, restored or made by Clone.
			get{return zoneID;}
			set{zoneID=value;}
		}

		/// <summary>
		/// defines whether the zone is treated as an unheated or a heated zone
		/// if true the zone is excluded from the energy calculation, false
		/// and the zone will be used in the energy calculation
		/// </summary>
		public bool							IsUnheated
		{
			get{return isUnheated;}
			set{isUnheated=value;}
		}

		/// <summary>
		/// Defines whether the zone is treated as cellar level
		/// if true the zone is treated as cellar level,false
		/// and the zone is treated as normal zone
		/// </summary>
		public bool							IsCellar
		{
			get{return isCellar;}
			set{isCellar=value;}
		}

		///	<summary>
		///	Color the zone will be marked
		///	</summary>
		public Color						ZoneColor
		{
			get{return zoneColor;}
			set{zoneColor=value;}
		}

		/// <summary>
		/// Name of the zone
		/// </summary>
		public string						Name
		{
			get{return name;}
			set{name=value;}
		}
    }
}
