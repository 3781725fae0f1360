/*
 * Shared base for the dialog models. The constructor captures the command context, application and
 * root document. Subclasses talk to their views only by building CommandEventArgs with
 * CreateCommandEventArgs and raising OnModelPropertyChange through FireModelPropertyChanged. Other
 * members convert values between a quantity's base unit and the user's preferred unit, replace
 * punctuation in names with underscores, and start or stop the long-operation indicator through a
 * nested view spec.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Singletons;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Forms.Models
{
    public class ModelBase : IModel
    {
        protected internal ICommContext Context { get; set; }
        protected internal CoolSimApplication CoolSimApplication { get; set; }
        protected internal IGeometryDocument GeometryDocument { get; set; }
        protected internal CoolSimDoc CoolSimDocument { get; set; }        

        public event ModelPropertyChangeHandler OnModelPropertyChange;

        virtual public void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
        }

        virtual public void Load()
        {

        }

        public ModelBase(ICommContext context)
        {
            // A null context leaves all four properties null. The casts below throw
            // InvalidCastException if the application or root document is not of the expected
            // type.
            if (context != null)
            {
                this.Context = context;
                this.CoolSimApplication = (CoolSimApplication)context.CurrentApplication;
                // The same root document is held twice, once as IGeometryDocument and once as
                // CoolSimDoc, so it must be both.
                this.GeometryDocument = (IGeometryDocument)context.CurrentRootDocument;
                this.CoolSimDocument = (CoolSimDoc)context.CurrentRootDocument;
            }
        }

        // Helper functions
        protected CommandEventArgs CreateCommandEventArgs(string command, Dictionary<string, object> data)
        {
            // The second argument is always an empty string, and every event carries this model's
            // Context.
            return new CommandEventArgs(command, "", Context, data);
        }

        protected void FireModelPropertyChanged(IModel sender, CommandEventArgs args)
        {
            // With no subscriber the event is dropped silently. A view must therefore attach
            // before Load or command handling sends anything it needs.
            if (OnModelPropertyChange != null)
            {
                OnModelPropertyChange(sender, args);
             }
        }

        protected void FireStartLongOperationEvent(ICommContext context)
        {
            // Each call builds a fresh WaitingManager only to reach the protected start method of
            // StandardFormViewSpec. The end is signalled the same way through
            // FireEndLongOperationEvent.
            WaitingManager p = new WaitingManager();
            p.StartWaiting(context);
        }

        protected void FireEndLongOperationEvent(ICommContext context)
        {
            WaitingManager p = new WaitingManager();
            p.StopWaiting(context);
        }

        protected double GetDisplayStringForUnits(double data, string quantity, string currentUnit, string prefferedUnit)
        {
            UnitsManager s = UnitsManager.Instance;
            string unitString = s.GetQuantityBaseUnits(quantity);
            // The value is converted from currentUnit to the quantity's base unit first. The main
            // application is then asked for display text in prefferedUnit.
            double value = s.ConvertDouble(data, quantity, currentUnit, unitString);
            var disString = Context.CurrentMainApplication.GetDisplayStringForUnits(value, quantity, prefferedUnit, Context);
            try
            {
                // Only the text before the first space is parsed, using the invariant culture. For
                // example, "12.5 m" gives 12.5, while text that isn't a number falls to the catch
                // and gives 0.
                return Convert.ToDouble(disString.Split(' ')[0], System.Globalization.CultureInfo.InvariantCulture);
            }
            catch
            {
                return 0;
            }
        }

        public double convertPreffredValuetoBaseValue(double inValue, string quantity)
        
            {
            UnitsManager s = UnitsManager.Instance;
            string baseunitstring = s.GetQuantityBaseUnits(quantity);
            // The input is taken to be in the user's preferred unit for the quantity and is
            // returned in the base unit.
            string curunitstring = CoolSimApplication.GetPreferredUnitsForQuantity(quantity, Context);

           return s.ConvertDouble(inValue, quantity, curunitstring, baseunitstring);
        }

        public string convertBaseValuetoPreffredValue(double inValue, string quantity)
        {
            UnitsManager s = UnitsManager.Instance;
            s.GetQuantityBaseUnits(quantity);
            string displayunitstring = CoolSimApplication.GetPreferredUnitsForQuantity(quantity, Context);

            // The value is narrowed to float before formatting. The result is display text, not a
            // number.
            string data = this.CoolSimApplication.GetDisplayStringForUnits((float)inValue, quantity, displayunitstring, Context);
            return data;
        }


        public string getDisplayValueWithUnit(double invalue, string inquantity)
        {
            string unit = CoolSimApplication.GetPreferredUnitsForQuantity(inquantity, Context);
            // The double is written as text in the current culture and parsed back as a float. The
            // returned string is formatted in the preferred unit.
            string data = this.CoolSimApplication.GetDisplayStringForUnits(float.Parse(invalue.ToString()), inquantity, unit, Context);
            return data;
        }

        public static string paraAllignedName(string name)
        {
            // Every character in this list becomes an underscore, so "Room 1-A" becomes
            // "Room_1_A". A null name throws at Contains.
            string[] strArray = new string[] { " ", "`", ",", ".", "{", "}", "/", "!", @"\", "<", ">", "@", "#", @"$", "%", "^", "&", "*", "'", "\"", ";", "(", ")", ":", "|", "[", "]", "?", "+", "=", "-" };
            for (int i = 0; i < strArray.Length; i++)
            {
                if (name.Contains(strArray[i]))
                    name = name.Replace(strArray[i], "_");
            }
            return name;
        }

        //WaitingManager: helper class for start and end of long operation
        private class WaitingManager : StandardFormViewSpec
        {
            public void StartWaiting(ICommContext context)
            {
                this.fireStartLongOperationEvent(context);
            }

            public void StopWaiting(ICommContext context)
            {
                this.fireEndLongOperationEvent(context);
            }
        }

        //End WaitingManager
    }
}
