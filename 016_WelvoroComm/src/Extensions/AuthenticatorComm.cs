/*
 * Holds a user's name, ids and stored password as persisted state properties, and checks candidate
 * passwords against the stored one. The constructor builds a fixed key once into a read-only
 * SecureString. GetCyptedPassword passes that key and a plain password to Crypt.Crypto.
 * EncryptPassword replaces Password with the result, and VerifyPassword compares a test password's
 * result with the stored value. The outcome of the latest VerifyPassword call is kept in
 * m_authPassed, which is what IsAuthenticated returns, so it reads false until a verification has
 * succeeded.
 */
using System.Collections.Generic;
using System.Security;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    using Base;
    public class AuthenticatorComm : DocumentComm, IAuthComm
    {
        private string m_majorId;
        private string m_minorId;
        private string m_libraryId;
        private string m_username;
        private string m_password;
        /// <summary>
        /// Written only by VerifyPassword, so a later failed check clears an earlier success.
        /// </summary>
        private bool m_authPassed;
        private List<ILibraryComm> m_libraries;
        private SecureString m_fixedKey;

        [StateProperty(FieldTypes.String50)]
        public string Username { get { return m_username; } set { m_username = value; } }
        [StateProperty(FieldTypes.Integer)]
        public string MajorId { get { return m_majorId; } set { m_majorId = value; } }
        [StateProperty(FieldTypes.Integer)]
        public string MinorId { get { return m_minorId; } set { m_minorId = value; } }
        [StateProperty(FieldTypes.Integer)]
        public string LibraryId { get { return m_libraryId; } set { m_libraryId = value; } }
        public List<ILibraryComm> Libraries { get { return m_libraries; } set { m_libraries = value; } }
        [StateProperty(FieldTypes.String50)]
        public string Password { get { return m_password; } set { m_password = value; } }

        /// <summary>
        /// The key is appended one character at a time and sealed with MakeReadOnly at the end. The
        /// field setups between the appends don't change the key.
        /// </summary>
        public AuthenticatorComm()
        {
            m_fixedKey = new SecureString();
            m_fixedKey.AppendChar('P');
            m_fixedKey.AppendChar('L');
            m_fixedKey.AppendChar('A');
            m_authPassed = false;
            m_fixedKey.AppendChar('C');
            m_fixedKey.AppendChar('E');
            m_fixedKey.AppendChar('H');

            m_fixedKey.AppendChar('O');
            m_fixedKey.AppendChar('L');
            m_fixedKey.AppendChar('D');
            m_libraries = new List<ILibraryComm>();
            m_fixedKey.AppendChar('E');
            m_fixedKey.AppendChar('R');
            m_fixedKey.AppendChar('1');

            m_fixedKey.MakeReadOnly();
        }
        /// <summary>
        /// Both arguments are ignored; the answer depends only on the last VerifyPassword result.
        /// </summary>
        public bool IsAuthenticated(IGuidComm guidComm, AuthType authType)
        {
            return m_authPassed;
        }

        [Base.LaunchableMethod("Authentication")]
        public void EncryptPassword()
        {
            // A second call encrypts the already encrypted value, after which VerifyPassword no
            // longer matches the plain password.
            Password = GetCyptedPassword(Password);
        }

        [Base.LaunchableMethod("Authentication")]
        public string GetCyptedPassword(string pass)
        {
            // The key is copied out of the SecureString as a BSTR and back into an ordinary string
            // on every call before it is handed to Crypt.Crypto.
            return Crypt.Crypto(System.Runtime.InteropServices.Marshal.PtrToStringUni(System.Runtime.InteropServices.Marshal.SecureStringToBSTR(m_fixedKey)), pass, false);
        }

        [Base.LaunchableMethod("Authentication")]
        public bool VerifyPassword(string testpass)
        {
            // Assigns and returns in one expression. The test password goes through the same
            // encryption as the stored one, so they match only when Password holds encrypted text,
            // for example after EncryptPassword.
            return m_authPassed = GetCyptedPassword(testpass) == m_password;
        }
    }
}
