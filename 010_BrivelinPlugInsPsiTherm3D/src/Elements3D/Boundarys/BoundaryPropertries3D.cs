/*
 * Holds the boundary properties of a 3D element as three Boundary4108Entry records plus a room
 * number, a table index and two names. The serialization constructor reads three layouts chosen by
 * DataVersion, and GetObjectData always writes the newest one, version 3. Clone and CopyValuesTo
 * copy state through CopyFields, which writes values into the target's existing entries. The first
 * entry is the main one: BoundType, BoundColor and Data all read from it. GetData exposes all
 * three entries by reference.
 */
using System;
using System.Drawing;

using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyAEC.Elements;
using Brivelin.CyMath;
using DortaRo.Elements.SlabElements;
using Brivelin.CyNcStruct;



namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys
{
	/// <summary>
	/// Properties of a 3D boundary holding three boundary entries.
	/// </summary>
	[Serializable()]
	public class BoundaryPropertries3D : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region Variables...
		/// <summary>
		/// Separate from the per-entry tableIndex held in each Boundary4108Entry.
		/// </summary>
		private int tableIndex;

		private int roomNumber;

		/// <summary>
		/// The three entries are created eagerly and never replaced, so references handed out by
		/// Data or GetData stay valid for the object's lifetime.
		/// </summary>
		private Boundary4108Entry data = new Boundary4108Entry();
		private Boundary4108Entry data2 = new Boundary4108Entry();
		private Boundary4108Entry data3 = new Boundary4108Entry();


        private string name1 = "";
        private string name2 = "";
		#endregion

		#region Constructor...
		public BoundaryPropertries3D(Type baseObjectType, int subType, BoundaryType boundType) 
		: base(baseObjectType, subType)
		{
			// All three entries start with the same boundary type; only later edits or
			// deserialization make them differ.
			data.type = data2.type = data3.type = boundType;
		}

		public BoundaryPropertries3D(BoundaryPropertries3D source) : base(source)
		{
			CopyValuesFrom(source);
		}

		protected BoundaryPropertries3D(SerializationInfo info, StreamingContext context) 
			: base(info, context)
		{


            // Version 0 and 1 data held only one unprefixed entry, so only the first entry is
            // filled; the second and third keep their defaults. Room number, table index and names
            // also stay at their initial values.
            if (DataVersion < 2)
            {
                // A missing key throws, and the empty catch then skips every later key in this
                // block, leaving those fields at their defaults.
                try
                {
                    data.type = (BoundaryType)info.GetValue("Boundary", typeof(BoundaryType));
                    data.name = (string)info.GetValue("Name_Boundry", typeof(string));
                    data.name2 = (string)info.GetValue("Layer_Name", typeof(string));
                    data.psiTemp = (double)info.GetValue("Temperatur", typeof(double));
                    data.psiRs = (double)info.GetValue("Rs_Wert", typeof(double));
                    data.fTemp = (double)info.GetValue("f_Temp", typeof(double));
                    data.fRs = (double)info.GetValue("f_Rs", typeof(double));
                    data.color = (Color)info.GetValue("Color", typeof(Color));
                }
                catch { }
                return;
            }


			// Reading is sequential inside one try, so the first missing key stops the rest. For
			// example, if "B-S-Color" is absent, data2's index, all of data3, roomNumber,
			// tableIndex and both names keep their defaults.
			try
			{
                data.type = (BoundaryType)info.GetValue("B-P-Boundary", typeof(BoundaryType));
                data.name = (string)info.GetValue("B-P-Name_Boundry", typeof(string));
                data.name2 = (string)info.GetValue("B-P-Layer_Name", typeof(string));
                data.psiTemp = (double)info.GetValue("B-P-Temperatur", typeof(double));
                data.psiRs = (double)info.GetValue("B-P-Rs_Wert", typeof(double));
                data.fTemp = (double)info.GetValue("B-P-f_Temp", typeof(double));
                data.fRs = (double)info.GetValue("B-P-f_Rs", typeof(double));
                data.color = (Color)info.GetValue("B-P-Color", typeof(Color));

                data.tableIndex = (int)info.GetValue("B-P-Index", typeof(int));


                data2.type = (BoundaryType)info.GetValue("B-S-Boundary", typeof(BoundaryType));
                data2.name = (string)info.GetValue("B-S-Name_Boundry", typeof(string));
                data2.name2 = (string)info.GetValue("B-S-Layer_Name", typeof(string));
                data2.psiTemp = (double)info.GetValue("B-S-Temperatur", typeof(double));
                data2.psiRs = (double)info.GetValue("B-S-Rs_Wert", typeof(double));
                data2.fTemp = (double)info.GetValue("B-S-f_Temp", typeof(double));
                data2.fRs = (double)info.GetValue("B-S-f_Rs", typeof(double));
                data2.color = (Color)info.GetValue("B-S-Color", typeof(Color));

                data2.tableIndex = (int)info.GetValue("B-S-Index", typeof(int));


                data3.type = (BoundaryType)info.GetValue("B-B-Boundary", typeof(BoundaryType));
                data3.name = (string)info.GetValue("B-B-Name_Boundry", typeof(string));
                data3.name2 = (string)info.GetValue("B-B-Layer_Name", typeof(string));
                data3.psiTemp = (double)info.GetValue("B-B-Temperatur", typeof(double));
                data3.psiRs = (double)info.GetValue("B-B-Rs_Wert", typeof(double));
                data3.fTemp = (double)info.GetValue("B-B-f_Temp", typeof(double));
                data3.fRs = (double)info.GetValue("B-B-f_Rs", typeof(double));
                data3.color = (Color)info.GetValue("B-B-Color", typeof(Color));

                data3.tableIndex = (int)info.GetValue("B-B-Index", typeof(int));

                
                roomNumber = (int)info.GetValue("B-RoomNumber", typeof(int));

                tableIndex = (int)info.GetValue("B-TableIndex", typeof(int));

                name1 = (string)info.GetValue("Room-1-Name", typeof(string));
                // Name2 is stored under the unprefixed key "Layer_Name", the same key the
                // version-1 branch reads into the first entry's name2.
                name2 = (string)info.GetValue("Layer_Name", typeof(string));
                
                
			}
			catch
			{
			}

            try
            {
                // Test IDs exist only from version 3 on; version-2 data leaves each entry's id at
                // its default. This block has its own try, so a failure above does not stop it
                // from running.
                if (DataVersion > 2)
                {
                    data.id = (int)info.GetValue("B-P-TestID", typeof(int));
                    data2.id = (int)info.GetValue("B-S-TestID", typeof(int));
                    data3.id = (int)info.GetValue("B-B-TestID", typeof(int));
                }
            }
            catch {}
		}

		#endregion


       public string Name1
       {
           get { return name1; }
           set { name1 = value; }
       }

       public string Name2
       {
           get { return name2; }
           set { name2 = value; }
       }


		#region ISerializable Members
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Writes are always tagged as version 3, so reading this data back takes the full path
			// that includes the TestID keys.
			DataVersion = 3;

			base.GetObjectData(info, context);




            // Key names must match the deserialization constructor exactly; the "B-P-", "B-S-" and
            // "B-B-" prefixes map to data, data2 and data3.
            info.AddValue("B-P-Boundary", data.type);
            info.AddValue("B-P-Name_Boundry", data.name);
            info.AddValue("B-P-Layer_Name", data.name2);
            info.AddValue("B-P-Temperatur", data.psiTemp);
            info.AddValue("B-P-Rs_Wert", data.psiRs);
            info.AddValue("B-P-f_Temp", data.fTemp);
            info.AddValue("B-P-f_Rs", data.fRs);
            info.AddValue("B-P-Color", data.color);

            info.AddValue("B-P-Index", data.tableIndex);

            info.AddValue("B-P-TestID", data.id);


            info.AddValue("B-S-Boundary", data2.type);
            info.AddValue("B-S-Name_Boundry", data2.name);
            info.AddValue("B-S-Layer_Name", data2.name2);
            info.AddValue("B-S-Temperatur", data2.psiTemp);
            info.AddValue("B-S-Rs_Wert", data2.psiRs);
            info.AddValue("B-S-f_Temp", data2.fTemp);
            info.AddValue("B-S-f_Rs", data2.fRs);
            info.AddValue("B-S-Color", data2.color);

            info.AddValue("B-S-Index", data2.tableIndex);

            info.AddValue("B-S-TestID", data2.id);



            info.AddValue("B-B-Boundary", data3.type);
            info.AddValue("B-B-Name_Boundry", data3.name);
            info.AddValue("B-B-Layer_Name", data3.name2);
            info.AddValue("B-B-Temperatur", data3.psiTemp);
            info.AddValue("B-B-Rs_Wert", data3.psiRs);
            info.AddValue("B-B-f_Temp", data3.fTemp);
            info.AddValue("B-B-f_Rs", data3.fRs);
            info.AddValue("B-B-Color", data3.color);

            info.AddValue("B-B-Index", data3.tableIndex);

            info.AddValue("B-B-TestID", data3.id);



            info.AddValue("B-TableIndex", tableIndex);

            info.AddValue("B-RoomNumber", roomNumber);



            info.AddValue("Room-1-Name", name1);
            info.AddValue("Layer_Name", name2);
		}

		#endregion

		#region ICloneable...
		
		public override object Clone()
		{
			// The copy constructor runs the base copy first and then copies this class's fields,
			// so the clone gets its own entry objects.
			return new BoundaryPropertries3D(this);
		}

		#endregion



		
		/// <summary>
		/// Copies each entry's values into the target's existing entries, so the two objects never
		/// share a Boundary4108Entry.
		/// </summary>
		internal static void CopyFields(BoundaryPropertries3D target, BoundaryPropertries3D source)
		{
			target.data.CopyValuesFrom(source.data);
			target.data2.CopyValuesFrom(source.data2);
			target.data3.CopyValuesFrom(source.data3);

            target.roomNumber = source.roomNumber;

            target.tableIndex = source.tableIndex;

            target.name1 = source.name1;
            target.name2 = source.name2;
		}



		#region ICyDialogData Members

		public override void CopyValuesTo(CyDialogData destination)
		{
			// Checks run in order: a null destination throws, copying onto itself does nothing,
			// and a destination of another type throws before anything is written.
			if (destination == null)
			{
				throw new CyUtil.BaseArgumentNullException("destination");
			}

			if (destination == this)
				return;


			BoundaryPropertries3D tgt = destination as BoundaryPropertries3D;

			if (tgt == null)
			{
				throw new CyUtil.BaseArgumentException(ResourceHelper.GetString("CyCore.RefBaseObject.UI.IncorrectType"), "destination");
			}

			// Set the data of our base object.
			base.CopyValuesTo(destination);

			// Runs after the base copy, so the base state and this class's fields end up
			// consistent in the destination.
			CopyFields(tgt, this);
		}

		public override void OnReconstructReferences()
		{
			try
			{
				// A failure in the base is logged with its stack trace and not rethrown, so
				// reference reconstruction carries on for the caller.
				base.OnReconstructReferences();
			}
			catch(Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		#endregion

		#region CyDialogPageProvider members

		/// <summary>
		/// Adds no pages itself. It raises the adding and added events with the same argument
		/// object, so subscribers contribute the pages, and it always reports true.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
            AddDialogPagesEventArgs addargs = new AddDialogPagesEventArgs(args);
			FireAddingDialogPages(addargs);

			FireAddedDialogPages(addargs);

			return true;
		}

		#endregion


		#region ICyDialogDefaultsProvider Members

		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				// Returns true only when a configuration category is present. A null category, or
				// an exception while reading it, leads to false. No values are read into the
				// entries.
				if (eventArgs.ConfigCategory != null) // E.g. the DefaultsStorageProvider may provide no configuration category...
				{
					return true;
				}
			}
			catch(Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}

			return false;
		}
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				CyConfigCategory configCategory = eventArgs.ConfigCategory;

				return false;
			}
			catch(Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
			return false;
		}

		#endregion





		/// <summary>
		/// Returns the boundary type of the first entry.
		/// </summary>
        public BoundaryType BoundType
		{
			get
			{
				// Only the first entry's type is reported, even when data2 or data3 carry a
				// different type.
				return data.type;
			}
             
		}

        public Color BoundColor
        {
            get
            {
                return data.color;
            }
        }


        public int RoomNumber
        {
            get
            {
                return roomNumber;
            }
            set
            {
                roomNumber = value;
            }
        }

        /// <summary>
        /// Returns the live first entry, so changes through it alter this object directly.
        /// </summary>
        public Boundary4108Entry Data
        {
            get
            {
                return data;
            }
        }

        public int TableIndex
        {
            get
            {
                return tableIndex;
            }
            set
            {
                tableIndex = value;
            }
        }

        public Boundary4108Entry[] GetData()
        {
            // The array is new on each call, but its elements are the stored entries themselves,
            // so edits through them change this object.
            return new Boundary4108Entry[] {data,data2,data3};
        }

        /// <summary>
        /// Valid indices are 0 to 2 for data, data2 and data3. Any other index, including a
        /// negative one, returns null, so callers must check the result.
        /// </summary>
        public Boundary4108Entry GetData(int index)
        {
            switch (index)
            {
                case 0:
                    return data;
                case 1:
                    return data2;
                case 2:
                    return data3;
                default:
                    break;
            }
            return null;
        }

        


	}
}
