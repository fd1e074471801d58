using System;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.Text;

namespace Brivelin.PlugIns.PsiTherm3D.Views
{
	/// <summary>
	/// Summary of SectionViewText.
	/// </summary>
	[Serializable]
	public class SectionViewText : BChildText
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="doc"></param>
        /// <param name="parentObject"></param>
        /// <param name="view"></param>
        /// <param name="properties"></param>
		public SectionViewText(Document doc, BaseObject parentObject, IView view,
	        TextProperties properties, int childTextIndex)
			: base(doc, parentObject, view, properties, true, typeof(SectionViewText), 0, childTextIndex)
		{
            // Visible also in Fixed Section - Pagemanager is currently not supported
            drawingPriority = 20;

            // View-specific text belongs to this view only, so it is printed with the view rather
            // than with the model.
            IsViewSpecific = true; // For print
        }

		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="source"></param>
		public SectionViewText(SectionViewText source)
			: base(source)
		{
		}

		protected SectionViewText(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}

        public override Object Clone()
        {
            // Only Clone gets a new Guid. CloneUndo below keeps the Guid, so an undo copy still
            // refers to the same object.
            return new SectionViewText(this) { objectGuid = Guid.NewGuid() };
            // clone needs Guid - otherwise Document.Update could not work properly
        }
        public override Object CloneUndo()
        {
            return new SectionViewText(this);
        }

        // begin Brivelin.CyGUI.Base.IUserTyped
        public override string GetTypeName(TypeNameCase nameCase)
        {
            // The three cases come from resources, so the names follow the active language. Any
            // other case falls back to the base name.
            switch (nameCase)
            {
                case TypeNameCase.None:
                    return ResourceHelper.GetString("1000_SectionView");
                case TypeNameCase.LowerSingular:
                    return ResourceHelper.GetString("1001_sectionView");
                case TypeNameCase.LowerPlural:
                    return ResourceHelper.GetString("1002_sectionViews");
                default:
                    return base.GetTypeName(nameCase);
            }
        }
        // end Brivelin.CyGUI.Base.IUserTyped
    }
}
