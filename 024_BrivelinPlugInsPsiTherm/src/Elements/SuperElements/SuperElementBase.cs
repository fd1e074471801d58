using System;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using System.Runtime.Serialization;

namespace Brivelin.PlugIns.PsiTherm.Elements.SuperElements
{
	/// <summary>
	/// Summary description for SuperElementBase.
	/// </summary>
	[Serializable]
	public class SuperElementBase : AECElement, IPsiThermElement
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="SuperElementBase"/> class.
		/// </summary>
		/// <param name="doc">The doc.</param>
		/// <param name="properties">The properties.</param>
		public SuperElementBase(Document doc, SuperElementBaseProperties properties) : base(doc)
		{			
			// The properties are added to the object's property list; the returned index is not
			// used.
			int dummy = objectProps.Add(properties);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SuperElementBase"/> class.
		/// </summary>
		/// <param name="source">The source.</param>
		public SuperElementBase(SuperElementBase source) : base(source)
		{}
		
		/// <summary>
		/// Initializes a new instance of the <see cref="SuperElementBase"/> class.
		/// </summary>
		/// <param name="info">The info.</param>
		/// <param name="context">The context.</param>
		protected SuperElementBase(SerializationInfo info, StreamingContext context) : base(info, context)
		{}		
		#region Base Object Member
		
		/// <summary>
		/// Creates a clone of this AECElement.
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			SuperElementBase newObject = new SuperElementBase(this);
			// The copy gets a new identity; CloneUndo below keeps the source's Guid.
			newObject.objectGuid = Guid.NewGuid();
			return newObject;
		}

		#endregion

		#region AECElement Member

		/// <summary>
		/// Gets a value indicating whether this instance is part of psi therm.
		/// </summary>
		/// <value>
		/// 	<c>true</c> if this instance is part of psi therm; otherwise, <c>false</c>.
		/// </value>
		public bool IsPartOfPsiTherm
		{
			// Always true, so every element of this class counts as part of the add-in.
			get { return true; }
		}

		/// <summary>
		/// Gets a value indicating whether [new calculation is necessary].
		/// </summary>
		/// <value>
		/// 	<c>true</c> if [new calculation is necessary]; otherwise, <c>false</c>.
		/// </value>
		public bool NewCalculationIsNecessary
		{
			// Always true, so any change to such an element calls for a new calculation.
			get {return true;}
		}

		/// <summary>
		/// Called after applying new properties to this element.
		/// </summary>
		/// <param name="eventArgs">Current event args.</param>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
        	base.OnAppliedData (eventArgs);
		}
		
		#endregion

		#region ISerializable Members

		/// <summary>
		/// Makes a copy of this element for undo.
		/// </summary>
		/// <returns></returns>
		public override object CloneUndo()
		{
			return new SuperElementBase(this);
		}

		/// <summary>
		/// Serialization method
		/// </summary>
		/// <param name="info">Serialization info</param>
		/// <param name="context">Serialization context</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData (info, context);
		}

		/// <summary>
		/// Insert particular rep functions.
		/// </summary>
		/// <param name="viewMan">The view man.</param>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			base.Insert2DRep (viewMan);
		}

        /// <summary>
        /// Inserts the 3D viewRep into the viewMan3D.
        /// </summary>
        /// <param name="viewMan">The <see cref="Brivelin.CyCore.ViewMan3D"/> instance containing the viewMan.</param>
	    public override void Insert3DRep(ViewMan3D viewMan)
		{
		}		
		
		#endregion

	}
}
