/*
 * Interactive CAD tool that collects a closed contour of picked points and turns it into a slab
 * element inserted into the document. The first point fixes the reference plane. Later points
 * extend the polygon until the user clicks the first point again, finishes, or a key reports Done,
 * and each of those runs CreateAndInsert. CreateAndInsert flattens and cleans the contour in the
 * plane, asks a subclass for the element, shows its dialog, places it with GetSlabMatrix and
 * inserts it. The slab settings are the first SlabNcBaseProperties in DefaultProps, and subclasses
 * must override NewSlabElement and ResetTool, whose base versions throw.
 */
using System;
using System.Text;
using Brivelin.CyMath;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex.Public;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using DortaRo.Common.Tools;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;


namespace DortaRo.Elements.SlabElements
{
    public  class SlabToolBase : CadTool3dUniversal
    {

 
     
        /// <summary>
        /// Counts transferred points; it is reset to 1 or 0 when the first point defines the
        /// reference plane.
        /// </summary>
        int numberOfPointsInTool = 0;
        SlabNcBaseProperties slabProps;

        /// <summary>
        /// Properties attached to each new slab; SlabProps picks the slab settings out of this
        /// list.
        /// </summary>
        BasePropertiesCollList defaultProps = new BasePropertiesCollList();
     
        /// <summary>
        /// A null reference plane and no working-plane restriction let the first transferred point
        /// define the plane.
        /// </summary>
        public SlabToolBase(Document doc, BFoil foil, String undoText)
            : base(doc, foil, undoText, null, Tool.ExclusiveMode.Exclusive, ToolPolygon.PolyType.Closed)
        {
            this.restrictToWorkingPlane = false;
            this.referencePlane = null;

        }

        /// <summary>
        /// Optional slab settings that take priority in GetSlabMatrix and GetSweepVector; when
        /// null, both fall back to SlabProps. ChangeCursorStyle and CreateAndInsert always use
        /// SlabProps.
        /// </summary>
        public SlabNcBaseProperties CurrentPropsRef
        {
            get { return slabProps; }
            set { slabProps = value; }
        }

        /// <summary>
        /// Maps each contour point into plane coordinates with the given inverse matrix and returns
        /// a closed polygon with positive winding; the tool's own Poly is left unchanged.
        /// </summary>
        protected Poly2 GetLocalPoly2(Matrix34 m34Inv)
        {
            Poly2 poly = new Poly2();
            foreach (Vector3 v in this.Poly.Points)
            {
                Vector2 vLocal = m34Inv.MultPointUV(v);
                int i = poly.Points.Add(vLocal);
            }

            poly.Closed = true;
            poly.Winding = Brivelin.CyMath.Util.WindingRule.Positive;
            return poly;
        }

     

        /// <summary>
        /// The matrix is passed unchanged to GetLocalPoly2, so it must be the inverse plane matrix
        /// here as well; the points are placed at 0 in the third coordinate.
        /// </summary>
        protected Poly3 GetLocalPoly3(Matrix34 m34)
        {
            Poly2 poly2 = GetLocalPoly2(m34);
            Poly3 poly = new Poly3(poly2, 0);
            poly.Closed = true;
            return poly;
        }


        public override void CreateCursor()
        {
            this.cursor = new Cursor3dSlab(this);

        }

   


        /// <summary>
        /// Factory hook for the concrete slab. Because the base version throws, every subclass that
        /// reaches CreateAndInsert must override it, and a null result makes CreateAndInsert insert
        /// nothing.
        /// </summary>
        protected virtual SlabNcBaseElement NewSlabElement(Matrix34 slapEleMat, SlabNcBaseProperties slabProps)
        {
            throw new Exception("override require");
        }


