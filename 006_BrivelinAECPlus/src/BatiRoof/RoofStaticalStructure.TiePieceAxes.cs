/*
 * Builds the axes of the tie pieces in a roof's static structure, clips them at chimney openings
 * and derives trimmer and packed-piece axes around those openings. AddTiePieceAxis turns one tie
 * piece of a region into one or two rays between bounding planes and tags each ray with a
 * placement object that later steps read and edit. ClipTiePieceAxes groups the rays by tie piece
 * and hands each group to ClipTiePieceLayer. ClipTiePieceLayer clips the group in a frame built on
 * the section's reference edge, resets the end planes from the opening edges and then calls
 * CreateTrimmerAxes for each opening. CreateTrimmerAxes uses FindNeighbourAxes to stretch the
 * trimmers to the nearby tie pieces, and either builds new beam nodes or reuses existing manual
 * ones.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.AECPlus.GeoTools;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyAEC;
using Brivelin.PrilaZo;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.CyCore.Collections;
using Brivelin.AECPlus.Elements.Common;
namespace Brivelin.AECPlus.BatiRoof
{

  public partial class RoofStaticalStructure
  {
      /// <summary>
      /// Finds the planes at the first and second rafters for the tie piece's height band, falls
      /// back to reference-edge planes and then to planes perpendicular to the axis, and appends
      /// one axis (two for double-sided) at the top height. Nothing is added when both rafter
      /// planes are missing, when the trimmed axis is 0.1 or shorter, or when a fallback plane was
      /// used and the axis crosses an axis already in the array. Exceptions are logged by stack
      /// trace and not rethrown.
      /// </summary>
      private void AddTiePieceAxis(A.TiePieceRegion region, TiePiece tiePiece, ref RayXYZArray axes)
      {
         try
         {
            double width = tiePiece.Width;
            // The band sits above the roof level: support height 2.4, level 0.5 and height 0.2
            // give bottom 2.9 and top 3.1.
            double bottomZ = tiePiece.SupportHeight + this.roof.GetLevelZ();
            double topZ = bottomZ + tiePiece.Height;
            PlanePN startPlane = region.GetRafterEndPlane(region.FirstRafters, topZ, bottomZ, tiePiece);
            PlanePN endPlane = region.GetRafterEndPlane(region.SecondRafters, topZ, bottomZ, tiePiece);
            // With no rafter plane on either side the tie piece has nothing to span between, so no
            // axis is made.
            if ((startPlane == null) && (endPlane == null))
            {
               return;
            }
            // The axis follows the region's reference line but is lifted to the top face; its
            // direction is kept.
            RayXYZ axis = new RayXYZ(region.ReferenceLine);
            axis.Org.z = topZ;
            // Taken before the fallbacks fill the gaps, because only this flag later triggers the
            // crossing test against existing axes.
            bool planeMissing = (startPlane == null) || (endPlane == null);
            if (startPlane == null)
            {
               // The first fallback is the region's reference-edge plane on the missing side; true
               // selects the start side.
               startPlane = region.GetReferenceEdgePlane(true, topZ, bottomZ, this.roof.GetLevelZ());
            }
            if (endPlane == null)
            {
               endPlane = region.GetReferenceEdgePlane(false, topZ, bottomZ, this.roof.GetLevelZ());
            }
            // The last fallback uses planes through the axis origin and through Org + Dir, with
            // normals pointing outward: backward at the start, forward at the end.
            if (startPlane == null)
            {
               startPlane = new PlanePN(axis.Org, Vector3.Normalize(axis.Dir * -1.0));
            }
            if (endPlane == null)
            {
               endPlane = new PlanePN(axis.Org + axis.Dir, Vector3.Normalize(axis.Dir * 1.0));
            }
            // A plane without a tag gets the first rafter of its side, so that the eBetween
            // handling and the width averaging below can find a neighbouring rafter.
            if (startPlane.Tag == null)
            {
               if (region.FirstRafters != null)
               {
                  if (region.FirstRafters.Count > 0)
                  {
                     startPlane.Tag = region.FirstRafters.Item(0).Tag;
                  }
               }
            }
            if ((endPlane.Tag == null) && ((region.SecondRafters != null) && (region.SecondRafters.Count > 0)))
            {
               endPlane.Tag = region.SecondRafters.Item(0).Tag;
            }
            eTiePieceLocation location = tiePiece.Location;
            // For eBetween tie pieces both planes are handed to SetPurlinPlane with the rafter
            // from the plane tag. That rafter can be null when its side has no rafters.
            if (location == eTiePieceLocation.eBetween)
            {
               A.RafterPlacement startBeam = startPlane.Tag as A.RafterPlacement;
               A.RafterPlacement endBeam = endPlane.Tag as A.RafterPlacement;
               this.SetPurlinPlane(true, startBeam, tiePiece, axis, ref startPlane);
               this.SetPurlinPlane(true, endBeam, tiePiece, axis, ref endPlane);
            }
            // The axis ends are where the top-height line meets the two final planes.
            Vector3 start = axis.InterSection(startPlane);
            Vector3 end = axis.InterSection(endPlane);
            A.RafterPlacement neighbour = startPlane.Tag as A.RafterPlacement;
            if (neighbour == null)
            {
               neighbour = endPlane.Tag as A.RafterPlacement;
            }
            // The offset width becomes the mean of the tie piece width and the neighbour rafter
            // width, for example 0.06 and 0.10 give 0.08. If the rafter width cannot be read, the
            // tie piece width is kept.
            if (neighbour != null)
            {
               try
               {
                  width = 0.5 * (width + neighbour.Rafter.NcBeamProperties.Width);
               }
               catch
               {
               }
            }
            // The rebuilt ray runs from start to end, so Dir.Length is the axis length that the
            // 0.1 threshold tests.
            axis = new RayXYZ(true, start, end);
            if (axis.Dir.Length > 0.1)
            {
               bool intersects = false;
               // The crossing test with tolerance 0.02 runs only when a side fell back to a
               // non-rafter plane. It stops at the first intersecting axis.
               if (planeMissing)
               {
                  IEnumerator enumerator = axes.Rays.GetEnumerator();
                  try
                  {
                     while (enumerator.MoveNext())
                     {
                        RayXYZ other = (RayXYZ) enumerator.Current;
                        if (RayXYZ.InterSectionTwoLines(axis, other, 0.02) != null)
                        {
                           intersects = true;
                           break;
                        }
                     }
                  }
                  finally
                  {
                     IDisposable disposable = enumerator as IDisposable;
                     if (disposable != null)
                     {
                        disposable.Dispose();
                     }
                  }
               }
               if (!intersects)
               {
                  // eMiddle keeps the axis on the reference line. eDoubleSided makes two axes
                  // shifted by plus and minus width along the region plane's normal. eLeft shifts
                  // by plus width, and any other alignment shifts by minus width.
                  eTiePieceAlignment alignment = tiePiece.Alignment;
                  switch (alignment)
                  {
                     case eTiePieceAlignment.eMiddle:
                        {
                           axis.Tag = new A.TiePiecePlacement(tiePiece, startPlane, endPlane);
                           axes.Add(axis);
                           break;
                        }
                     case eTiePieceAlignment.eDoubleSided:
                        {
                           // The copy is taken before either shift, so both axes start from the
                           // same centre line. Each axis gets its own placement, and the two
                           // placements point at each other through Parent.
                           RayXYZ secondAxis = new RayXYZ(axis);
                           secondAxis.Org += region.Plane.Normal * width;
                           axis.Org -= region.Plane.Normal * width;
                           A.TiePiecePlacement firstTag = new A.TiePiecePlacement(tiePiece, startPlane, endPlane);
                           A.TiePiecePlacement secondTag = new A.TiePiecePlacement(tiePiece, startPlane, endPlane);
                           axis.Tag = firstTag;
                           axes.Add(axis);
                           secondAxis.Tag = secondTag;
                           axes.Add(secondAxis);
                           firstTag.Parent = secondTag;
                           secondTag.Parent = firstTag;
                           break;
                        }
                     case eTiePieceAlignment.eLeft:
                        {
                           axis.Org += region.Plane.Normal * width;
                           axis.Tag = new A.TiePiecePlacement(tiePiece, startPlane, endPlane);
                           axes.Add(axis);
                           break;
                        }
                     default:
                        {
                           axis.Org -= region.Plane.Normal * width;
                           axis.Tag = new A.TiePiecePlacement(tiePiece, startPlane, endPlane);
                           axes.Add(axis);
                           break;
                        }
                  }
               }
            }
         }
         catch (Exception exception)
         {
            Logging.Log(this, exception.StackTrace, LoggingType.Error);
         }
      }

      /// <summary>
      /// Walks the axes in list order, so it expects them sorted by Org.x. It considers only axes
      /// with |Dir.x| at most 0.0001, which run along local Y. previousAxis is the list entry just
      /// before the first such axis whose right face passes minX. nextAxis is the first such axis
      /// whose left face lies beyond maxX. Example with width 0.08, minX 1.0, maxX 1.6 and axes at
      /// x 0.5, 1.3 and 2.0: previous is 0.5, next is 2.0, gapBefore is 1.0 - 0.54 = 0.46 and
      /// gapAfter is 1.96 - 1.6 = 0.36.
      /// </summary>
      private void FindNeighbourAxes(double axisWidth, RayXYZArray axes, double minX, double maxX, out RayXYZ previousAxis, out RayXYZ nextAxis, out double gapBefore, out double gapAfter)
      {
         gapBefore = 0.0;
         gapAfter = 0.0;
         previousAxis = null;
         nextAxis = null;
         for (int i = 0; i < axes.Rays.Count; i++)
         {
            RayXYZ axis = axes.Rays[i] as RayXYZ;
            if (!(Math.Abs(axis.Dir.x) > 0.0001))
            {
               // The 1e-08 nudges keep a face lying exactly on minX or maxX from counting as past
               // it.
               double edgeX = axis.Org.x + (0.5 * axisWidth) - 1E-08;
               if (((previousAxis == null) && (edgeX > minX)) && (i > 0))
               {
                  previousAxis = axes.Rays[i - 1] as RayXYZ;
               }
               edgeX = axis.Org.x - (0.5 * axisWidth) + 1E-08;
               if ((nextAxis == null) && (edgeX > maxX))
               {
                  nextAxis = axis;
                  break;
               }
            }
         }
         if (previousAxis != null)
         {
            // Each gap is the clear distance from the opening side to the facing face of the
            // neighbour axis. A negative gap is clamped to zero, and a gap under 1e-6 is treated
            // as zero. A gap stays zero when no neighbour is found.
            gapBefore = Math.Max(0.0, minX - (previousAxis.Org.x + (0.5 * axisWidth)));
         }
         if (nextAxis != null)
         {
            gapAfter = Math.Max(0.0, (nextAxis.Org.x - (0.5 * axisWidth)) - maxX);
         }
         if (gapBefore < 0.000001)
         {
            gapBefore = 0.0;
         }
         if (gapAfter < 0.000001)
         {
            gapAfter = 0.0;
         }
      }
      /// <summary>
      /// True when there is no existing joint, or when the joint is not flagged as geometrically
      /// manual.
      /// </summary>
      private bool IsTrimmerAutomatic(BeamTrimmerJoint joint)
      {
         return
            ((joint == null) ||
             !joint.IsManuel(ComponentManuelFlags.geometrical));
      }

      /// <summary>
      /// Multiplies the existing bough node's matrix by transform and returns that same node.
      /// Returns null if the transformation throws.
      /// </summary>
      private NcNode TransformManualTrimmer(Matrix34 transform, RayXYZ axis, NcNode bough)
      {
         NcNode node;
         try
         {
            bool transformed = bough.TransformCoordinates(true, bough.Matrix * transform);
            node = bough;
         }
         catch
         {
            return null;
         }
         return node;
      }

      /// <summary>
      /// Works on one opening given in the local reference-edge frame, with transform mapping that
      /// frame to world at the layer height. Sizes start from the crease rafter, are replaced by
      /// the chimney's tie-piece replacement properties and then by this layer's tie piece. The
      /// method returns with no output when the chimney has no such properties. It builds top and
      /// bottom trimmer axes and, where there is room, left and right packed-piece axes. It then
      /// creates or reuses nodes, moves them to world and appends their axes.
      /// </summary>
      private void CreateTrimmerAxes(Matrix34 transform, Poly3 opening, int layerIndex, RayXYZArray tiePieceAxes, ref RayXYZArray trimmerAxes)
      {
         try
         {
            Matrix34 inverse = Matrix34.Invert(transform);
            A.ChimneyOpeningTag tag = opening.Tag as A.ChimneyOpeningTag;
            TimberReplacementProperties properties = null;
            IBasePropertiesEnumerator enumerator = tag.Chimney.Properties.GetEnumerator();
            // If several tie-piece replacement entries exist, the last one wins.
            while (enumerator.MoveNext())
            {
               TimberReplacementProperties current = enumerator.Current as TimberReplacementProperties;
               if (current == null)
               {
                  continue;
               }
               if (current.Type == eReplacementTypes.TiePiece)
               {
                  properties = current;
               }
            }
            Crease crease = tag.Crease.CreaseProperties.Data;
            double trimmerJointWidth = crease.Rafter.Width;
            double trimmerJoistHeight = crease.Rafter.Height;
            double packedPieceWidth = crease.Rafter.Width;
            double packedPieceHeight = crease.Rafter.Height;
            if (properties != null)
            {
               trimmerJointWidth = properties.TrimmerJoistWidth;
               if (!properties.TrimmerJoistRafterHeight)
               {
                  trimmerJoistHeight = properties.TrimmerJoistHeight;
               }
               packedPieceWidth = properties.PackedPieceWidth;
               if (!properties.PackedPieceRafterHeight)
               {
                  packedPieceHeight = properties.PackedPieceHeight;
               }
            }
            else
            {
               return;
            }
            // When the crease has tie pieces, the tie piece of this layer supplies both the
            // trimmer size and the packed-piece size. layerIndex indexes crease.TiePieces
            // directly.
            if (properties.Type == eReplacementTypes.TiePiece)
            {
               if (crease.TiePieces.Count > 0)
               {
                  trimmerJointWidth = crease.TiePieces[layerIndex].Width;
                  trimmerJoistHeight = crease.TiePieces[layerIndex].Height;
                  packedPieceWidth = crease.TiePieces[layerIndex].Width;
                  packedPieceHeight = crease.TiePieces[layerIndex].Height;
               }
            }
            Brivelin.CyAEC.Elements.BaseChimney replacement = tag.Chimney;
            BaseObjectCollList list = tag.Crease.FindChildren(typeof(BeamTrimmerJoint), true);
            BeamTrimmerJoint topJoint = null;
            BeamTrimmerJoint bottomJoint = null;
            BeamTrimmerJoint leftJoint = null;
            BeamTrimmerJoint rightJoint = null;
            IIBaseObjectEnumerator enumerator2 = list.GetEnumerator();
            while (enumerator2.MoveNext())
            {
               BeamTrimmerJoint joint = (BeamTrimmerJoint) enumerator2.Current;
               // Only joints that reference this chimney, are marked as tie-piece trimmers and lie
               // on this layer are kept. The location attribute of the bough picks the side, and a
               // later match overwrites an earlier one.
               if (joint.HasReferenceToReplacement(replacement) && joint.IsTiePieceTrimmer)
               {
                  if (joint.TiePieceLayerIndex == layerIndex)
                  {
                     // The attribute key and side values compared here are the same ones
                     // SetTrimmerAttributes writes on new nodes.
                     if (joint.Bough.Attributes.Find(A.SL.L(216970)).mVal == A.SL.L(216987))
                     {
                        topJoint = joint;
                     }
                     else if (joint.Bough.Attributes.Find(A.SL.L(216970)).mVal == A.SL.L(217008))
                     {
                        bottomJoint = joint;
                     }
                     else if (joint.Bough.Attributes.Find(A.SL.L(216970)).mVal == A.SL.L(216994))
                     {
                        leftJoint = joint;
                     }
                     else if (joint.Bough.Attributes.Find(A.SL.L(216970)).mVal == A.SL.L(217001))
                     {
                        rightJoint = joint;
                     }
                  }
               }
            }
            // A fresh logical node in a new tree serves as parent for every node created below.
            NcNode trimmerRoot = new NcTree().Root.CreateLogicalNode(A.SL.L(222200));
            string trimmerName = Brivelin.CyAEC.ResourceHelper.GetString(A.SL.L(222223));
            string packedPieceName = Brivelin.CyAEC.ResourceHelper.GetString(A.SL.L(222254));
            Vector2 trimmerSize = new Vector2(trimmerJointWidth, trimmerJoistHeight);
            Vector2 packedPieceSize = new Vector2(packedPieceWidth, packedPieceHeight);
            BBox3 bbox = opening.GetBBox();
            // Neighbour faces are measured with the trimmer width used as the axis width.
            this.FindNeighbourAxes(trimmerJointWidth, tiePieceAxes, bbox.min.x, bbox.max.x, out RayXYZ previousAxis, out RayXYZ nextAxis, out double gapBefore, out double gapAfter);
            RayXYZ topAxis = null;
            RayXYZ bottomAxis = null;
            double startX = bbox.min.x;
            double length = bbox.Width;
            // Top and bottom trimmers are stretched over the gaps to reach the neighbour tie
            // pieces. With a box x range of 1.0 to 1.6 and gaps of 0.46 and 0.36, startX is 0.54
            // and length is 1.42.
            if (previousAxis != null)
            {
               if (gapBefore > 0.00001)
               {
                  startX -= gapBefore;
                  length += gapBefore;
               }
            }
            if (nextAxis != null)
            {
               if (gapAfter > 0.00001)
               {
                  length += gapAfter;
               }
            }
            A.TrimmerPlacement topTag = new A.TrimmerPlacement(eTrimmerLocation.top, tag.Crease, tag.Chimney, topJoint, layerIndex);
            A.TrimmerPlacement bottomTag = new A.TrimmerPlacement(eTrimmerLocation.bottom, tag.Crease, tag.Chimney, bottomJoint, layerIndex);
            A.TrimmerPlacement leftTag = new A.TrimmerPlacement(eTrimmerLocation.left, tag.Crease, tag.Chimney, leftJoint, layerIndex);
            A.TrimmerPlacement rightTag = new A.TrimmerPlacement(eTrimmerLocation.right, tag.Crease, tag.Chimney, rightJoint, layerIndex);
            // Top and bottom trimmers run along +X at local z 0, inset half a trimmer width inside
            // the opening's max Y and min Y.
            topAxis = new RayXYZ(false, new Vector3(startX, bbox.max.y - (0.5 * trimmerJointWidth), 0.0), new Vector3(length, 0.0, 0.0), topTag);
            bottomAxis = new RayXYZ(false, new Vector3(startX, bbox.min.y + (0.5 * trimmerJointWidth), 0.0), new Vector3(length, 0.0, 0.0), bottomTag);
            RayXYZ leftAxis = null;
            RayXYZ rightAxis = null;
            // Side pieces fit between the top and bottom bands. Depth 1.0 with packed width 0.08
            // gives a length of 0.84 starting 0.08 above min Y. A side piece sits half a width
            // outside the opening and is made only where its gap exceeds the packed width.
            double sideLength = bbox.Depth - (2.0 * packedPieceWidth);
            double sideStartY = bbox.min.y + packedPieceWidth;
            if (sideLength > 0.1)
            {
               if (gapBefore > packedPieceWidth)
               {
                  leftAxis = new RayXYZ(false, new Vector3(bbox.min.x - (0.5 * packedPieceWidth), sideStartY, 0.0), new Vector3(0.0, sideLength, 0.0), leftTag);
               }
               if (gapAfter > packedPieceWidth)
               {
                  rightAxis = new RayXYZ(false, new Vector3(bbox.max.x + (0.5 * packedPieceWidth), sideStartY, 0.0), new Vector3(0.0, sideLength, 0.0), rightTag);
               }
            }
            NcNode topNode = null;
            NcNode bottomNode = null;
            NcNode leftNode = null;
            NcNode rightNode = null;
            // For each side, a property not marked manual leads to a new node, but only when the
            // joint is automatic. A manual side reuses the joint's bough when a joint exists. The
            // inverse brings that bough into the local frame so that the shared loop below can
            // move every node back with transform.
            if (!properties.GeometricManuelTop)
            {
               if (this.IsTrimmerAutomatic(topJoint))
               {
                  topNode = this.CreateBeamTrussNode(trimmerName, trimmerRoot, topAxis, trimmerSize, 10023);
                  if (topNode != null)
                  {
                     this.SetTrimmerAttributes(topNode, layerIndex, A.SL.L(216987));
                  }
               }
            }
            else if (topJoint != null)
            {
               topNode = this.TransformManualTrimmer(inverse, topAxis, topJoint.Bough);
            }
            if (!properties.GeometricManuelBtm)
            {
               if (this.IsTrimmerAutomatic(bottomJoint))
               {
                  bottomNode = this.CreateBeamTrussNode(trimmerName, trimmerRoot, bottomAxis, trimmerSize, 10023);
                  if (bottomNode != null)
                  {
                     this.SetTrimmerAttributes(bottomNode, layerIndex, A.SL.L(217008));
                  }
               }
            }
            else if (bottomJoint != null)
            {
               bottomNode = this.TransformManualTrimmer(inverse, bottomAxis, bottomJoint.Bough);
            }
            if (!properties.GeometricManuelLft)
            {
               if (this.IsTrimmerAutomatic(leftJoint))
               {
                  leftNode = this.CreateBeamTrussNode(packedPieceName, trimmerRoot, leftAxis, packedPieceSize, 10022);
                  if (leftNode != null)
                  {
                     this.SetTrimmerAttributes(leftNode, layerIndex, A.SL.L(216994));
                  }
               }
            }
            else if (leftJoint != null)
            {
               leftNode = this.TransformManualTrimmer(inverse, leftAxis, leftJoint.Bough);
            }
            if (!properties.GeometricManuelRgt)
            {
               if (this.IsTrimmerAutomatic(rightJoint))
               {
                  rightNode = this.CreateBeamTrussNode(packedPieceName, trimmerRoot, rightAxis, packedPieceSize, 10022);
                  if (rightNode != null)
                  {
                     this.SetTrimmerAttributes(rightNode, layerIndex, A.SL.L(217001));
                  }
               }
            }
            else if (rightJoint != null)
            {
               rightNode = this.TransformManualTrimmer(inverse, rightAxis, rightJoint.Bough);
            }
            NcBaseObjCollection nodes = new NcBaseObjCollection();
            if (topNode != null)
            {
               nodes.Add(topNode);
            }
            if (bottomNode != null)
            {
               nodes.Add(bottomNode);
            }
            if (leftNode != null)
            {
               nodes.Add(leftNode);
            }
            if (rightNode != null)
            {
               nodes.Add(rightNode);
            }
            // Each collected node is moved to world with its own matrix times transform. An axis
            // stored in the node tag is transformed as well, and its placement tag is set again on
            // the transformed ray.
            IEnumerator enumerator3 = nodes.GetEnumerator();
            while (enumerator3.MoveNext())
            {
               NcNode node = (NcNode) enumerator3.Current;
               Matrix34 mat = node.Matrix * transform;
               node.TransformCoordinates(true, mat);
               RayXYZ nodeAxis = node.Tag as RayXYZ;
               if (nodeAxis != null)
               {
                  object axisTag = nodeAxis.Tag;
                  RayXYZ transformedAxis = RayXYZ.TransCoordinates(nodeAxis, transform);
                  transformedAxis.Tag = axisTag;
                  node.Tag = transformedAxis;
               }
            }
            // Expects every node tag to be an axis tagged with a TrimmerPlacement. The placement
            // is linked back to its node before the axis is appended to the output.
            enumerator3 = nodes.GetEnumerator();
            while (enumerator3.MoveNext())
            {
               NcNode node = (NcNode) enumerator3.Current;
               RayXYZ nodeAxis = node.Tag as RayXYZ;
               (nodeAxis.Tag as A.TrimmerPlacement).Node = node;
               trimmerAxes.Add(nodeAxis);
            }
         }
         catch (Exception exception)
         {
            Logging.Log(this, exception.StackTrace, LoggingType.Error);
         }
      }

      /// <summary>
      /// Stores the layer index and the side string as node attributes, and these are what
      /// CreateTrimmerAxes matches joints by. Exceptions are logged by stack trace and not
      /// rethrown.
      /// </summary>
      private void SetTrimmerAttributes(NcNode node, int layerIndex, string location)
      {
         try
         {
            int layerAttribute = node.Attributes.Add(new NcAttribute(A.SL.L(217015), layerIndex.ToString(), false));
            int locationAttribute = node.Attributes.Add(new NcAttribute(A.SL.L(216970), location, false));
         }
         catch (Exception exception)
         {
            Logging.Log(this, exception.StackTrace, LoggingType.Error);
         }
      }

      /// <summary>
      /// Groups axes by their tie piece in order of first appearance, so group i matches
      /// tiePieces[i] and is also used as the layer index. Each layer is clipped at its own height.
      /// Axes without an A.TiePiecePlacement tag are dropped from the result, and empty groups add nothing.
      /// </summary>
      private void ClipTiePieceAxes(A.SectionUnion section, ref RayXYZArray tiePieceAxes, ref RayXYZArray trimmerAxes)
      {
         // Without chimney openings nothing is grouped or clipped, and tiePieceAxes keeps every
         // axis, untagged ones included.
         Poly3List outlines = section.GetChimneyOpenings();
         if (outlines.Count >= 1)
         {
            List<RayXYZArray> groups = new List<RayXYZArray>();
            TiePieceCollection tiePieces = new TiePieceCollection();
            IEnumerator enumerator = tiePieceAxes.Rays.GetEnumerator();
            while (enumerator.MoveNext())
            {
               RayXYZ current = (RayXYZ) enumerator.Current;
               A.TiePiecePlacement tag = current.Tag as A.TiePiecePlacement;
               if (tag == null)
               {
                  continue;
               }
               int index = tiePieces.IndexOf(tag.TiePiece);
               if (index >= 0)
               {
                  groups[index].Add(current);
               }
               else
               {
                  tiePieces.Add(tag.TiePiece);
                  RayXYZArray group = new RayXYZArray();
                  group.Add(current);
                  groups.Add(group);
               }
            }
            RayXYZArray result = new RayXYZArray();
            for (int i = 0; i < groups.Count; i++)
            {
               // Each layer is clipped at the top of its tie piece: support height plus roof level
               // plus height. Ridge straps are clipped, but no trimmers are made for them.
               double height = (tiePieces[i].SupportHeight + this.roof.GetLevelZ()) + tiePieces[i].Height;
               bool createTrimmers = tiePieces[i].Type != eTiePieceType.eRidgeStraps;
               this.ClipTiePieceLayer(createTrimmers, outlines, section, height, i, groups[i], ref trimmerAxes);
               if (groups[i].Count > 0)
               {
                  result.AddRange(groups[i]);
               }
            }
            // The caller's array is replaced by the regrouped, clipped result, so the order
            // becomes layer by layer.
            tiePieceAxes = result;
         }
      }

      /// <summary>
      /// Clips one layer's axes against all openings in a frame built on the section's reference
      /// edge at the given height, and rewrites axes in place with the pieces moved back to world.
      /// Clipped ends that lie on an opening edge get new end planes. When createTrimmers is set,
      /// it then builds trimmer axes around each opening from the clipped axes.
      /// </summary>
      private void ClipTiePieceLayer(bool createTrimmers, Poly3List outlines, A.SectionUnion section, double height, int layerIndex, RayXYZArray axes, ref RayXYZArray trimmerAxes)
      {
         Line3 referenceEdge = section.Section1.SectionProperties.Data.ReferenceEdge;
         // toSection maps the rotated reference-edge frame, lifted to height, into world, and
         // fromSection maps world into it. Axes and opening copies are moved into that frame
         // before clipping.
         Matrix34 toSection = Matrix34.Translation(0.0, 0.0, height) * Matrix34.FromTwoPoints(referenceEdge.p1, referenceEdge.p2) * Matrix34.RotationZ(0.0, -1.0);
         Matrix34 fromSection = Matrix34.Invert(toSection);
         RayXYZArray localAxes = new RayXYZArray();
         IEnumerator enumerator = axes.Rays.GetEnumerator();
         while (enumerator.MoveNext())
         {
            RayXYZ current = (RayXYZ) enumerator.Current;
            localAxes.Add(RayXYZ.TransCoordinates(current, fromSection));
         }
         Poly3List localOutlines = new Poly3List();
         IPoly3Enumerator enumerator2 = outlines.GetEnumerator();
         while (enumerator2.MoveNext())
         {
            Poly3 outline = new Poly3(enumerator2.Current);
            outline.Transform(new Matrix4(fromSection));
            int index = localOutlines.Add(outline);
         }
         // A null or empty clip result leaves axes and their planes exactly as they were.
         RayXYZArray clipped = AxisClipping.ClippAxisList(localAxes, localOutlines, true);
         if (clipped != null)
         {
            if (clipped.Count > 0)
            {
               // The group array owned by ClipTiePieceAxes is cleared and refilled here, so the
               // caller sees the clipped pieces.
               axes.Rays.Clear();
               enumerator = clipped.Rays.GetEnumerator();
               while (enumerator.MoveNext())
               {
                  RayXYZ current = (RayXYZ) enumerator.Current;
                  axes.Add(RayXYZ.TransCoordinates(current, toSection));
               }
               // Each opening becomes a closed ring of 2D edges in world XY, with the last point
               // joined back to the first.
               Line2List edges = new Line2List();
               enumerator2 = outlines.GetEnumerator();
               while (enumerator2.MoveNext())
               {
                  Poly3 outline = enumerator2.Current;
                  int j = 0;
                  while (j < outline.Points.Count)
                  {
                     int index = j + 1;
                     if (index >= outline.Points.Count)
                     {
                        index = 0;
                     }
                     int edgeIndex = edges.Add(new Line2(new Vector2(outline.Points[j]), new Vector2(outline.Points[index])));
                     j++;
                  }
               }
               // Tags are copied so that pieces split from one axis stop sharing one placement
               // object before their planes are edited below.
               enumerator = axes.Rays.GetEnumerator();
               while (enumerator.MoveNext())
               {
                  RayXYZ current = (RayXYZ) enumerator.Current;
                  A.TiePiecePlacement tag = current.Tag as A.TiePiecePlacement;
                  if (tag != null)
                  {
                     current.Tag = tag.Copy();
                  }
               }
               // For each end, the first non-parallel opening edge that contains that end point in
               // 2D gives the end plane. The plane passes through the end, and its normal is the
               // edge direction turned +90 degrees in XY, so edge direction (1,0) gives normal
               // (0,1).
               enumerator = axes.Rays.GetEnumerator();
               while (enumerator.MoveNext())
               {
                  RayXYZ current = (RayXYZ) enumerator.Current;
                  A.TiePiecePlacement tag = current.Tag as A.TiePiecePlacement;
                  Line2 axisLine = new Line2(new Vector2(current.Org), new Vector2(current.End));
                  ILine2Enumerator enumerator4 = edges.GetEnumerator();
                  while (enumerator4.MoveNext())
                  {
                     Line2 edge = enumerator4.Current;
                     if (!edge.IsParallelTo(axisLine) && axisLine.p1.OnLineSegment(edge.p1, edge.p2, true))
                     {
                        Vector2 direction = edge.p2 - edge.p1;
                        tag.Planes.First.Point = current.Org.Clone() as Vector3;
                        tag.Planes.First.Normal = Vector3.Normalize(new Vector3(-direction.y, direction.x, 0.0));
                        tag.Planes.FirstEdge = edge;
                        break;
                     }
                  }
                  enumerator4 = edges.GetEnumerator();
                  while (enumerator4.MoveNext())
                  {
                     Line2 edge = enumerator4.Current;
                     if (!edge.IsParallelTo(axisLine) && axisLine.p2.OnLineSegment(edge.p1, edge.p2, true))
                     {
                        Vector2 direction = edge.p2 - edge.p1;
                        tag.Planes.Second.Point = current.End;
                        tag.Planes.Second.Normal = Vector3.Normalize(new Vector3(-direction.y, direction.x, 0.0));
                        tag.Planes.SecondEdge = edge;
                        break;
                     }
                  }
               }
            }
         }
         // Trimmers use the reference-edge frame without the rotation and without height, so the
         // openings sit at their own z. Height is added back through toSection when
         // CreateTrimmerAxes moves the nodes to world.
         if (createTrimmers)
         {
            toSection = Matrix34.FromTwoPoints(referenceEdge.p1, referenceEdge.p2);
            fromSection = Matrix34.Invert(toSection);
            localAxes = new RayXYZArray();
            enumerator = axes.Rays.GetEnumerator();
            while (enumerator.MoveNext())
            {
               RayXYZ current = (RayXYZ) enumerator.Current;
               localAxes.Add(RayXYZ.TransCoordinates(current, fromSection));
            }
            // Sorting by origin X gives FindNeighbourAxes the list order it relies on.
            this.SortByOriginX(localAxes);
            localOutlines = new Poly3List();
            enumerator2 = outlines.GetEnumerator();
            while (enumerator2.MoveNext())
            {
               Poly3 outline = new Poly3(enumerator2.Current);
               outline.Transform(new Matrix4(fromSection));
               localOutlines.Add(outline);
            }
            toSection = Matrix34.Translation(0.0, 0.0, height) * toSection;
            enumerator2 = localOutlines.GetEnumerator();
            while (enumerator2.MoveNext())
            {
               Poly3 outline = enumerator2.Current;
               this.CreateTrimmerAxes(toSection, outline, layerIndex, localAxes, ref trimmerAxes);
            }
         }
      }
    /// <summary>
    /// Runs the section-aware overload with a null section.
    /// </summary>
    public bool TiePiecesCreateAxisArray(out RayXYZArray tiePieceAxList, out RayXYZArray trimmerAxList)
    {
      return TiePiecesCreateAxisArray((BaseRoofSection)null, out tiePieceAxList, out trimmerAxList);
    }
  }
}
