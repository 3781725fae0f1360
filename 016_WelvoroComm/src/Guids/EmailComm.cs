/*
 * Keeps the settings of an email connection as document state: username, password, current file
 * name, current full URL and a read-only flag. Each is a String50 or Boolean StateProperty over a
 * protected field that subclasses can also reach.
 */
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Guids
{
    public class EmailComm : DocumentComm
    {
        [StateProperty(FieldTypes.String50)]
        public string Username
        {
            get { return m_username; }
            set { m_username = value; }
        }

        [StateProperty(FieldTypes.String50)]
        public string Password
        {
            get { return m_password; }
            set { m_password = value; }
        }

        [StateProperty(FieldTypes.String50)]
        public string CurrentFilename
        {
            get { return m_curFilename; }
            set { m_curFilename = value; }
        }

        [StateProperty(FieldTypes.String50)]
        public string CurrentFullURL
        {
            get { return m_curFullURL; }
            set { m_curFullURL = value; }
        }

        /// <summary>
        /// Starts false, since m_isReadOnly has no initializer.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        public bool IsReadOnly
        {
            get { return m_isReadOnly; }
            set { m_isReadOnly = value; }
        }


        protected string m_username;
        protected string m_password;
        protected string m_curFilename;

        protected string m_curFolder;
        protected List<string> m_knownFolders;

        protected string m_fullUrl;
        protected bool m_isReadOnly;
        /// <summary>
        /// CurrentFullURL starts as an empty string, while the other string fields start as null.
        /// </summary>
        protected string m_curFullURL = string.Empty;

        public EmailComm() : base()
        {
        }
    }
}
