/*
 * Holds a place: city, country, time zone, longitude and latitude. It is dialog data that can copy
 * itself into another instance of the same type and serialize its fields. AddDialogPages builds a
 * WorldPositionDialog bound to this instance and hangs it in the options page tree. The dialog
 * then writes the chosen city into it, with latitude and longitude in radians.
 */
using System;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
    ///////////////////////////////////////////////////////////////////////////////
    [Serializable()]
    public class WorldPositionData : CyDialogData, ICyDialogPageProvider
    {
        private string city;
        private string country;
        private double timeZone;
        private double longitude;
        private double latitude;

        /// <summary>
        /// The strings start empty and the numbers at zero.
        /// </summary>
        public WorldPositionData()
        {
            city = String.Empty;
            country = String.Empty;
        }

        public WorldPositionData(WorldPositionData source) : base(source)
        {
            if(source == null)
            {
                throw new BaseArgumentNullException(A.UA.L(9099));
            }

            // The base constructor has already copied the base data; this copies the five location
            // fields.
            source.CopyFieldsTo(this);
        }

        /// <summary>
        /// Reads with the same keys that GetObjectData writes; the names and numbers must stay in
        /// step between the two.
        /// </summary>
        public WorldPositionData(SerializationInfo info, StreamingContext context)
        {
            city = info.GetString(A.UA.L(14112));
            country = info.GetString(A.UA.L(14121));
            timeZone = info.GetDouble(A.UA.L(14136));
            longitude = info.GetDouble(A.UA.L(14153));
            latitude = info.GetDouble(A.UA.L(14172));
        }

        public string City
        {
            get { return city; }
            set { city = value; }
        }

        public string Country
        {
            get { return country; }
            set { country = value; }
        }

        public double TimeZone
        {
            get { return timeZone; }
            set { timeZone = value; }
        }

        public double Longitude
        {
            get { return longitude; }
            set { longitude = value; }
        }

        public double Latitude
        {
            get { return latitude; }
            set { latitude = value; }
        }

        /// <summary>
        /// Throws on null, does nothing when copying to itself, and silently ignores targets that
        /// are not WorldPositionData.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException(A.UA.L(7558));
            }

            if (destination == (CyDialogData)this)
            {
                return;
            }

            WorldPositionData target = destination as WorldPositionData;
            
            if (target == null)
            {
                return;
            }

            CopyFieldsTo(target);
        }

        /// <summary>
        /// Private so that both the copy constructor and CopyValuesTo share one list of fields; a
        /// new field must be added here as well.
        /// </summary>
        private void CopyFieldsTo(WorldPositionData target)
        {
            target.city = city;
            target.country = country;
            target.timeZone = timeZone;
            target.longitude = longitude;
            target.latitude = latitude;
        }

        /// <summary>
        /// Returns false without adding a page when args is null. Otherwise the page goes under
        /// ParentPageNode if one is given, or at the top level of PageContainer.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {

            if (args == null)
            {
                return false;
            }

            WorldPositionDialog page = new WorldPositionDialog();
            // The page edits this instance directly, so choices in the dialog are written into
            // this object.
            page.SetDataReference(this);
            page.ListImage = ResourceHelper.LoadBitmap(A.UA.L(14071));

            if (args.ParentPageNode != null)
            {
                args.ParentPageNode.PageNodes.Add(page);
            }
            else
            {
                args.PageContainer.PageNodes.Add(page);
            }
            return true;
        }

        #region Serialization

        public override void GetObjectData(
                               SerializationInfo info, 
                               StreamingContext context)
        {
            // The base data is written first, then this type's fields.
            base.GetObjectData(info, context);

            info.AddValue(A.UA.L(14112), city);
            info.AddValue(A.UA.L(14121), country);
            info.AddValue(A.UA.L(14136), timeZone);
            info.AddValue(A.UA.L(14153), longitude);
            info.AddValue(A.UA.L(14172), latitude);
        }

        public override void OnDeserialization(object sender)
        {
            base.OnDeserialization(sender);
        }

        public override object Clone()
        {
            return new WorldPositionData(this);
        }
        #endregion

    }
}
