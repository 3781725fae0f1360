using System;
using System.ComponentModel;

using Welvoro.Comm.Base;

namespace Welvoro.Comm.Atoms
{
    /// <summary>
    /// A crypto object. Unlike other database objects, crypt object values
    /// will be displayed and stored as TEXT.
    /// </summary>
    public class CryptComm : StringComm
	{
        /// <summary>
        /// The encryption key to use.
        /// </summary>
		[Category("CryptComm")]
		[Description("The encryption key for the object.")]
        [TypeConverter( typeof( StringCommConverter ) )]
        public virtual string EncryptionKey
		{
			// Null until set. ValueUnencrypted passes the key straight through to the crypt
			// routine.
			get{ return m_encryptionKey; }
			set
			{
				// The old key is captured first so the change notification reports both values.
				string oldValue = m_encryptionKey;
				m_encryptionKey = value;
				// Changing the key does not re-encrypt the stored Value. Text stored under the old
				// key must then be read with the old key.
				invokePropertyChange( "EncryptionKey",
					oldValue, m_encryptionKey );
			}
		}
        /// <summary>
        /// The unencrypted string.
        /// </summary>
		[Category("CryptComm")]
		[Description("The unencrypted value of the object.")]
        [TypeConverter( typeof( StringCommConverter ) )]
        public virtual string ValueUnencrypted
		{
			// Decrypts the stored Value on every read; Value itself always holds ciphertext.
			get{ return Utils.Crypt.Crypto( Value, m_encryptionKey, false ); }
            set
            {
                // Encrypts with the key current at the time of the call, so set EncryptionKey
                // before assigning plain text.
                Value = Utils.Crypt.Crypto( value, m_encryptionKey, true );
            }
		}
        /// <summary>
        /// The default value passed to this atom; not valid for this object.
        /// </summary>
		[Category("CryptComm")]
		[Description("Default is not valid for this object.")]
        [TypeConverter( typeof( StringCommConverter ) )]
        public override string Default
		{
			// Always null. A default would have to be stored unencrypted, which this type does not
			// support.
			get{ return null; }
            set
            {
                // Any code that copies defaults generically between atoms throws for this type.
                throw new Exception( "Cannot set default for this object" );
            }
		}
        /// <summary>
        /// Default construction constructor.
        /// </summary>
        public CryptComm()
    	{
    	}

		private string m_encryptionKey;
	}
}
