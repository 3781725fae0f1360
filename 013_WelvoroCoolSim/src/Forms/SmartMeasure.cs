/*
 * Keeps at most one SmartMeasure tool open through the static s_open, which Current returns. Open
 * reuses and reloads the open tool when its model is still current and its view is not disposed.
 * Otherwise it closes that tool and builds a new one, which always gets a fresh Load.
 */
namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;
    using Welvoro.CoolSim.Forms;

    internal class SmartMeasure
    {
        private static SmartMeasure s_open;

        public SmartMeasureModel Model
        {
            set;
            get;
        }

        public SmartMeasureView View
        {
            set;
            get;
        }

        public static SmartMeasure Current
        {
            get
            {
                return s_open;
            }
        }

        /// <summary>
        /// Private, so every instance comes from Open and is tracked in s_open.
        /// </summary>
        private SmartMeasure(ICommContext context)
        {
            this.Model = new SmartMeasureModel(context);
            this.View = new SmartMeasureView(context);
            
            new Controllers.Controller(this.Model, this.View).AttachEvents();
        }
        
         public static SmartMeasure Open(ICommContext context)
         {
             if (s_open != null)
             {
                 if (s_open.Model.IsCurrent && !s_open.View.IsDisposed)
                 {
                     s_open.Model.Load();
                     return s_open;
                 }
                 s_open.View.Close();
                 s_open.Model.Close(); 
             }
             SmartMeasure tool = new SmartMeasure(context);
             s_open = tool;
             // The Closing handler clears s_open only while it still points to this tool, so a
             // replaced tool that closes later cannot clear its successor.
             tool.Model.Closing +=
                 delegate()
                 {
                     if (ReferenceEquals(s_open, tool)) s_open = null;
                 };
             tool.Model.Load();
             return tool;
         }
    }
}
