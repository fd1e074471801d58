/*
 * Holds the sun, moon and ambient lighting settings of a 3D view and turns them into lights on a
 * ViewMap3D. The settings are a geographic position in radians, a time with an hour offset, and
 * colour, intensity and on/off flags for each light. The same sixteen fields are copied between
 * instances, written to and read from serialization, stored as configuration defaults, and edited
 * through a property page that holds a reference to this object. ApplyToViewMap computes the sun
 * vector itself and asks Util for the moon vector, then assigns both to fixed light slots.
 */
using System;
using System.Drawing;
using System.Text;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Graphics3D;
using Brivelin.PrilaZo.Configuration;


namespace Brivelin.CyCore.Graphics3D
{
	/// <summary>
	/// Serializable through the SerializationInfo constructor and the GetObjectData override. Each
	/// field is written and read under the same key, so renaming a key stops stored data from being
	/// read back.
	/// </summary>
	[Serializable]
	public class SunAndMoonData : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		private string city;
		private string country;
		/// <summary>
		/// Hours added to Time before any direction is computed; with the constructor's -1, a Time
		/// of 12:00 is evaluated as 11:00.
		/// </summary>
		private double timeZone;
		/// <summary>
		/// Longitude and latitude are held in radians: the constructor converts from degrees, and
		/// CalculateSunDirection converts longitude back to degrees for its hour term.
		/// </summary>
		private double longitude;
		private double latitude;
        private DateTime time;
		private bool useSunAndMoon;
		private Color ambientColor;
		private double ambientIntensity;
		private Color sunColor;
		private double sunIntensity;
        private Color moonColor;
        private double moonIntensity;
		private bool sunAutoOff;
		private bool moonAutoOff;
		private bool moonCastsShadow;

		
		
		
		/// <summary>
		/// Constructor defaults differ from the ReadDefaults fallbacks: here UseSunAndMoon is false
		/// and ambient intensity is 0.2, whereas ReadDefaults uses true, 0.15, empty names and zero
		/// coordinates.
		/// </summary>
		public SunAndMoonData() : base(typeof(BView3D), 0)
		{
			city = "Hanover";
			country = "Germany";
			timeZone = -1;
			latitude = Util.DegreesToRadians(52.099998);
			longitude = Util.DegreesToRadians(9.35);
			time = System.DateTime.Now;
            useSunAndMoon = false;
            ambientColor = Color.LightGoldenrodYellow;
            ambientIntensity = 0.2;
            sunColor = Color.White;
            sunIntensity = 1.0;
            moonColor = Color.WhiteSmoke;
            moonIntensity = 0.1;
            sunAutoOff = true;
            moonAutoOff = true;
            moonCastsShadow = true;
		}
		
		/// <summary>
		/// Clone relies on this constructor; CopyValues is private, but it can still be called on
		/// another instance of the same class.
		/// </summary>
		public SunAndMoonData(SunAndMoonData source) : base(source)
		{
            if (source == null) throw new BaseArgumentNullException("source");
            source.CopyValues(this);
		}
		
		#region ISerializable
		
		/// <summary>
		/// Reads every key that GetObjectData writes; a missing key makes the SerializationInfo
		/// getters throw.
		/// </summary>
		public SunAndMoonData(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			city = info.GetString("City");
			country = info.GetString("Country");
			timeZone = info.GetDouble("TimeZone");
			longitude = info.GetDouble("Longitude");
			latitude = info.GetDouble("Latitude");
			time = (DateTime)info.GetValue("Time", typeof(DateTime));
			useSunAndMoon = info.GetBoolean("UseSunAndMoon");
			ambientColor = (Color)info.GetValue("AmbientColor", typeof(Color));
			ambientIntensity = info.GetDouble("AmbientIntensity");
			sunColor = (Color)info.GetValue("SunColor", typeof(Color));
			sunIntensity = info.GetDouble("SunIntensity");
			moonColor = (Color)info.GetValue("MoonColor", typeof(Color));
			moonIntensity = info.GetDouble("MoonIntensity");
			sunAutoOff = info.GetBoolean("SunAutoOff");
			moonAutoOff = info.GetBoolean("MoonAutoOff");
			moonCastsShadow = info.GetBoolean("MoonCastsShadow");
		}
		
		#endregion
		
		
		
		#region Properties

		public string City
		{
			get {return city;}
			set {city = value;}
		}
		
		public string Country
		{
			get {return country;}
			set {country = value;}
		}
		
		public double TimeZone
		{
			get {return timeZone;}
			set {timeZone = value;}
		}
		
		public double Longitude
		{
			get {return longitude;}
			set {longitude = value;}
		}
		
