using System;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Editing.AssignProperties
{
	/// <summary>
	/// Data of the page ChooseSourceProps: the source object whose property values are assigned
	/// to the targets chosen on the ChooseTarget page.
	/// </summary>
	public class ChooseSourcePropsData : CyDialogData
	{
		#region Private Fields

		private IBaseObject _sourceObject;

		#endregion


		#region Construction

		/// <summary>Constructor.</summary>
		public ChooseSourcePropsData(IBaseObject sourceObject)
		{
			_sourceObject = sourceObject;
		}

		/// <summary>Copy constructor.</summary>
		public ChooseSourcePropsData(ChooseSourcePropsData source)
			: base(source)
		{
			_sourceObject = source._sourceObject;
		}

		#endregion


		#region Public Properties

		/// <summary>The object whose property values are assigned.</summary>
		public IBaseObject SourceObject
		{
			get { return _sourceObject; }
		}

		#endregion


		#region Public Methods

		/// <summary>Copies the values into another ChooseSourcePropsData; the source object is shared.</summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if(null == destination)
				throw new BaseArgumentNullException("destination");
			var dest = destination as ChooseSourcePropsData;
			if(null == dest)
				throw new BaseArgumentException("destination has unsupported type", "destination");
			dest._sourceObject = _sourceObject;
		}

		public override object Clone()
		{
			return new ChooseSourcePropsData(this);
		}

		#endregion
	}
}
