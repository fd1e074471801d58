using System;
using System.Drawing;
using System.Runtime.Serialization;
using System.Xml.Serialization;
using Brivelin.CyMath;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyCore.Measuring
{
	/// <summary>
	/// Measuring properties.
	/// </summary>
	/// 
	[Serializable]
	public class MeasuringProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		private	LineProperties			lineProps;
		private	FillProperties			fillProps;
		private bool permanent;

		/// <summary>
		/// A shared default instance; because it is mutable, changes to it are seen by every user
		/// of it.
		/// </summary>
		public static MeasuringProperties Empty = new MeasuringProperties();

		#region Constructor / Destructor

		public MeasuringProperties()
		: base(typeof(BMeasuring), 0)
		{
			// The fill defaults to solid black so arrow heads are filled unless the settings say
			// otherwise.
			lineProps = LineProperties.Default;
			fillProps = new FillProperties(FillStyle.Solid, Color.Black);

			permanent = false;
		}

		public MeasuringProperties(MeasuringProperties source)
		: base(source)
		{
			// The base constructor receives the source first, so a null source may fail there
			// before this check runs.
			if (source == null)
			{
				throw new BaseArgumentNullException("source", "CyCore_10264");
			}

			lineProps = new LineProperties();
			fillProps = new FillProperties();

			// The fields are filled before the copy so the copy has objects to work with.
			CopyValuesFrom(source);
		}

		protected MeasuringProperties(SerializationInfo info, StreamingContext context)
		: base(info, context)
		{
			// The key names must match those written in GetObjectData, or stored documents will
			// not load.
			lineProps = (LineProperties) info.GetValue("LineProps", typeof(LineProperties));
			fillProps = (FillProperties) info.GetValue("FillProps", typeof(FillProperties));
			permanent = (bool) info.GetValue("Permanent", typeof(bool));
		}

		#endregion Constructor / Destructor

		#region Public Properties

		public LineProperties LineProps
		{
			get
			{
				return lineProps;
			}
			set
			{
				lineProps = value;
			}
		}

		public FillProperties FillProps
		{
			get
			{
				return fillProps;
			}
			set
			{
				fillProps = value;
			}
		}

		public bool Permanent
		{
			get
			{
				return permanent;
			}
			set
			{
				permanent = value;
			}
		}

		#endregion Public Properties

		#region Dialog Data

		/// <summary>
		/// Copies object data from this instance to the object passed in.
		/// </summary>
		/// <param name="destination">Data transfer destination</param>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("CyCore_166999");
			}

			// Copying onto itself is skipped since all values are already equal.
			if (destination == this)
			{
				return;
			}

			MeasuringProperties objDest = destination as MeasuringProperties;
			if (objDest == null)
			{
				throw new BaseArgumentException("Source and destination must be of same type MeasuringProperties");
			}

			// Line and fill properties are assigned by reference, so source and destination share
			// the same objects afterwards.
			objDest.LineProps = lineProps;
			objDest.FillProps = fillProps;
			objDest.Permanent = permanent;
		}

		#endregion Dialog

		#region ICyDialogPageProvider Members

		public bool AddDialogPages(CyDialogPageArgs args)
		{
			if (args == null)
			{
				return false;
			}
			AddDialogPagesEventArgs e = new AddDialogPagesEventArgs(args);

			FireAddingDialogPages(e);

			// Pages are added between the adding and added events so listeners can place their own
			// pages around the measuring page.
			MeasuringPropertyPage measuringPage = new MeasuringPropertyPage();

			measuringPage.SetDataReference(this);
			measuringPage.TreeImage = ResourceHelper.LoadBitmap("MeasuringTree(24x13).bmp");
			measuringPage.ListImage = ResourceHelper.LoadBitmap("MeasuringOptions(48x48).bmp");

			// The page goes under the parent node when one is given, otherwise at the top level of
			// the container.
			if (args.ParentPageNode != null)
			{
				CyPageNode node = args.ParentPageNode.PageNodes.Add(measuringPage);
			}
			else
			{
				CyPageNode node = args.PageContainer.PageNodes.Add(measuringPage);
			}

			FireAddedDialogPages(e);

			return true;
		}

		#endregion

		#region ICyDialogDefaultsProvider Members

		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool result = false;

			// Only options present in the category are applied; an option with a null value falls
			// back to the fixed default shown, such as a width of 0.25.
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category != null)
			{
				result = true;

				CyConfigOption option = null;

				option = category.Options["MeasuringLineColor"];
				if (option != null)
				{
					// The casts assume each option holds a value of the matching type and throw
					// otherwise.
					lineProps.LineColor = (option.Value != null) ?
						(Color) option.Value : Color.Black;
				}

				option = category.Options["MeasuringLineStyle"];
				if (option != null)
				{
					lineProps.LineStyle = (option.Value != null) ?
						(LineStyle) option.Value : LineStyle.Solid;
				}

				option = category.Options["MeasuringPenStyle"];
				if (option != null)
				{
					lineProps.PenStyle = (option.Value != null) ?
						(PenStyle) option.Value : PenStyle.Solid;
				}

				option = category.Options["MeasuringLineWidth"];
				if (option != null)
				{
					lineProps.Width = (option.Value != null) ?
						(float) option.Value : 0.25f;
				}

				option = category.Options["MeasuringFillStyle"];
				if (option != null)
				{
					fillProps.FillStyle = (option.Value != null) ?
						(FillStyle) option.Value : FillStyle.Empty;
				}

				option = category.Options["MeasuringFillColor"];
				if (option != null)
				{
					fillProps.FillColor = (option.Value != null) ?
						(Color) option.Value : Color.Black;
				}

				option = category.Options["MeasuringBackColor"];
				if (option != null)
				{
					fillProps.BackColor = (option.Value != null) ?
						(Color) option.Value : Color.White;
				}

				option = category.Options["MeasuringHatchStyle"];
				if (option != null)
				{
					fillProps.HatchStyle = (option.Value != null) ?
						(System.Drawing.Drawing2D.HatchStyle) option.Value :
						System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal;
				}
			}
			return result;
		}

		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool result = true;
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category != null)
			{
				CyConfigOption option = null;

				// The second argument is passed for every option, and an option is only
				// overwritten when it already has a value.
				option = category.Options["MeasuringLineColor", true];
				if (option != null)
				{
					if (option.Value != null)
						option.Value = lineProps.LineColor;
				}

				option = category.Options["MeasuringLineStyle", true];
				if (option != null)
				{
					if (option.Value != null)
						option.Value = lineProps.LineStyle;
				}

				option = category.Options["MeasuringPenStyle", true];
				if (option != null)
				{
					if (option.Value != null)
						option.Value = lineProps.PenStyle;
				}

				option = category.Options["MeasuringLineWidth", true];
				if (option != null)
				{
					if (option.Value != null)
						option.Value = lineProps.Width;
				}

				option = category.Options["MeasuringFillStyle", true];
				if (option != null)
				{
					if (option.Value != null)
						option.Value = fillProps.FillStyle;
				}

				option = category.Options["MeasuringFillColor", true];
				if (option != null)
				{
					if (option.Value != null)
						option.Value = fillProps.FillColor;
				}

				option = category.Options["MeasuringBackColor", true];
				if (option != null)
				{
					if (option.Value != null)
						option.Value = fillProps.BackColor;
				}

				option = category.Options["MeasuringHatchStyle", true];
				if (option != null)
				{
					if (option.Value != null)
						option.Value = fillProps.HatchStyle;
				}

				// The result is whatever persisting the configuration reports; with no category
				// nothing is written and false is returned.
				result = category.Configuration.PersistChanges();
			}
			else
			{
				result = false;
			}
			return result;
		}
		#endregion ICyDialogDefaultsProvider Members

		public override object Clone()
		{
			// Clone goes through the copy constructor, which shares the line and fill objects with
			// this instance.
			return new MeasuringProperties(this);
		}

		#region Serialization

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("LineProps", lineProps);
			info.AddValue("FillProps", fillProps);
			info.AddValue("Permanent", permanent);
		}

		public override void OnDeserialization(object sender)
		{
			base.OnDeserialization(sender);
		}
		#endregion Serialization
	}
}
