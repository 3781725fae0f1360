/*
 * Sets up a CoolSim project package: the constructor adds five named child containers, and the
 * class then serves saving, loading and script generation. addContextInfo publishes the package
 * and its last geometry document into the context, so rules run later can find them. Saving first
 * unfades the rack rows of each CoolSimDoc with updates suppressed, saves, then restores them.
 * Both saving and loading end by re-initializing every CoolSimDoc. The Generate methods run rule
 * containers found under the application's RSF rule paths and take the last string in the
 * application's "Shells.RSF.OutFinal" container as their output. That output then goes to a
 * temporary text file in debug mode, or into a named string under Remote.
 */
using Microsoft.VisualBasic.FileIO;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Diagnostics.Eventing.Reader;
using System.IO;
using System.Linq;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Comms.Results;
using Welvoro.CoolSim.DataComms;
using Welvoro.CoolSim.Extensions;
using Welvoro.CoolSim.Interfaces;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim
{
    public class CoolSimPackage : PackageComm, ICoolSimPackage
    {
        /// <summary>
        /// Defaults to false and is read and written only through ReportOnLoad in this class.
        /// </summary>
        private bool m_reportOnLoad = false;
        /// <summary>
        /// Looks up the child named "Remote", which the constructor adds, and casts it on every
        /// access. A child of another type under that name makes the cast throw.
        /// </summary>
        public virtual IRemoteContainer Remote => (IRemoteContainer)this["Remote"];
        /// <summary>
        /// GeneratePara resets this to null before running its rules, and nothing else in this
        /// class assigns it.
        /// </summary>
        public string ParaProblem { get; set; }

        public bool ReportOnLoad { get => m_reportOnLoad; set => m_reportOnLoad = value; }

        public CoolSimPackage() : base()
        {
            // A new package starts with both name and display name "New Project", matching
            // LastKnownShortFileName below.
            this.DisplayName = this.Name = "New Project";

            // These names are the keys later lookups use. Remote fetches "Remote" by name, so
            // renaming it here breaks that property.
            this.Add(new RemoteContainer() { Name = "Remote" });
            this.Add(new ResultsContainerComm() { Name = "Results" });
            this.Add(new EnergyResultsComm() { Name = "Energy Calculation Form" });
            this.Add(new AdvPostProcessingComm { Name = "Post Processing" });
            this.Add(new CracFailureAnalysisComm { Name = "CRAC Parameter Variation" });
            // DisplayNameData names the LastKnownShortFileName property, and the "{0}" format
            // inserts its single value unchanged.
            this.DisplayNameFormat = "{0}";
            this.LastKnownShortFileName = "New Project";
            this.DisplayNameData = "LastKnownShortFileName";
        }

        protected override void addContextInfo(ICommContext context)
        {
            base.addContextInfo(context);
            context.AddObjectItem("CurrentCoolSimPackage", this);

            // When several geometry documents are found, the last one in the returned list becomes
            // the current root document.
            List<IGeometryDocument> foundDocs = GetCommChildren<IGeometryDocument>(false);
            if (foundDocs.Count > 0)
            {
                context.CurrentRootDocument = foundDocs[foundDocs.Count - 1];
                // The found document is stored under this key.
                context.AddObjectItem("CurrentCoolSimDocument", foundDocs[foundDocs.Count - 1]);
            }
            else
            {
                // With no document, both the root and the key are cleared, so a document from an
                // earlier call is not left in the context.
                context.CurrentRootDocument = null;
                context.RemoveObjectItem("CurrentCoolSimDocument");
            }
        }

        

        public override bool CreatePackage(string filename, bool isAutosave, ICommContext context)
        {
            // Pairs each rack-row container with the list that Unfade returned, so the same list
            // can be handed back to Refade after saving.
            var toRestore = new List<(RackRowContainer container, List<IGeometryComm> shown)>();
            bool ret;
            try
            {
                foreach (var doc in GetCommChildren<CoolSimDoc>(false))
                {
                    RackRowContainer container = RackRowContainer.InDocument(doc);
                    if (container != null)
                    {
                        // Unfade runs inside Quietly, so update handling is suppressed while the
                        // rows change.
                        toRestore.Add((container, Quietly(() => container.Unfade(doc, context,false))));
                    }
                }

                // The base save runs while the rows are unfaded. The finally block refades them
                // even if saving throws.
                ret = base.CreatePackage(filename, isAutosave, context);

            }
            finally
            {
                foreach (var (container, shown) in toRestore)
                {
                    // Quietly takes a Func<T>, so the lambda returns shown only to match that
                    // signature.
                    Quietly(() =>
                    {
                        container.Refade(shown);
                        return shown;
                    });
                }
            }

            // This runs only when the save returned without an exception, because it comes after
            // the finally block.
            foreach (CoolSimDoc comm in GetCommChildren<CoolSimDoc>(false))
            {
                comm.InitializeDocument(context);
            }

            return ret;
        }

        /// <summary>
        /// Sets m_ignoreUpdates for the duration of change and then restores the previous value
        /// rather than false. A nested call therefore leaves an outer Quietly still suppressing
        /// updates. The delegate's result is passed through.
        /// </summary>
        public T Quietly<T>(Func<T> change)
        {
            var prev = m_ignoreUpdates;
            m_ignoreUpdates = true;
            try
            {
                return change();
            }
            finally
            {
                m_ignoreUpdates = prev;
            }
        }

        public override bool GetPackage(string filename, bool isRestore, ICommContext context)
        {
            // After the base load, each CoolSimDoc is initialized against the same context, as
            // CreatePackage does after saving.
            bool ret = base.GetPackage(filename, isRestore, context);

            foreach (CoolSimDoc comm in GetCommChildren<CoolSimDoc>(false))
            {
                comm.InitializeDocument(context);
            }

            return ret;
        }

        /// <summary>
        /// The context receives this package as "Target" and the rule key before any rule runs. For
        /// each rules container at the Para path, "Activate" runs and the last entry of OutFinal
        /// becomes result, so with several rules the last one's output wins. The return is true
        /// only for non-empty output containing "#END OF PARA". For example, "...#END OF PARA"
        /// gives true, and an empty string gives false.
        /// </summary>
        public virtual bool GeneratePara(out string result, ICommContext context)
        {
            // Add objects to context
            context.AddObjectItem("Target", this);
            context.AddDataItem("RuleKeys", "GeneratePara");

            // Run para rule
            result = string.Empty;
            ParaProblem = null;
            foreach (ICommBase rule in PathComm.FindObjects("$(CurrentApplication)/Rules/Main/RSF/Para", context))
            {
                if (rule is IRulesContainerBase)
                {
                    ((IRulesContainerBase)rule).RunRule("Activate", "Activate", context);
                    IContainerComm outComm = (IContainerComm)((IContainerComm)(context.CurrentApplication))["Shells.RSF.OutFinal"];
                    StringComm stringComm = (StringComm)outComm[outComm.Count - 1];
                    result = stringComm.Value;
                }
            }
            return !string.IsNullOrEmpty(result) && result.Contains("#END OF PARA");
        }

        /// <summary>
        /// The debug preference is checked before success. In debug mode the script is only shown
        /// in a text file, Remote is not updated, and the method returns false even when generation
        /// succeeded.
        /// </summary>
        [LaunchableMethod("RSF")]
        public virtual bool GeneratePara(ICommContext context)
        {
            ICommBase viewObj = context.GetObject("ViewSpec");

            string para;
            bool success = GeneratePara(out para, context);

            // Determine if debug mode
            if (((IPreferencesComm)((IContainerComm)context.CurrentMainApplication)["Preferences"]).GetPreferenceAsBool("Debug", "View RSF Script Output", context))
            {
                // Builds a header line from the package path, its ToString text and the long date.
                string output = string.Format("#{0}: {1} {2}\n", this.Path, this.ToString(), DateTime.Now.ToLongDateString(), DateTime.Now.ToLongTimeString());

                // Empty output becomes a short notice. Otherwise a line with the success flag goes
                // before the script, so the debug file also shows failed but non-empty output.
                para = (string.IsNullOrEmpty(para)) ? 
                    output + "The para is empty." :
                    output + "Is Successful: " + StringUtilities.ConvertObjectToString(success) + "\n" + para;

                openParaFileInTextEditor(para, context);

                return false;
            }
            // No error
            else if (success)
            {
                // The result string is created under Remote on first success. Later successes
                // overwrite its Value, so only the latest script is kept.
                StringComm output = (StringComm)Remote.GetChildByName("Generate Para Results");
                if (output == null)
                {
                    output = new StringComm { Name = "Generate Para Results" };
                    Remote.Add(output);
                }
                output.Value = para;
                return true;
            }
            // Error
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Works like the para overload but uses the EP_Para rule path and leaves ParaProblem
        /// untouched. It uses the same "#END OF PARA" end marker.
        /// </summary>
        public virtual bool GenerateEnergyPara(out string result, ICommContext context)
        {
            // Add objects to context
            context.AddObjectItem("Target", this);
            context.AddDataItem("RuleKeys", "GenerateEnergyPara");

            // Run para rule
            result = string.Empty;
            foreach (ICommBase rule in PathComm.FindObjects("$(CurrentApplication)/Rules/Main/RSF/EP_Para", context))
            {
                if (rule is IRulesContainerBase)
                {
                    ((IRulesContainerBase)rule).RunRule("Activate", "Activate", context);
                    IContainerComm outComm = (IContainerComm)((IContainerComm)(context.CurrentApplication))["Shells.RSF.OutFinal"];
                    StringComm stringComm = (StringComm)outComm[outComm.Count - 1];
                    result = stringComm.Value;
                }
            }
            return !string.IsNullOrEmpty(result) && result.Contains("#END OF PARA");
        }

        /// <summary>
        /// Works like the launchable para method, but stores successes under "Generate Energy Para
        /// Results" and writes debug output to an "_energypara.txt" file.
        /// </summary>
        [LaunchableMethod("RSF")]
        public virtual bool GenerateEnergyPara(ICommContext context)
        {
            ICommBase viewObj = context.GetObject("ViewSpec");

            string para;
            bool success = GenerateEnergyPara(out para, context);

            // Determine if debug mode
            if (((IPreferencesComm)((IContainerComm)context.CurrentMainApplication)["Preferences"]).GetPreferenceAsBool("Debug", "View RSF Script Output", context))
            {
                string output = string.Format("#{0}: {1} {2}\n", this.Path, this.ToString(), DateTime.Now.ToLongDateString(), DateTime.Now.ToLongTimeString());

                para = (string.IsNullOrEmpty(para)) ?
                    output + "The  energy para is empty." :
                    output + "Is Successful: " + StringUtilities.ConvertObjectToString(success) + "\n" + para;

                openEnergyParaFileInTextEditor(para, context);

                return false;
            }
            // No error
            else if (success)
            {
                StringComm output = (StringComm)Remote.GetChildByName("Generate Energy Para Results");
                if (output == null)
                {
                    output = new StringComm { Name = "Generate Energy Para Results" };
                    Remote.Add(output);
                }
                output.Value = para;
                return true;
            }
            // Error
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Success requires the "#END OF MODEL" marker instead of the para marker. The rule-running
        /// and output-reading steps are the same.
        /// </summary>
        public virtual bool GenerateModel(out string result, ICommContext context)
        {
            // Add objects to context
            context.AddObjectItem("Target", this);
            context.AddDataItem("RuleKeys", "GenerateModel");

            // Run model rule
            result = string.Empty;
            foreach (ICommBase rule in PathComm.FindObjects("$(CurrentApplication)/Rules/Main/RSF/Model", context))
            {
                if (rule is IRulesContainerBase)
                {
                    ((IRulesContainerBase)rule).RunRule("Activate", "Activate", context);
                    IContainerComm outComm = (IContainerComm)((IContainerComm)(context.CurrentApplication))["Shells.RSF.OutFinal"];
                    StringComm stringComm = (StringComm)outComm[outComm.Count - 1];
                    result = stringComm.Value;
                }
            }
            
            return !string.IsNullOrEmpty(result) && result.Contains("#END OF MODEL");
        }

        /// <summary>
        /// Unlike the para methods, debug mode returns true here, and a failure is also reported as
        /// a "Generate Model Failure" error that includes the generated text.
        /// </summary>
        [LaunchableMethod("RSF")]
        public virtual bool GenerateModel(ICommContext context)
        {
            ICommBase viewObj = context.GetObject("ViewSpec");

            string model;
            bool success = GenerateModel(out model, context);

            // Determine if debug mode
            if (((IPreferencesComm)((IContainerComm)context.CurrentMainApplication)["Preferences"]).GetPreferenceAsBool("Debug", "View RSF Script Output", context))
            {
                // This header has no leading "#", unlike the para headers.
                string output = string.Format("{0}: {1} {2}\n", this.Path, this.ToString(), DateTime.Now.ToLongDateString(), DateTime.Now.ToLongTimeString());

                model = (string.IsNullOrEmpty(model)) ? 
                    output + "The model is empty." :
                    output + "Is Successful: " + StringUtilities.ConvertObjectToString(success) + "\n" + model;

                openModelFileInTextEditor(model, context);
                return true;
            }
            // Error
            else if (!success)
            {
                context.CurrentApplication.GetMessageLibrary().AddError("Generate Model Failure","Model failed to generate\n" + model, context);
                return false;
            }
            // No error
            else if (!string.IsNullOrEmpty(model))
            {
                StringComm output = (StringComm)Remote.GetChildByName("Generate Model Results");
                if (output == null)
                {
                    output = new StringComm { Name = "Generate Model Results"};
                    Remote.Add(output);
                }
                output.Value = model;
                return true;
            }
            // Error
            else
            {
                return false;
            }            
        }

        protected virtual void openModelFileInTextEditor(string output, ICommContext context)
        {
            // A random file name in the application's temporary directory keeps repeated debug
            // views from overwriting each other. The desktop's opener opens the file with the
            // program associated with .txt.
            string file = System.IO.Path.Combine(context.CurrentApplication.GetTemporaryDirectory(context), System.IO.Path.GetRandomFileName()) + "_model.txt";
            File.WriteAllText(file, output);
            FileUtilities.OpenWithDesktop(file);
        }

        protected virtual void openParaFileInTextEditor(string output, ICommContext context)
        {
            // Uses the same random temporary naming as the model file, with the "_para.txt"
            // suffix.
            string file = System.IO.Path.Combine(context.CurrentApplication.GetTemporaryDirectory(context), System.IO.Path.GetRandomFileName()) + "_para.txt";
            File.WriteAllText(file, output);
            FileUtilities.OpenWithDesktop(file);
        }

        protected virtual void openEnergyParaFileInTextEditor(string output, ICommContext context)
        {
            string file = System.IO.Path.Combine(context.CurrentApplication.GetTemporaryDirectory(context), System.IO.Path.GetRandomFileName()) + "_energypara.txt";
            File.WriteAllText(file, output);
            FileUtilities.OpenWithDesktop(file);
        }

        /// <summary>
        /// Returns the extension without a leading dot.
        /// </summary>
        [LaunchableMethod("Package")]
        public override string GetExtension(ICommContext context) => "csp";
    }
}
