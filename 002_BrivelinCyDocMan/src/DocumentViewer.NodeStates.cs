/*
 * Keeps the check marks and active-node highlighting of a document tree (documents, view lists,
 * foil shells, buildings, stories and foils) in step with the active view map's visibility state.
 * UpdateFoilCheckStates sets foil check marks from the view manager's excluded foils, then
 * SetDocNodeState rebuilds each document node's check and active states from visibility.
 * EnsureCurrentSelection moves the current building or story away from one whose node was
 * unchecked and ends in ActivateNode. ActivateNode clears active state across the whole tree and
 * re-derives it for one document. These methods share m_loopGuard and m_omitUpdate.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Model;
using Brivelin.PrilaZo;
using Infragistics.Win;
using Infragistics.Win.UltraWinTree;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.CyDocMan
{
	public partial class DocumentViewer : UserControl, ISupportInitialize
	{
		/// <summary>
		/// Only the null check uses doc; the walk covers every document node in the tree, not just
		/// the one passed.
		/// </summary>
		private void UpdateFoilCheckStates(Document doc)
		{
			if (m_omitUpdate) {
				return;
			}
			if (doc == null) {
				return;
			}
			// The guard stays set while the walk runs and is cleared by the SetDocNodeState calls
			// and by the last line.
			m_loopGuard = true;
			IViewMap vm = Application.ActiveViewMap;
			if (vm == null) {
				return;
			}
			ViewMan viewMan = vm.ViewMan;
			foreach (UltraTreeNode dtn in m_tree.Nodes)    // Go through documents.
			{
				if (dtn.Tag is Document) {
					foreach (UltraTreeNode btn in dtn.Nodes)    // Go through buildings.
					{
						if (btn.Tag is BBuilding) {
							foreach (UltraTreeNode stn in btn.Nodes)    // Go through stories.
							{
								if (stn.Tag is BStory) {
									foreach (UltraTreeNode ftn in stn.Nodes)    // Go through foils.
									{
										BFoil foil = ftn.Tag as BFoil;
										if (foil != null) {
											// A foil node is checked by default and unchecked only
											// when its foil is listed in ExcludedFoils.
											ftn.CheckedState = CheckState.Checked;
											if (viewMan.ViewVisibilities.ExcludedFoils.Contains(foil)) {
												ftn.CheckedState = CheckState.Unchecked;
											}
										}
									}
								}
							}
						}
					}
				}
				// SetDocNodeState returns at once for nodes whose Tag is not a Document, so
				// calling it for every root node is harmless.
				SetDocNodeState(viewMan, dtn);
			}

			m_loopGuard = false;
		}

		/// <summary>
		/// Moves the selection away from an unchecked current building or story. The first branch
		/// that makes a move returns, so at most one move happens per call.
		/// </summary>
		private void EnsureCurrentSelection(ViewMan vmgr, UltraTreeNode docNode)
		{
			if (m_omitUpdate) {
				return;
			}

			// The guard toggles. A call that finds it already set clears it and does nothing, so
			// the next call runs again.
			if (!m_loopGuard) {
				m_loopGuard = true;
			} else {
				m_loopGuard = false;
				return;
			}

			Document doc = docNode.Tag as Document;
			if (doc == null) {
				return;
			}
			BEnvironment env = AECManager.GetEnvironment(doc);
			if (env == null) {
				return;
			}

			// When no view manager is passed, the active view map's one is used; without an active
			// view map nothing changes.
			ViewMan vm = vmgr;
			if (vm == null) {
				IViewMap vmap = Application.ActiveViewMap;
				if (vmap == null) {
					return;
				}
				vm = vmap.ViewMan;
			}

			// *** Switch to another checked building when the current one is unchecked.
			BBuilding newCurBldg = null;
			// Finds whether the environment's current building sits under an unchecked node;
			// newCurBldg then holds that building, not a new one.
			foreach (UltraTreeNode btn in docNode.Nodes) // Go through buildings.
			{
				BBuilding bldg = btn.Tag as BBuilding;
				if ((bldg != null) && (bldg == env.CurrentBuilding)) {
					if (btn.CheckedState == CheckState.Unchecked) {
						newCurBldg = bldg;
						break;
					}
				}
			}
			// The first other building whose node is not unchecked (checked or indeterminate) gets
			// its view stationed, and the document is then reactivated.
			if (newCurBldg != null) {
				foreach (UltraTreeNode btn2 in docNode.Nodes) // Go through buildings.
				{
					BBuilding bldg = btn2.Tag as BBuilding;
					if ((bldg != null) && (bldg != newCurBldg)) {
						if (btn2.CheckedState != CheckState.Unchecked) {
							DoStationNewView(bldg);
							ActivateNode(vm, docNode);
							m_loopGuard = false;
							return;
						}
					}
				}
				// With no other building available, the first checked foil shell node becomes
				// active instead. If there is none, control falls through to the story step.
				foreach (UltraTreeNode btn3 in docNode.Nodes) // Go through buildings.
				{
					BFoilShell shell = btn3.Tag as BFoilShell;
					if ((shell != null) && (btn3.CheckedState == CheckState.Checked)) {
						SetTypedDocOrBldgNodeState(btn3, true);
						SetFoilContainingGRFsState((BFoil)shell, vm, true);
						m_loopGuard = false;
						return;
					}
				}
			}
			// *** Switch to another checked story when the current one is unchecked.
			BStory newCurStry = null;
			UltraTreeNode stryParentNode = null;
			// Finds the first building whose current story node is unchecked and remembers that
			// building's node.
			foreach (UltraTreeNode btn in docNode.Nodes) // Go through buildings.
			{
				BBuilding bldg = btn.Tag as BBuilding;
				if (bldg != null) {
					foreach (UltraTreeNode stn in btn.Nodes) // Go through stories.
					{
						BStory story = stn.Tag as BStory;
						if (story != null) {
							if (story == bldg.CurrentStory) {
								if (stn.CheckedState == CheckState.Unchecked) {
									newCurStry = story;
									stryParentNode = btn;
									break;
								}
							}
						}
					}
				}
			}
			// Only sibling stories of the same building are candidates. The first one that is not
			// unchecked has its foil nodes passed to SetAllFoilNodes with false before the
			// document is reactivated.
			if (newCurStry != null) {
				foreach (UltraTreeNode stn in stryParentNode.Nodes) // Go through stories.
				{
					BStory story = stn.Tag as BStory;
					if ((story != null) && (story != newCurStry)) {
						if (stn.CheckedState != CheckState.Unchecked) {
							SetAllFoilNodes(story, false);
							ActivateNode(vm, docNode);
							m_loopGuard = false;
							return;
						}
					}
				}
			}
			m_loopGuard = false;
		}

		/// <summary>
		/// Recomputes check and active states for one document node from the view manager's
		/// visibility. Visible buildings, stories and foils end up checked. At most the current
		/// building, story and foil are active, and only when no active foil shell claims the
		/// document.
		/// </summary>
		private void SetDocNodeState(ViewMan vmgr, UltraTreeNode docNode)
		{
			m_loopGuard = true;

			if (docNode == null) {
				return;
			}
			Document doc = docNode.Tag as Document;
			if (doc == null) {
				return;
			}
			BEnvironment env = AECManager.GetEnvironment(doc);
			if (env == null) {
				return;
			}

			ViewMan vm = vmgr;
			if (vm == null) {
				IViewMap vmap = Application.ActiveViewMap;
				if (vmap == null) {
					return;
				}
				vm = vmap.ViewMan;
			}

			// Becomes true when a checked shell node already shows ViewActiveColor. That active
			// shell then stops any building, story or foil from being set active below.
			bool thisDocIsActive = false;
			// Check or uncheck the view lists.
			foreach (UltraTreeNode viewListNode in docNode.Nodes) {
				if (viewListNode.Tag is ViewCollList) {
					foreach (UltraTreeNode vln in viewListNode.Nodes) {
						IView view = vln.Tag as IView;
						if (view != null) {
							vln.CheckedState = CheckState.Unchecked;
							if (view.ViewMap.ViewForm.Visible) {
								vln.CheckedState = CheckState.Checked;
							}
						}
					}
				}
			}
			// Update the foil shells.
			foreach (UltraTreeNode shellNode in docNode.Nodes) {
				// An unchecked shell node is re-checked unless its shell is in ExcludedFoils, so
				// shells are visible by default.
				BFoilShell shell = shellNode.Tag as BFoilShell;
				if (shell != null) {
					if (shellNode.CheckedState == CheckState.Unchecked) {
						if (!vm.ViewVisibilities.ExcludedFoils.Contains(shell)) {
							shellNode.CheckedState = CheckState.Checked;
						}
					}
					if (shellNode.CheckedState == CheckState.Checked) {
						if (shellNode.Override.NodeAppearance.ForeColor == ViewActiveColor) {
							thisDocIsActive = true;
							break;
						}
					}
				}
			}
			bool oneIsChecked = false;
			BBuilding curBldg = SelectActiveBuilding(env);
			// Update the building nodes.
			foreach (UltraTreeNode bldgNode in docNode.Nodes) {
				BBuilding bldg = bldgNode.Tag as BBuilding;
				if (bldg != null) {
					bool bldgIsCurBldg = (bldg == curBldg);
					bool bldgIsVisible = IsVisible(vm, bldg);
					bldgNode.CheckedState = CheckState.Unchecked;
					if (bldgIsVisible) {
						oneIsChecked = true;
						bldgNode.CheckedState = CheckState.Checked;
						if (bldgIsCurBldg) {
							SetTypedDocOrBldgNodeState(bldgNode, !thisDocIsActive);
						}
					} else {
						SetTypedDocOrBldgNodeState(bldgNode, false);
					}
					// SelectActiveStory is used for every building. The building's own
					// CurrentStory is a fallback only for the current building, so other buildings
					// usually get no current story.
					BStory curStry = SelectActiveStory();
					if ((bldgIsCurBldg) && (curStry == null)) {
						curStry = bldg.CurrentStory;
					}
					bool storyIsChecked = false;
					foreach (UltraTreeNode stryNode in bldgNode.Nodes) {
						BStory stry = stryNode.Tag as BStory;
						if (stry != null) {
							bool tipIsCurStry = (stry == curStry);
							bool tipIsVisible = IsVisible(vm, stry);
							// Stories under a hidden building are nulled rather than unchecked,
							// whatever their own visibility.
							if (!bldgIsVisible) {
								// Uncheck the story node.
								NullTippedNode(stryNode);
							} else {
								SetTypedDocOrBldgNodeState(stryNode, (!thisDocIsActive) && bldgIsCurBldg && tipIsCurStry);
								stryNode.CheckedState = CheckState.Unchecked;
								if (tipIsVisible) {
									storyIsChecked = true;
									stryNode.CheckedState = CheckState.Checked;
								}
							}
							// curStryHasMatchingFoil records that the story's current foil is
							// hidden, so its activation must pass to another checked foil.
							bool oneFoilIsChecked = false;
							bool curStryHasMatchingFoil = false;
							// Update the foil nodes.
							foreach (UltraTreeNode foilNode in stryNode.Nodes) {
								BFoil foil = foilNode.Tag as BFoil;
								if (foil != null) {
									bool foilIsCurFoil = (foil == stry.CurrentFoil);
									bool foilIsVisible = IsVisible(vm, foil);
									// When m_omitUpdate is set, hidden foils keep their check
									// state here and are still handled by the visibility-based
									// branch below.
									if ((!m_omitUpdate) && (!foilIsVisible)) {
										if (foilIsCurFoil) {
											SetTypedDocOrBldgNodeState(foilNode, false);
											curStryHasMatchingFoil = true;
										}
										foilNode.CheckedState = CheckState.Unchecked;
									}
									if (!tipIsVisible) {
										NullTippedNode(foilNode);
									} else {
										// Example: doc not shell-active, current building, current
										// story and current foil all true, and the current foil is
										// not hidden, so the node becomes active. If any one is
										// false it is deactivated.
										SetTypedDocOrBldgNodeState(foilNode, (!thisDocIsActive) && bldgIsCurBldg && tipIsCurStry && foilIsCurFoil && (!curStryHasMatchingFoil));
										foilNode.CheckedState = CheckState.Unchecked;
										if (foilIsVisible) {
											oneFoilIsChecked = true;
											foilNode.CheckedState = CheckState.Checked;
										}
									}
								}
							} // foreach foil
							// The first checked foil other than the current one takes over as
							// active. Its containing GRFs are updated with false.
							if (curStryHasMatchingFoil) {
								// Set another checked foil node active.
								foreach (UltraTreeNode nd in stryNode.Nodes) {
									if (((nd.Tag as BFoil) != stry.CurrentFoil) && (nd.CheckedState == CheckState.Checked)) {
										SetTypedDocOrBldgNodeState(nd, true);
										SetFoilContainingGRFsState(nd.Tag as BFoil, false);
										break;
									}
								}
							} else if (!oneFoilIsChecked) {
								// Set the current foil of the current story active when no foil is checked.
								foreach (UltraTreeNode foilNode in stryNode.Nodes) {
									// With no foil checked, only the current story's current foil
									// node is set active, even though it stays unchecked.
									BFoil foil = foilNode.Tag as BFoil;
									if (foil != null) {
										if (tipIsCurStry) {
											if (foil == stry.CurrentFoil) {
												SetTypedDocOrBldgNodeState(foilNode, true);
												break;
											}
										}
									}
								}
							}
						}
					} // foreach story
					// When no story of the building is checked, the story returned by
					// SelectActiveStory is still set active but nulled. This applies only to the
					// current building.
					if (!storyIsChecked) {
						// Override which story is active.
						foreach (UltraTreeNode stryNode in bldgNode.Nodes) {
							if ((stryNode.Tag as BStory) != null) {
								if (bldgIsCurBldg) {
									if ((stryNode.Tag as BStory) == SelectActiveStory()) {
										SetTypedDocOrBldgNodeState(stryNode, true);
										NullTippedNode(stryNode);
										break;
									}
								}
							}
						}// foreach story
					}
				}
			} // foreach building
			// With no building checked, unchecked shells lose active state; checked shells keep
			// theirs.
			if (! oneIsChecked) {
				// Deactivate the unchecked foil shells.
				foreach (UltraTreeNode shellNode in docNode.Nodes) {
					if ((shellNode.Tag as BFoilShell) != null) {
						if (shellNode.CheckedState == CheckState.Unchecked) {
							SetTypedDocOrBldgNodeState(shellNode, false);
						}
					}
				}
			}
			m_loopGuard = false;
		}

		/// <summary>
		/// Null means every root node. Otherwise the walk is depth-first, with children deactivated
		/// before their parent.
		/// </summary>
		private void UnsetAllNodes(UltraTreeNode node)
		{
			if (node == null) {
				foreach (UltraTreeNode dtn in m_tree.Nodes) {
					UnsetAllNodes(dtn);
				}
			} else {
				foreach (UltraTreeNode n in node.Nodes) {
					UnsetAllNodes(n);
				}
				SetTypedDocOrBldgNodeState(node, false);
			}
		}
		/// <summary>
		/// Activate the given node and its view visibilities, and uncheck all unnecessary nodes.
		/// </summary>
		/// <param name="vmgr"> view manager of the view window(s) that should be activate - can be
		/// null </param>
		private void ActivateNode(ViewMan vmgr, UltraTreeNode docNode)
		{
			// The whole tree is deactivated first, so afterwards the only active nodes are the
			// ones set here.
			UnsetAllNodes(null);

			Document doc = docNode.Tag as Document;
			if (doc == null) {
				return;
			}
			// Nothing is reactivated for a document that is not the application's active one, so
			// its whole tree stays inactive.
			if (doc != Application.ActiveDocument) {
				return;      // Node was not really activated.
			}
			SetTypedDocOrBldgNodeState(docNode, true);     // Activate the node.
			BEnvironment env = AECManager.GetEnvironment(doc);
			if (env == null) {
				return; // Document is not an AEC document.
			}
			ViewMan vm = vmgr;
			if (vm == null) {
				IViewMap vmap = Application.ActiveViewMap;
				if (vmap == null) {
					return;
				}
				vm = vmap.ViewMan;
			}

			// Find the matching view list node and update it.
			UltraTreeNode nodeView = GetMatchingViewListNode(docNode, doc);
			// Exactly the node whose view is the application's active view becomes active; all
			// other view nodes are deactivated.
			if (nodeView != null) {
				// Check or uncheck the view callouts and views.
				foreach (UltraTreeNode vln in nodeView.Nodes) {
					IView view = vln.Tag as IView;
					if (view != null) {
						if (view == Application.ActiveView) {
							SetTypedDocOrBldgNodeState(vln, true);
						} else {
							SetTypedDocOrBldgNodeState(vln, false);
						}
					}
				}
			}
			// Check or uncheck the foil shells.
			foreach (UltraTreeNode shellNode in docNode.Nodes) {
				BFoilShell shell = shellNode.Tag as BFoilShell;
				if (shell != null) {
					// A checked shell that is also the active foil wins: building handling is
					// skipped after visibility is adjusted.
					if (Application.ActiveViewMap.ActiveFoil == shell) {
						if (shellNode.CheckedState == CheckState.Checked) {
							SetTypedDocOrBldgNodeState(shellNode, true);
							vm.AdjustVisibility();
							return;     // Shell is both the active foil and has been checked, so we're done here.
						}
					}
				}
			}    // foreach node
			// oneIsChecked tracks whether any building node is checked, which decides the shell
			// fallback at the end.
			bool oneIsChecked = false;
			BBuilding curBldg = SelectActiveBuilding(env);
			// Check or uncheck the buildings.
			foreach (UltraTreeNode bldgNode in docNode.Nodes) {
				BBuilding bldg = bldgNode.Tag as BBuilding;
				if (bldg == null) {
					BFoilShell shell = bldgNode.Tag as BFoilShell;
					if (shell != null) {
						if (Application.ActiveViewMap.ActiveFoil == shell) {
							if (bldgNode.CheckedState == CheckState.Checked) {
								SetTypedDocOrBldgNodeState(bldgNode, true);
							}
						}
					}
				} else {
					// Uncheck or check the buildings.
					BStory curStry = SelectActiveStory();
					bool oneBldgIsChecked = false;
					bool isChecked = (bldgNode.CheckedState == CheckState.Checked);
					bool bldgIsCurBldg = (bldg == curBldg);
					// Only a checked current building re-stations its view. When SelectActiveStory
					// gives a story, it becomes the building's CurrentStory first.
					if (isChecked) {
						if (bldgIsCurBldg) {
							if (curStry != null) {
								bldg.CurrentStory = curStry; // Station the current story.
							}
							DoStationNewView(bldg);              // Station the view corresponding to the current story
						}
						oneBldgIsChecked = true;
						oneIsChecked = true;
						SetTypedDocOrBldgNodeState(bldgNode, bldgIsCurBldg);
					} else {
						SetTypedDocOrBldgNodeState(bldgNode, false);
					}
					if ((bldgIsCurBldg) && (curStry == null)) {
						curStry = bldg.CurrentStory;
					}
					bool oneStryIsChecked = false;
					// uncheck or check the story node
					foreach (UltraTreeNode stryNode in bldgNode.Nodes) {
						BStory story = stryNode.Tag as BStory;
						if (story != null) {
							bool storyIsChecked = (stryNode.CheckedState == CheckState.Checked);
							bool storyIsCurStory = (story == curStry);
							// Foils are treated as checked only when their building node is
							// checked; under an unchecked building they are nulled.
							bool foilIsChecked = oneBldgIsChecked;
							if (oneBldgIsChecked) {
								if (bldgIsCurBldg && isChecked && storyIsChecked && storyIsCurStory) {
									SetTypedDocOrBldgNodeState(stryNode, true);
								}
							} else {
								foilIsChecked = false;
							}
							if (storyIsChecked) {
								oneStryIsChecked = true;
							}

							bool oneFoilIsChecked = false;
							foreach (UltraTreeNode foilNode in stryNode.Nodes) {
								BFoil foil = foilNode.Tag as BFoil;
								if (foil != null) {
									bool foilNodeIsChecked = (foilNode.CheckedState == CheckState.Checked);
									bool tipeIsCurFoil = (foil == story.CurrentFoil);
									// Each foil is first deactivated. Only the current foil of the
									// checked current story in the checked current building, with
									// its own node checked, is then reactivated.
									if (foilIsChecked) {
										SetTypedDocOrBldgNodeState(foilNode, false);
										if (isChecked && bldgIsCurBldg && storyIsChecked && storyIsCurStory
											&& foilNodeIsChecked && tipeIsCurFoil) {
											SetTypedDocOrBldgNodeState(foilNode, true);
										}
									} else {
										NullTippedNode(foilNode);
									}
									if (foilNodeIsChecked) {
										oneFoilIsChecked = true;
									}
								}
							}
							if (foilIsChecked) {
								// This final assignment makes the current story active under any
								// checked building, even if its node is unchecked.
								SetTypedDocOrBldgNodeState(stryNode, storyIsCurStory);
							} else {
								NullTippedNode(stryNode);
							}
							// In omit-update mode, a story with no checked foil forces the
							// building's current story's current foil node checked and active. The
							// lookup uses bldg.CurrentStory, not the story being looped over.
							if (oneFoilIsChecked == false) {
								if (m_omitUpdate) {
									UltraTreeNode nd = GetMatchingNode(GetMatchingNode(bldgNode, bldg.CurrentStory), bldg.CurrentStory.CurrentFoil);
									SetTypedDocOrBldgNodeState(nd, false);
									nd.CheckedState = CheckState.Checked;
									SetTypedDocOrBldgNodeState(nd, true);
									SetFoilContainingGRFsState(bldg.CurrentStory.CurrentFoil, vm, true);
									oneFoilIsChecked = true;
								}
							}
						}
					} // foreach story
					// Also in omit-update mode, a building with no checked story gets its
					// CurrentStory node checked and set active.
					if (m_omitUpdate) {
						if (oneStryIsChecked == false) {
							// The first and only node should be checked.
							UltraTreeNode nd = GetMatchingNode(bldgNode, bldg.CurrentStory);
							SetTypedDocOrBldgNodeState(nd, false);
							nd.CheckedState = CheckState.Checked;
							SetTypedDocOrBldgNodeState(nd, true);
							oneStryIsChecked = true;
						}
					}
				}
			} // foreach building
			// With no building checked, any checked foil shell becomes active.
			if (! oneIsChecked) {
				foreach (UltraTreeNode nd in docNode.Nodes) {
					if (nd.Tag as BFoilShell != null) {
						if (nd.CheckedState == CheckState.Checked) {
							SetTypedDocOrBldgNodeState(nd, true);
						}
					}
				} // foreach node
			}
			// Visibility is adjusted once at the end for whichever states were set.
			vm.AdjustVisibility();
		}
	}
}
