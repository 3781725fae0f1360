/*
 * Opens the file manager in a browser tab whose address carries an encrypted, signed credential.
 * doAction reads the "CSF Key 1" preference from the Authentication group and encrypts it with
 * GetEncryptedCode. It signs the result with GenerateHmacSignature, using a fresh secret from
 * GenerateRandomSecret, and puts code, signature and secret into the query string. It then either
 * shows and activates the tab or swaps in a blank browser. In both cases it ends with the
 * close-tab menu item and the tab visible and rebuilt, which ActionCloseFileManager undoes.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.CoolSim.Specs;
using System;
using System.Data;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Windows.Forms;
namespace Welvoro.CoolSim.Actions
{
    public class ActionFileManager :ActionGuiCommand
    {
        protected IGuiSpecSystem m_fileManagerSystem;
        public ActionFileManager()
        {
            m_commandKey = "FileManager";
        }

        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            doAction(string.Empty, string.Empty, caller, args);
        }

        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            CoolSimApplication myApp = (CoolSimApplication)args.Context.CurrentApplication;
           
            GuiSpecSystem fileManagerSystem = (GuiSpecSystem)myApp["FileManager"];

            TabViewSpec fileManagerTab = (TabViewSpec)((LinkRootViewSpec)fileManagerSystem.Root["FileManagerLink"])["FileManager Panel"];
            WebBrowserViewSpec myBrowser = (WebBrowserViewSpec)fileManagerTab["FileManager Browser"];
            fileManagerTab.Selected = true;

            CoolSimMenuStripViewSpec mainMenu = (CoolSimMenuStripViewSpec)((ApplicationViewSpec)myApp.AppSpec)["MainMenu"];
            MenuItemViewSpec closeTabItem = (MenuItemViewSpec)mainMenu["CloseTabButton1"];

            IPreferencesComm myPrefs = (IPreferencesComm)myApp["Preferences"];
            string key = null;
            key = myPrefs.GetPreferenceAsString("Authentication", "CSF Key 1", args.Context);


            // The encrypted code is computed once and serves both as the HMAC message and as the
            // key parameter, so the signature covers exactly the string that is sent.
            string encrypedCode = GetEncryptedCode(key);
            // Generate a random secret (randomly for each session)
            string secret = GenerateRandomSecret();
            // Generate the HMAC signature with the encrypted key and the secret
            string signature = GenerateHmacSignature(encrypedCode, secret);

            // URL-encode the query parameters to ensure they are valid for use in a URL
            string myUrl = "https://filemanager.example?key=" + Uri.EscapeDataString(encrypedCode) + "&signature=" + Uri.EscapeDataString(signature) + "&secret=" + Uri.EscapeDataString(secret);


            myBrowser.Address = myUrl;
            // The address is read back after assignment, and the tab is only shown, refreshed,
            // laid out and activated when it differs from the blank page.
            if (myBrowser.Address != "about:blank")
            {
                fileManagerTab.Visible = true;
                fileManagerTab.Reset(args.Context, true);
                fileManagerTab.RefreshValues(args.Context, true);
                fileManagerTab.PerformLayout(args.Context, true);
                fileManagerTab.Activate(args.Context, true);
            }
            else
            {
                // The old browser is closed and replaced by a new fill-docked one at the blank
                // page, and RedoAll builds its controls before the tab is refreshed and laid out.
                myBrowser.CloseOut(args.Context);
                WebBrowserViewSpec fileManagerBrowser = new WebBrowserViewSpec();
                fileManagerBrowser.Name = "File Manager";
                fileManagerBrowser.Dock = AlignmentTypes.DockFill;
                fileManagerBrowser.Address = "about:blank";
                fileManagerTab.Add(fileManagerBrowser);
                fileManagerBrowser.RedoAll(args.Context, true);

                fileManagerTab.RefreshValues(args.Context, true);
                fileManagerTab.PerformLayout(args.Context, true);
            }

            // The menu item is rebuilt only when it changes from hidden to visible.
            if (closeTabItem.Visible == false)
            {
                closeTabItem.Visible = true;
                closeTabItem.RebuildControls(args.Context, true);
            }


            // This runs after either branch, so the tab always ends visible with its controls
            // rebuilt.
            fileManagerTab.Visible = true;
            fileManagerTab.RebuildControls(args.Context, true);
        }

        /// <summary>
        /// The secret is decoded from Base64 into the HMAC key, so text that is not valid Base64
        /// throws FormatException. The 32-byte SHA-256 MAC is returned as 44 Base64 characters.
        /// </summary>
        public static string GenerateHmacSignature(string key, string base64Secret)
        {
            using (var hmac = new HMACSHA256(Convert.FromBase64String(base64Secret)))
            {
                byte[] messageBytes = Encoding.UTF8.GetBytes(key); // Ensure you're hashing the UTF-8 encoded string
                byte[] hashBytes = hmac.ComputeHash(messageBytes);
                return Convert.ToBase64String(hashBytes);
            }
        }

        /// <summary>
        /// 32 random bytes from the cryptographic generator encode to 44 Base64 characters ending
        /// in one '=', the form GenerateHmacSignature decodes back into its key.
        /// </summary>
        private static string GenerateRandomSecret()
        {
            byte[] secret = new byte[32];
            using (var rng = RandomNumberGenerator.Create())
            {
                rng.GetBytes(secret);
            }
            return Convert.ToBase64String(secret);
        }


        public string GetEncryptedCode(string value)
        {
            var passphrase = "<PASSPHRASE>";
            var salt = Encoding.UTF8.GetBytes(passphrase);

            using (var sha256 = SHA256.Create())
            {
                // Hashing gives exactly 32 bytes, the size the 256-bit KeySize below requires.
                salt = sha256.ComputeHash(salt);

                using (var aes = new RijndaelManaged { BlockSize = 256, KeySize = 256, Key = salt, Mode = CipherMode.ECB, Padding = PaddingMode.PKCS7 })
                {
                    var encryptor = aes.CreateEncryptor();
                    var input = Encoding.UTF8.GetBytes(value);
                    // With a 256-bit block, PKCS7 pads the UTF-8 input to a multiple of 32 bytes:
                    // a 10-byte value becomes 32 bytes, giving 44 Base64 characters before '+',
                    // '/' and '=' are swapped for '-', '_' and ','.
                    return Convert.ToBase64String(encryptor.TransformFinalBlock(input, 0, input.Length)).Replace('+', '-').Replace('/', '_').Replace('=', ',');
                }
            }
        }
    }
}
