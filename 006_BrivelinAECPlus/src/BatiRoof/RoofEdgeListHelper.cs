/*
 * Sums roof edge lengths by edge type for each roof shape in a collection and groups the results
 * by story. Each roof gets a RoofValues entry named with a running number. The roof's own surface
 * edges go into that entry, and each dormer's surface edges go into a numbered DormerValues entry
 * attached to it. The entries are then grouped into StoryWithRoofElements by story title, keeping
 * the order in which stories first appear.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.AECPlus.Elements;
using Brivelin.CyMath;
using System.Collections;
using System.Collections.Generic;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Elements;

namespace Brivelin.AECPlus.BatiRoof {
	/// <summary>
	/// Holds the roof entries that share a story title; an empty name collects the roofs that have
	/// no parent story.
	/// </summary>
	public class StoryWithRoofElements{
		public string name = "";
		public List<RoofValues> objects = new List<RoofValues>();

		public StoryWithRoofElements(string name){
			this.name = name;
		}
	}

	public class RoofEdgeListElements{
		private const int EdgeTypeEave = 1;
		private const int EdgeTypeRidge = 2;
		private const int EdgeTypeRidgeVergeLeft = 3;
		private const int EdgeTypeRidgeVergeRight = 4;
		private const int EdgeTypeObliqueHipVerticalLeft = 5;
		private const int EdgeTypeHipLeft = 6;
		private const int EdgeTypeHipRight = 7;
		private const int EdgeTypeValleyLeft = 8;
		private const int EdgeTypeValleyRight = 9;
		private const int EdgeTypeObliqueHipBottom = 10;
		private const int EdgeTypeHole = 11;

		private BaseObjectCollList roofCollection;
		public RoofEdgeListElements(BaseObjectCollList roofColl){
			roofCollection = roofColl;
		}

		public List<StoryWithRoofElements> GetRoofEdgeList(){
            List<StoryWithRoofElements> sur = new List<StoryWithRoofElements>();
			ArrayList totalSur = new ArrayList();
			 int nr=1;

			 // foreach casts each element to BaseRoofShape, so the collection may hold only roof
			 // shapes.
			 foreach(BaseRoofShape roofs in this.roofCollection){
				string story="";
				if (roofs.ParentStory != null){
					story = roofs.ParentStory.DialogTitle; 
				}
				var x = new RoofValues(ResourceHelper.GetString("RoofElement") + " " +nr.ToString(), story);
				foreach(BaseRoofSurface BRS in roofs.FindChildren(typeof(BaseRoofSurface), true)){
					// Surfaces that have a dormer above them are skipped here because the dormer
					// loop below counts them, which keeps them out of the roof's own totals.
					if(BRS.FindParent(typeof(BaseDormerShape)) == null ){
						if(BRS.RoofSurface != null) {
							foreach(Brivelin.CyNcStruct.Lib3D.RayXYZ edge in BRS.RoofSurface.GetEdges(true).Rays){
								AddEdgeLength(edge, x);
							}
						}
					}
				}
				// Dormer numbers restart at 1 for each roof.
				int dorNr=1;
				foreach (BaseDormerShape roofDormer in roofs.FindChildren(typeof(BaseDormerShape), true)){ 
					var dorChar = ResourceHelper.GetString("Dormer");
					var d = new DormerValues (" "+dorChar+" "+dorNr.ToString(), story);
					foreach(BaseRoofSurface BRS in roofDormer.FindChildren(typeof(BaseRoofSurface), true)){
						if(BRS.RoofSurface != null) {
							foreach(Brivelin.CyNcStruct.Lib3D.RayXYZ edge in BRS.RoofSurface.GetEdges(true).Rays){
								AddEdgeLength(edge, d);
							}
						}
					}
					x.dormers.Add(d);
					dorNr++;

				}
				int index = totalSur.Add(x);
				nr++;
			 }
            // The first pass keeps one group per distinct story name, in the order first seen. The
            // second pass fills each group with its roofs in their original order.
            foreach (RoofValues S in totalSur)
            {
				StoryWithRoofElements roof = new StoryWithRoofElements(S.storyName);
				if (!ContainsStory(sur, roof.name)) { 
					sur.Add(roof);
				} 
			}

			foreach (StoryWithRoofElements roof in sur)
			{
				foreach(RoofValues S in totalSur){
					if(roof.name == S.storyName){
						roof.objects.Add(S);
					}
				}
			}

			
		   return(sur);
		}
		private bool ContainsStory(List<StoryWithRoofElements> stories, string name) 
        {
            foreach (StoryWithRoofElements S in stories) {
                if (S.name == name) {
					return (true);
				}
			}
			return (false);
        }
        
		/// <summary>
		/// Adds the edge length to the total for its edge type. Every edge tag must be a
		/// GarmeZoEdge, or o is null and the switch throws. Unknown type IDs are ignored.
		/// </summary>
		private void AddEdgeLength(Brivelin.CyNcStruct.Lib3D.RayXYZ edge, CommonValues values)
        {
			var o=edge.Tag as GarmeZo.GarmeZoEdge;

			switch( o.Info.TypeID) {
				// Right verge edges are split by direction. An edge that does not rise from its
				// start to P2 (height below 1e-8) adds to vergeLeft, a rising one to vergeRight: z
				// 3 to 5 goes to vergeRight, z 5 to 3 to vergeLeft.
				case EdgeTypeRidgeVergeRight:
					var height = (o.P2.z - o.z);
					var len = o.GetDistanceTo(o.P2);
					if(height < 1e-8){
						values.vergeLeft += len;
					}
					else{
					values.vergeRight +=len;
					}
					break;
				case EdgeTypeEave: //eaves
					var l = o.GetDistanceTo(o.P2);
					values.eaves +=l;
					break;
				// Ridge, hip and left valley edges count only when active; eaves, half ridges,
				// right valleys and holes always count.
				case EdgeTypeRidge: //ridges
					if(o.Info.IsActive){
					 	var l4 = o.GetDistanceTo(o.P2);
					 	values.ridge +=l4;
					}
					break;
				case EdgeTypeRidgeVergeLeft: //halfridges
					var l2 = o.GetDistanceTo(o.P2);
						values.halfRidge +=l2;
						break;
				// Left and right hips add to the same angle total.
				case EdgeTypeHipLeft:
				case EdgeTypeHipRight:
					if(o.Info.IsActive) {
						var l5 = o.GetDistanceTo(o.P2);
						values.angle +=l5;
					}
					break;
				case EdgeTypeValleyRight:
					{
						var l3 = o.GetDistanceTo(o.P2);
						values.valley += l3;
					break;
					}
				case EdgeTypeValleyLeft:
					if(o.Info.IsActive) {
						var l6 = o.GetDistanceTo(o.P2);
						values.valley +=l6;
					}
					break;
					//unnecessary types - cycle them out of the switch
				case EdgeTypeObliqueHipVerticalLeft:
				case EdgeTypeObliqueHipBottom:
					break;
					// Holes
				case EdgeTypeHole:
					var l7 = o.GetDistanceTo(o.P2);
					values.hole += l7;
					break;
			};
			
        }

		    
 	}
}
