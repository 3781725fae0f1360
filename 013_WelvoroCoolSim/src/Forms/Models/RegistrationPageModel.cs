/*
 * Backs the sign-in dialog: the view sends "Authenticate", and the model answers with
 * "ReloadDialog" to show a failure or "CloseDialog" on success. The slow platform lookups run on a
 * background task, and their result comes back to the captured synchronization context when there
 * is one. Keys that are accepted are written to the preferences under "Authentication", which is
 * where Manager reads them back at start-up. Manager repeats the same lookup synchronously for the
 * saved keys and falls back to showing the dialog through Load when they are missing or refused.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.CoolSimRSFLib;
using Welvoro.CoolSim.Singletons;

namespace Welvoro.CoolSim.Forms.Models
{
    public class RegistrationPageModel : ModelBase
    {
        /// <summary>
        /// Shared between model and view: the two keys typed or saved, and the last check to show.
        /// </summary>
        public class ViewData
        {
            public string CSFKey1 = "";
            public string CSFKey2 = "";
            public SignInCheck Check;
        }
        private bool m_isValidUser;
        public bool IsValidUser
        {
            get { return m_isValidUser; }
        }

        private ViewData m_viewData = new ViewData();
        public RegistrationPageModel(ICommContext context) : base(context) { }
        public override void HandleCommandEvent(Controllers.IView sender, CommandEventArgs args)
        {
            if (args.CommandName == "Authenticate")
                authenticate((Dictionary<string, object>)args.Data);
        }

        // Taken off the calling thread, since the requests go to the platform. The dialog is
        // shut from the model, not from its own button handlers, so that an answer can always
        // close the box or send it round again.
        private void authenticate(Dictionary<string, object> data)
        {
            object result;
            // Anything other than a ViewData under "AuthData" is treated as bad input.
            ViewData input = data.TryGetValue("AuthData", out result) ? result as ViewData : null;
            if (input == null)
                throw new Exception("Invalid Input Data");

            m_isValidUser = false; // one key in but not the other is not a sign-in either
            // Only the user key is trimmed; the password is kept exactly as typed.
            string user = (input.CSFKey1 ?? string.Empty).Trim();
            string password = input.CSFKey2 ?? string.Empty;
            m_viewData.CSFKey1 = user;
            m_viewData.CSFKey2 = password;
            if (user == "" || password == "")
            { reload(SignInCheck.Empty()); return; }

            // Captured here, on the calling thread, so the continuation that raises dialog events
            // runs back on that context; with no context it runs on the thread pool.
            TaskScheduler start = System.Threading.SynchronizationContext.Current != null
                ? TaskScheduler.FromCurrentSynchronizationContext() : TaskScheduler.Default;
            Task.Run(() => ask(user, password)).ContinueWith(t =>
                    signedIn(t.IsFaulted ? SignInCheck.Typed(-101, null) : t.Result, user, password),
                start);
        }

        // Signs the user in and then, only if there is a subscription to look up,
        // asks whether the user is a subscriber.
        private static SignInCheck ask(string user, string password)
        {
            ICoolSimRSFInterface platform = new CoolSimRSFInterface();
            // Each lookup asks PlatformDesktop first and falls back to the CoolSimRSFInterface
            // only when that returns null.
            int account = PlatformDesktop.Authentication(user, password) ?? platform.Authentication(user, password);
            return SignInCheck.Typed(account,
                SignInCheck.NeedsSubscription(account)
                    ? PlatformDesktop.IsUserSubscriber(user, password) ?? platform.IsUserSubscriber(user)
                    : null);
        }

        private void signedIn(SignInCheck check, string user, string password)
        {
            if (!check.Allowed)
            { reload(check); return; }

            // The keys are saved before the dialog closes, so Manager finds them on the next
            // start.
            IPreferencesComm prefs = (IPreferencesComm)CoolSimApplication["Preferences"];
            prefs.AddPreferenceStringValue("Authentication", "CSF Key 1", user, true, Context);
            prefs.AddPreferenceStringValue("Authentication", "CSF Key 2", password, true, Context);
            m_isValidUser = true;
            CoolSimApplication.DeleteCSFTOCkey();
            FireModelPropertyChanged(this, CreateCommandEventArgs("CloseDialog", new Dictionary<string, object>()));
        }

        private void reload(SignInCheck check)
        {
            m_viewData.Check = check;
            // The same ViewData object goes back, so the typed keys stay in the dialog alongside
            // the new check.
            FireModelPropertyChanged(this, CreateCommandEventArgs("ReloadDialog", new Dictionary<string, object>
            {
                { "ViewData", m_viewData }
            }));
        }

        public override void Load()
        {
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["ViewData"] = m_viewData;
            CommandEventArgs args = CreateCommandEventArgs("UpdateAndShowDialog", data);
            FireModelPropertyChanged(this, args);
        }

        public void Manager()
        {
            IPreferencesComm preferences = (IPreferencesComm)CoolSimApplication["Preferences"];
            m_viewData.CSFKey1 = preferences.GetPreferenceAsString("Authentication", "CSF Key 1", Context);
            m_viewData.CSFKey2 = preferences.GetPreferenceAsString("Authentication", "CSF Key 2", Context);

            // Without both saved keys, no lookup is made and the dialog is shown.
            if (m_viewData.CSFKey1 == "" || m_viewData.CSFKey2 == "")
            {
                Load();
                return;
            }

            ICoolSimRSFInterface csfinterface = new CoolSimRSFInterface();
            int grade = PlatformDesktop.Authentication(m_viewData.CSFKey1, m_viewData.CSFKey2) ?? csfinterface.Authentication(m_viewData.CSFKey1, m_viewData.CSFKey2);
            string since = SignInCheck.NeedsSubscription(grade)
                ? PlatformDesktop.IsUserSubscriber(m_viewData.CSFKey1, m_viewData.CSFKey2) ?? csfinterface.IsUserSubscriber(m_viewData.CSFKey1)
                : null;
            // The opens only count toward the offline grace when no platform answers
            int uses = grade == -999 ? CoolSimApplication.GetOpenCount() : 0;
            // Unlike the dialog path, saved keys are judged with the open count and the stored
            // CSFTOC value.
            SignInCheck check = SignInCheck.Saved(grade, since, uses, CoolSimConstants.Instance.CSFTOC.Value);

            if (!check.Allowed)
            {
                // The refusal is stored in ViewData so the dialog opened by Load can show it.
                m_isValidUser = false;
                m_viewData.Check = check;
                Load();
                return;
            }

            // Offline, the opens are counted against the grace; the counting is CoolSimApplication's.
            if (check.Offline) m_isValidUser = CoolSimApplication.UpdateOpenCount();
            else
            {
                m_isValidUser = true;
                // Only grade 2 clears the stored key here; other allowed online grades leave it.
                if (grade == 2) CoolSimApplication.DeleteCSFTOCkey();
            }
        }
    }
}
