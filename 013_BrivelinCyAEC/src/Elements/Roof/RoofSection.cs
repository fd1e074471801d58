/*
 * Models one section of a roof: its section type, an ordered list of creases, jamb/sill and
 * inferior-purlin settings, a ridge purlin, a reference edge, attached dormers and optional wall
 * info. Setting Type discards the current creases and rebuilds preset ones. The copy constructor,
 * CopyFields and the serialization pair carry this state across. Deserialization and
 * CopyValuesTo/CopyValuesFrom then tie the jamb/sill settings to the first crease. Height queries
 * copy the creases into a temporary GarmeZo section, and dialog defaults go to and from a
 * configuration subcategory.
 */
using System;
using System.Text;
using System.Diagnostics;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI.Base;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;

namespace Brivelin.CyAEC.Elements.Roof
{
    [Serializable]
    public class RoofSection : ICloneable,
        System.Runtime.Serialization.ISerializable,
        ICyDialogDefaultsProvider
    {
        #region Variables Definition

        /// <summary>
        /// Current section type. The constructors, CopyFields and ReadDefaults write it directly;
        /// only the Type setter also rebuilds the crease list.
        /// </summary>
        RoofSectionType type;
        /// <summary>
        /// Ordered creases of the section. SetParents, CopyValuesTo/From and deserialization index
        /// element 0, so they need at least one crease.
        /// </summary>
        protected RoofCreaseList roofCreases;
        JampSillProperties jampSillProps = new JampSillProperties();
        JampSillInfPurlinProperties jampPurlProps = new JampSillInfPurlinProperties();
        TemplatePurlin mRidgePurlin = new TemplatePurlin();
        CyMath.Geo3D.Line3 mRefLine;//稜角線
        double mRidgeCutProjection;
        
        /// <summary>
        /// Dormer GUIDs. GetObjectData rebuilds this list from mTheDormers, and deserialization
        /// restores only this list, not the dormer objects.
        /// </summary>
        internal GuidCollList mTheDormerGuids = new GuidCollList();
        internal BaseObjectCollList mTheDormers = new BaseObjectCollList();
        
        RoofSectionWallInfo mWallInfo;//專案-山牆
        RoofSection mOppositeSection;

        /// <summary>
        /// Owning object. CreateClonedSectionWithOneSectionRoof expects it to be a BaseRoof and
        /// otherwise builds fresh roof properties.
        /// </summary>
        BaseObject mParent;
        /// <summary>
        /// Not written by GetObjectData and not read back by the deserialization constructor, so a
        /// restored section starts without a dialog page.
        /// </summary>
        [NonSerialized]
        CyDialogPage mDialogPage;

        #endregion



        #region Constructor Methods
		
        public RoofSection(CyMath.Geo3D.Line3 refLine)
        {
            // Default section starts as Hipped with exactly one crease from NewCrease, and its
            // ridge purlin is 0.12 by 0.12.
            type = RoofSectionType.Hipped;
            mRidgePurlin.Size.x = 0.12;
            mRidgePurlin.Size.y = 0.12;

            roofCreases = new RoofCreaseList(1);
            this.roofCreases.Add(this.NewCrease());
            // Copies the line, so later changes to the caller's refLine do not move this section.
            mRefLine = new CyMath.Geo3D.Line3(refLine);

            // Failing to load the localized purlin names is only logged with the stack trace;
            // construction still completes and the names keep their prior values.
            try
            {
                this.jampPurlProps.Purlin.Name = ResourceHelper.GetString("String.InferiorPurlin");
                mRidgePurlin.Name = ResourceHelper.GetString("String.Ridge.PurlinName");
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }
        }
	
        public RoofSection(CyMath.Geo3D.Line3 refLine, RoofSectionType sectionType)
        {
            type = sectionType;
            mRidgePurlin.Size.x = 0.12;
            mRidgePurlin.Size.y = 0.12;
            mRefLine = new CyMath.Geo3D.Line3(refLine);
            // The number passed to RoofCreaseList grows with the type: 1 for the single-crease
            // types, 2 for Mansard and HippedGableEndWithHole, 3 for MansardEx. No creases are
            // added here, unlike the single-argument constructor.
            switch (type)
            {
                case RoofSectionType.Hipped:
                case RoofSectionType.GableEnd:
                case RoofSectionType.HippedGableEnd:
                    roofCreases = new RoofCreaseList(1);
                    break;
                case RoofSectionType.Mansard:
                case RoofSectionType.HippedGableEndWithHole:
                    {
                        roofCreases = new RoofCreaseList(2);
                    }
                    break;
                case RoofSectionType.MansardEx:
                    {
                        roofCreases = new RoofCreaseList(3);
                    }
                    break;
            }
        }


        public RoofSection(RoofSection source)
        {
            mRidgePurlin = source.mRidgePurlin.Clone() as TemplatePurlin;
            mRidgeCutProjection = source.mRidgeCutProjection;
            // The opposite section is shared by reference, not cloned, so both copies point at the
            // same neighbour.
            OppositeSection = source.OppositeSection;
            type = source.type;
            mRefLine = new CyMath.Geo3D.Line3(source.mRefLine);
            jampPurlProps = source.jampPurlProps.Clone() as JampSillInfPurlinProperties;
            roofCreases = source.roofCreases.Copy();
            // A new dormer list is only made when the source has dormers. Otherwise the field
            // initializer's empty list stays.
            if (0 < source.mTheDormers.Count)
            { mTheDormers = new BaseObjectCollList(source.mTheDormers); }
            // Wall info is deep-copied through its copy constructor so edits to the clone do not
            // reach the source. The clone's parent stays unset.
            if (source.mWallInfo != null)
            { this.mWallInfo = new RoofSectionWallInfo(source.mWallInfo); }
            else
            { this.mWallInfo = null; }
        }

        public RoofSection(System.Runtime.Serialization.SerializationInfo info,
		System.Runtime.Serialization.StreamingContext context)
        {
            type = (RoofSectionType)info.GetValue("Type", typeof(RoofSectionType));
            roofCreases = (RoofCreaseList)info.GetValue("RoofCreases", typeof(RoofCreaseList));
            
			// Creases come back without a link to their owner, so each is pointed at this section
			// before anything uses them.
			foreach (RoofCrease crease in roofCreases)
			{
			    crease.ParentSection = this;
			}
	 
            mRefLine = (CyMath.Geo3D.Line3)info.GetValue("RefLine", typeof(CyMath.Geo3D.Line3));
            jampPurlProps = (JampSillInfPurlinProperties)info.GetValue("JampPurlProps", typeof(JampSillInfPurlinProperties));
            jampSillProps = (JampSillProperties)info.GetValue("JampSillProps", typeof(JampSillProperties));

            // The jamb/sill settings are tied to the first crease. This assumes the stored crease
            // list is non-empty.
            jampPurlProps.ParentCrease = roofCreases[0];
            jampSillProps.ParentCrease = roofCreases[0];
            mRidgePurlin = (TemplatePurlin)info.GetValue("RidgePurlin", typeof(TemplatePurlin));
            mRidgeCutProjection = (double)info.GetValue("RidgeCutProjection", typeof(double));
            // Only the GUIDs come back here. mTheDormers stays the empty list from its
            // initializer.
            mTheDormerGuids = (GuidCollList)info.GetValue("TheDormersGuid", typeof(GuidCollList));
            mWallInfo = (RoofSectionWallInfo)info.GetValue("WallInfo", typeof(RoofSectionWallInfo));
        }

        #endregion

        /// <summary>
        /// Returns false only when the event carries no config category. A missing default
        /// subcategory still returns true with nothing changed, and the results of the nested reads
        /// do not affect the return value.
        /// </summary>
        public virtual bool ReadDefaults (CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory cfgCategory = eventArgs.ConfigCategory;
            if (cfgCategory != null)
            {
                CyConfigCategory defaultCategory = cfgCategory.FindCategory(Structure.DefaultCategoryName);
                if (defaultCategory != null)
                {
														
                    // Sets the field, not the Type property, so reading a type from defaults does
                    // not rebuild the crease list. A missing option falls back to Hipped.
                    CyConfigOption option = defaultCategory.Options["Type"];
                    if ((option != null) && (option.Value != null))
                    { type = (RoofSectionType)option.Value; }
                    else
                    { type = RoofSectionType.Hipped; }

                    bool success1 = jampPurlProps.ReadDefaults(eventArgs);
                    bool success2 = this.jampSillProps.ReadDefaults(eventArgs);

                    mRidgePurlin.CatName = Structure.DefaultCategoryName;
                    bool success3 = mRidgePurlin.ReadDefaults(eventArgs);

                    // A missing RidgeCutProjection option resets the projection to 0.0 rather than
                    // keeping the current value.
                    option = defaultCategory.Options["RidgeCutProjection"];
                    if ((option != null) && (option.Value != null))
                    { mRidgeCutProjection = (double)option.Value; }
                    else
                    { mRidgeCutProjection = 0.0; }
                }
            }
            else
            { return false; }

            return true; 			
        }
		
        /// <summary>
        /// Creates the default subcategory when it is absent, so a later ReadDefaults finds it.
        /// Like ReadDefaults, it returns false only when there is no config category.
        /// </summary>
        public virtual bool WriteDefaults (CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory cfgCategory = eventArgs.ConfigCategory;
            if (cfgCategory != null)
            {
                CyConfigCategory defaultCategory = cfgCategory.FindCategory(Structure.DefaultCategoryName);
                if (defaultCategory == null)
                {
                    defaultCategory = new CyConfigCategory(Structure.DefaultCategoryName);
                    cfgCategory.Categories.Add(defaultCategory);
                }

                // The type is stored as its integer value. ReadDefaults unboxes that integer
                // straight back into RoofSectionType.
                CyConfigOption option = defaultCategory.Options["Type", true];
                if (option != null)
                { option.Value = (int)type; }

                bool success1 = jampPurlProps.WriteDefaults(eventArgs);
                bool success2 = this.jampSillProps.WriteDefaults(eventArgs);
                // The ridge purlin's category name is set before writing so its options land in
                // the same default subcategory as the section's.
                mRidgePurlin.CatName = Structure.DefaultCategoryName;
                bool success3 = mRidgePurlin.WriteDefaults(eventArgs);
                option = defaultCategory.Options["RidgeCutProjection", true];
                if (option != null)
                { option.Value = mRidgeCutProjection; }			
            }
            else
            { return false; }

            return true;
        }

        #region ICloneable Members
		
        /// <summary>
        /// Deep-copies through the copy constructor, so it shares that constructor's handling of
        /// the opposite section, parent and dormers.
        /// </summary>
        public virtual object Clone()
        { return new RoofSection(this); }
		
        #endregion
		
        #region Fields Description
        
	    public TemplatePurlin RidgePurlin
	    {
	        get { return mRidgePurlin; }
	    }

        public RoofSectionWallInfo WallInfo
        {
            get { return mWallInfo; }
            set { mWallInfo = value; }
        }

	    public TemplatePurlin InferiorPurlin
	    {
	        get { return jampPurlProps.Purlin; }
	        set { jampPurlProps.Purlin = value; }
	    }

	    public double InferiorPurlinWidth
	    {
	        // Size.x is read as the width and Size.y as the height, the same axes the constructors
	        // use to set the ridge purlin to 0.12 by 0.12.
	        get { return InferiorPurlin.Size.x; }
	        set { InferiorPurlin.Size.x = value; }
	    }

	    public double InferiorPurlinHeight
	    {
	        get { return InferiorPurlin.Size.y; }
	        set { InferiorPurlin.Size.y = value; }
	    }

	    public JampSillProperties JampSillProps
	    {
	        get { return jampSillProps; }
	        set { jampSillProps = value; }
	    }

	    public JampSillInfPurlinProperties JampPurlProps
	    {
	        get { return jampPurlProps; }
	        set { jampPurlProps = value; }
	    }

	    public CyMath.Geo3D.Line3 ReferenceEdge
	    {
	        // Returns the stored line itself, so changing the returned line moves this section's
	        // edge. The setter, by contrast, keeps a copy.
	        get { return mRefLine;}
            set { mRefLine = new CyMath.Geo3D.Line3(value); }
	    }

	    public RoofSection OppositeSection
	    {
	        get { return mOppositeSection; }
	        set { mOppositeSection = value; }
	    }

	    #endregion

	    #region Operations Description

        public virtual RoofCrease NewCrease() 
        { return new RoofCrease(this); }

	    public RoofSectionType Type
	    {
	        get { return type; }
	        set 
            { 
                // Assigning the current type is a no-op, which keeps hand-edited creases. Any real
                // change clears every crease first, so earlier heights, pitches and overhangs are
                // lost.
                if (type == value) return;

                type = value;

                roofCreases.Clear();

                RoofCrease crease;
                int index;
                // Pitches are in radians: PI/4 is 45°, PI/3 is 60°, PI/6 is 30° and PI/2 is 90°.
                // For example, Mansard gets a 60° crease at height 0.5 with overhang 0.5, then a
                // 30° crease at 2.9 with no overhang. A type not listed leaves the list empty.
                switch (type)
                {
                    case RoofSectionType.Hipped:
                        crease = NewCrease();
                        crease.Height = 0.5;
                        crease.Pitch = Math.PI / 4;
                        crease.Overhang = 0.5;
                        roofCreases.Add(crease);
                        break;
                    case RoofSectionType.Mansard:
                        {
                            crease = NewCrease();
                            crease.Height = 0.5;
                            crease.Pitch = Math.PI / 3;
                            crease.Overhang = 0.5;
                            index = this.roofCreases.Add(crease);

                            crease = NewCrease();
                            crease.Height = 2.9;
                            crease.Pitch = Math.PI / 6;
                            crease.Overhang = 0;
                            index = this.roofCreases.Add(crease);
                            break;
                        }
                    case RoofSectionType.MansardEx:
                        {
                            crease = NewCrease();
                            crease.Height = 0.5;
                            crease.Pitch = Math.PI * 25.0/180; //25度
                            crease.Overhang = 0.5;
                            index = this.roofCreases.Add(crease);

                            crease = NewCrease();
                            crease.Height = 1.0;
                            crease.Pitch = Math.PI / 3;
                            crease.Overhang = 0;
                            index = this.roofCreases.Add(crease);

                            crease = NewCrease();
                            crease.Height = 3.0;
                            crease.Pitch = Math.PI / 6;
                            crease.Overhang = 0;
                            roofCreases.Add(crease);
                            break;
                        }
                    // A gable end is one vertical crease (90°) at height 0 with a 0.6 overhang.
                    case RoofSectionType.GableEnd:
                        crease = NewCrease();
                        crease.Height = 0;
                        crease.Pitch = Math.PI / 2;
                        crease.Overhang = 0.6;
                        index = this.roofCreases.Add(crease);
                        break;
                    case RoofSectionType.HippedGableEnd:
                        crease = NewCrease();
                        crease.Height = 3.0;
                        crease.Pitch = Math.PI / 4;
                        crease.Overhang = 0.5;
                        index = this.roofCreases.Add(crease);
                        break;
                    case RoofSectionType.HippedGableEndWithHole:
                        {
                            crease = NewCrease();
                            crease.Height = 2.9;
                            crease.Pitch = Math.PI / 4;
                            crease.Overhang = 0.5;
                            index = this.roofCreases.Add(crease);

                            crease = NewCrease();
                            crease.Height = 3.5;
                            crease.Pitch = Math.PI / 2;
                            crease.Overhang = 0.2;
                            index = this.roofCreases.Add(crease);
                            break;
                        }
                }
            }
	    }	

        public RoofCreaseList RoofCreases
        {
            get { return roofCreases; }
        }

        public double RafterRidgeCutProjection
	    {
	        get { return mRidgeCutProjection; }
	        set { mRidgeCutProjection = value; }
	    }

	    public BaseObject ParentObject
	    {
	        get { return mParent; }
	        set { mParent = value; }
	    }

        public CyDialogPage DialogPage
        {
            get { return mDialogPage; }
            set { mDialogPage = value; }
        }

        internal BaseObjectCollList TheDormers
        { get { return mTheDormers; } }

        /// <summary>
        /// Raises the inferior purlin's support height and every crease by the same z. A negative z
        /// lowers them.
        /// </summary>
        public void MoveZ(double z)
        {
            if (InferiorPurlin != null) InferiorPurlin.SuppHeight += z;
            foreach (RoofCrease crease in RoofCreases)
            { crease.MoveZ(z); }
        }

        /// <summary>
        /// Only the object list is updated. The matching GUID is added when GetObjectData next
        /// rebuilds mTheDormerGuids.
        /// </summary>
        public virtual void AddDormer(BaseDormer dormer)
        {
            int index = mTheDormers.Add(dormer);
        }

        /// <summary>
        /// Builds a standalone single-section roof around a clone of this section. The clone gets a
        /// fixed width per crease and a new roof made from the parent roof's style.
        /// </summary>
        public virtual RoofSection CreateClonedSectionWithOneSectionRoof()
        {
            //1.Clone section
            RoofSection clonedSection = this.Clone() as RoofSection;
            if (clonedSection == null)
                throw new BaseArgumentNullException("ClonedSection");
            
            //2.modify ispaceSpan
            for (int i = 0; i < clonedSection.RoofCreases.Count; i++)
            {
                // Indexing both lists with the same i works because the clone copied this
                // section's creases, so the counts match.
                RoofCrease origCrease = this.RoofCreases[i];
                if (origCrease.CreaseReference != null)
                {
                    // Widths of 3.0 or less fall back to 3.0. A reference width of 4.2 is kept as
                    // 4.2, while 2.5 becomes 3.0.
                    if (3.0 < origCrease.CreaseReference.Width)
                    {
                        clonedSection.RoofCreases[i].FixWidth = origCrease.CreaseReference.Width;
                    }
                    else
                    //  寬度不大於3使用預設值3
                    {
                        clonedSection.RoofCreases[i].FixWidth = 3.0;
                    }
                }
                else
                //  為空使用預設值3
                {
                    clonedSection.RoofCreases[i].FixWidth = 3.0;
                }
            }

            //3.Create property
            RoofStyleProperties prop = null;
            BaseRoof roof = null;
            if (this.ParentObject != null)
            {
                roof = this.ParentObject as BaseRoof;
            }
            if (roof != null)
            {
                RoofStyleProperties ownerProperty = roof.Properties[0] as RoofStyleProperties;
                if (ownerProperty != null)
                {
                    
                    // Starts from a clone of the parent roof's first property and empties its
                    // sections, so the new roof holds only the cloned section.
                    prop = ownerProperty.Clone() as RoofStyleProperties;
                    prop.RoofSections.Clear();
                }
            }
            if (prop == null)
            { prop = new RoofStyleProperties(); }
            
            //4.Add section
            int index = prop.RoofSections.Add(clonedSection);
            // Without a parent roof the clone is added to fresh properties but keeps the parent it
            // copied.
            if (roof != null)
            { clonedSection.ParentObject = roof.NewRoof(prop, false) as BaseRoof; }
            
            return clonedSection;
        }

        protected void ClearDormerFields()
        {
            this.mTheDormers.Clear();
            this.mTheDormerGuids.Clear();
        }

        /// <summary>
        /// Builds one GarmeZo crease per crease and links the two both ways. This replaces each
        /// source crease's CreaseReference, so later readers of CreaseReference (such as the width
        /// check above) see the destination's creases.
        /// </summary>
        public static void CopyValuesTo(RoofSection src, GarmeZo.GarmeZoSection des)
        {
            foreach (RoofCrease crease in src.RoofCreases)
            {
                GarmeZo.GarmeZoCreaseBase creaseBase = crease.CreateGarmeZoCrease(des);
                crease.CreaseReference = creaseBase;
                crease.ParentSection = src;
                creaseBase.CreaseDataReference = crease;
                des.AddCrease(creaseBase);
            }
        }

        public virtual void SetParents()
        {
            // Needs at least one crease. All creases are then re-linked to this section and asked
            // to rebuild their references.
            jampPurlProps.ParentCrease = jampSillProps.ParentCrease = this.RoofCreases[0];
            foreach (RoofCrease crease in this.RoofCreases)
            {
                crease.ReconnectPurlins();
                crease.ParentSection = this;
                crease.OnReconstructReferences();
            }
        }

        public virtual void CalcCreases()
        {
        }

        public virtual void InitCreasesOfSection()
        { 
        }

        /// <summary>
        /// Returns false with height 0 when the computation fails or throws. As a side effect,
        /// every crease's CreaseReference is left pointing at the temporary section.
        /// </summary>
        public bool ComputeHeightInDistance(double distanceY, out double height)
        {
            height = 0;
            try
            {
                GarmeZo.GarmeZoSection tmp = new GarmeZo.GarmeZoSection(this.ReferenceEdge);
                RoofSection.CopyValuesTo(this, tmp);
                DoubleObject doubleObj = new DoubleObject();
                bool success = tmp.ComputeHeightInDistance(distanceY, doubleObj);
                if (success == true)
                {
                    height = doubleObj.Value;
                }
                return success;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Changes the stored line's endpoints in place, so anyone holding the line from
        /// ReferenceEdge sees the move.
        /// </summary>
        internal void TransformReferenceEdge(Matrix34 matrix)
        {
            mRefLine.p1 = matrix.MultPoint(mRefLine.p1);
            mRefLine.p2 = matrix.MultPoint(mRefLine.p2);
        }

        public Poly3List GetSurfaces()
        {
            Poly3List polyList = new Poly3List();
            foreach (RoofCrease crease in this.RoofCreases)
            {
                foreach (CyMath.Geo3D.Poly3 poly in crease.GetSurfaces())
                {
                    // The cast throws if a crease gives a surface that is not a GarmeZoSurface.
                    GarmeZo.GarmeZoSurface surface = (GarmeZo.GarmeZoSurface)poly;
                    polyList.Add(surface);
                }
            }
            return polyList;
        }
		
        /// <summary>
        /// Unlike the copy constructor, this also deep-copies the jamb/sill properties. Parent,
        /// opposite section and dormer GUIDs are not copied.
        /// </summary>
        private static void CopyFields(RoofSection target, RoofSection source)
        {
            target.type = source.type;
            target.mRefLine = source.mRefLine.Clone() as CyMath.Geo3D.Line3;
            target.mRidgePurlin = source.mRidgePurlin.Clone() as TemplatePurlin;
            target.mRidgeCutProjection = source.mRidgeCutProjection;

            target.jampPurlProps = source.jampPurlProps.Clone() as JampSillInfPurlinProperties;
            target.jampSillProps = source.jampSillProps.Clone() as JampSillProperties;
            //創造-屋架
            int postCount = source.roofCreases.Count;
            // Creases are only recreated when the counts differ. Otherwise the target's own
            // creases are kept and overwritten value by value.
            if (target.roofCreases.Count != postCount)
            {
                target.roofCreases = new RoofCreaseList();
                for (int ip = 0; ip < postCount; ip++)
                { int index = target.roofCreases.Add(target.NewCrease()); }
            }

            //-根據上面屋架的結果，進一步進行每根屋架元件內容創設
            for (int i = 0; i < postCount; i++)
            { target.roofCreases[i].CopyValuesFrom(source.roofCreases[i]); }

            //-複製老虎窗
            if (source.mTheDormers != null)
            {
                // The dormer list is new but holds the same dormer objects. Each entry is cast to
                // BaseDormer.
                target.mTheDormers = new BaseObjectCollList();
                foreach (BaseDormer d in source.mTheDormers) { target.mTheDormers.Add(d); }
            }

            //-進一步考慮 wallInfo
            if (source.mWallInfo != null)
            { target.mWallInfo = new RoofSectionWallInfo(source.mWallInfo); }
        }

        public virtual void CopyValuesTo(RoofSection destination)
        {
            if (destination == null)
                throw new BaseArgumentNullException("Destination");

            // Copying onto itself returns early so CopyFields does not overwrite fields with
            // clones of themselves.
            if (destination == this)
                return;

            RoofSection.CopyFields(destination, this);
            // CopyFields replaces the jamb/sill objects with clones, so they must be re-tied to
            // the destination's first crease afterwards.
            destination.jampPurlProps.ParentCrease = destination.RoofCreases[0];
            destination.jampSillProps.ParentCrease = destination.RoofCreases[0];
        }

        public void CopyValuesFrom(RoofSection source)
        {
            if (source == null)
                throw new BaseArgumentNullException("Destination");

            if (source == this)
                return;

            RoofSection.CopyFields(this, source);
            jampPurlProps.ParentCrease = this.RoofCreases[0];
            jampSillProps.ParentCrease = this.RoofCreases[0];
        }

        public virtual void GetObjectData(System.Runtime.Serialization.SerializationInfo info,
		System.Runtime.Serialization.StreamingContext context)
        { 
            // Rebuilds the GUID list from the current dormers so the stored GUIDs match the
            // objects. Each dormer is cast to BaseObject.
            mTheDormerGuids = new GuidCollList();
			foreach (IBaseObject obj in mTheDormers)
			{
			    BaseObject temp = (BaseObject)obj;
			    int index = mTheDormerGuids.Add(temp.ObjectGuid);
			}
		    // These keys must match the names read by the deserialization constructor.
		    info.AddValue("Type", type);
		    info.AddValue("RoofCreases", roofCreases);
		    info.AddValue("RefLine", mRefLine);		
		    info.AddValue("JampPurlProps", jampPurlProps);
		    info.AddValue("JampSillProps", jampSillProps);
		    info.AddValue("RidgePurlin", mRidgePurlin);
		    info.AddValue("RidgeCutProjection", mRidgeCutProjection);
		    info.AddValue("TheDormersGuid", mTheDormerGuids);
            info.AddValue("WallInfo", this.mWallInfo);
        }

        #endregion
    }
}