        /// <summary>
        /// Without a reference plane, the plane matrix is first reset to a zero translation. The
        /// offset starts at Distance and is lowered by location: with Distance 3 and Thickness 0.2,
        /// middle gives 2.9, top gives 2.8, and any other location keeps 3. That Z translation is
        /// then combined with the plane matrix, and the method throws when neither CurrentPropsRef
        /// nor SlabProps is set.
        /// </summary>
        public Matrix34 GetSlabMatrix()
        {
           if ( referencePlane == null )
               ReferenceplaneMatrix = Matrix34.Translation(0, 0, 0);
           SlabNcBaseProperties slabProps =  CurrentPropsRef;
            if ( slabProps  == null )
                slabProps = SlabProps;
            double height = slabProps.Distance;
            switch( slabProps.Location )
            {
                case eSlabLocation.middle:
                    height -= 0.5 * slabProps.Thickness;
                break;
                case eSlabLocation.top:
                    height -= slabProps.Thickness;
                    break;
            }
            return Matrix34.Translation(0, 0, height) * ReferenceplaneMatrix;

        }

       /// <summary>
       /// The element gets a Clone() of each default property except entries equal to slabProps.
       /// </summary>
       protected virtual void AddDefaultExtProperties(SlabNcBaseElement slabEle, SlabNcBaseProperties slabProps)
        {
            if ( defaultProps != null )
            {
                if ( defaultProps.Count > 0 )
                {
                    for( int i = 0; i < defaultProps.Count; ++i )
                    {
                        if ( !slabProps.Equals( defaultProps[i]))
                         slabEle.Properties.Add(defaultProps[i].Clone() as BaseProperties);

                    }

                }
            }
        }



