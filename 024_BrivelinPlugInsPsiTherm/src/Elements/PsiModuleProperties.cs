/*
 * Holds the editable settings of a module in the PsiTherm plug-in: a name and description, the
 * lengths L2D_mod_window, L_mod_window and L_x, a calculation type, a reference type with a
 * localized label, an attachment flag and a version string. The values travel three ways.
 * GetObjectData writes keys that the protected constructor reads back. Clone and the copy
 * constructor both go through CopyValues. The dialog framework's CopyValuesTo checks the
 * destination type before copying. Dialog pages come only from handlers of the base class's adding
 * and added events.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Serialization;
using Brivelin.PlugIns.PsiTherm.Resources;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
	[Serializable]
	public class PsiModuleProperties : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		
		/// <summary>
		/// A new module starts with empty texts, both module lengths at zero, L_x at 0.010,
		/// calculation type none, the window reference type and no attachment.
		/// </summary>
		public PsiModuleProperties(Type baseObjectType, int subType)
			: base(baseObjectType, subType)
		{
			this.Name = String.Empty;
			this.Description = String.Empty;
			
			this.L2D_mod_window = 0;
			this.L_mod_window = 0;
			this.L_x = 0.010;
			
			this.ModuleCalcType = ePsiThermModuleCalcType.none;
			this.BB2Typ = eModuleReferencTyp.window;
			this.IsAttachment = false;
			this.Version = "8.0.7"; // as String
		}
		
		public PsiModuleProperties(PsiModuleProperties source)
			: base(source)
		{
			// The base constructor copies the inherited state first, then CopyValues copies this
			// class's fields from source into the new object.
			source.CopyValues(this);
		}
		
		protected PsiModuleProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Name and both module lengths are read without a guard, so a stream lacking any of
			// these keys makes deserialization throw; a null Name becomes an empty string.
			this.Name = info.GetString("Name");
			if (this.Name == null)
			{
				this.Name = String.Empty;
			}
			this.L2D_mod_window = info.GetDouble("L2D_mod_window");
			this.L_mod_window = info.GetDouble("L_mod_window");
			// Each later key is read in its own try block, so a stream without it still loads. The
			// two enums, L_x and IsAttachment then keep their type's default (value 0, 0.0,
			// false), not the values set by the public constructor; for example, L_x stays 0
			// rather than 0.010.
			try
			{
				this.ModuleCalcType = (ePsiThermModuleCalcType)info.GetValue("ModuleCalcType", typeof(ePsiThermModuleCalcType));
			}
			catch
			{
			}
			try
			{
				this.L_x = info.GetDouble("L_x");
			}
			catch
			{
			}
			try
			{
				this.BB2Typ = (eModuleReferencTyp)info.GetValue("BB2Typ", typeof(eModuleReferencTyp));
			}
			catch
			{
			}
			try
			{
				this.IsAttachment = info.GetBoolean("IsAttachment");
			}
			catch
			{
			}
			try
			{
				// A missing or null description both end as an empty string, so Description is not
				// left null after loading.
				this.Description = info.GetString("Description");
				if (this.Description == null)
				{
					this.Description = String.Empty;
				}
			}
			catch
			{
				this.Description = String.Empty;
			}
			try
			{
				this.Version = info.GetString("Version");
			}
			catch
			{
				this.Version = "";
			}
		}
		
		public String Name
		{
			get; set;
		}
		
		public String Description
		{
			get; set;
		}

		public double L2D_mod_window
		{
			get; set;
		}
		
		public double L_mod_window
		{
			get; set;
		}
		
		public double L_x
		{
			get; set;
		}
		
		public ePsiThermModuleCalcType ModuleCalcType
		{
			get;
			set;
		}
		
		public eModuleReferencTyp BB2Typ
		{
			get; set;
		}

		public bool IsAttachment
		{
			get; set;
		}
		
		public String Version
		{
			get; set;
		}
		
		/// <summary>
		/// Maps BB2Typ to a localized label; none, window and any value not listed in the switch
		/// all give the window label.
		/// </summary>
		public String GetReferencTypeName()
		{
			switch (BB2Typ)
			{
				case eModuleReferencTyp.none:
					return Strings.strBB2E_Window;
				case eModuleReferencTyp.window:
					return Strings.strBB2E_Window;
				case eModuleReferencTyp.roof_window:
					return Strings.strBB2E_RoofWindow;
				case eModuleReferencTyp.skylight_dome:
					return Strings.strBB2E_SkylineDome;
				case eModuleReferencTyp.facade:
					return Strings.strBB2E_Facade;
			}
			return Strings.strBB2E_Window;
		}
		
		#region AECProperties Member
		
		/// <summary>
		/// Writes exactly the keys the deserialization constructor reads; a key renamed on only one
		/// side is lost on load, falling back silently for the guarded keys and throwing for Name
		/// and the two module lengths.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("Name", this.Name);
			info.AddValue("Description", this.Description);
			info.AddValue("L2D_mod_window", this.L2D_mod_window);
			info.AddValue("L_mod_window", this.L_mod_window);
			info.AddValue("L_x", this.L_x);
			info.AddValue("ModuleCalcType", this.ModuleCalcType);
			info.AddValue("BB2Typ", this.BB2Typ);
			info.AddValue("IsAttachment", this.IsAttachment);
			info.AddValue("Version", this.Version);
		}
		
		public override object Clone()
		{
			return new PsiModuleProperties(this);
		}
		
		/// <summary>
		/// Copies every field of this class into L but no inherited state, which is why callers run
		/// the base copy first.
		/// </summary>
		private void CopyValues(PsiModuleProperties L)
		{
			L.Name = this.Name;
			L.L2D_mod_window = this.L2D_mod_window;
			L.L_mod_window = this.L_mod_window;
			L.L_x = this.L_x;
			L.ModuleCalcType = this.ModuleCalcType;
			L.BB2Typ = this.BB2Typ;
			L.IsAttachment = this.IsAttachment;
			L.Description = this.Description;
			L.Version = this.Version;
		}
		
		/// <summary>
		/// Copying onto itself does nothing; a null destination or one that is not a
		/// PsiModuleProperties throws. Base values are copied before this class's fields.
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
			PsiModuleProperties dest = destination as PsiModuleProperties;
			if (dest == null)
			{
				throw new BaseArgumentException("destination must be a PsiModuleProperties", "destination");
			}
			base.CopyValuesTo(destination);
			CopyValues(dest);
		}
		
		/// <summary>
		/// An exception from the base reconstruction is logged with its stack trace and not
		/// rethrown, so loading goes on.
		/// </summary>
		public override void OnReconstructReferences()
		{
			try
			{
				base.OnReconstructReferences();
			}
			catch (Exception Exc)
			{
				Logging.Log(this, Exc.StackTrace);
			}
		}
		
		#endregion
		
		#region ICyDialogPageProvider Members
		
		/// <summary>
		/// Returns true after firing both events; any pages come from the event handlers.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			FireAddingDialogPages(eventArgs);
			FireAddedDialogPages(eventArgs);
			return true;
		}
		
		#endregion
		
		#region ICyDialogDefaultsProvider Members
		
		/// <summary>
		/// Returns true only when the event carries a config category; an exception is logged and
		/// gives false.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				bool ret = false;
				if (eventArgs.ConfigCategory != null)
				{
					ret = true;
				}
				return ret;
			}
			catch (Exception Exc)
			{
				Logging.Log(this, Exc.StackTrace);
				return false;
			}
		}
		
		/// <summary>
		/// Returns false whatever the category holds; an exception while reading it is logged and
		/// also gives false.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				CyConfigCategory confCategory = eventArgs.ConfigCategory;

				
				
				return false;
			}
			catch (Exception Exc)
			{
				Logging.Log(this, Exc.StackTrace);
				return false;
			}
		}
		
		#endregion
	}
}
