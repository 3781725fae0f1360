/*
 * Keeps per-user state in the registry and supports application startup and update checks. A
 * random GUID is stored hex-encoded under Software\Ftocsk and serves as the secret key. An open
 * counter is stored under CSFTOC as "count#secret", encrypted with Triple DES under that secret
 * and saved as base64. GetOpenCount and UpdateOpenCount call CreateGuidKey first so that
 * ReadScretKey finds a key before Encrypt or Decrypt use it. Other members load -run plugin DLLs,
 * hide the power view legend, and compare the installed version with the latest one.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Windows.Forms;
using Microsoft.Win32;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Utils;
using Welvoro.CoolSimRSFLib;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Interfaces;
using System.Net;

namespace Welvoro.CoolSim
{
    public partial class CoolSimApplication : MainApplicationComm, IEngineHolder
    {
        /// <summary>
        /// Runs once before the type is first used. It registers this assembly's compiled scripts
        /// and pairs the size display expression text with Crac.EvaluateSize.
        /// </summary>
        static CoolSimApplication()
        {
            CompiledScripts.RegisterAssembly(typeof(CoolSimApplication).Assembly);
            CompiledExpressions.Register(
                                            @"app.GetPreferredDisplayString(SizeX, ""Length"", context) + ', ' + app.GetPreferredDisplayString(SizeZ, ""Length"", context)",
                                            Welvoro.CoolSim.Comms.Crac.EvaluateSize);
        }

        /// <summary>
        /// Builds an action instead of running the script. A path that does not end in ".dll" (case
        /// ignored) gets an action that only logs an error. For a DLL, loading the assembly and
        /// finding Run happen here, so a missing file, or zero or several exported types with a
        /// public static Run(ICommContext), throws from Single before any action exists.
        /// </summary>
        protected static Action<ICommContext> loadRunFile(string path)
        {
            // Python -run scripts are no longer supported.
            // DLL plugin scripts (a .dll exposing public static Run(ICommContext)) are
            // unaffected. Any other script now reports a clear error instead of crashing.
            if (!path.ToLower().EndsWith(".dll"))
            {
                return c => c.CurrentApplication.GetMessageLibrary().AddError(
                    "Script Not Run",
                    "Python scripting has been removed, so " + path + " was not run. " +
                    "A -run script is now a .dll with a public static Run(ICommContext).", c);
            }
            var runMethodInfo = Assembly.LoadFrom(System.IO.Path.GetFullPath(path)).GetExportedTypes()
                .Select(t => t.GetMethod("Run", BindingFlags.Public | BindingFlags.Static, null, new Type[] { typeof(ICommContext) }, null))
                .Where(m => m != null)
                .Single();
            // The delegate is bound once here, so each later call of the returned action invokes
            // Run directly without another reflection lookup.
            var del = (Action<ICommContext>)Delegate.CreateDelegate(typeof(Action<ICommContext>), runMethodInfo);
            // An exception thrown by the plugin is caught and sent to the message library with its
            // full text, so a failing script does not propagate to the code that runs the action.
            return c =>
            {
                try
                {
                    del(c);
                }
                catch (Exception e)
                {
                    c.CurrentApplication.GetMessageLibrary().AddException(e, e.ToString(), c);
                }
            };
        }
      
        /// <summary>
        /// Walks Graphics, RootSpec, MainGraphicsLink and Design in turn. Each step returns quietly
        /// when the child has the wrong type, so a call made before the GUI is built does nothing.
        /// </summary>
        public void HidePowerViewIfVisible(ICommContext context)
        {
            var graphics = context.CurrentApplication.GetChildByName("Graphics");
            if (!(graphics is IGuiSpecSystem)) return;
            var specRoot = ((IGuiSpecSystem)graphics).GetChildByName("RootSpec");
            if (!(specRoot is RootNodeViewSpec)) return;
            var graphicsLink = ((RootNodeViewSpec)specRoot).GetChildByName("MainGraphicsLink");
            if (!(graphicsLink is LinkRootViewSpec)) return;
            var containerView = ((LinkRootViewSpec)graphicsLink).GetChildByName("Design");
            if (!(containerView is TabViewSpec)) return;
            var proxy = ((TabViewSpec)containerView).ControlProxy;
            if (proxy == null) return;
            var parent = proxy.RawControl;
            if (!(parent is Control)) return;
            // The Design view must be hosted on a TabPage. Any other control gives null here, and
            // nothing is hidden.
            var graphicsPage = (Control)parent as System.Windows.Forms.TabPage;
            if (graphicsPage != null && graphicsPage.Controls["powerViewLegend"] != null)
                graphicsPage.Controls["powerViewLegend"].Visible = false;
        }

        /// <summary>
        /// Returns 0 when CSFTOC is absent. Otherwise it decrypts the stored value and parses the
        /// text before the first '#', so a plaintext of "3#&lt;secret&gt;" yields 3.
        /// </summary>
        public int GetOpenCount()
        {
            CreateGuidKey();
            int openCount = 0;
            String[] lstSubKeyNames = Registry.CurrentUser.GetSubKeyNames();
            if (lstSubKeyNames.Contains("CSFTOC"))
            {
                String storedValues = Registry.CurrentUser.OpenSubKey("CSFTOC", true).GetValue("CSFTOC").ToString();
                openCount = Convert.ToInt32(this.Decrypt(storedValues, true).Split('#')[0]);
            }
            return openCount;
        }
        /// <summary>
        /// Only the presence of CSWM is checked, not its value. The first call creates the key and
        /// returns false, and every later call returns true.
        /// </summary>
        public bool GetRegistryWelcomeKey()
        {
            String[] lstSubKeyNames = Registry.CurrentUser.GetSubKeyNames();
            if (lstSubKeyNames.Contains("CSWM"))
                return true;
            RegistryKey myKey = Registry.CurrentUser.CreateSubKey("CSWM");
            myKey.SetValue("CSWM", "1");
            myKey.Close();

            return false;
        }
        /// <summary>
        /// On first use it writes the encrypted "1#&lt;secret&gt;". After that it decrypts, adds
        /// one and re-encrypts, so "4#&lt;secret&gt;" becomes "5#&lt;secret&gt;". It returns true
        /// on every path that does not throw.
        /// </summary>
        public bool UpdateOpenCount()
        {
            CreateGuidKey();
            int openCount = 0;
            String[] lstSubKeyNames = Registry.CurrentUser.GetSubKeyNames();
            if (!lstSubKeyNames.Contains("CSFTOC"))
            {
                // Initialize.
                openCount = 1;
                // Update open count;
                RegistryKey myKey = Registry.CurrentUser.CreateSubKey("CSFTOC");
                // Readers use only the part before the first '#'. The secret appended after it is
                // ASCII GUID text, which has no '#' that could shift the split.
                string openKeyToString = openCount.ToString() + "#" + this.ReadScretKey();
                string encryptKey = this.Encrypt(openKeyToString, true);
                myKey.SetValue("CSFTOC", encryptKey);
                myKey.Close();
            }
            else
            {
                RegistryKey myKey = Registry.CurrentUser.OpenSubKey("CSFTOC", true);
                string strOpened = myKey.GetValue("CSFTOC").ToString();
                string storedValues = this.Decrypt(strOpened, true);
                string openKeyToString = (Convert.ToInt32(storedValues.Split('#')[0]) + 1).ToString() + "#" + this.ReadScretKey();
                string enOpen = this.Encrypt(openKeyToString, true);
                // The old value is removed before the new one is written under the same name.
                myKey.DeleteValue("CSFTOC");
                myKey.SetValue("CSFTOC", enOpen);
                myKey.Close();
            }
            return true;
        }
        /// <summary>
        /// Removes only the counter, so the next UpdateOpenCount starts again at 1 while the
        /// Software\Ftocsk secret stays.
        /// </summary>
        public void DeleteCSFTOCkey()
        {
            String[] lstSubKeyNames = Registry.CurrentUser.GetSubKeyNames();
            if (lstSubKeyNames.Contains("CSFTOC"))
                Registry.CurrentUser.DeleteSubKeyTree("CSFTOC");
        }
  
        /// <summary>
        /// With useHashing set, the key is the 16-byte MD5 digest of the secret, a length Triple
        /// DES accepts. Without it, the secret's UTF-8 bytes are the key, and the 36-character GUID
        /// text is not a valid Triple DES key length, so setting Key throws. Every caller here
        /// passes true.
        /// </summary>
        public string Encrypt(string toEncrypt, bool useHashing)
        {
            byte[] keyArray;
            byte[] toEncryptArray = UTF8Encoding.UTF8.GetBytes(toEncrypt);

            System.Configuration.AppSettingsReader settingsReader =
                                               new System.Configuration.AppSettingsReader();
            string key = this.ReadScretKey();
            if (useHashing)
            {
                MD5CryptoServiceProvider hashmd5 = new MD5CryptoServiceProvider();
                keyArray = hashmd5.ComputeHash(UTF8Encoding.UTF8.GetBytes(key));
                hashmd5.Clear();
            }
            else
                keyArray = UTF8Encoding.UTF8.GetBytes(key);

            TripleDESCryptoServiceProvider tdes = new TripleDESCryptoServiceProvider();
            tdes.Key = keyArray;
            tdes.Mode = CipherMode.ECB;
            tdes.Padding = PaddingMode.PKCS7;

            ICryptoTransform cTransform = tdes.CreateEncryptor();
            byte[] resultArray = cTransform.TransformFinalBlock(toEncryptArray, 0, toEncryptArray.Length);
            tdes.Clear();
            return Convert.ToBase64String(resultArray, 0, resultArray.Length);
        }
        /// <summary>
        /// Reverses Encrypt, so it needs the same useHashing flag and the same secret that were
        /// used for encryption. Input that is not valid base64 makes FromBase64String throw.
        /// </summary>
        public string Decrypt(string cipherString, bool useHashing)
        {
            byte[] keyArray;
            byte[] toEncryptArray = Convert.FromBase64String(cipherString);

            System.Configuration.AppSettingsReader settingsReader =
                                                new System.Configuration.AppSettingsReader();
            string key = this.ReadScretKey();

            if (useHashing)
            {
                MD5CryptoServiceProvider hashmd5 = new MD5CryptoServiceProvider();
                keyArray = hashmd5.ComputeHash(UTF8Encoding.UTF8.GetBytes(key));
                hashmd5.Clear();
            }
            else
                keyArray = UTF8Encoding.UTF8.GetBytes(key);

            TripleDESCryptoServiceProvider tdes = new TripleDESCryptoServiceProvider();
            tdes.Key = keyArray;
            tdes.Mode = CipherMode.ECB;
            tdes.Padding = PaddingMode.PKCS7;

            ICryptoTransform cTransform = tdes.CreateDecryptor();
            byte[] resultArray = cTransform.TransformFinalBlock(toEncryptArray, 0, toEncryptArray.Length);
            tdes.Clear();
            return UTF8Encoding.UTF8.GetString(resultArray);
        }
        /// <summary>
        /// Writes a new secret only when Software\Ftocsk is absent, so the key stays the same
        /// across runs and existing counter values can still be decrypted. Any exception, for
        /// example when Software cannot be opened, is discarded.
        /// </summary>
        public void CreateGuidKey()
        {
            try
            {
                if (!(Registry.CurrentUser.OpenSubKey("Software").GetSubKeyNames().Contains("Ftocsk")))
                {
                    // Initialize.
                    string guideKeyValue = ConvertStringToHex(Guid.NewGuid().ToString());
                    RegistryKey myKey = Registry.CurrentUser.CreateSubKey("Software\\Ftocsk");
                    myKey.SetValue("Ftocsk", guideKeyValue);
                    myKey.Close();
                }
            }
            catch (Exception)
            {

            }
        }
       
        /// <summary>
        /// Returns the secret decoded from hex back to GUID text, or an empty string when
        /// Software\Ftocsk does not exist.
        /// </summary>
        public string ReadScretKey()
        {
            string hexValue=string.Empty;
            if (Registry.CurrentUser.OpenSubKey("Software").GetSubKeyNames().Contains("Ftocsk"))
            {
                RegistryKey ftocKey = Registry.CurrentUser.OpenSubKey("Software").OpenSubKey("Ftocsk", true);
                hexValue = ftocKey.GetValue("Ftocsk").ToString();
                hexValue = ConvertHexToString(hexValue);
                ftocKey.Close();
                return hexValue;
            }
            return hexValue;
        }
        /// <summary>
        /// Writes each character as its code in lowercase hex, so "ab" becomes "6162". A code above
        /// 0xFF would take more than two digits, which ConvertHexToString could not read back, but
        /// GUID text is ASCII.
        /// </summary>
        public static string ConvertStringToHex(String asciiString)
        {
            string hex = "";
            for (int i = 0; i < asciiString.Length; i++)
            {
                hex += String.Format("{0:x2}", Convert.ToUInt32(((int)asciiString[i]).ToString()));
            }
            return hex;
        }
        /// <summary>
        /// Consumes two hex digits per character, so "6162" becomes "ab". An odd-length input makes
        /// Substring throw on the last digit.
        /// </summary>
        public static string ConvertHexToString(String HexValue)
        {
            string StrValue = "";
            while (HexValue.Length > 0)
            {
                StrValue += Convert.ToChar(Convert.ToUInt32(HexValue.Substring(0, 2), 16)).ToString();
                HexValue = HexValue.Substring(2, HexValue.Length - 2);
            }
            return StrValue;
        }

        /// <summary>
        /// Set only by NewVersionNotification. It is reset to null on each call and stays null when
        /// the platform reports no version.
        /// </summary>
        public string NewVersionDownloadUrl
        {
            get;
            private set;
        }

        /// <summary>
        /// The platform lookup comes first. When it returns a version, the stored URL is kept and
        /// IsNewer makes the decision. Otherwise the server's first response line is read and
        /// compared with the installed version part by part: major, then minor, then patch. For
        /// example, latest "2.3.1" against installed "2.2.9" returns true at the minor part, and
        /// three equal parts return false.
        /// </summary>
        public bool NewVersionNotification(string installProdVesion)
        {
            NewVersionDownloadUrl = null;
            var res = PlatformDesktop.LatestVersion(out string url);
            if (res != null)
            {
                NewVersionDownloadUrl = url;
                return PlatformDesktop.IsNewer(installProdVesion, res);
            }
            try
            {
                // The base address can come from COOLSIM_PLATFORM_URL. When that variable is
                // unset, the built-in default is used.
                var request = (HttpWebRequest)WebRequest.Create((Environment.GetEnvironmentVariable("COOLSIM_PLATFORM_URL") ?? "https://versioncheck.example") + "/newVersionNotification.php?service=newVersionNotification");
                var response = (HttpWebResponse)request.GetResponse();
                var vStrings = new StreamReader(response.GetResponseStream()).ReadLine().Split(new[] { '.' });
                var vList = installProdVesion.Split('.');
                int vLatest = Convert.ToInt32(vStrings[0]);
                int vInstalled = Convert.ToInt32(vList[0]);
                if (vLatest.CompareTo(vInstalled) > 0)
                    return true;
                else if (vLatest.CompareTo(vInstalled) < 0)
                    return false;

                vLatest = Convert.ToInt32(vStrings[1]);
                vInstalled = Convert.ToInt32(vList[1]);
                if (vLatest.CompareTo(vInstalled) > 0)
                    return true;
                else if (vLatest.CompareTo(vInstalled) < 0)
                    return false;

                vLatest = Convert.ToInt32(vStrings[2]);
                vInstalled = Convert.ToInt32(vList[2]);
                if (vLatest.CompareTo(vInstalled) > 0)
                    return true;
                else if (vLatest.CompareTo(vInstalled) < 0)
                    return false;
                return false;
            }
            catch (Exception ex)
            {
                // Network errors, non-numeric parts and versions with fewer than three parts all
                // end here. The user sees a warning, and the method reports that no newer version
                // exists.
                DaylightMessageBox.Show("CoolSim couldn't check for a newer version.\n" + ex.Message, "CoolSim", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
        }

     
    }
}