		public double Latitude
		{
			get {return latitude;}
			set {latitude = value;}
		}
		
		public DateTime Time
		{
			get {return time;}
			set {time = value;}
		}

		public bool UseSunAndMoon
		{
			get {return useSunAndMoon;}
			set {useSunAndMoon = value;}
		}

		public Color AmbientColor
		{
			get {return ambientColor;}
			set {ambientColor = value;}
		}
		
		public double AmbientIntensity
		{
			get {return ambientIntensity;}
			set {ambientIntensity = value;}
		}
		
		public Color SunColor
		{
			get {return sunColor;}
			set {sunColor = value;}
		}
		
		public double SunIntensity
		{
			get {return sunIntensity;}
			set {sunIntensity = value;}
		}
		
		public Color MoonColor
		{
			get {return moonColor;}
			set {moonColor = value;}
		}
		
		public double MoonIntensity
		{
			get {return moonIntensity;}
			set {moonIntensity = value;}
		}
		
		public bool SunAutoOff
		{
			get {return sunAutoOff;}
			set {sunAutoOff = value;}
		}
		
		public bool MoonAutoOff
		{
			get {return moonAutoOff;}
			set {moonAutoOff = value;}
		}
		
		public bool MoonCastsShadow
		{
			get {return moonCastsShadow;}
			set {moonCastsShadow = value;}
		}


		#endregion
		
		
		
		#region CopyValuesTo
		
		/// <summary>
		/// Only a null destination throws; the same object or one of another dialog data type is
		/// left unchanged without error.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null) throw new BaseArgumentNullException("destination");
			if (destination == this) return;							// same object
			
