/*
 * Construction registers a creation hook with CommFactory for the executing assembly and adds a
 * LocalControlFactory to the GUI spec manager. ConverterCommHandler turns a type name into a new
 * instance, or returns null when the name does not resolve.
 */
using System;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Base;



namespace Welvoro.Comm.Graphics.Setup
{
   public class LocalCommHandler
   {
      /// <summary>
      /// Static, so each new LocalCommHandler overwrites it and registers the hook again.
      /// </summary>
      static CreateCommHandler m_commHandler;

      public LocalCommHandler()
		{
         m_commHandler = new CreateCommHandler(ConverterCommHandler);

         CommFactory.AddFactory(m_commHandler, System.Reflection.Assembly.GetExecutingAssembly());

         GuiSpecManager.Instance.AddControlFactory(new LocalControlFactory());
      }
		
		
		public static ICommBase ConverterCommHandler(string type)
		{
			ICommBase ip = null; 
         Type t = Type.GetType(type);
			if(t != null)
			{
				// Uses the public parameterless constructor; a type without one yields null.
				ip = (ICommBase)t.GetConstructor(Type.EmptyTypes)?.Invoke(null);
			}
			return ip;
		}
   }
}
