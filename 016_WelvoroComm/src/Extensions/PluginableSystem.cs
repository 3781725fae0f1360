/*
 * A SpecSystem that records which lifecycle steps it has taken and lets an application drive it to
 * a given state. Initialize, Play and Close set their flags before delegating to the base.
 * BringUpToAppState consults these flags, so a step is not repeated when the same state is
 * requested again.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    public class PluginableSystem : SpecSystem, IPluginableSystem
    {
        private bool m_manualSetup;
        [StateProperty(FieldTypes.Boolean)]
        [System.ComponentModel.Category("PluginableSystem")]
        [System.ComponentModel.Description("True, if want to autogenerate layout")]
        public virtual bool ManualSetup
        {
            get => this.m_manualSetup;
            set => this.m_manualSetup = value;
        }

        protected bool m_isClosing;
        protected bool m_isInitializing;
        protected bool m_isPlaying;

        public override void InitializeSystem(ICommContext context)
        {
            // m_isInitializing is never cleared in this class, so once it is set, later
            // InitializingSystems requests skip re-initialization.
            m_isInitializing = true;
            m_isClosing = false;
            m_isPlaying = false;

            base.InitializeSystem(context);
        }

        public override void Play(ICommContext context)
        {
            m_isPlaying = true;
            // Playing clears the closing flag, so a system that was closed and then played again
            // can be closed a second time.
            m_isClosing = false;

            base.Play(context);
        }

        public override void CloseSystem(ICommContext context)
        {
            m_isClosing = true;
            base.CloseSystem(context);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            base.HandleCommandEvent(sender, args);
        }

        virtual protected void applicationHasInitialized(ICommContext context)
        {
        }

        public virtual void BringUpToAppState(
                ApplicationStateType appState, ICommContext context)
        {
            // States not listed below fall through without any action.
            switch (appState)
            {
                case ApplicationStateType.InitializingSystems:
                    if (!m_isInitializing)
                        InitializeSystem(context);
                    break;
                case ApplicationStateType.InitializingApplication:
                    // This hook runs on every InitializingApplication request, with no flag guard.
                    applicationHasInitialized(context);
                    break;
                case ApplicationStateType.Playing:
                    if (!m_isPlaying)
                        Play(context);
                    break;
                case ApplicationStateType.Closing:
                    if (!m_isClosing)
                        CloseSystem(context);
                    break;
            }
        }
    }
}
