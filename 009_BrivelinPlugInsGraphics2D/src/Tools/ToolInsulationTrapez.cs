/*
 * Collects four points as two lines and builds a BaseInsulationlineTrapez from them. TransferPoint
 * advances a step counter from 0 to 3, filling line1 and then line2 from currentPoint. The fourth
 * point inserts the object, clears the points and returns Done. The object's line properties come
 * from a clone of a registered BaseLine entry, or from a new instance when none is found, and
 * Properties exposes them for editing.
 */
using System;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PlugIns.Graphics2D.Cursors;

namespace Brivelin.PlugIns.Graphics2D.Tools
{
    public class ToolInsulationTrapez : ToolNPoints
    {
        /// <summary>
        /// Index of the next point to fix, from 0 to 3. It returns to 0 after the fourth point.
        /// </summary>
        private int step = 0;
        private Line2DProperties trapezProp;
        private Line3 line1 = new Line3();
        private Line3 line2 = new Line3();

	#region Construction/Destruction

		//********************************************************************
		public ToolInsulationTrapez(Document doc, BFoil foil, string undoText)
			: base(doc, foil, undoText, null, 0, 5)
		{
			restrictToWorkingPlane = false;

			// The base receives a null cursor, so the tool creates its own here.
			CreateCursor();

            //Create baseline properties
            Line2DProperties prop = (Line2DProperties)Application.BaseProps.FindBaseProperties(typeof(BaseLine), 1);
            // A missing registry entry leaves trapezProp null, and the fallback below then covers
            // it.
            if (prop != null)
                trapezProp = prop.Clone() as Line2DProperties;

            if (trapezProp == null)
                trapezProp = new Line2DProperties(Type.GetType("Brivelin.CyCore.Graphics2D.BaseInsulationlineTrapez"), 1);
		}

    #endregion

        //****************************************************
        protected override Tool.Result TransferPoint(CyMath.Vector3 point)
        {
            // The base processes the point first. Any result other than GoOn is passed through
            // without advancing the step.
            Tool.Result result = base.TransferPoint(point);

            if (result != Tool.Result.GoOn)
                return result;

            // Points are copied from currentPoint rather than from the raw argument.
            switch (this.step)
            {
                //Fixiere P1 der erste Linie
                case 0: line1.p1.CopyValuesFrom(currentPoint);                
                    step = 1;
                    break;
                
                //Fixiere P2 der erste Linie
                case 1: line1.p2.CopyValuesFrom(currentPoint);                   
                    step = 2;
                    break;
                
                //Fixiere P1 der zwieten Linie
                case 2: line2.p1.CopyValuesFrom(currentPoint);                    
                    step = 3;
                    break;

                //Fixiere P2 der zwieten Linie
                case 3:  line2.p2.CopyValuesFrom(currentPoint);                    
                        
                        // Runs only after line2.p2 is filled, so both lines are complete.
                        addIB();

                        // Clearing the points and resetting the step lets the next click start a
                        // new object.
                        Points.Clear();
                        step = 0;
                        result = Tool.Result.Done;
                    break;
            }

            return result;
        }

        private void addIB()
        {

            // Removes the cursor drawing before the object is inserted.
            this.UpdateAllViews(ViewUpdateReason.ClearCursor);

            // Stays false when the start view is not a 2D view.
            bool pvs = false;
            ViewMan2D vm2 = this.startViewMap.ViewMan as ViewMan2D;

            if (vm2 != null)
                pvs = vm2.PrefersViewSpecific;

            BaseInsulationlineTrapez ib = new BaseInsulationlineTrapez(base.Document, pvs, this.line1, this.line2, trapezProp);

            if (ib == null)
                return;

            // A view-specific object goes only into the view map where the tool started. Any other
            // object goes onto the foil. Both inserts use undoText.
            if (ib.IsViewSpecific)
                document.InsertExclusively(ib, startViewMap, undoText);
            else
                document.Insert(ib, foil, undoText);
         
        }
        
        //********************************************************************
        protected void CreateCursor()
        {
            cursor = new CursorInsulationTrapez(this);
        }

        //********************************************************************
        // Properties
        //********************************************************************
        public int Step
        {
            get { return step; }
        }

        public CyMath.Geo3D.Line3 Line1
        {
            get { return line1; }
        }

        //Do it internal
        internal Line2DProperties TrapezProperties
        {
            get { return trapezProp; }
        }
        
        /// <summary>
        /// Unlike Line1, this can be replaced. TransferPoint writes into whichever instance line2
        /// holds when the third and fourth points arrive.
        /// </summary>
        public CyMath.Geo3D.Line3 Line2
        {
            get { return line2; }            
            set { line2 = value; }
        }

        //********************************************************************
        public override BasePropertiesCollList Properties
        {
            get
            {
                // A fresh list holding only trapezProp is built on each read, so edits to the list
                // reach the tool's own properties object.
                BasePropertiesCollList list = new BasePropertiesCollList();

                int ix = list.Add(this.trapezProp);
				
                return list;
            }
        }
    }
}
