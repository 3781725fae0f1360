/*
 * Keeps per-trial snapshots of the CRACs in the root document's Crac Container for a CRAC failure
 * analysis. The CFA Run Data child holds one CFARunContainer per trial, and each run holds
 * CPVDataContainer entries named by CRAC GUID, each carrying an on flag, a flow rate and a supply
 * temperature. UpdateRunContainers must run after NumberOfTrials or the CRAC set changes, so that
 * runs exist before the Set and Get methods look entries up by run index and GUID. The getters
 * fall back to a default value when the run is null or no entry matches.
 */
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.DataComms
{
    public class CracFailureAnalysisComm : DocumentComm
    {
        #region members

        /// <summary>
        /// Backing store for UseCracFailureAnalysis.
        /// </summary>
        protected bool m_useCracFailureAnalysis;
        #endregion

        #region properties

        /// <summary>
        /// Accessor for the list of trial containers
        /// </summary>
        public CFARunContainer RunDataContainer
        {
            // Looks up the child added under the same key in the constructor. The cast assumes
            // that child is still a CFARunContainer.
            get { return (CFARunContainer)this["CFA Run Data"]; }
        }

        /// <summary>
        /// Gets/sets whether CRAC failure analysis is used
        /// </summary>
        [StatePropertyAttribute(FieldTypes.Boolean)]
        public bool UseCracFailureAnalysis
        {
            get { return m_useCracFailureAnalysis; }
            set
            {
                m_useCracFailureAnalysis = value;
            }
        }
        #endregion

        public CracFailureAnalysisComm()
        {
            // NumberOfTrials starts at 1 and the run list starts empty. UpdateRunContainers
            // therefore has to create a run before any run can be read or set.
            Add("NumberOfTrials", new IntegerComm(1));
            Add("CFA Run Data", new CFARunContainer());
        }

        /// <summary>
        /// Sets the status of a CRAC when CFA is turned on
        /// </summary>
        /// <param name="cracGUID"></param>
        /// <param name="runId"></param>
        /// <param name="cracStatus"></param>
        /// <param name="context"></param>
        public void SetCracStatus(string cracGUID, int runId, bool cracStatus, ICommContext context)
        {
            CracContainer room = (CracContainer)context.CurrentApplication.Session.CurrentContext.CurrentRootDocument["Crac Container"];
            // An out-of-range run index returns silently, so setting a value on a trial that has
            // no run yet has no effect.
            if (runId < 0 || runId >= RunDataContainer.Count)
            {
                return;
            }
            CFARunContainer run = (CFARunContainer)RunDataContainer[runId];
            if (run == null)
            {
                return ;
            }

            // Linear search that compares the GUID with each entry's Name. Only the first match
            // changes, and a GUID that is not found leaves the run untouched.
            for (int j = 0; j < run.Count; j++)
            {
                CPVDataContainer container = (CPVDataContainer)run[j];
                if (container != null)
                {
                    if (cracGUID == container.Name)
                    {
                        container.CracOn.Value = cracStatus;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Gets the status of a CRAC by GUID when CFA is turned on.
        /// </summary>
        /// <param name="cracGUID"></param>
        /// <param name="runId"></param>
        /// <param name="context"></param>
        /// <returns></returns>
        public BoolComm GetCracStatus(string cracGUID, int runId, ICommContext context)
        {
            // Starts as false, and false is also what comes back when the run is null or no entry
            // carries this GUID.
            BoolComm retVal = new BoolComm(false);
            CracContainer room = (CracContainer)context.CurrentApplication.Session.CurrentContext.CurrentRootDocument["Crac Container"];
            CFARunContainer run = (CFARunContainer)RunDataContainer[runId];
            if (run != null)
            {
                for (int j = 0; j < run.Count; j++)
                {
                    CPVDataContainer container = (CPVDataContainer)run[j];
                    if (container != null)
                    {
                        if (cracGUID == container.Name)
                        {
                            // Copies the stored flag into the new result object instead of
                            // returning the entry's own BoolComm.
                            retVal.Value = container.CracOn.Value;
                            break;
                        }
                    }
                }
            }
            return retVal;
        }

        /// <summary>
        ///  Sets the flow rate of a CRAC
        /// </summary>
        /// <param name="cracGUID"></param>
        /// <param name="runId"></param>
        /// <param name="cracFlowRate"></param>
        /// <param name="context"></param>
        public void SetCracFlowRate(string cracGUID, int runId, double cracFlowRate, ICommContext context)
        {
           CracContainer room = (CracContainer)context.CurrentApplication.Session.CurrentContext.CurrentRootDocument["Crac Container"];
            if (runId < 0 || runId >= RunDataContainer.Count)
            {
                return;
            }
            CFARunContainer run = (CFARunContainer)RunDataContainer[runId];
            if (run == null)
            {
                return;
            }

            // Same GUID search as SetCracStatus. The new rate goes into the matching entry's
            // FlowRate value.
            for (int j = 0; j < run.Count; j++)
            {
                CPVDataContainer container = (CPVDataContainer)run[j];
                if (container != null)
                {
                    if (cracGUID == container.Name)
                    {
                        container.FlowRate.Value = cracFlowRate;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Gets the flow rate of a CRAC by GUID when CFA is turned on.
        /// </summary>
        /// <param name="cracGUID"></param>
        /// <param name="runId"></param>
        /// <param name="context"></param>
        public DoubleComm GetCracFlowRate(string cracGUID, int runId, ICommContext context)
        {
            // If nothing matches, the caller gets this new DoubleComm, tagged as a volume flow
            // rate, with its default value.
            DoubleComm retVal = new DoubleComm();
            retVal.Quantity = "VolumeFlowRate";
            CracContainer room = (CracContainer)context.CurrentApplication.Session.CurrentContext.CurrentRootDocument["Crac Container"];
            CFARunContainer run = (CFARunContainer)RunDataContainer[runId];
            if (run != null)
            {
                for (int j = 0; j < run.Count; j++)
                {
                    CPVDataContainer container = (CPVDataContainer)run[j];
                    if (container != null)
                    {
                        if (cracGUID == container.Name)
                        {
                            // On a match, the entry's FlowRate replaces the default result.
                            retVal = container.FlowRate;
                            break;
                        }
                    }
                }
            }
            return retVal;
        }

        /// <summary>
        ///  Sets the supply temperature of a CRAC when CFA is turned on
        /// </summary>
        /// <param name="cracGUID"></param>
        /// <param name="runId"></param>
        /// <param name="cracSupplyTemp"></param>
        /// <param name="context"></param>
        public void SetCracSupplyTemperature(string cracGUID, int runId, double cracSupplyTemp, ICommContext context)
        {
            CracContainer room = (CracContainer)context.CurrentApplication.Session.CurrentContext.CurrentRootDocument["Crac Container"];
            if (runId < 0 || runId >= RunDataContainer.Count)
            {
                return;
            }
            CFARunContainer run = (CFARunContainer)RunDataContainer[runId];
            if (run == null)
            {
                return;
            }

            // Same GUID search as the other setters. The temperature is written exactly as given,
            // with no conversion here.
            for (int j = 0; j < run.Count; j++)
            {
                CPVDataContainer container = (CPVDataContainer)run[j];
                if (cracGUID == container.Name)
                {                    
                    container.SupplyTemperature.Value = cracSupplyTemp;
                    break;
                }
            }
        }

        /// <summary>
        /// Gets the temperature of a CRAC by GUID when CFA is turned on.
        /// </summary>
        /// <param name="cracGUID"></param>
        /// <param name="runId"></param>
        /// <param name="context"></param>
        /// <returns></returns>
        public DoubleComm GetCracSupplyTemperature(string cracGUID, int runId, ICommContext context)
        {
            // The default result is tagged as a temperature. It is returned when the run is null
            // or the GUID is absent.
            DoubleComm retVal = new DoubleComm();
            retVal.Quantity = "Temperature";
            CracContainer room = (CracContainer)context.CurrentApplication.Session.CurrentContext.CurrentRootDocument["Crac Container"];
            CFARunContainer run = (CFARunContainer)RunDataContainer[runId];
            if (run != null)
            {
                for (int j = 0; j < run.Count; j++)
                {
                    CPVDataContainer container = (CPVDataContainer)run[j];
                    if (cracGUID == container.Name)
                    {
                        retVal = container.SupplyTemperature;
                        break;
                    }
                }
            }
            return retVal;
        }

        /// <summary>
        /// Brings the runs in line with NumberOfTrials and the current CRAC list. Existing runs
        /// drop entries for CRACs that are gone and gain entries for new ones. Missing runs are
        /// built from current CRAC settings, and runs beyond the trial count are trimmed from the
        /// end. Entries for CRACs that are still present keep their edited values.
        /// </summary>
        public void UpdateRunContainers(ICommContext context)
        {
            CracContainer room = (CracContainer)context.CurrentApplication.Session.CurrentContext.CurrentRootDocument["Crac Container"];
            // Example: with 3 trials and 2 runs, indices 0 and 1 are reconciled, and index 2 is
            // built from scratch when the lookup yields null.
            int numOfTrials = ((IntegerComm)this["NumberOfTrials"]).Value;
            for (int i=0; i<numOfTrials; i++)
            {
                // check if run exists and adjust crac list
                CFARunContainer run = (CFARunContainer)this.RunDataContainer[i];
                if(run != null)
                {
                    // Stale entries are collected first and removed after the scan, so no removal
                    // shifts the indices the k loop is still walking.
                    List<CPVDataContainer> removeList = new List<CPVDataContainer>();
                    // remove CPVDataContainer objects if they do not exist in CRAC container
                    for (int k = 0; k < run.Count; k++)
                    {
                        bool found = false;
                        CPVDataContainer CPVEntry = (CPVDataContainer)run[k];
                        // An entry is kept only if some CRAC in the container has a GUID equal to
                        // its Name. Each entry is checked against the CRACs until one matches.
                        foreach (Crac crac in (DocumentComm)room)
                        {
                            
                            if (CPVEntry.Name == crac.GUID)
                            {
                                found = true;
                                break;
                            }
                        }
                        if (found == false)
                        {
                            removeList.Add(CPVEntry);
                        }
                    }
                    foreach (CPVDataContainer c in removeList)
                    {
                        run.Remove(c);
                    }

                    // add CPVDataContainer object if one doesn't exist for that crac.
                    foreach (Crac crac in (DocumentComm)room)
                    {
                        bool found = false;
                        for (int k = 0; k < run.Count; k++)
                        {
                            CPVDataContainer CPVEntry = (CPVDataContainer)run[k];
                            if (crac.GUID == CPVEntry.Name)
                            { 
                                found = true;
                                break;
                            }
                        }
                        if (found == false)
                        {
                            CPVDataContainer containerEntry = new CPVDataContainer();
                            // check both crac on settings and set crac flow if either are on 
                            bool cracCoilOn = ((BoolComm)crac["Coil On"]).Value;
                            bool cracFanOn = ((BoolComm)crac["Fan On"]).Value;
                            // An entry counts as on when either the coil or the fan is on. For
                            // example, coil off and fan on gives true; only both off gives false.
                            if (cracCoilOn)
                            {
                                containerEntry.CracOn.Value = true;
                            }
                            else if (cracFanOn)
                            {
                                containerEntry.CracOn.Value = true;
                            }
                            else
                            {
                                containerEntry.CracOn.Value = false;
                            }                           
                            // The new entry starts from the CRAC's current flow rate and supply
                            // temperature. It is keyed by the CRAC's GUID so the Set and Get
                            // methods can find it.
                            containerEntry.FlowRate.Value = crac.FlowRate.Value;
                            containerEntry.SupplyTemperature.Value = crac.SupplyTemperature.Value;
                            containerEntry.Name = crac.GUID;
                            run.Add(containerEntry);
                        }
                    }
                }
                // if no run exists then add it to the list of runs
                else
                {
                    // The new run is added to RunDataContainer before it is filled. Each CRAC's
                    // entry is built the same way as in the branch above.
                    CFARunContainer containerEntry = new CFARunContainer();
                    this.RunDataContainer.Add(containerEntry);
                    foreach (Crac crac in (DocumentComm)room)
                    {
                        // add CPVDataContainer with crac values to the run list.
                        CPVDataContainer cpvDataEntry = new CPVDataContainer();
                        // check both crac on settings and set crac flow if either are on 
                        bool cracCoilOn = ((BoolComm)crac["Coil On"]).Value;
                        bool cracFanOn = ((BoolComm)crac["Fan On"]).Value;
                        if (cracCoilOn)
                        {
                            cpvDataEntry.CracOn.Value = true;
                        }
                        else if (cracFanOn)
                        {
                            cpvDataEntry.CracOn.Value = true;
                        }
                        else
                        {
                            cpvDataEntry.CracOn.Value = false;
                        }                        
                        cpvDataEntry.FlowRate.Value = crac.FlowRate.Value;
                        cpvDataEntry.SupplyTemperature.Value = crac.SupplyTemperature.Value;
                        cpvDataEntry.Name = crac.GUID;
                        containerEntry.Add(cpvDataEntry);
                    }
                }
            }
            // if the number of runs has decreased then remove the desired amount from RunDataContainer
            if (numOfTrials < this.RunDataContainer.Count)
            {
                // Removes runs from the highest index down to NumberOfTrials, so the lower indices
                // stay valid. Example: 4 runs and 2 trials remove index 3, then index 2.
                for (int i = this.RunDataContainer.Count - 1; i >= numOfTrials; i--)
                {
                    CFARunContainer containerEntry = (CFARunContainer)RunDataContainer[i];
                    this.RunDataContainer.Remove(containerEntry);
                }
            }
        }
    }
}
