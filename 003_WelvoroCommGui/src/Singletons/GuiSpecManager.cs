/*
 * A process-wide registry that holds the main window's areas as untyped objects and answers
 * control and view requests by asking a chain of control factories in order. The single instance
 * is created lazily under syncRoot. Its constructor puts the built-in ControlFactory at the head
 * of the chain, fills most areas with placeholder objects and registers ConverterCommHandler with
 * CommFactory. Factories added later through AddControlFactory are asked only after the ones
 * already present. The two dialog builders make view specs directly and never use the chain.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.Singletons
{
    /// <summary>
    /// It implements IControlFactory itself, so the whole chain can be passed wherever a single
    /// factory is expected.
    /// </summary>
    public sealed class GuiSpecManager: IControlFactory
    {
        #region Private Data
        /// <summary>
        /// The field is volatile so that a thread reading it outside the lock sees a fully
        /// published instance.
        /// </summary>
        private static volatile GuiSpecManager m_instance;
        #endregion Private Data

        #region Singleton Stuf
        /// <summary>
        /// This lock guards the creation of the instance, the area setters and AddControlFactory;
        /// the getters read without taking it.
        /// </summary>
        private static object syncRoot = new object();
        public static GuiSpecManager Instance
        {
            get
            {
                // The first check skips the lock once the instance exists. The second check,
                // inside the lock, covers another thread having created the instance while this
                // one waited.
                if (m_instance == null)
                {
                    lock (syncRoot)
                    {
                        if (m_instance == null)
                            m_instance = new GuiSpecManager();
                    }
                }

                return m_instance;
            }
        }
        #endregion Singleton Stuf

        #region Public Interface

        /// <summary>
        /// Each area is typed as object, so any value, null included, is accepted. The setter takes
        /// syncRoot and the getter does not.
        /// </summary>
        public object MainForm
        {
            get
            {
                return m_mainForm;
            }
            set
            {
                lock (syncRoot)
                {
                    m_mainForm = value;
                }
            }
        }
        /// <summary>
        /// The constructor never assigns this one, so it reads null until a value is set; the other
        /// areas start as placeholder objects.
        /// </summary>
        public object MainDockPanel
        {
            get
            {
                return m_mainDock;
            }
            set
            {
                lock (syncRoot)
                {
                    m_mainDock = value;
                }
            }
        }

        public object MainTreeArea
        {
            get
            {
                return m_mainTreeArea;
            }
            set
            {
                lock (syncRoot)
                {
                    m_mainTreeArea = value;
                }
            }
        }
        public object MainEditorArea
        {
            get
            {
                return m_mainEditorArea;
            }
            set
            {
                lock (syncRoot)
                {
                    m_mainEditorArea = value;
                }
            }
        }
        public object MainGraphicsArea
        {
            get
            {
                return m_mainGraphics;
            }
            set
            {
                lock (syncRoot)
                {
                    m_mainGraphics = value;
                }
            }
        }
        public object TasksArea
        {
            get
            {
                return m_tasksArea;
            }
            set
            {
                lock (syncRoot)
                {
                    m_tasksArea = value;
                }
            }
        }
        public object MessageArea
        {
            get
            {
                return m_messageArea;
            }
            set
            {
                lock (syncRoot)
                {
                    m_messageArea = value;
                }
            }
        }

        public object ReportArea
        {
            get
            {
                return m_reportArea;
            }
            set
            {
                lock (syncRoot)
                {
                    m_reportArea = value;
                }
            }
        }


        /// <summary>
        /// Neither accessor locks, and the setter swaps in the caller's own list.
        /// </summary>
        public List<object> AreaList
        {
            get
            {
                return m_areaList;
            }
            set
            {
                m_areaList = value;
            }
        }
        #endregion Public Interface

        #region Private Interface
        private GuiSpecManager()
        {
            // Order matters here: ControlFactory goes in first, so it gets every request before
            // any factory added later.
            m_controlFactories = new List<IControlFactory>();
            // lets add our own control factories.
            m_controlFactories.Add(new ControlFactory());

            // These placeholder objects make the area getters return non-null before the host
            // assigns the real areas.
            m_mainForm = new object();
            m_mainTreeArea = new object();
            m_mainGraphics = new object();
            m_mainEditorArea = new object();
            m_tasksArea = new object();
            m_mainEditorArea = new object();
            m_messageArea = new object();
            m_reportArea = new object();
            m_areaList = new List<object>();

            m_commHandler = ConverterCommHandler;
            // The type-name builder is handed to CommFactory together with this assembly, and the
            // same delegate is also kept in m_commHandler.
            CommFactory.AddFactory(m_commHandler, System.Reflection.Assembly.GetExecutingAssembly());
            
            // This pairs each interface name with a class name in this assembly's Extensions
            // namespace.
            CommFactory.AddBestInstanceForInteface("IScreenManagerComm", "Welvoro.Comm.Gui.Extensions.ScreenManagerComm");
            CommFactory.AddBestInstanceForInteface("IScreenComm", "Welvoro.Comm.Gui.Extensions.ScreenComm");

        }
        #endregion Private Interface

        #region Extensions
        /// <summary>
        /// New factories go to the end of the chain, so a factory is asked only when every earlier
        /// one returned null. Adding the same factory twice puts it in the chain twice.
        /// </summary>
        public void AddControlFactory(IControlFactory controlFactory)
        {
            lock (syncRoot)
            {
                m_controlFactories.Add(controlFactory);
            }
        }
        #endregion Extensions

        #region Private Data

        private CreateCommHandler m_commHandler;

        private List<IControlFactory> m_controlFactories;

        private object m_mainForm;
        private object m_mainDock;
        private object m_mainTreeArea;
        private object m_mainGraphics;
        private object m_mainEditorArea;
        private object m_tasksArea;
        private object m_messageArea;
        private object m_reportArea;

        private List<object> m_areaList;

        #endregion Private Data

        #region Logic
        /// <summary>
        /// Builds an instance from a type name; an unknown name, or a type without a public
        /// parameterless constructor, gives null.
        /// </summary>
        public static ICommBase ConverterCommHandler(string type)
        {
            ICommBase comm = null;
            // Type.GetType with a bare name searches this assembly and the core library, so types
            // elsewhere need an assembly-qualified name. It returns null rather than throwing when
            // the type is not found.
            System.Type t = System.Type.GetType(type);
            if (t != null)
            {
                // Throws if the type is not an ICommBase.
                comm = (ICommBase)t.GetConstructor(System.Type.EmptyTypes)?.Invoke(null);
            }
            return comm;
        }


        #endregion Logic

        #region Factories
        /// <summary>
        /// It builds a modal, fixed-size Alert form with no control box, whose only child is the
        /// message label. Nothing is shown here; the caller gets the spec as an IStandardFormView.
        /// </summary>
        public IStandardFormView GetNewAlertDialog(string alertMsg, string title, StandardFormSizeType formSizeType, StandardFormPositionType formPositionType, string alertMsgData)
        {
            StandardFormViewSpec spec = new Welvoro.Comm.Gui.ViewSpecs.StandardFormViewSpec()
            {
                Name = "AlertDialog",
                Title = title,
                IsModal = true,
                IsResizable = false,
                FormType = StandardFormType.Alert,
                FormSizeType = formSizeType,
                FormPositionType = formPositionType,
                ControlBox = false
            };

            Gui.ViewSpecs.LabelViewSpec message = new Welvoro.Comm.Gui.ViewSpecs.LabelViewSpec()
            {
                Name = "AlertMsg",
                Label = alertMsg
            };

            // A null or empty alertMsgData leaves LabelData at the label spec's own default.
            if (!string.IsNullOrEmpty(alertMsgData))
            {
                message.LabelData = alertMsgData;
            }

            spec.Add(message);



            return spec;
        }

        /// <summary>
        /// It has the same shape as the alert, but the caller picks the form type and the control
        /// box is shown.
        /// </summary>
        public IStandardFormView GetNewMessageDialog(string message, string title, StandardFormType formType, StandardFormSizeType formSizeType, StandardFormPositionType formPositionType, string messageData)
        {
            StandardFormViewSpec spec = new Welvoro.Comm.Gui.ViewSpecs.StandardFormViewSpec()
            {
                Name = "MessageDialog",
                Title = title,
                IsModal = true,
                IsResizable = false,
                FormType = formType,
                FormSizeType = formSizeType,
                FormPositionType = formPositionType,
                ControlBox = true
            };

            Gui.ViewSpecs.LabelViewSpec messageLabel= new Welvoro.Comm.Gui.ViewSpecs.LabelViewSpec()
            {
                Name = "Message",
                Label = message
            };

            if (!string.IsNullOrEmpty(messageData))
            {
                messageLabel.LabelData = messageData;
            }

            spec.Add(messageLabel);

            return spec;
        }

        public IControlProxy GetNewControl(IViewSpec spec)
        {
            // The first non-null answer wins, so a factory earlier in the chain hides any later
            // one for the same spec. When every factory returns null, so does this method.
            foreach (IControlFactory factory in m_controlFactories)
            {
                IControlProxy control = factory.GetNewControl(spec);
                if (control != null)
                {
                    return control;
                }
            }

            return null;
        }


        /// <summary>
        /// It runs the same first-match walk, keyed by control type and target.
        /// </summary>
        public IControlProxy GetNewControl(ControlTypes controlType, ControlTargets target)
        {
            foreach (IControlFactory factory in m_controlFactories)
            {
                IControlProxy control = factory.GetNewControl(controlType, target);
                if (control != null)
                {
                    return control;
                }
            }

            return null;
        }

        /// <summary>
        /// It runs the same first-match walk for the view spec of a data object under the given
        /// parent.
        /// </summary>
        public IViewSpec GetView(ICommBase data, IViewSpec parent)
        {
            foreach (IControlFactory factory in m_controlFactories)
            {
                IViewSpec spec = factory.GetView(data, parent);
                if (spec != null)
                {
                    return spec;
                }
            }

            return null;
        }

        #endregion Factories                
    }
}