        protected virtual void CreateAndInsert()
        {
            try
            {



                // All contour work happens in the reference plane's frame, using a default
                // Matrix34 when no plane exists yet.
                Matrix34 refMat = null;
                if (referencePlane == null)
                    refMat = new Matrix34();
                else
                    refMat = (ReferenceplaneMatrix.Clone() as Matrix34);

                Matrix34 invRefMat = Matrix34.Invert(refMat);

                Poly2 poly2 = new Poly2();
                foreach (Vector3 v3d in this.Poly.Points)
                {
                    Vector2 v = invRefMat.MultPointUV(v3d);
                    int i = poly2.Points.Add(v);

                }
                poly2.Closed = true;
                
                // Cleaning runs before the self-intersection test, so points closer than 1e-6 are
                // merged before the polygon is judged.
                poly2.RemoveDuplicates(1e-6);
                poly2.RemoveUnnecessaryPoints();
         
                // A self-intersecting contour shows a message and ends without inserting, and the
                // picked points stay in Poly.
                if (poly2.IsSelfIntersecting)
                {
                    DialogResult result = System.Windows.Forms.MessageBox.Show(ResourceHelper.GetString("Message_SelfIntersect"), undoText);
                    return;
                }
                // When cleaning removed points, Poly is rebuilt from the cleaned 2D points lifted
                // back onto the plane at local height 0, so later steps use the same contour as
                // the slab.
                if (poly2.Points.Count < Poly.Points.Count)
                {
                    this.Poly.Points.Clear();
                    foreach (Vector2 v in poly2.Points)
                    {

                        int i = this.Poly.Points.Add(refMat.MultPoint(v.x, v.y, 0));
                    }
                }

                // The slab frame sits at the first contour point, with its Z axis along the
                // plane's Z direction.
                Vector3 origin = this.Poly.Points[0];
                Vector3 upDir = refMat.MultNormalNotNormalize(new Vector3(0, 0, 1));
                Matrix34 slabMat = Matrix34.Invert(new PlanePN(origin, upDir).CreateInverseMatrix());

                SlabNcBaseProperties slabProps = this.SlabProps;
                if (slabProps == null)
                    throw new Exception("slabProps are null");
                SlabNcBaseElement slabEle = NewSlabElement(slabMat, slabProps);
                if (slabEle != null)
                {
                    AddDefaultExtProperties(slabEle, slabProps);

                    // The element holds the tool reference during its dialog; it is cleared only
                    // on the insert path.
                    slabEle.universalTool3D = this;

                    if (slabEle.ShowDialog() == DialogResult.OK)
                    {
                        // Insert only slabs with valid thickness!
                        if (slabEle.NcBaseProperties.Thickness > 0.0001)
                        {

                            // Writing the accepted dialog values back into SlabProps makes the
                            // next slab start from them, and GetSlabMatrix reads them unless
                            // CurrentPropsRef is set.
                            this.SlabProps.CopyValuesFrom(slabEle.NcBaseProperties);
                            Matrix34 slabMatGlobal =  GetSlabMatrix();
                            // Expresses the global slab placement relative to the reference plane
                            // before the element's coordinates are transformed.
                            Matrix34 slabMatLocal = Matrix34.Invert(refMat) * slabMatGlobal;
                            slabEle.TransformCoordinates(new Matrix4(slabMatLocal));
                            slabEle.universalTool3D = null;
                            slabEle.ConstructSolidGeometry();
                            

                            OnBeforeInsertToDocument(slabEle);
                            Document.Insert(slabEle, foil, UndoTextRef);
                            OnAfterInsertToDocument(slabEle);
                            ResetElementEdgeBuffer();

                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure, such as a missing SlabProps, is logged and ends the attempt without
                // inserting.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }

        }
        /// <summary>
        /// The base Finish runs first. With at least three points and no abort, the slab is created
        /// and Done returned, leaving Poly as CreateAndInsert left it; otherwise the points are
        /// cleared and the base result returned.
        /// </summary>
        public override Tool.Result Finish(bool aborted)
        {
            Tool.Result retVal = base.Finish(aborted);

            if (aborted == false)
            {
                if (Poly.Points.Count > 2)
                {
                    CreateAndInsert();
                    return Tool.Result.Done;
                }
            }

            this.Poly.Points.Clear();
            return retVal;
        }

        protected override Tool.Result TransferPoint(Vector3 point)
        {
            try
            {
                numberOfPointsInTool++;
                base.TransferPoint(point);

                // The first point only fixes the reference plane. In a 2D view it also becomes the
                // first contour point, replacing whatever Poly held; in other views the plane
                // click is not counted.
                if (this.Referenceplane == null)
                {
                    SetReferencePlane(point);
                    UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.none;
                    UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.crosswire;

                    if ((this.CurrentViewMap as ViewMap2D) != null)
                    {
                        SetTargetPoint(this.CurrentViewMap as ViewMapGeo);

                        numberOfPointsInTool = 1;
                        this.Poly.Points.Clear();
                        int i = this.Poly.Points.Add(targetPoint);

                    }
                    else
                        numberOfPointsInTool = 0;

                }
                else
                {
                    SetTargetPoint(this.CurrentViewMap as ViewMapGeo);

                    // Each later point overwrites the last polygon entry with the computed target
                    // point.
                    if (this.Poly.Points.Count > 0)
                    {
                        int index = this.Poly.Points.Count - 1;
                        this.Poly.Points[index].CopyValuesFrom(targetPoint);
                    }

                }

                if (this.Poly.Points.Count > 2)
                {
                    // Clicking the first point again closes the contour: the last entry, which
                    // repeats the first, is removed before the slab is created and the tool reset.
                    if (this.Poly.Points[0].Equals(CurrentPoint))
                    {
                        this.Poly.Points.RemoveAt(this.Poly.PointCount - 1);
                        this.CreateAndInsert();
                        return this.ResetTool();
                    }
                }



                // Once the first contour point exists, P1 is set and the polygon flag is added to
                // the cursor.
                if ((this.Count == 1))
                {
                    SetTargetPoint(this.CurrentViewMap as ViewMapGeo);

                    P1 = new Vector3(targetPoint);
                    UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.none;
                    UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.crosswire | Cursor3dUniversalFlags.polygon | Cursor3dUniversalFlags.crossWireBoxWithoutCoordinateSymbol;


                }

                return Tool.Result.GoOn;

            }
            catch (Exception ex)
            {
                // Errors are logged and abort the tool.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return Tool.Result.Abort;
            }
        }

        /// <summary>
        /// This method is called by the document when the user pressed a key.
        /// </summary>
        public override Tool.Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
        {

            // The base handler decides first: Done creates the slab and resets the tool, while
            // Abort discards the points. Otherwise Escape is reported as Done without this method
            // creating anything. With at least one point, Z or V may change the slab settings and
            // redraw the cursor.
            Tool.Result retValue = base.OnKeyDown(sender, e, viewMap);


            if (retValue == Tool.Result.Done)
            {
                CreateAndInsert();
                retValue = this.ResetTool();
            }
            else if (retValue == Tool.Result.Abort)
            {
                this.Poly.Points.Clear();
                return retValue;

            }
            else
            {


                if (e.KeyCode == Keys.Escape)
                    return Tool.Result.Done;

                // ChangeCursorStyle
                if ((this.Count > 0))
                {
                    if (this.ChangeCursorStyle(e.KeyCode))
                    {
                        this.ShowCursorInAllViews();

                    }
                }
            }

            return retValue;

        }

        public override void SetStatusbarText()
        {
            base.SetStatusbarText();

            //Change statusbar text during input phase
            if (referencePlane == null)
            {
                // In a 3D view before a plane is chosen, only the plane prompt is shown, without
                // the cursor-style hint.
                if (CurrentViewMap as ViewMap3D != null)
                {
                    Brivelin.CyCore.Application.StatusbarText = ResourceHelper.GetString("Label_Define_ContourPlane");
                    return;
                }

            }
            // Otherwise the prompt follows the number of points, and the cursor-style hint is
            // appended.
            if (this.Count == 0)
            {
                Brivelin.CyCore.Application.StatusbarText = ResourceHelper.GetString("Label_Define_FirstContourPoint");
            }
            else if (this.Count == 1)
            {
                Brivelin.CyCore.Application.StatusbarText = ResourceHelper.GetString("Label_Define_SecondContourPoint");
            }
            else if (this.Count == 2)
            {
                Brivelin.CyCore.Application.StatusbarText = ResourceHelper.GetString("Label_Define_ThirdContourPoint");
            }
            else if (this.Count > 2)
            {
                Brivelin.CyCore.Application.StatusbarText = ResourceHelper.GetString("Label_Define_NextContourPoint");
            }
            Brivelin.CyCore.Application.StatusbarText += ResourceHelper.GetString("Label_ChangeCursorStyle");
        }


        /// <summary>
        /// Z cycles Location through three values and V cycles SweepDirection through two, wrapping
        /// by modulo, so Location value 2 moves to 0. It returns false for other keys or when
        /// SlabProps is null.
        /// </summary>
        public override bool ChangeCursorStyle(Keys keyCode)
        {
            bool retValue = false;
            switch (keyCode)
            {
                case Keys.Z:
                    {
                        SlabNcBaseProperties slabProps = this.SlabProps;
                        if (slabProps != null)
                        {
                            retValue = true;
                            int next = ((int)slabProps.Location + 1) % 3;
                            slabProps.Location = (eSlabLocation)next;
                        }
                    }
                    break;
                case Keys.V:
                    {
                        SlabNcBaseProperties slabProps = this.SlabProps;
                        if (slabProps != null)
                        {
                            retValue = true;
                            int next = ((int)slabProps.SweepDirection + 1) % 2;
                            slabProps.SweepDirection = (eSlabSweepDirection)next;
                        }
                    }
                    break;
            }

         
            return retValue;
        }


        /// <summary>
        /// The SweepVector shows the slab-orientation.
        /// </summary>
        public virtual Vector3 GetSweepVector()
        {
            // CrossSectionHeight serves as the thickness, and null is returned when no slab
            // settings exist, so callers must handle null.
            SlabNcBaseProperties slabProps =  CurrentPropsRef;
            if ( slabProps  == null )
                slabProps = SlabProps;

            if (slabProps != null)
                return slabProps.GetSweepVector(ReferenceplaneMatrix, CrossSectionHeight);
            return null;
        }



      

        /// <summary>
        /// Subclasses must override this; it is reached after a closing click and after a Done key.
        /// </summary>
        protected virtual Tool.Result ResetTool()
        {
            throw new Exception("Override Abstract Function");
            

        }


        /// <summary>
        /// Scans DefaultProps in order and returns the first SlabNcBaseProperties, or null when
        /// there is none.
        /// </summary>
        public SlabNcBaseProperties SlabProps
        {
            get
            {

                foreach (BaseProperties baseProp in defaultProps)
                {
                    SlabNcBaseProperties slabProps = baseProp as SlabNcBaseProperties;
                    if (slabProps != null)
                    {
                        return slabProps;
                    }
                }

                return null;
            }
        }


   
        public BasePropertiesCollList DefaultProps
        {
            get { return defaultProps; }
        }


    }
}
