/*
 * Application thread object that exposes a graphics engine through GraphicsEngine, backed by the
 * protected field m_engine. No code shown here assigns that field, so it stays null unless a
 * derived class sets it.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Graphics.Setup
{
   public class GraphicsThreadApplicationComm : ThreadApplicationComm, IEngineHolder  
   {
      protected IGraphicsEngineWithEvents m_engine = null;
      public IGraphicsEngineWithEvents GraphicsEngine
      { 
         get 
         {
            return this.m_engine;
         } 
      }
      
      public GraphicsThreadApplicationComm(string threadId):
      base (threadId)
      {
      }
	   public override void CloseOut(ICommContext context)
	   {
            base.CloseOut(context);
	   }
   }

}