			SunAndMoonData dp = destination as SunAndMoonData;
			if (dp == null) return;										// incompatible dialog data
			this.CopyValues(dp);
		}
		
		/// <summary>
		/// Writes all sixteen fields. A new field must also be added to both serialization methods
		/// and both defaults methods, or it is lost on copy or storage.
		/// </summary>
		private void CopyValues(SunAndMoonData destination)
		{
			destination.city = city;
			destination.country = country;
			destination.timeZone = timeZone;
			destination.longitude = longitude;
			destination.latitude = latitude;
			destination.time = time;
			destination.useSunAndMoon = useSunAndMoon;
			destination.ambientColor = ambientColor;
			destination.ambientIntensity = ambientIntensity;
			destination.sunColor = sunColor;
			destination.sunIntensity = sunIntensity;
			destination.moonColor = moonColor;
			destination.moonIntensity = moonIntensity;
			destination.sunAutoOff = sunAutoOff;
			destination.moonAutoOff = moonAutoOff;
			destination.moonCastsShadow = moonCastsShadow;
		}

		#endregion
		
		
		
		#region ICyDialogPageProvider 
		
		/// <summary>
		/// The page receives this instance by reference, so edits on it change this object. It goes
		/// under ParentPageNode when one is given, otherwise at the top of PageContainer. Returns
		/// false only for null args.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			if (args == null) return false;
			
			SunAndMoonPropertyPage dp = new SunAndMoonPropertyPage();
			dp.SetDataReference(this);
			dp.ListImage = ResourceHelper.LoadBitmap("CySunPropertyPage.bmp");
			dp.TreeImage = null;
			
			if (args.ParentPageNode == null)
				args.PageContainer.PageNodes.Add(dp);							// add directly to page container
			else
				args.ParentPageNode.PageNodes.Add(dp);							// add as sub-node of parent page
			
			return true;
		}
		
		#endregion
	
		
		
		#region ICyDialogDefaultsProvider
		
		/// <summary>
		/// Overwrites every field, passing a literal fallback to each GetValue call; returns false
		/// without touching any field when there is no category.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory cc = eventArgs.ConfigCategory;
			if (cc == null) return false;
			
			city = cc.GetValue("City", string.Empty);
			country = cc.GetValue("Country", string.Empty);
			timeZone = cc.GetValue("TimeZone", 0.0);
			longitude = cc.GetValue("Longitude", 0.0);
			latitude = cc.GetValue("Latitude", 0.0);
			time = cc.GetValue("Time", DateTime.Now);
			useSunAndMoon = cc.GetValue("UseSunAndMoon", true);
			ambientColor = cc.GetValue("AmbientColor", Color.LightGoldenrodYellow);
			ambientIntensity = cc.GetValue("AmbientIntensity", 0.15);
			sunColor = cc.GetValue("SunColor", Color.White);
			sunIntensity = cc.GetValue("SunIntensity", 1.0);
			moonColor = cc.GetValue("MoonColor", Color.WhiteSmoke);
			moonIntensity = cc.GetValue("MoonIntensity", 0.1);
			sunAutoOff = cc.GetValue("SunAutoOff", true);
			moonAutoOff = cc.GetValue("MoonAutoOff", true);
			moonCastsShadow = cc.GetValue("MoonCastsShadow", true);
			return true;
		}
		
		/// <summary>
		/// Stores every field under the keys ReadDefaults reads, then returns whatever
		/// PersistChanges reports.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory cc = eventArgs.ConfigCategory;
			if (cc == null) return false;
			
			cc.SetValue("City", city);
			cc.SetValue("Country", country);
			cc.SetValue("TimeZone", timeZone);
			cc.SetValue("Longitude", longitude);
			cc.SetValue("Latitude", latitude);
			cc.SetValue("Time", time);
			cc.SetValue("UseSunAndMoon", useSunAndMoon);
			cc.SetValue("AmbientColor", ambientColor);
			cc.SetValue("AmbientIntensity", ambientIntensity);
			cc.SetValue("SunColor", sunColor);
			cc.SetValue("SunIntensity", sunIntensity);
			cc.SetValue("MoonColor", moonColor);
			cc.SetValue("MoonIntensity", moonIntensity);
			cc.SetValue("SunAutoOff", sunAutoOff);
			cc.SetValue("MoonAutoOff", moonAutoOff);
			cc.SetValue("MoonCastsShadow", moonCastsShadow);
			
			return cc.Configuration.PersistChanges();
		}
		
		#endregion

		
		
		#region GetObjectData
		
		/// <summary>
		/// The base data is added first, matching the base(info, context) call in the deserializing
		/// constructor.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{ 
			base.GetObjectData(info, context);

			info.AddValue("City", city);
			info.AddValue("Country", country);
			info.AddValue("TimeZone", timeZone);
			info.AddValue("Longitude", longitude);
			info.AddValue("Latitude", latitude);
			info.AddValue("Time", time);
			info.AddValue("UseSunAndMoon", useSunAndMoon);
			info.AddValue("AmbientColor", ambientColor);
			info.AddValue("AmbientIntensity", ambientIntensity);
			info.AddValue("SunColor", sunColor);
			info.AddValue("SunIntensity", sunIntensity);
			info.AddValue("MoonColor", moonColor);
			info.AddValue("MoonIntensity", moonIntensity);
			info.AddValue("SunAutoOff", sunAutoOff);
			info.AddValue("MoonAutoOff", moonAutoOff);
			info.AddValue("MoonCastsShadow", moonCastsShadow);
		}
		
		#endregion
		
		
		#region Cloneable

		public override object Clone()
		{ 
			return new SunAndMoonData(this);
		}

		#endregion

		
		#region Implementation

		/// <summary>
		/// Uses four light slots: the ambient source, LightSource0 as the shadow-casting sun,
		/// LightSource1 as a second sun without shadows, LightSource2 as the moon, and LightSource3
		/// switched off. When UseSunAndMoon is false, it only calls ResetLights.
		/// </summary>
		public void ApplyToViewMap(ViewMap3D viewMap)
		{
			if (!useSunAndMoon) 
			{
				viewMap.ResetLights();
				return;
			}
			
			// calculate sun direction

			DateTime localTime = time.AddHours(timeZone);
			
			// ambient light
			
			ILightNode ambientLight = viewMap.AmbientLightSource;
			// Ambient colour and intensity are set regardless of time or position.
			ambientLight.LightColor.CopyValuesFrom(ambientColor);
			ambientLight.AmbientIntensity = ambientIntensity;
			
			// directional light #0
			
			Vector3 sunDirection = CalculateSunDirection(localTime, longitude, latitude);

			// get north arrow for possible correction of direction
			BNorthArrow northArrow = BNorthArrow.FindNorthArrow(viewMap.View.Document);
			// Only a found arrow with non-null Props and non-zero Rotation changes the result; the
			// sun vector is then turned about Z by minus that rotation.
			if (northArrow != null) 
				if (northArrow.Props != null) 
					if (northArrow.Props.Rotation != 0.0) 
						sunDirection.RotateZ(- northArrow.Props.Rotation);
			
			ILightNode sun1Light = viewMap.LightSource0;
			sun1Light.LightColor.CopyValuesFrom(sunColor);
			sun1Light.Intensity = sunIntensity;
			sun1Light.Enabled = true;
			sun1Light.CastsShadows = true;
			// The light direction is the inverse of the computed sun vector, so its z equals
			// -sin(AK).
			sun1Light.Direction = sunDirection.Inverted();

			if (sunAutoOff)				// don't cast a shadow if sun is below horizon
			{
				// A positive z here means sin(AK) is negative, i.e. the computed elevation lies
				// below the horizon.
				if (sun1Light.Direction.z > 0.0)
					sun1Light.Enabled = false;
			}
			
			// directional light #1
			
			ILightNode sun2Light = viewMap.LightSource1;
			sun2Light.LightColor.CopyValuesFrom(sunColor);
			// Half the sun intensity along the same direction (1.0 gives 0.5), without shadows.
			sun2Light.Intensity = sunIntensity / 2;
			sun2Light.Enabled = true;
			sun2Light.CastsShadows = false;
			sun2Light.Direction = sunDirection.Inverted();
			
			if (sunAutoOff)				// don't cast a shadow if sun is below horizon
			{
				if (sun2Light.Direction.z > 0.0)
					sun2Light.Enabled = false;
			}
			
			// directional light #2

			Vector3 moonDirection = Util.GetMoonDirection(localTime, longitude, latitude);

			// Colour, intensity and the shadow flag come straight from the fields; the direction
			// comes from Util.GetMoonDirection with the same local time and radian coordinates.
			ILightNode moonLight = viewMap.LightSource2;
			moonLight.LightColor.CopyValuesFrom(moonColor);
			moonLight.Intensity = moonIntensity;
			moonLight.Enabled = true;
			moonLight.CastsShadows = moonCastsShadow;
			moonLight.Direction = moonDirection.Inverted();

			if (moonAutoOff)
			{
				if (moonLight.Direction.z < 0.0)
					moonLight.Enabled = false;
			}
			
			// directional light #3
			viewMap.LightSource3.Enabled = false;
		}
		
		
		/// <summary>
		/// Returns a unit vector built from the elevation AK and the azimuth AZ. The time is read
		/// only by day of year, hour, minute and second, and longitude only shifts the hour term.
		/// </summary>
		static private Vector3 CalculateSunDirection(DateTime time, double longitude, double latitude)
		{
			// Day of year scaled by 365/366 and truncated: day 100 gives (int)99.73 = 99, and day
			// 366 gives 365.
			double dniowLat = (int)(time.DayOfYear * 365.0 / 366);
			// Solar hour: clock time plus an equation-of-time correction in hours, plus longitude
			// / 15 (east positive, as for the moon). Longitude is held in radians and is converted
			// to degrees for this term.
			double rownLpl = time.Hour + (time.Minute / 60.0) + (time.Second / 3600.0) 
				+ ((0.17 * (Util.Sin(4 * Math.PI * (dniowLat - 80) / 373)) - 0.129 * (Util.Sin(2 * Math.PI * (dniowLat - 8) / 355)))) + ((longitude * 180.0 / Math.PI) / 15.0);
			// kdee is 0.4093 times a sine, so it stays within ±0.4093 radians.
			double kdee = 0.4093 * (Util.Sin(2 * Math.PI * (dniowLat - 81) / 368));
			// AK is an arcsine, so it lies in [-π/2, π/2] and sets the z component. At rownLpl =
			// 12 the cosine term is -1, so AK = asin(cos(latitude - kdee)).
			double AK = Util.ASin((Util.Sin(latitude) * Util.Sin(kdee)) - (Util.Cos(latitude) * Util.Cos(kdee) * Util.Cos(Math.PI * rownLpl / 12)));

			double ystr = - Util.Cos(kdee) * Util.Sin(Math.PI * rownLpl / 12);
			double xstr = - (Util.Cos(latitude) * Util.Sin(kdee) + Util.Sin(latitude) * Util.Cos(kdee) * Util.Cos(Math.PI * rownLpl / 12));
			// Atan2 gives a value in (-π, π]; adding 2π to negatives moves AZ into [0, 2π).
			double AZ = Util.Atan2(ystr, xstr);
			if (AZ < 0.0) AZ += 2 * Math.PI;

			// AZ1 lies in (-π, π]; it feeds only the horizontal components.
			double AZ1 = Math.PI - AZ;

			Vector3 direction = new Vector3();
			// With AK = 0 and AZ = π, AZ1 is 0 and the vector is (0, 1, 0); with AZ = π/2 it is
			// (-1, 0, 0).
			direction.x = - Util.Cos(AK) * Util.Sin(AZ1);
			direction.y =   Util.Cos(AK) * Util.Cos(AZ1);
			direction.z =   Util.Sin(AK);
			// cos²AK(sin²AZ1 + cos²AZ1) + sin²AK = 1, so Normalize only removes rounding drift.
			direction.Normalize();
			return direction;
		}

		#endregion
	}
}
