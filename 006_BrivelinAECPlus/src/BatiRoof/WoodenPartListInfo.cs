/*
 * Builds a wooden part list as a tree of stories, parts, materials and beams, which
 * WoodenPartListPreviewDlg displays. Each roof in roofColl gets its own NcTree of child timbers.
 * The timbers in restColl are split by their Tag text into one tree per tag. Each tree is turned
 * into timber parts by TimberList, numbered from a start position that an event handler may
 * supply, grouped by the MATERIAL attribute that CreateBeamBough writes, and filed under a story
 * matched by name without regard to case. ComputeSum then totals each material, and any exception
 * is logged and makes GetWoodenPartList return null.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Collections;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Roof;


using Brivelin.PrilaZo;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements.Roof;

using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyNcStruct.PartsList;

namespace Brivelin.AECPlus.BatiRoof
{
    /// <summary>
    ///Liste der Holzeinzelteile
    /// </summary>
    public class WoodenPartListInfo
    {
        /// <summary>
        /// When true, panel timbers get node type 10001 in CreateBeamBough.
        /// </summary>
        bool     withPanels;
        /// <summary>
        /// These initial lists are replaced by the constructor arguments.
        /// </summary>
        BaseObjectCollList roofColl  = new BaseObjectCollList();
        BaseObjectCollList restColl  = new BaseObjectCollList();

        public WoodenPartListInfo(bool withPanels, BaseObjectCollList roofColl, BaseObjectCollList restColl)
        {
            this.roofColl = roofColl;
            this.restColl = restColl;
            this.withPanels = withPanels;
        }

        /// <summary>
        /// selectedTimbers null means every timber is listed; otherwise only timbers in that list
        /// are kept.
        /// </summary>
        public List<WoodenListStory> GetWoodenPartList(List<AECNcNodeElement> selectedTimbers)
        {
            try
            {
                List<WoodenListStory> storyArr       = new List<WoodenListStory>();

                //---- für Dachobjekte

                
                IIBaseObjectEnumerator roofEnum   = roofColl.GetEnumerator();
                while (roofEnum.MoveNext())
                {
                    BaseRoofShape    roof        = (BaseRoofShape) roofEnum.Current;
                    NcTree           treeView    = CreateRoofTree(roof, selectedTimbers);
                    // Numbering starts at 1 from the roof's index; a roof held twice gets the
                    // number of its first entry.
                    int              num         = roofColl.IndexOf(roof)+1;
                    string           strPartName =  ResourceHelper.GetString("T_Roof") + " "+num.ToString();
                    WoodenListPart   wlst        = new WoodenListPart(strPartName, roof.ParentStory.DialogTitle);

                    // A roof whose tree yields no solids is left out of the list without notice.
                    if(treeView.CreateSolids() != null)
                    {
                        CreateLongerBeamsList(treeView, wlst);
                        AddWoodenPartList(storyArr, wlst, wlst.story);
                    }
                }


                //---- für reguläre Objekte

                ArrayList tags = new ArrayList();

                IIBaseObjectEnumerator restEnum = restColl.GetEnumerator();


                while (restEnum.MoveNext())
                {
                    AECNcNodeElement timber = (AECNcNodeElement) restEnum.Current;
                    // Gathers the distinct Tag texts in first-seen order; a timber with a null Tag
                    // makes ToString throw, so the whole method logs and returns null.
                    if (tags.IndexOf(timber.Tag.ToString()) < 0) 
                        tags.Add(timber.Tag.ToString());
                }


                //getrennter NcTree für unterschiedliche Konstruktionselemente
                IEnumerator enm = tags.GetEnumerator();
                while (enm.MoveNext())
                {
                    string    tag      = (string) enm.Current;
                    NcTree    treeView = new NcTree();

                    // restColl is walked once per tag, so every timber with that tag goes into the
                    // same tree.
                    restEnum  = restColl.GetEnumerator();
                    while (restEnum.MoveNext())
                    {
                        AECNcNodeElement timber = (AECNcNodeElement)restEnum.Current;
                        if(timber.Tag.ToString() == tag)
                            CreateBeamsTree(treeView, timber, selectedTimbers);
                    }
                    
                    
					// A tree stays empty when all its timbers belong to roofs or are not selected;
					// such a tree is dropped.
					if (treeView.Root.Clients.Count < 1) {
						treeView = null;
					}
					if (treeView != null)
					{
                        string strName = ResourceHelper.GetString("T_Construction");
                        treeView.Root.Name = strName;
                        // The tag serves as the story name, so a tag equal to a roof's story
                        // title, ignoring case, merges into that story.
                        WoodenListPart   ek      = new WoodenListPart(strName, tag);
                        if(treeView.CreateSolids() != null){
                        CreateLongerBeamsList(treeView, ek);
                        AddWoodenPartList(storyArr, ek, tag);
                        }
                    }
                }


                
                // Totals are computed only after all parts are in place.
                ComputeSum(storyArr);
                return storyArr;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
                return null;
            }

        }


        /// <summary>
        /// Adds onto the existing sums without resetting them, so it relies on each material
        /// starting from fresh sums, as newly created lists do.
        /// </summary>
        private void ComputeSum(List<WoodenListStory> arrWL)
        {
            try
            {
                foreach (WoodenListStory story in arrWL)
                {
                    foreach (WoodenListPart part in story.parts)
                    {
                        foreach (WoodenListMaterial material in part.materials)
                        {
                            foreach (WoodenListBeam beam in material.beams)
                            { 
                                material.sumLen       +=  beam.totalLen;
                                material.sumSur       +=  beam.surface;
                                material.sumVol       +=  beam.volume;
                            }
                        }
                    }

                }
            }
            catch(Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }
        }



       /// <summary>
       /// Converts the tree to timber parts, numbers them, files each one under its material in
       /// wlpart, and writes the final number back to the timbers as a WPosition attribute.
       /// </summary>
       private void CreateLongerBeamsList(NcTree beams, WoodenListPart wlpart)
        {
            try
            {
                AECEventArgs args = new AECEventArgs(null, eAECEventArgsDescription.eGetCurrentPositionNumber);
                AECEvents.FireOnSelectChangeBaseObject(this, args);
                int        startPosNr = 1;
                // The starting number comes from an event handler; only a boxed Int32 is used, and
                // anything else keeps 1.
                if (args.returnedData != null)
                {
                    switch (args.returnedData.GetType().Name)
                    {
                        case "Int32":
                            startPosNr = (int)args.returnedData;
                            break;
                    }
                    
                }
                TimberPartCollection timberList = (new TimberList(beams)).Create();

                if (timberList != null)
                {
                    int pos = startPosNr;
                    foreach (TimberPart part in timberList)
                    {
                        WoodenListBeam beam = new WoodenListBeam(part.NodeRef.Name);
                        beam.partObj              = part;
                        // Size.x is the length and y and z the cross section; for Size (4.0, 0.08,
                        // 0.2) and Cnt 3: totalLen 12.0, width 8, thickness 20, volume 0.08*0.2*12
                        // = 0.192.
                        double length       = part.Size.x;
                        double totalLength  = length * part.Cnt;
                        beam.width          = (part.Size.y) * 100;
                        beam.thickness      = (part.Size.z) *100;
                        beam.length         = length;
                        beam.totalLen       = totalLength;
                        beam.surface        = part.SurfaceValue * part.Cnt;
                        beam.volume         = part.Size.y * part.Size.z * totalLength;
                        beam.count          = part.Cnt;
                        beam.position       = pos;
                        // This first number follows TimberList order; part.PosNumber keeps it
                        // after the sort below.
                        part.PosNumber      = pos;

                        string comment = "";
                        bool defined = false;
                        part.NodeRef.Attributes.GetValue("Comment", ref comment, ref defined);
                        if (defined)
                        {
                            beam.comment = comment;
                        }


                        string material = "";
                        // A part with no MATERIAL attribute joins no material and so is not
                        // listed, though pos still advances for it.
                        if (part.NodeRef.Attributes.GetValue(NcToken.MATERIAL, ref material))
                        {
                            AddWoodenPart(wlpart.materials, beam, material);
                        }

                        pos++;
                    }
                    // After sorting, positions are assigned again in display order from
                    // startPosNr, so listed beams are numbered without gaps.
                    wlpart.SortWooden();

                    int endPosNr = startPosNr;
                    foreach (WoodenListMaterial wlm in wlpart.materials)
                    {

                        foreach (WoodenListBeam element in wlm.beams)
                        {
                            WoodenListBeam beam = element;
                            beam.position = endPosNr;
                            foreach (NcNode node in beam.partObj.NodeRefList)
                            {
                                // Nodes whose Tag is an AECNcNodeElement, as CreateBeamBough sets
                                // it, get the final position on the timber's Bough.
                                AECNcNodeElement nodeEntity = node.Tag as AECNcNodeElement;
                                if (nodeEntity != null)
                                    nodeEntity.Bough.Attributes.Add(new NcAttribute("WPosition", beam.position.ToString(), false));
                            }

                            endPosNr++;

                        }
                    }

                }

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }
        }

        /// <summary>
        /// Adds the part to the first story whose name matches strStory, ignoring case, and
        /// otherwise adds a new story at the end.
        /// </summary>
        private void  AddWoodenPartList(List<WoodenListStory> arrWLstStory, WoodenListPart wlsp, string strStory)
        {
            try {
                foreach (WoodenListStory element in arrWLstStory) {
                    WoodenListStory wls = element;
                    if (String.Compare(wls.name, strStory, true) == 0) {
                        wls.parts.Add(wlsp);
                        return;
                    }
                }

                WoodenListStory storyPartList = new WoodenListStory(strStory);
                storyPartList.parts.Add(wlsp);
                arrWLstStory.Add(storyPartList);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }
        }



        /// <summary>
        /// The same lookup done for materials: a case-insensitive name match, or else a new
        /// material added at the end.
        /// </summary>
        private void AddWoodenPart(List<WoodenListMaterial> arrWL, WoodenListBeam wll, string strMaterial)
        {

            try
            {
                foreach (WoodenListMaterial element in arrWL)
                {
                    WoodenListMaterial wl = element;
                    if (String.Compare(wl.name, strMaterial, true) == 0)
                    {
                        wl.beams.Add(wll); 
                        return;

                    }
                }


                WoodenListMaterial wlNew = new WoodenListMaterial(strMaterial);
                wlNew.beams.Add(wll);            

                arrWL.Add(wlNew);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }


        }

        
        /// <summary>
        /// Only children that are AECNcNodeElement are added, filtered by selectedTimbers when it
        /// is given.
        /// </summary>
        private NcTree CreateRoofTree (BaseRoofShape roof, List<AECNcNodeElement> selectedTimbers)
        {
            //Holz als Baum
            NcTree treeView = new NcTree();

            IIBaseObjectEnumerator enm = roof.FindChildren(null, true).GetEnumerator();
            while (enm.MoveNext())
            {
  
                AECNcNodeElement timber = ((BaseObject)enm.Current) as AECNcNodeElement;
                if (timber != null)
                {
                    if(selectedTimbers != null)
                    {
                        if(selectedTimbers.IndexOf(timber) < 0)
                            continue;
                    }
                    NcNode res = CreateBeamBough(treeView, timber);
                }
            }
            return treeView;
        }

        private void CreateBeamsTree(NcTree treeView, AECNcNodeElement timber, List<AECNcNodeElement> selectedTimbers)
        {
            // Timbers whose roof or dormer parent is an AECRoofElement are skipped, so they stay
            // out of the construction trees.
            if (timber.FindParent(typeof(BaseRoofShape)) is AECRoofElement) return;
            if (timber.FindParent(typeof(BaseDormerShape)) is AECRoofElement) return;

            if (selectedTimbers == null || selectedTimbers.IndexOf(timber) >= 0)
            {
                NcNode res = CreateBeamBough(treeView, timber);
            }
        }

        private NcNode CreateBeamBough(NcTree treeView, AECNcNodeElement timber)
        {
            NcNode bough = treeView.Root.InsertBough(timber.Bough);
            // This MATERIAL value is what CreateLongerBeamsList reads to group beams.
            bough.Attributes.SetValue(NcToken.MATERIAL, timber.Material.Name, true);
            if(withPanels)
            {
                if(timber.IsPanel)
                bough.Typ     = 10001;
            }
            // The tag links the node back to its timber for the WPosition write-back.
            bough.Tag = timber;
            return bough;
        }
        
    }
}
