using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.CyAEC.Elements;
using Brivelin.CyNcStruct;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Collections;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.Tools;
using Brivelin.CyGUI;
using Brivelin.MeltaBex;

namespace Brivelin.AECPlus.Elements.Common
{
    /// <summary>
    /// Classe dediee de fonctions statiques utilitaires concernant des elements de toiture (type CBO 7 et CBO 8).
    /// </summary>
    public class RoofUtils
    {
        #region Public Methods

        /// <summary>
        /// Indique si un module de charpente repond a la demande de restriction des details bois.
        /// </summary>
        /// <param name="roof">Toiture concernee.</param>
        /// <returns>Vrai si une reponse booleenne a ete obtenue.</returns>
        public static bool TestExistCarpentryPlugin(BaseRoofShape roof)
        {
            // A null roof is treated as having no add-in, and no event is fired.
            if (roof != null)
            {
                // Both methods send the same eGetTimberDetailsRestrict request through
                // FireOnInsertBaseObject; a handler answers through returnedData.
                AECEventArgs args = new AECEventArgs(null, eAECEventArgsDescription.eGetTimberDetailsRestrict);
                AECEvents.FireOnInsertBaseObject(roof, args);

                // Any boolean reply counts as a present add-in, whatever its value; null or a
                // non-boolean reply means none answered.
                if (args.returnedData is bool)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Demande si les details bois de la toiture sont restreints.
        /// </summary>
        /// <param name="roof">Toiture concernee.</param>
        /// <returns>Vrai si la reponse obtenue est fausse.</returns>
        public static bool AskTimberDetailsRestrict(BaseRoofShape roof)
        {
            // A null roof gives false without firing the event.
            if (roof != null)
            {
                AECEventArgs args = new AECEventArgs(null, eAECEventArgsDescription.eGetTimberDetailsRestrict);
                AECEvents.FireOnInsertBaseObject(roof, args);

                // True only when a handler replied false. A reply of true, or no reply, gives
                // false. A non-boolean reply makes the cast throw, and nothing here catches it.
                return args.returnedData != null && !(bool)args.returnedData;
            }

            return false;
        }

        #endregion Public Methods

        #region Private Methods

        /// <summary>
        /// Retourne la liste des pannes d'une ligne d'inter-vêtural precise.
        /// Les pannes sont obtenus dans un ordre spatial (de haut en bas, si horizontale, ou de gauche à droite, si verticale)
        /// </summary>
        /// <param name="lineType">Identificateur type materiau de la ligne d'inter-vêtural desire.</param>
        /// <param name="lineIndex">Valeur index de la ligne d'inter-vêtural desire (dans un meme croupe).</param>
        /// <param name="allCreasePurlins">Liste exhaustive des pannes. Peut être les pannes seulement d'un ou plusieurs panes, dans lequel cas l'ordre n'est pas exactement spatial.</param>
        /// <returns>Retourne la liste des pannes d'une ligne d'inter-vêtural precise.</returns>
        private static List<BeamPurlin> GetLinePurlins(string lineType, int lineIndex, BaseObjectCollList allCreasePurlins)
        {
            try
            {
                List<BeamPurlin> Purlins = new List<BeamPurlin>();

                int lineIndexU = -1;

                // The result follows the order of allCreasePurlins, so it is only spatially
                // ordered when that list is.
                foreach (BeamPurlin purlin in allCreasePurlins)
                {
                    NcAttribute Id_AECMaterialTypeEleA_U = purlin.Bough.Attributes.Find(A.SL.L(210118));

                    if (Id_AECMaterialTypeEleA_U != null)
                    {
                        // The comparison ignores case, so "Ridge" and "ridge" would both match;
                        // only an exact match (result 0) is kept.
                        switch (string.Compare(lineType, Id_AECMaterialTypeEleA_U.mVal, true))
                        {
                            case 0: // rechercher
                                // The index is read into a variable shared by every purlin, and
                                // GetValue decides whether it was found; a purlin without the
                                // index attribute is skipped.
                                if (purlin.Bough.Attributes.GetValue(A.SL.L(210131), ref lineIndexU) &&
                                    lineIndexU == lineIndex)
                                {
                                    // add
                                    Purlins.Add(purlin);
                                }
                                break;
                        }
                    }
                }

                return Purlins;
            }
            catch (Exception ex)
            {
                // Only the stack trace is logged, and callers get null instead of a list, even an
                // empty one.
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Réalise une mise à jour concernant le dessin de la toiture suite à l'exclusion ou inclusion géométrique d'un beamPurlin dans CBO8, à travers la ToolRoofExtractPurlinFlow.
        /// </summary>
        /// <param name="element"></param>
        private static void Apply_NewMaterial_Purlins_ExclusionInclusion(AECElement element)
        {
            try
            {
                BeamPurlin purlin;

                if ((purlin = element as BeamPurlin) != null)
                {
                    BaseRoofCrease RoofCrease;
                    if ((RoofCrease = purlin.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease) != null)
                    {
                        string lineType = "";

                        // Without a line-type attribute the purlin cannot be matched to a line, so
                        // nothing is updated.
                        if (!purlin.Bough.Attributes.GetValue(A.SL.L(210118), ref lineType))
                        {
                            return;
                        }

                        int lineIndex = -1;
                        #region AttWIP

                        // The success flag is never read, so a missing index leaves lineIndex at
                        // -1 and the later search finds no purlin.
                        bool RelevantDataFound = purlin.Bough.Attributes.GetValue(A.SL.L(210131), ref lineIndex);

                        #endregion AttWIP

                        CyAEC.Elements.Roof.RoofSection myRoofSection = null;
                        BaseRoofSection AECPlusRoofSection;
                        // The section is optional; the ridge and inferior branches then do
                        // nothing, while the crease branch does not depend on it.
                        if ((AECPlusRoofSection = RoofCrease.FindParent(typeof(BaseRoofSection)) as BaseRoofSection) != null)
                        {
                            myRoofSection = AECPlusRoofSection.SectionProperties.Data;
                        }

                        if (lineType == A.SL.L(210194))
                        {
                            if (myRoofSection != null)
                            {
                                // Ridge creation is turned on here and turned off again in
                                // Apply_ReCreationAssociation_Purlins.
                                myRoofSection.RidgePurlin.ToCreate = true;
                            }
                        }
                        else if (lineType == A.SL.L(210175))
                        {
                            CyAEC.Elements.Roof.TemplatePurlin dnaPurlin = purlin.Tag as TemplatePurlin;

                            if (dnaPurlin != null)
                            {
                                BaseObjectCollList CreasePurlins = RoofCrease.FindChildren(typeof(BeamPurlin), false);
                                // GetLinePurlins returns null when an exception is caught, and
                                // then reading Count throws; the outer catch only logs it.
                                List<BeamPurlin> TargetPurlin = GetLinePurlins(lineType, lineIndex, CreasePurlins);

                                // An empty result means no purlin of this line is left on the
                                // crease; only then is a copy of the purlin's template added back
                                // to the crease's purlin list, so a line that still has purlins
                                // gets no duplicate template.
                                if (TargetPurlin.Count < 1) // s'agit de l'exclusion d'une panne
                                {
                                    CyAEC.Elements.Roof.TemplatePurlin newDNAPurlin = new TemplatePurlin();
                                    // A fresh TemplatePurlin is filled from the Tag's values, so
                                    // the object held on the purlin's Tag is not itself placed in
                                    // the crease list.
                                    newDNAPurlin.CopyValuesFrom(dnaPurlin);

                                    if (lineIndex >= 0 && lineIndex <= RoofCrease.CreaseProperties.Data.Purlins.Count)
                                    {
                                        ((System.Collections.IList)RoofCrease.CreaseProperties.Data.Purlins).Insert(lineIndex, newDNAPurlin);
                                    }
                                    else
                                    {
                                        int lg = RoofCrease.CreaseProperties.Data.Purlins.Add(newDNAPurlin);
                                    }
                                }
                            }
                        }
                        else if (lineType == A.SL.L(210150))
                        {
                            if (myRoofSection != null)
                            {
                                // The inferior purlin width is copied into the section size; the
                                // re-inclusion routine sets it back to 0.
                                myRoofSection.InferiorPurlin.Size.x = purlin.BeamProperties.Width;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are only logged, so any changes made before the failure stay in place.
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Réalise une mise à jour concernant le dessin de la toiture suite à l'exclusion ou inclusion géométrique d'un beamPurlin dans CBO8, à travers la ToolRoofExtractPurlinFlow.
        /// </summary>
        /// <param name="element"></param>
        private static void Apply_ReCreationAssociation_Purlins(AECElement element)
        {
            try
            {
                BeamPurlin purlin;

                if ((purlin = element as BeamPurlin) != null)
                {
                    BaseRoofCrease RoofCrease;
                    if ((RoofCrease = purlin.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease) != null)
                    {
                        BaseObjectCollList CreasePurlins = RoofCrease.FindChildren(typeof(BeamPurlin), false);

                        string lineType = "";
                        NcAttribute Id_AECMaterialTypeEleA_U = purlin.Bough.Attributes.Find(A.SL.L(210118));
                        if (Id_AECMaterialTypeEleA_U != null)
                        {
                            lineType = Id_AECMaterialTypeEleA_U.mVal;
                        }

                        int lineIndex = 0;
                        purlin.Bough.Attributes.GetValue(A.SL.L(210131), ref lineIndex);

                        // A purlin without the line-type attribute searches with an empty line
                        // type, and one without the index attribute searches with index 0.
                        List<BeamPurlin> TargetPurlin = GetLinePurlins(lineType, lineIndex, CreasePurlins);

                        // Exactly one purlin on the line means the line consists only of this
                        // purlin again; the section or crease templates are then adjusted in the
                        // opposite direction to the exclusion routine.
                        if (TargetPurlin.Count == 1) // s'agit d'un panne reinclus apres avoir ete precedemment exclu, donc n'attend 
                                                     // se replacer en place de la copie revue de son TemplatePurlin initial.
                        {
                            #region GetRoof

                            CyAEC.Elements.Roof.RoofSection myRoofSection = null;
                            BaseRoofSection AECPlusRoofSection;
                            if ((AECPlusRoofSection = RoofCrease.FindParent(typeof(BaseRoofSection)) as BaseRoofSection) != null)
                            {
                                myRoofSection = AECPlusRoofSection.SectionProperties.Data;
                            }

                            #endregion GetRoof

                            #region TypeLigne

                            NcAttribute attribute = purlin.Bough.Attributes.Find(A.SL.L(210118));
                            if (attribute != null)
                            {
                                if (attribute.mVal == A.SL.L(210194))
                                {
                                    if (myRoofSection != null)
                                    {
                                        myRoofSection.RidgePurlin.ToCreate = false;
                                    }
                                }
                                else if (attribute.mVal == A.SL.L(210175))
                                {
                                    // The loop only ever acts when i equals lineIndex, so the
                                    // template removed is the one at lineIndex; it runs at most
                                    // once and only when lineIndex is within 0..Count-1, so a
                                    // negative or out-of-range index changes nothing.
                                    for (int i = 0; i < RoofCrease.CreaseProperties.Data.Purlins.Count; i++)
                                    {
                                        if (i == lineIndex) // i.e. rsCustomIndex1
                                        {
                                            // The stored template is kept on the purlin's Tag
                                            // before it is removed from the crease list, so a
                                            // later exclusion can copy it back from the Tag.
                                            purlin.Tag = RoofCrease.CreaseProperties.Data.Purlins[lineIndex];
                                            RoofCrease.CreaseProperties.Data.Purlins.RemoveAt(lineIndex);
                                        }
                                    }
                                }
                                else if (attribute.mVal == A.SL.L(210150))
                                {
                                    if (myRoofSection != null)
                                    {
                                        myRoofSection.InferiorPurlin.Size.x = 0;
                                    }
                                }
                            }

                            #endregion TypeLigne
                        }
                        else if(TargetPurlin.Count > 1) // sinon, la nouvelle panne est fois excluse, fois reinclus; alors, juste dire au roofcrease de se mettre a jour:
                        {
                            // With several purlins on the same line, each one is flagged as
                            // geometrically manual and the templates are left untouched.
                            foreach (BeamPurlin purlinItem in TargetPurlin)
                            {
                                purlinItem.SetManuel(ComponentManuelFlags.geometrical);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are only logged, so a template removed before the failure is not
                // restored.
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }

        #endregion Private Methods
    }
}
