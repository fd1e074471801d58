/*
 * Holds the editable settings of a wall (type, thickness, length, height, bearing depth, line
 * styles, texture transforms, paneling thicknesses and materials) and moves them between dialogs,
 * stored defaults and serialized data. The constructors either seed defaults that depend on the
 * wall type, deep-copy another instance, or restore from a SerializationInfo, falling back where
 * an older data version lacks a field. ReadDefaults and WriteDefaults map the fields to named
 * config options and user material slots, and CopyValuesTo pushes them onto another instance. A
 * preview wall is built once from the parent wall, or from a default segment, and is redrawn as
 * dialog data changes. SettingValue records which wall side a thickness edit refers to, and the
 * Thickness setter uses that side to shift the center line before resetting it to 1.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using System.Runtime.Serialization;
using System.Diagnostics.CodeAnalysis;

using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyCore.Collections;
using Brivelin.PrilaZo.Collections;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.Preview;
using Brivelin.MeltaBex.Public;



namespace Brivelin.CyAEC.Elements.Wall
{
	/// <summary>
	/// Summary for BaseWallProperties.
	/// </summary>
	[Serializable]
	public class BaseWallProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider, IAssignableObjectWithOptions
	{
		#region members
		/// <summary>
		/// Taken from subType in the constructor and forced to Outer for dormers. It picks the
		/// default thickness and is part of the key for the user material slots.
		/// </summary>
		private WallType	wallType;
		private double		thickness;
		private double		length;
		private double		height;
		/// <summary>
		/// Offset that the Thickness setter builds up when a thickness change is anchored to one
		/// side. CopyValuesTo copies it. The copy constructor and GetObjectData do not carry it.
		/// </summary>
		private Vector3		centerLineAdjustment = new Vector3();
		
		/// <summary>
		/// Readonly reference. Its values start as a copy of the first wall-face line style, so
		/// later edits to either one do not affect the other.
		/// </summary>
		private readonly LineProperties		revealLineProps;
		/// <summary>
		/// Raw stored value. The BearingDepth getter may return the layout's bearing depth instead
		/// when this value is near zero.
		/// </summary>
		private double						bearingDepth;
		private bool						useLayoutBearing;
		/// <summary>
		/// Always holds three entries once constructed here: 0 is the texture matrix, 1 the bump
		/// matrix and 2 the panel matrix. ReadDefaults and WriteDefaults address them by these
		/// indices.
		/// </summary>
		private readonly Transform3DList	texTransformList;
		
		/// <summary>
		/// paneling thicknesses saved inside an ArrayList
		/// because they are also defined between the deafult
		/// materials created in the constructor, and
		/// therefore the length of the ArrayList may change
		/// </summary>
		private readonly ArrayList	panelingThickness;
		
		/// <summary>
		/// Holds four entries for beam wall types and one otherwise. Only entry 0 is read from and
		/// written to defaults, and only entry 0 is written under the single-style serialization
		/// keys.
		/// </summary>
		private readonly BaseList<LineProperties> wallFaceLineProps;

		/// <summary>
		/// Set by the dialog host through Preview3D. While it is null, the preview methods build or
		/// update the preview wall but draw nothing.
		/// </summary>
		private Brivelin.Preview.BrivelinPreview	preview3D;
		/// <summary>
		/// Built lazily on the first call that needs it and then reused. UpdatePreviewObject
		/// applies later dialog changes to this same wall.
		/// </summary>
		private BaseWall			previewObject;
        /// <summary>
        /// Set to true by the main constructor, by deserialization when the value is absent, and by
        /// ReadDefaults when the option is missing.
        /// </summary>
        private bool				autoHeight;
        /// <summary>
        /// Keeps the enum default unless the type is Moveable, which sets AdjustItselfOnly, or a
        /// copy or stored value overrides it.
        /// </summary>
        private IntersectionMode	intersectionMode;
        /// <summary>
        /// A value of 0 or 2 anchors the next thickness change to one side. A value of 1 leaves the
        /// center line alone. It is reset to 1 after every effective Thickness set and at the start
        /// of SettingValue.
        /// </summary>
        private int					relatedWallSide = 1;
        #endregion members

		#region constructors
		/// <summary>
		/// Builds a fresh set of properties with type-dependent defaults. When
		/// createDefaultMaterials is false the material list is left to the caller; ReadDefaults,
		/// for example, fills it itself.
		/// </summary>
		public BaseWallProperties(Type baseObjectType, int subType,
				bool createDefaultMaterials) : base(baseObjectType, subType)
		{
			// Version 4 is the highest one the deserializing constructor checks, so new instances
			// count as carrying every optional field.
			DataVersion			= 4;
			wallType			= (WallType)subType;
			preferedPageDialog	= PageDialogType.TreeDialog;
			
			// Dormer walls always use the list dialog and are treated as outer walls, whatever
			// subType was passed in.
			if (baseObjectType == typeof(BaseDormer))
			{
				preferedPageDialog	= PageDialogType.ListDialog;
				wallType			= WallType.Outer;
			}
			
			// Base defaults. Outer walls, and any type without a case below, keep thickness 0.365,
			// length 5.0, height 2.8 and bearing depth 0.15.
			thickness			= 0.365;
			length				= 5.0;
			height				= 2.8;
			bearingDepth		= 0.15;
			useLayoutBearing	= false;

			switch (wallType)
			{

				case WallType.CarryingInner		: thickness = 0.175; break;
				case WallType.NotCarryingInner	: thickness = 0.115; break;
				case WallType.LightWeight		: thickness = 0.100; break;
				case WallType.Moveable			:
				{
					thickness			= 0.10;
					intersectionMode	= IntersectionMode.AdjustItselfOnly;
					break;
				}
				case WallType.DivideRoom		: thickness = 0.01; break;
				// Both beam types share a 0.10 thickness, a 0.15 height and no bearing depth.
				case WallType.UnderBeam			:
				case WallType.UpstandBeam		:
				{
					thickness		= 0.10;
					height			= 0.15;
					bearingDepth	= 0.0;
					break;
				}
			}

			// The order of these three Add calls fixes the indices 0, 1 and 2 that the rest of the
			// class uses for the texture, bump and panel matrices.
			texTransformList = new Transform3DList();
			
			int indexOfTexMatrix = texTransformList.Add(new Transform3D());
			
			int indexOfBumpMatrix = texTransformList.Add(new Transform3D());
			
			int indexOfPanelMatrix = texTransformList.Add(new Transform3D());

			panelingThickness	= new ArrayList();
			// Starts with one paneling thickness of 0.010, so panelingThickness[0] exists for
			// ReadDefaults and WriteDefaults.
			int indexOfWallNorm	= panelingThickness.Add(0.010);

			autoHeight		= true;
			
			wallFaceLineProps	= new BaseList<LineProperties>();
			LineProperties wallFaceProps = new LineProperties(LineStyle.Solid, 0.25f, Color.Black);
			wallFaceProps.PenStyle	= PenStyle.Solid;
			wallFaceProps.FillProperties = new FillProperties();

			// Under-beam faces are drawn dashed and room dividers dash-dotted. Every other type
			// keeps the solid pen.
			if (wallType == WallType.UnderBeam)
			{
        		wallFaceProps.PenStyle = PenStyle.Dash;
			}
			else if (wallType == WallType.DivideRoom)
			{
				wallFaceProps.PenStyle = PenStyle.DashDot;
			}
	        
			if (wallType == WallType.UnderBeam || wallType == WallType.UpstandBeam)
			{
				// Beams get four independent copies of the style, so each face line can later be
				// edited on its own.
				wallFaceLineProps.Add(new LineProperties(wallFaceProps));
				wallFaceLineProps.Add(new LineProperties(wallFaceProps));
				wallFaceLineProps.Add(new LineProperties(wallFaceProps));
				wallFaceLineProps.Add(new LineProperties(wallFaceProps));
			}
			else
			{
				// For other types the list holds the wallFaceProps object itself rather than a
				// copy.
				wallFaceLineProps.Add(wallFaceProps);
			}
			
			// The values are copied from the first face style, so the reveal starts looking the
			// same but is a separate object.
			revealLineProps	= new LineProperties();
			revealLineProps.CopyValuesFrom(wallFaceLineProps[0]);
			
			if (createDefaultMaterials)
			{
				CreateDefaultMaterials();
			}
		}
		
		/// <summary>
		/// Deep-copies the lists and matrices from source. centerLineAdjustment keeps its field
		/// initializer and relatedWallSide stays 1, so the copy carries no pending side adjustment.
		/// </summary>
		public BaseWallProperties(BaseWallProperties source)
				: base(source)
		{
			if (source == null)
			{
				// Thrown when source is null.
				throw new BaseArgumentNullException(
					"BaseWallProperties", "BaseWallProperties");
			}
			
			wallType			= source.WallType;
			thickness			= source.Thickness;
			length				= source.Length;
			height				= source.Height;
			revealLineProps		= new LineProperties();
			revealLineProps.CopyValuesFrom(source.RevealLineProps);
			bearingDepth		= source.bearingDepth;
			useLayoutBearing	= source.useLayoutBearing;

			// Each matrix is wrapped in a new Transform3D, so changing the copy's transforms
			// leaves the source's transforms as they were.
			texTransformList = new Transform3DList();
			foreach (Transform3D matrix in source.texTransformList)
			{
				int index = texTransformList.Add(new Transform3D(matrix));
			}
			
			panelingThickness = new ArrayList();
			foreach (double aThickness in source.PanelingThickness)
			{
				int index = panelingThickness.Add(aThickness);
			}

			wallFaceLineProps = new BaseList<LineProperties>();
			foreach (LineProperties lp in source.WallFaceLineProps)
			{
				wallFaceLineProps.Add(new LineProperties(lp));
			}

			autoHeight		 = source.AutoHeight;
			intersectionMode = source.IntersectionMode;
		}

		/// <summary>
		/// Restores an instance from serialized data. Fields that are present in every version are
		/// read directly. Fields added in later data versions are read only when DataVersion, as
		/// set after the base constructor, is high enough.
		/// </summary>
		protected BaseWallProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			int nTemp = (int)info.GetValue("WallType", typeof(int));
			
			// A stored type outside 0..8 is replaced by 0. For example, a stored 9 becomes type 0.
			if ((nTemp < 0) || (nTemp > 8))
			{
				nTemp = 0;
			}
			
			wallType			= (WallType)nTemp;
			thickness			= (double)info.GetValue("Thickness", typeof(double));
			length				= (double)info.GetValue("Length", typeof(double));
			height				= (double)info.GetValue("Height", typeof(double));
			revealLineProps		= (LineProperties)info.GetValue("RevealLineProps", typeof(LineProperties));
			bearingDepth		= (double)info.GetValue("BearingDepth", typeof(double));
			useLayoutBearing	= (bool)info.GetValue("UseLayoutBearing", typeof(bool));

			texTransformList	= (Transform3DList)info.GetValue("TextureTransformList", typeof(Transform3DList));

			// Each optional field is read in its own try block, so a failure on one field is
			// logged at Debug level and does not stop the fields after it from being read.
			try
			{
				panelingThickness = null;
				
				if (DataVersion >= 1)
				{
					panelingThickness =
						(ArrayList)info.GetValue("PanelingThickness", typeof(ArrayList));
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, "Error:\n", ex, LoggingType.Debug);
			}
			
			// Falls back to the same single 0.010 entry the main constructor uses, whether the
			// data is older than version 1 or the read failed.
			if (panelingThickness == null)
			{
				panelingThickness = new ArrayList();
				int indexOfWallNorm = panelingThickness.Add(0.010);
			}

			try
			{
				autoHeight = true;
				
				if (DataVersion >= 2)
				{
					autoHeight = (bool)info.GetValue("AutoHeight", typeof(bool));
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, "Error:\n", ex, LoggingType.Debug);
			}

			try
			{
				// Below version 3, or when the read fails, intersectionMode keeps its enum
				// default.
				if (DataVersion >= 3)
				{
					intersectionMode = (IntersectionMode)info.GetValue("IntersectionMode", typeof(IntersectionMode));
				}
			}
			catch (Exception ex)
			{
	            Logging.Log(this, "Error:\n", ex, LoggingType.Debug);
	        }

			try
			{
				wallFaceLineProps = null;

				if (DataVersion >= 4)
				{
					wallFaceLineProps =
						(BaseList<LineProperties>)info.GetValue("WallFaceLinePropertiesList", typeof(BaseList<LineProperties>));
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, "Error:\n", ex, LoggingType.Debug);
			}
			
			// When the list is missing, it is rebuilt from the single style that GetObjectData
			// still writes under "WallFaceLineProperties". This read sits outside any try block,
			// so if that key is also missing the exception propagates to the caller.
			if (wallFaceLineProps == null)
			{
				wallFaceLineProps = new BaseList<LineProperties>();
				
	        		LineProperties wallFaceProps = (LineProperties)info.GetValue("WallFaceLineProperties",
										typeof(LineProperties));
		        	
				wallFaceLineProps.Add(wallFaceProps);
			}
		}
		#endregion constructors

		#region methods
		/// <summary>
		/// Raises the dialog update event with a null argument. OnThicknessChanged triggers the
		/// same update.
		/// </summary>
		public void StartFireUpdateDialog()
		{
			FireUpdateDialog(null);
		}
		#endregion methods

		#region public overridden methods
		/// <summary>
		/// Maps indices 1 to 5 to resource strings. Any other index, including 0, returns the
		/// moveable-wall string as well.
		/// </summary>
		public String GetTypeDescription(int index)
		{
			switch (index)
			{
				case 1	: return ResourceHelper.GetString("strWallTypeOuterWall");
				case 2	: return ResourceHelper.GetString("strWallTypeCarryingInnerWall");
				case 3	: return ResourceHelper.GetString("strWallTypeNonCarryingInnerWall");
				case 4	: return ResourceHelper.GetString("strWallTypeLightWeightWall");
				case 5	: return ResourceHelper.GetString("strWallTypeMoveableWall");
			}
			return ResourceHelper.GetString("strWallTypeMoveableWall");
		}

		/// <summary>
		/// Indices 1 to 3 name the face groups. Every other index returns the material-settings
		/// string.
		/// </summary>
		public String GetWallFaceDescription(int index)
		{
			switch (index)
			{
				case 1	: return ResourceHelper.GetString("strExterior");
				case 2	: return ResourceHelper.GetString("strInterior");
				case 3	: return ResourceHelper.GetString("strRoomEdgeLines");
			}
			return ResourceHelper.GetString("strMaterialSettings");
		}

		/// <summary>
		/// Indices 1 and 2 return fixed face names. A higher index is treated as a segment material
		/// ID: the first segment with that MatID on side 0, then on side 2, whose reference is a
		/// BRoom supplies the room name. selected is set when that segment is the wall's
		/// SelectedSegment. For example, index 5 matching a side-2 segment of a room returns that
		/// room's name.
		/// </summary>
		public String GetMatWallFaceDescription(int index, out bool selected)
		{
			selected = false;
			
			switch (index)
			{
				case 1	: return ResourceHelper.GetString("strExterior");
				case 2	: return ResourceHelper.GetString("strInterior");
			}
			
			if (index > 2)
			{
				BaseWall wall = Parent as BaseWall;
				
				if (wall != null)
				{
					// Side 0 is searched first, so if both sides hold a room segment with the same
					// MatID, the side-0 room is returned.
					foreach (WallSegment seg in wall.WallSides[0].Segments)
					{
						if (seg.Reference is BRoom)
						{
							if (seg.MatID == index)
							{
								// The object casts force a reference comparison, so only the very
								// same segment instance counts as selected.
								if (wall.SelectedSegment != null && (object)seg == (object)wall.SelectedSegment)
								{
									selected = true;
								}
								
								return ((BRoom)seg.Reference).Props.ObjectName;
							}
						}
					}

					foreach (WallSegment seg in wall.WallSides[2].Segments)
					{
						if (seg.Reference is BRoom)
						{
							if (seg.MatID == index)
							{
								if (wall.SelectedSegment != null)
								{
									if ((object)seg == (object)wall.SelectedSegment)
									{
										selected = true;
									}
								}
								
								return ((BRoom)seg.Reference).Props.ObjectName;
							}
						}
					}
				}
			
				// Reached when the index is above 2 but no room segment matches, or when the
				// parent is not a BaseWall.
				return ResourceHelper.GetString("strNoRoomAssigned");
			}
			
			return ResourceHelper.GetString("");
		}
		
		/// <summary>
		/// Once a parent is attached the current WallType is used. Before that, the subType given
		/// at construction is used. For example, properties created with subType 2 and later set to
		/// Outer still use 2 while unattached.
		/// </summary>
		public override String GetCategoryName(CyConfigCategoryType type)
		{
			if (Parent != null)
			{
				return GlobalConfig.GetCategoryName(type, this.type, (int)WallType, this);
			}

			return GlobalConfig.GetCategoryName(type, this.type, subType, this);
		}

		/// <summary>
		/// Copies every value onto another BaseWallProperties. Copying onto the same instance does
		/// nothing, and any other destination type throws.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}

			if (destination == this)
			{
				return;
			}

			BaseWallProperties destWallProps = destination as BaseWallProperties;
			
			if (destWallProps == null)
			{
				throw new BaseArgumentException("BaseWallProperties expected", "destination");
			}

			base.CopyValuesTo(destination);

			// These go through the destination's setters. The Thickness setter may compute a
			// center-line shift from the destination's own relatedWallSide.
			destWallProps.WallType			= wallType;
			destWallProps.Thickness			= thickness;
			destWallProps.Length			= length;
			destWallProps.Height			= height;
			revealLineProps.CopyValuesTo(destWallProps.revealLineProps);
			destWallProps.BearingDepth		= bearingDepth;
			destWallProps.useLayoutBearing	= useLayoutBearing;
	
			texTransformList.CopyValuesTo(destWallProps.texTransformList);

			// Both lists are cleared and refilled, so the destination ends with the same counts as
			// this instance. The PanelingThickness setter, by contrast, keeps its own count.
			destWallProps.panelingThickness.Clear();
	
			foreach (double aThickness in panelingThickness)
			{
				destWallProps.PanelingThickness.Add(aThickness);
			}

			destWallProps.wallFaceLineProps.Clear();
	
			foreach (LineProperties lp in wallFaceLineProps)
			{
				destWallProps.WallFaceLineProps.Add(new LineProperties(lp));
			}

			// Copied after Thickness, so this instance's adjustment replaces any shift the
			// destination's Thickness setter computed above.
			destWallProps.centerLineAdjustment.CopyValuesFrom(centerLineAdjustment);
			destWallProps.AutoHeight			= autoHeight;
			destWallProps.IntersectionMode		= intersectionMode;
		}
		#endregion public overridden methods

		#region ICyDialogPageProvider implementation
		/// <summary>
		/// Sets the dialog's event handling modes before raising the adding and added events, so
		/// page handlers see the final modes. It then makes sure a preview wall exists and always
		/// returns true.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs addDialogPagesArgs = new AddDialogPagesEventArgs(args);
			
			args.PageDialog.DataEventHandling		= PageEventHandlingType.OnExit;
			args.PageDialog.DefaultsEventHandling	= PageEventHandlingType.OnReadWrite;
			args.PageDialog.PreviewEventHandling	= PageEventHandlingType.None;
			
			FireAddingDialogPages(addDialogPagesArgs);
			
			FireAddedDialogPages (addDialogPagesArgs);
			
			if (previewObject == null)
			{
				CreatePreviewObject();
			}

			return true;
		}
		#endregion ICyDialogPageProvider implementation

		#region ICyDialogDefaultsProvider implementation
		/// <summary>
		/// Loads stored defaults into this instance. Each missing option marks the result false but
		/// reading continues. An option that exists but has a null Value falls back to a hard-coded
		/// value. Without a config category nothing is read and the result is false.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool result = true;

			CyConfigCategory wallPropsConfig = eventArgs.ConfigCategory;

			if (wallPropsConfig != null)
			{
				int intValue = 0;
				CyConfigOption wallTypeOption = wallPropsConfig.Options["wallType"];
				
				if (wallTypeOption == null)
				{
					result = false;
				}
				else
				{
					// Returns false below only through result. A missing wallType option leaves
					// intValue at 0, so the type becomes 0.
					intValue = (wallTypeOption.Value == null) ? 0 : (int)wallTypeOption.Value;
				}

				// GetUpperBound(0) of the enum's value array is its count minus one. Any stored
				// number above that index, or below 0, becomes 0.
				if (intValue < 0 || intValue > Enum.GetValues(typeof(WallType)).GetUpperBound(0))
				{
					intValue = 0;
				}
                
				wallType = (WallType)intValue;

				// 0.10 is the fallback for types without a case below, such as the beam types.
				double thickVal = 0.10;

				switch (wallType)
				{
					case WallType.Outer				: thickVal = 0.365; break;
					case WallType.CarryingInner		: thickVal = 0.175; break;
					case WallType.NotCarryingInner	: thickVal = 0.115; break;
					case WallType.LightWeight		: thickVal = 0.100; break;
					case WallType.Moveable			: thickVal = 0.100; break;
					case WallType.DivideRoom		: thickVal = 0.010; break;
				}
					
				wallTypeOption = wallPropsConfig.Options["thickness"];
				
				if (wallTypeOption == null)
				{
					result = false;
				}
				else
				{
					thickness = (wallTypeOption.Value == null) ? thickVal : (double)wallTypeOption.Value;
				}

				wallTypeOption = wallPropsConfig.Options["length"];

				if (wallTypeOption == null)
				{
					result = false;
				}
				else
				{
					// When the option exists with a null Value, the fallback length is 10.0, not
					// the constructor's 5.0.
					length = (wallTypeOption.Value == null) ? 10.0 : (double)wallTypeOption.Value;
				}

				wallTypeOption = wallPropsConfig.Options["height"];

				if (wallTypeOption == null)
				{
					result = false;
				}
				else
				{
					height = (wallTypeOption.Value == null) ? 2.8 : (double)wallTypeOption.Value;
				}

				// wallFaceLineProperties
				if (!((ICyDialogDefaultsProvider)wallFaceLineProps[0]).ReadDefaults(eventArgs))
				{
					result = false;
				}
				
				// revealLineProperties
				if (!((ICyDialogDefaultsProvider)revealLineProps).ReadDefaults(eventArgs))
				{
					result = false;
				}
				
				wallTypeOption = wallPropsConfig.Options["bearingDepth"];

				if (wallTypeOption == null)
				{
					result = false;
				}
				else
				{
					bearingDepth = (wallTypeOption.Value == null) ? 0.15 : (double)wallTypeOption.Value;
				}
				
				wallTypeOption = wallPropsConfig.Options["useLayoutBearing"];

				if (wallTypeOption == null)
				{
					result = false;
				}
				else
				{
					useLayoutBearing = (wallTypeOption.Value == null) ? false : (bool)wallTypeOption.Value;
				}
	        		
	        		CyConfigOption textureTransformOption = wallPropsConfig.Options["textureTransform"];
	        		
				// A texture matrix that is missing or null is reset to identity rather than kept.
				if (textureTransformOption != null && textureTransformOption.Value != null)
				{
					Matrix4 mtx = (Matrix4)textureTransformOption.Value;
					texTransformList[0].Matrix = mtx;
				}
				else
				{
					texTransformList[0].Matrix = Matrix4.identityMatrix;
				}
	        		
	        		CyConfigOption textureBumpOption =
	        			eventArgs.ConfigCategory.Options["textureBumpTransform"];
	        		
				if (textureBumpOption != null && textureBumpOption.Value != null)
				{
					Matrix4 mtx = (Matrix4)textureBumpOption.Value;
					texTransformList[1].Matrix = mtx;
				}
				else
				{
					texTransformList[1].Matrix = Matrix4.identityMatrix;
				}
	        		
	        		CyConfigOption panelMatrix =
	        			eventArgs.ConfigCategory.Options["panelTextureTransform"];
	        		
				if (panelMatrix != null && panelMatrix.Value != null)
				{
					Matrix4 mtx = (Matrix4)panelMatrix.Value;
					texTransformList[2].Matrix = mtx;
				}
				else
				{
					texTransformList[2].Matrix = Matrix4.identityMatrix;
				}
				
				CyConfigOption wallNormalThickness =
					eventArgs.ConfigCategory.Options["panelingThickness"];
				
				// Writes index 0 in place, which relies on the constructors always leaving at
				// least one entry.
				if (wallNormalThickness != null)
				{
					if (wallNormalThickness.Value != null)
					{
						panelingThickness[0] = (double)wallNormalThickness.Value;
					}
					else
					{
						panelingThickness[0] = 0.01;
					}
				}
				else
				{
					panelingThickness[0] = 0.01;
				}

				CyConfigOption autoHeightOption = wallPropsConfig.Options["autoHeight"];
				
				if (autoHeightOption != null && autoHeightOption.Value != null)
				{
					autoHeight = (bool)autoHeightOption.Value;
				}
				else
				{
					autoHeight = true;
				}

				// Materials...
				// inner
				AECMaterial mat1 = AECManager.UserMaterials[
					UniqueTypeDescription, (int)WallType, 0];
				
				if (mat1 == null)
				{
					mat1 = AECManager.MaterialDatabase.CreateMaterial(
						AECManager.MaterialDatabase.GetDefaultMaterialName("Materials"), false, true);
				}
				
				int indexOfMat1 = materials.Add(mat1);

				// outer
				AECMaterial mat2 = AECManager.UserMaterials[
					UniqueTypeDescription, (int)WallType, 1];
				
				if (mat2 == null)
				{
					mat2 = AECManager.MaterialDatabase.CreateMaterial(
						AECManager.MaterialDatabase.GetDefaultMaterialName("Materials"), false, true);
				}
				
				int indexOfMat2 = materials.Add(mat2);

				// edge
				AECMaterial mat3 = AECManager.UserMaterials[
					UniqueTypeDescription, (int)WallType, 2];
				
				if (mat3 == null)
				{
					mat3 = AECManager.MaterialDatabase.CreateMaterial(
						AECManager.MaterialDatabase.GetDefaultMaterialName("Materials"), false, true);
				}
				
				int indexOfMat3 = materials.Add(mat3);
			}
			else
			{
				result = false;
			}

			// Reached when there was no config category, or when materials were otherwise absent.
			// It guarantees a non-empty material list when CreateDefaultMaterials can create
			// materials.
			if (materials.Count == 0)
			{
				CreateDefaultMaterials();
			}
	        	
			return result;
		}

		/// <summary>
		/// Writes the current values back to the config category and user materials, and returns
		/// the result of persisting the configuration. With no category it writes nothing and
		/// returns false.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory configCat = eventArgs.ConfigCategory;

			if (configCat == null)
			{
				return false;
			}

			int nWallType = (int) wallType;
			// Options are fetched with the second argument set to true. The scalar values are
			// stored only when the option already has a non-null Value.
			CyConfigOption wallTypeOption = configCat.Options["wallType", true];
			
			if (wallTypeOption != null)
			{
				if (wallTypeOption.Value != null)
				{
					wallTypeOption.Value = nWallType;
				}
			}
			
			wallTypeOption = configCat.Options["thickness", true];
			
			if (wallTypeOption != null)
			{
				if (wallTypeOption.Value != null)
				{
					wallTypeOption.Value = thickness;
				}
			}
			
			wallTypeOption = configCat.Options["length", true];
			if (wallTypeOption != null)
			{
				if (wallTypeOption.Value != null)
				{
					wallTypeOption.Value = length;
				}
			}
			
			wallTypeOption = configCat.Options["height", true];
			
			if (wallTypeOption != null)
			{
				if (wallTypeOption.Value != null)
				{
					wallTypeOption.Value = height;
				}
			}

			// wallFaceLineProperties
			bool result = ((ICyDialogDefaultsProvider)wallFaceLineProps[0]).WriteDefaults(eventArgs);

			// revealLineProperties
			result = revealLineProps.WriteDefaults(eventArgs);
			
			wallTypeOption = configCat.Options["bearingDepth", true];
			
			if (wallTypeOption != null)
			{
				if (wallTypeOption.Value != null)
				{
					wallTypeOption.Value = bearingDepth;
				}
			}
			
			wallTypeOption = configCat.Options["useLayoutBearing", true];
			
			if (wallTypeOption != null)
			{
				if (wallTypeOption.Value != null)
				{
					wallTypeOption.Value = useLayoutBearing;
				}
			}
			
			CyConfigOption textureTransformOption =
				configCat.Options["textureTransform", true];
			
			// The matrices, paneling thickness and autoHeight are assigned whenever the option
			// object exists, whatever its current Value.
			if (textureTransformOption != null)
			{
				textureTransformOption.Value = texTransformList[0].Matrix;
			}
        		
			CyConfigOption textureBumpOption =
				configCat.Options["textureBumpTransform", true];
        		
			if (textureBumpOption != null)
			{
				textureBumpOption.Value = texTransformList[1].Matrix;
			}
        		
			CyConfigOption panelMatrix =
				configCat.Options["panelTextureTransform", true];
        		
			if (panelMatrix != null)
			{
				panelMatrix.Value = texTransformList[2].Matrix;
			}
			
			CyConfigOption wallNormalThickness =
				configCat.Options["panelingThickness", true];
			
			if (wallNormalThickness != null)
			{
				wallNormalThickness.Value = panelingThickness[0];
			}
			
			CyConfigOption autoHeightOption = configCat.Options["autoHeight", true];
			
			if (autoHeightOption != null)
			{
				autoHeightOption.Value = autoHeight;
			}
			
			// Materials...
			// inner
			AECManager.UserMaterials.Add(
				new AECMaterialContainerElement(
					UniqueTypeDescription, (int)WallType, 0,
									materials[0] as AECMaterial));

			// outer
			AECManager.UserMaterials.Add(
				new AECMaterialContainerElement(
					UniqueTypeDescription, (int)WallType, 1,
									materials[1] as AECMaterial));

			// edge
			AECManager.UserMaterials.Add(
				new AECMaterialContainerElement(
					UniqueTypeDescription, (int)WallType, 2,
									materials[2] as AECMaterial));
			
			// Persists the user material slots before the configuration itself is persisted.
			AECManager.UserMaterials.Write();

			return configCat.Configuration.PersistChanges();
		}
		#endregion ICyDialogDefaultsProvider implementation

		#region ICyDialogPreviewProvider implementation
		public Brivelin.Preview.BrivelinPreview Preview3D
		{
			get
			{
				return preview3D;
			}

			set
			{
				preview3D = value;
			}
		}

		public object PreviewObject
		{
			get
			{
				return previewObject;
			}
		}

		[SuppressMessage("Microsoft.Design", "CA1059:MembersShouldNotExposeCertainConcreteTypes"),
			SuppressMessage("Microsoft.Design", "CA1051:DoNotDeclareVisibleInstanceFields")]
		public void CreatePreviewObject()
		{
			if (previewObject == null)
			{
				BaseWall aWall = Parent as BaseWall;
			
				if (aWall != null)
				{
					// Segment material IDs are corrected on the real wall first, so the cloned
					// segments below carry consistent IDs.
					aWall.CorrectSegMatIDs();
					aWall.SetInnerSegmentMatIDs();
					
					BaseWallProperties	aProperties = new BaseWallProperties(this);
					BaseLayoutProperties aLayoutProperties = new BaseLayoutProperties(aWall.LayoutProps);
					
					previewObject = new BaseWall(aWall.CenterLine.p1, aWall.CenterLine.p2,
					0.0, Height, aProperties, aLayoutProperties);

					// must be done, also to keep the old matID
					for (int i = 0; i < 4; i++)
					{
						previewObject.WallSides[i].Segments.Clear();
						previewObject.WallSides[i].Segments.AddRange((WallSegmentList)aWall.WallSides[i].Segments.Clone());
					}
					
					// Edges are rebuilt from the copied segments and the inner polygon is copied
					// before the solid is built, so the geometry matches the real wall.
					previewObject.BuildEdgesFromSegments(false);
					previewObject.InnerPoly.CopyValuesFrom(aWall.InnerPoly);
					previewObject.ConstructSolidGeometry();
					
					foreach (BaseOpening opening in aWall.Openings)
					{
						previewObject.CutOutOpening(opening);
					}
					
					BEnvironment env = AECManager.GetEnvironment(aWall.Document);
					
					if (env != null)
					{
						// Only ceilings of the wall's own story are used to clip the preview
						// solid.
						foreach (BaseCeiling ceiling in env.GetObjects(
							ObjectSearchScope.GivenObject, aWall.ParentStory, typeof(BaseCeiling)))
						{
							previewObject.ClipAgainstSolids(ceiling.Solids);
						}
					}
				}
				else
				{
					// The fallback preview runs from the origin along x for 4.0 with height 2.8
					// and uses this instance directly, so later edits to these properties show up
					// in the preview.
					previewObject = new BaseWall(Vector3.zeroVector, new Vector3(4.0, 0.0, 0.0),
					0.0, 2.8, this, new BaseLayoutProperties(typeof(BaseWall), (int)wallType, false));
					// Parent is cleared after the preview wall is built, so code here that checks
					// Parent (GetCategoryName, BearingDepth and the Thickness setter) treats these
					// properties as unattached.
					this.Parent = null;
                	        previewObject.ConstructSolidGeometry();
				}
			}
		
			if (preview3D != null)
			{
				// The scene is emptied before the wall is added, so only one preview object is
				// ever shown.
				preview3D.Scene.ClearScene();
				
				ISceneNode visu = previewObject.GetVisualizationObject ();
				
				preview3D.Scene.AddObject(visu);
				
				preview3D.ShowAll();
			}
		}

		/// <summary>
		/// Creates the preview wall when none exists. That first call does not apply eventArgs and
		/// does not call ConstructSolidGeometry on the new wall. Later calls apply the dialog data,
		/// rebuild the solid and, for a parent wall with a story, cut openings and clip against
		/// ceilings again.
		/// </summary>
		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
		{
			if (previewObject == null)
			{
				if (Parent != null)
				{
					if (Parent is BaseWall)
					{
						// With a BaseWall parent, the preview is a copy of that wall. Otherwise a
						// straight wall of the current length and height is built around this
						// instance.
						previewObject = new BaseWall(Parent as BaseWall);
					}
					else
					{
						previewObject = new BaseWall(Vector3.zeroVector,
						new Vector3(length, 0.0, 0.0), 0.0,
						height, this, new BaseLayoutProperties(typeof(BaseWall), 0, false));
					}
				}
				else
				{
					previewObject = new BaseWall(Vector3.zeroVector,
						new Vector3(length, 0.0, 0.0), 0.0,
						height, this, new BaseLayoutProperties(typeof(BaseWall), 0, false));
				}
			}
			else
			{
				// The solid is rebuilt after the data is applied. Openings and ceiling clipping
				// must then be redone because the rebuild starts from fresh geometry.
				previewObject.ApplyDataToObject(this, eventArgs);
				previewObject.ConstructSolidGeometry();
				
				if (Parent is BaseWall)
				{
					BaseWall aWall = (BaseWall)Parent;
					if (aWall.ParentStory != null)
					{
						foreach (BaseOpening opening in aWall.Openings)
						{
							previewObject.CutOutOpening(opening);
						}
						
						BEnvironment env = AECManager.GetEnvironment(aWall.Document);
						if (env != null)
						{
							foreach (BaseCeiling ceiling in env.GetObjects(
								ObjectSearchScope.GivenObject, aWall.ParentStory, typeof(BaseCeiling)))
							{
								previewObject.ClipAgainstSolids(ceiling.Solids);
							}
						}
					}
				}
			}
		
			if (preview3D != null)
			{
				preview3D.Scene.ClearScene();
				preview3D.Scene.AddObject(previewObject.GetVisualizationObject());
				// Unlike CreatePreviewObject, this uses Refresh rather than ShowAll, so the
				// current view is not reset to fit the whole object.
				preview3D.Refresh();
			}
		}
		#endregion ICyDialogPreviewProvider implementation

		#region ICloneable implementation
		/// <summary>
		/// Returns a deep copy made by the copy constructor.
		/// </summary>
		public override Object Clone()
		{
			return new BaseWallProperties(this);
		}
		#endregion ICloneable implementation
		
		#region ISerializable Interface Implementation
		/// <summary>
		/// Populates a SerializationInfo with the data needed to serialize the object.
		/// </summary>
		/// <param name="info">The SerializationInfo to populate with data.</param>
		/// <param name="context">The destination (see StreamingContext) for this serialization.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Fixes DataVersion at 4, the highest version the deserializing constructor checks,
			// before the base serializes its own data.
			DataVersion	= 4;
			
			base.GetObjectData(info, context);

			info.AddValue("WallType", (int)wallType);
			info.AddValue("Thickness", thickness);
			info.AddValue("Length", length);
			info.AddValue("Height", height);
			// Entry 0 is written under four single-style keys. The deserializer reads
			// "WallFaceLineProperties" only when the full list stored at the end is missing.
			info.AddValue("WallFaceLineProperties", wallFaceLineProps[0]);
			info.AddValue("WallTopLineProperties", wallFaceLineProps[0]);
			info.AddValue("WallBottomLineProperties", wallFaceLineProps[0]);
			info.AddValue("WallLineProperties", wallFaceLineProps[0]);
			info.AddValue("RevealLineProps", revealLineProps);
			info.AddValue("BearingDepth", bearingDepth);
			info.AddValue("UseLayoutBearing", useLayoutBearing);
			info.AddValue("TextureTransformList", texTransformList);
			info.AddValue("PanelingThickness", panelingThickness);
			info.AddValue("AutoHeight", autoHeight);
			info.AddValue("IntersectionMode", intersectionMode);
			info.AddValue("WallFaceLinePropertiesList", wallFaceLineProps);
		}
		#endregion ISerializable Interface Implementation
		
		/// <summary>
		/// Goes through the Thickness setter, so any pending side anchoring applies, and then
		/// refreshes the dialog.
		/// </summary>
		public void OnThicknessChanged(ThicknessChangedEventArgs e)
		{
			Thickness = e.Thickness;
			FireUpdateDialog(null);
		}

		#region properties
		[AssignableProperty(typeof(ResourceHelper), "strWallType", AssignablePropertyType.String)]
		public WallType WallType
		{
			get
			{
				return wallType;
			}

			set
			{
				wallType = value;
			}
		}

		[AssignableProperty(typeof(ResourceHelper), "strThickness",
			AssignablePropertyType.String, OptionsControlType = typeof(WallThicknessOptionsControl))]
		public double Thickness
		{
			get
			{
				return thickness;
			}

			// A change smaller than 1e-05 is ignored entirely, and in that case relatedWallSide is
			// not reset.
			set
			{
				if (Math.Abs(value - this.thickness) < 1e-05)
				{
					return;
				}

				// A value of 0 or 2 keeps one wall face in place by moving the center line by half
				// the thickness difference, perpendicular to the wall direction.
				if (relatedWallSide == 0 ||
						relatedWallSide == 2)
				{
					BaseWall wall = Parent as BaseWall;
					
					if (wall != null && wall.CenterLine != null)
					{
						if (wall.Direction != null)
						{
							// Example: going from 0.365 to 0.24 gives (0.365 - 0.24) / 2 = 0.0625.
							// If an earlier adjustment exists, the distance from the center line
							// to p1 plus that adjustment is subtracted.
							double newDist = (thickness - value) / 2.0;
							
							if (centerLineAdjustment.Length > 1e-05)
							{
								Vector3 newCenter = wall.CenterLine.p1 + centerLineAdjustment;
								double oldDist = wall.CenterLine.GetDistanceTo(newCenter);
								newDist -= oldDist;
							}

							Vector2 v = new Vector2(wall.Direction);
							
							v.Multiply(newDist);
							// The direction is scaled first and then turned perpendicular, giving
							// a vector of length newDist times the direction's length across the
							// wall.
							v.Perpendicular();
							
							// For inner walls, only side 0 flips the vector. For outer walls the
							// sign depends on where the inner side lies: location value 0 with
							// side 2, or Left with side 0, flips it.
							if (wall.IsInnerWall())
							{
								if (relatedWallSide == 0)
								{
									v.Invert();
								}
							}
							else
							{
								WallSide innerSide = wall.GetInnerWallSide();
								
								if (innerSide != null)
								{
									if ((int)innerSide.Location == 0 &&
												relatedWallSide == 2)
									{
										v.Invert();
									}
									
									if (innerSide.Location == WallFaceLocation.Left &&
													relatedWallSide == 0)
									{
										v.Invert();
									}
								}
							}

							// Replaces the vector object, so a reference obtained earlier from
							// CenterLineAdjustment no longer sees later changes.
							centerLineAdjustment = new Vector3(v);
						}
					}
				}
					
				thickness = value;
	        
				// After one anchored change, later sets stay symmetric until SettingValue or
				// RelatedWallSide chooses a side again.
				relatedWallSide = 1;
			}
		}

		[AssignableProperty(typeof(ResourceHelper), "strLength", AssignablePropertyType.String)]
		public double Length
		{
			get
			{
				return length;
			}

			set
			{
				length = value;
			}
		}

		[AssignableProperty(typeof(ResourceHelper), "strHeight", AssignablePropertyType.String)]
		public double Height
		{
			get
			{
				return height;
			}

			set
			{
				height = value;
			}
		}

		[AssignableProperty(typeof(ResourceHelper), "strRevealLineProps", AssignablePropertyType.BinaryObject)]
		public LineProperties RevealLineProps
		{
			get
			{
				return revealLineProps;
			}
		}

		[AssignableProperty(typeof(ResourceHelper), "strBearingDepth", AssignablePropertyType.String)]
		public double BearingDepth
		{
			// Returns the layout's bearing depth only when the own value is near zero,
			// useLayoutBearing is set and the parent wall has layout properties. For example, an
			// own value of 0 with a layout value of 0.2 returns 0.2. Otherwise it returns the own
			// value.
			get
			{
				if (Util.NearZero(bearingDepth))
				{
					if (useLayoutBearing)
					{
						BaseWall wall = Parent as BaseWall;
						
						if (wall != null)
						{
							if (wall.LayoutProps != null)
							{
								return wall.LayoutProps.BearingDepth;
							}
						}
					}
				}
				
				return bearingDepth;
			}

			set
			{
				bearingDepth = value;
			}
		}

		[AssignableProperty(typeof(ResourceHelper), "strUseLayoutBearing", AssignablePropertyType.String)]
		public bool UseLayoutBearing
		{
			get
			{
				return useLayoutBearing;
			}

			set
			{
				useLayoutBearing = value;
			}
		}

        [AssignableProperty(typeof(ResourceHelper), "strPanelingThickness", AssignablePropertyType.String)]
		public ArrayList PanelingThickness
		{
			get
			{
				return panelingThickness;
			}
			
			// Keeps the current count and writes the given values element by element. Extra given
			// values are ignored, and a shorter input pads the remaining entries with its last
			// value. For example, three entries set from [0.02] become [0.02, 0.02, 0.02]. A null
			// value is ignored, and each element must be a boxed double.
			set
	        {
	        	if (value != null)
	        	{
	        		int nCountNew = value.Count;
	        		int nCountOld = panelingThickness.Count;

	        		if (nCountNew == nCountOld)
	        		{
	        			for (int i = 0; i < nCountNew; i++)
	        			{
		        			panelingThickness[i] = (double)value[i];
		        		}
		        	}
			        	
			        if (nCountNew > nCountOld)
			        {
			        	for (int i = 0; i < nCountOld; i++)
			        	{
		        			panelingThickness[i] = (double)value[i];
		        		}
			        }
			        	
			        if (nCountNew < nCountOld)
			        {
			        	for (int i = 0; i < nCountNew; i++)
			        	{
		        			panelingThickness[i] = (double)value[i];
		        		}
			        	
			        	for (int i = nCountNew; i < nCountOld; i++)
			        	{
		        			panelingThickness[i] = (double)value[nCountNew - 1];
		        		}
			        }
	        	}
	        }
        }

        [AssignableProperty(typeof(ResourceHelper), "strWallFaceLineProps", AssignablePropertyType.String)]
		public BaseList<LineProperties> WallFaceLineProps
		{
			get
			{
				return wallFaceLineProps;
			}
			
			// Uses the same count-preserving scheme as PanelingThickness, but it stores the given
			// objects rather than copies. Padded entries all share the last given object.
			set
	        {
	        	if (value != null)
	        	{
	        		int nCountNew = value.Count;
	        		int nCountOld = wallFaceLineProps.Count;

	        		if (nCountNew == nCountOld)
	        		{
	        			for (int i = 0; i < nCountNew; i++)
	        			{
		        			wallFaceLineProps[i] = value[i];
		        		}
		        	}
			        	
			        if (nCountNew > nCountOld)
			        {
			        	for (int i = 0; i < nCountOld; i++)
			        	{
		        			wallFaceLineProps[i] = value[i];
		        		}
			        }
			        	
			        if (nCountNew < nCountOld)
			        {
			        	for (int i = 0; i < nCountNew; i++)
			        	{
		        			wallFaceLineProps[i] = value[i];
		        		}
			        	
			        	for (int i = nCountNew; i < nCountOld; i++)
			        	{
		        			wallFaceLineProps[i] = value[nCountNew - 1];
		        		}
			        }
	        	}
	        }
        }

        [AssignableProperty(typeof(ResourceHelper), "strWallAutoHeight", AssignablePropertyType.String)]
		public bool AutoHeight
		{
			get
			{
				return autoHeight;
			}
			
			set
	        {
				autoHeight = value;
	        }
        }
        
        /// <summary>
        /// The getter returns the live vector. The setter copies values into it and ignores null,
        /// so existing references stay valid.
        /// </summary>
        public Vector3 CenterLineAdjustment
        {
			get
			{
				return centerLineAdjustment;
			}
			
			set
	        {
	        	if (value != null)
	        	{
	        		centerLineAdjustment.CopyValuesFrom(value);
	        	}
	        }
        }
        
        public IntersectionMode IntersectionMode
        {
			get
			{
				return intersectionMode;
			}
			
			set
	        {
				intersectionMode = value;
	        }
        }

		/// <summary>
		/// Consumed by the next effective Thickness set, which resets it to 1.
		/// </summary>
		public int RelatedWallSide
		{
			get
			{
				return relatedWallSide;
			}

			set
			{
	        	relatedWallSide = value;
			}
		}

        /// <summary>
        /// Replaces the material list with up to three database defaults. Existing entries are
        /// removed from the list after their visual materials are disposed. A creation that returns
        /// null is skipped, so the list can end with fewer than three.
        /// </summary>
        public override void CreateDefaultMaterials()
        {
	        if (materials.Count > 0)
	        {
	        	// this is done because an object can only be in one list,
	        	// we do not want to delete the elements!
	        	materials.DisposeVisuMaterials();
	        	materials.Clear();
	        }

        	AECMaterial	aMaterial = AECManager.MaterialDatabase.CreateMaterial(
        		AECManager.MaterialDatabase.GetDefaultMaterialName("Materials"), false, true);
			
			if (aMaterial != null)
			{
	        	int index = materials.Add(aMaterial);
	        }

        	aMaterial = AECManager.MaterialDatabase.CreateMaterial(
        		AECManager.MaterialDatabase.GetDefaultMaterialName("Materials"), false, true);
			
			if (aMaterial != null)
			{
	        	int index = materials.Add(aMaterial);
	        }

			aMaterial = AECManager.MaterialDatabase.CreateMaterial(
				AECManager.MaterialDatabase.GetDefaultMaterialName("Materials"), false, true);
			
			if (aMaterial != null)
			{
	        	int index = materials.Add(aMaterial);
	        }
        }

        /// <summary>
        /// get's and set's the transform object of the containing properties
        /// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strTextureTransform", AssignablePropertyType.TransformMatrix)]
		public override Transform3DList TextureTransformList
		{
			get
			{
				return texTransformList;
			}
		}

		#region IAssignableObjectWithOptions implementation
		[SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")]
		public void SettingValue(PropertyInfo propertyInfo, UserControl optionsControl)
		{
        	relatedWallSide = 1;
        
			if (optionsControl != null)
			{
				if (String.Compare(propertyInfo.Name, "Thickness") == 0)
				{
					WallThicknessOptionsControl thicknessControl =
						optionsControl as WallThicknessOptionsControl;
					
	        		if (thicknessControl != null)
	        		{
	        			relatedWallSide = thicknessControl.SelectedIndex;
	        		}
	        	}
	        }
		}
		
		[SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")]
		public void SetValue(PropertyInfo propertyInfo, UserControl optionsControl)
		{
		}
		#endregion IAssignableObjectWithOptions implementation
		#endregion properties
	}
}
