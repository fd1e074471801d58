/*
 * A text child used for roof sections that adds only cloning and localized type names to
 * BChildText.
 */
namespace Brivelin.AECPlus.Elements.Roof
{
    #region Using Directives

    using System;
    using System.Runtime.Serialization;
    using System.Windows.Forms;

    using Brivelin.MeltaBex;
    using Brivelin.MeltaBex.Public;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Geo3D;
    using Brivelin.CySolid;
    using Brivelin.CyGUI.Base;
    using Brivelin.CyCore;
    using Brivelin.CyCore.V2D;
    using Brivelin.CyCore.Text;
    using Brivelin.PrilaZo;
    using Brivelin.CyAEC.Elements;

    using Brivelin.AECPlus.Elements.Common;
    using ResourceHelper = Brivelin.AECPlus.ResourceHelper;
    #endregion

    [Serializable]
    public class BRoofSectionText : BChildText
    {
        #region Constructors

        public BRoofSectionText(Document doc,
                                BaseObject parentObject,
                                IView view,
                                Brivelin.CyCore.Text.TextProperties properties)
            : base(doc, parentObject, view, properties, true, typeof(BRoofSectionText), 0)
        {
        }

        public BRoofSectionText(BRoofSectionText source)
            : base(source)
        {
        }
#endregion

#region Serialization

        protected BRoofSectionText(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

#endregion

#region Methods

        public override object Clone()
        {
            // Clone gives the copy a new guid and a null Parent, so it has to be attached before
            // it belongs to a tree. CloneUndo does neither step.
            BRoofSectionText clone = new BRoofSectionText(this);
            clone.objectGuid = Guid.NewGuid();
            clone.Parent = null;
            return clone;
        }

        public override object CloneUndo()
        {
            return new BRoofSectionText(this);
        }

        /// <summary>
        /// The Capitalized, Lower and Short cases each look up their own resource string. Every
        /// other case is answered by the base.
        /// </summary>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                default:
                    return base.GetTypeName(nameCase);
                case TypeNameCase.Capitalized:
                    return ResourceHelper.GetString(59495);    //roof section text
                case TypeNameCase.Lower:
                    return ResourceHelper.GetString(58383);    //roof section text
                case TypeNameCase.Short:
                    return ResourceHelper.GetString(57169);    //roof section text
            }
        }

        #endregion
    }
}
