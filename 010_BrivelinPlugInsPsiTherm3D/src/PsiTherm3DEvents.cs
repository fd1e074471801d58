/*
 * Defines PsiEventArgs, which bundles a sender, a payload, a slot for data passed back and an
 * optional description. It also defines two delegate types inside PsiTherm3DEvents that take these
 * arguments, one for calculation-property changes and one for drawing-property changes.
 */
using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;

using Brivelin.CyCore;
using Brivelin.CyCore.Views;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.Tools;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;

using System.Windows.Forms;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;


namespace Brivelin.PlugIns.PsiTherm3D
{
    public class PsiEventArgs
    {
        public Object sender;
        public Object data;
        public Object returnedData;
        public ePsiEventArgsDescription description;

        /// <summary>
        /// This constructor leaves description at its enum default, and neither constructor sets
        /// returnedData, so it stays null unless assigned afterwards.
        /// </summary>
        public PsiEventArgs(Object sender, Object data)
        {
            this.sender = sender;
            this.data = data;
        }
        public PsiEventArgs(Object sender, Object data, ePsiEventArgsDescription des)
        {
            this.sender = sender;
            this.data = data;
            this.description = des;
        }
    }

    public class PsiTherm3DEvents
    {
        public PsiTherm3DEvents()
        { }

        public delegate void OnChangeCalculatePropertiesEventHandler(PsiEventArgs args);

        public delegate void OnChangeDrawingPropertiesEventHandler(PsiEventArgs args);
    }
}
