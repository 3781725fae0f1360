/*
 * Backs the location dialog. Load sends the stored country, state and location to the view.
 * HandleCommandEvent routes the view's ApplyData, UpdateCountry and UpdateState commands to
 * private handlers, which answer through FireModelPropertyChanged with Refresh, Invalid,
 * ReloadCountry or ReloadState. An applied location is kept in static properties of
 * LocationInformationComm, not in this instance, so the next Load reads it back. Load also sets
 * m_app, m_doc and m_locationInfo, but none of the handlers read them, so commands work before
 * Load has run. Any exception from a handler is reported through the application's "Messages"
 * library and is not thrown to the view.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Linq;
using System.IO;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms;
using Welvoro.CoolSim.Forms.Controllers;
using Microsoft.Win32;
using WinForms = System.Windows.Forms;

namespace Welvoro.CoolSim.Forms.Models
{
    public class LocationInformationModel : ModelBase
    {
        /// <summary>
        /// Set from the document in Load. The handlers here write to LocationInformationComm's
        /// static properties instead.
        /// </summary>
        private LocationInformationComm m_locationInfo;
        /// <summary>
        /// Last country chosen through UpdateCountry. getCountryNameEnum maps every name to
        /// UnitedStates.
        /// </summary>
        private Welvoro.CoolSim.Comms.CountryName m_countryName;

        protected CoolSimApplication m_app;
        protected ICommContext m_context;
        protected CoolSimPackage m_package;
        protected CoolSimDoc m_doc;

        public LocationInformationModel(ICommContext context) 
            : base(context)
        {

        }

        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                // Command names are matched exactly. Any other name is ignored and nothing is sent
                // back.
                switch (args.CommandName)
                {
                    case "ApplyData":
                        applyData(args.Data);
                        break;
                    case "UpdateCountry":
                        updateCountry(args.Data);
                        break;
                    case "UpdateState":
                        updateState();
                        break;
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)CoolSimApplication["Messages"]).AddException(ex, Context);
            }
        }

        public override void Load()
        {
            m_app = (CoolSimApplication)Context.CurrentApplication;
            m_doc = (CoolSimDoc)m_app.Session.CurrentContext.CurrentRootDocument;
            m_locationInfo = m_doc.LocationInformation;

            // The location kept goes to the view under the names the Refresh after Apply uses.
            var data = new Dictionary<string, object>();
            // When no country has been applied yet, the dictionary goes out empty and the view
            // gets no names to fill in.
            if (LocationInformationComm.Country != null)
            {
                data.Add("CountryName", LocationInformationComm.Country);
                data.Add("StateName", LocationInformationComm.State);
                data.Add("LocationName", LocationInformationComm.Location);
            }
            CommandEventArgs args = CreateCommandEventArgs("UpdateAndShowDialog", data);
            FireModelPropertyChanged(this, args);
        }

        private void applyData(Dictionary<string, object> data)
        {
            // All six keys must be present, including the spelling "Lattitude". If any is missing,
            // the method sends nothing at all.
            if (data.ContainsKey("CountryName") && 
                data.ContainsKey("StateName") && 
                data.ContainsKey("LocationName") && 
                data.ContainsKey("LocationId") &&
                data.ContainsKey("Lattitude") &&
                data.ContainsKey("Longitude"))
            {
                string countryName = Convert.ToString(data["CountryName"]);
                string stateName = Convert.ToString(data["StateName"]);
                string locationName = Convert.ToString(data["LocationName"]);
                string locationId = Convert.ToString(data["LocationId"]);
                string latitude = Convert.ToString(data["Lattitude"]);
                string longitude = Convert.ToString(data["Longitude"]);

                // Convert.ToString turns a null value into "", so a null country or state also
                // lands here.
                if (countryName == "" || stateName == "")
                {
                    // Invalid is sent first and nothing is stored. Refresh below still follows
                    // with the rejected values, so the view hears both.
                    CommandEventArgs invalidArgs = CreateCommandEventArgs("Invalid",
                                                                   new Dictionary<string, object>());
                    FireModelPropertyChanged(this, invalidArgs);
                }
                else
                {
                    LocationInformationComm.Country = countryName;
                    LocationInformationComm.State = stateName;
                    LocationInformationComm.Location = locationName;
                    LocationInformationComm.LocationId = locationId;
                    LocationInformationComm.Lattitude = latitude;
                    LocationInformationComm.Longitude = longitude;
                }
                // Refresh echoes the converted strings under the same keys, whether or not they
                // were stored.
                var dict = new Dictionary<string, object>();
                dict.Add("CountryName", countryName);
                dict.Add("StateName", stateName);
                dict.Add("LocationName", locationName);
                dict.Add("LocationId", locationId);
                dict.Add("Lattitude", latitude);
                dict.Add("Longitude", longitude);

                CommandEventArgs args = CreateCommandEventArgs("Refresh",
                                                               dict);
                FireModelPropertyChanged(this, args);
            }
        }

        private void updateCountry(Dictionary<string, object> data)
        {
            // Only a string value is taken. A missing key or any other type sends no
            // ReloadCountry.
            if (data.ContainsKey("CountryName") && 
                (data["CountryName"] is string))
            {
                string countryName = Convert.ToString(data["CountryName"]);
                // Round trip through the enum. For example, "Canada" maps to UnitedStates and
                // comes back as "United States", so every name the view sends returns as "United
                // States".
                m_countryName = getCountryNameEnum(countryName);

                // A new dictionary is built so that only ReloadedCountryName goes to the view, not
                // the keys it sent.
                data = new Dictionary<string, object>();
                data.Add("ReloadedCountryName", getCountryNameString(m_countryName));
                CommandEventArgs args = CreateCommandEventArgs("ReloadCountry",
                                                               data);
                FireModelPropertyChanged(this, args);
            }
        }

        private CountryName getCountryNameEnum(string countryName)
        {
            // Both branches return UnitedStates, so an unknown or empty name gives the same value
            // as "United States".
            switch (countryName)
            {
                case "United States":
                    return CountryName.UnitedStates;
                default:
                    return CountryName.UnitedStates;
            }
        }

        private string getCountryNameString(CountryName countryName)
        {
            switch (countryName)
            {
                case CountryName.UnitedStates:
                    return "United States";
                // Any other enum value gives an empty string.
                default:
                    return "";
            }
        }

        private void updateState()
        {
            // The weather data folder is found beside the program path registered for "CoolSim
            // 5.1.exe", or beside the running program where none is registered (off Windows).
            RegistryKey myKey = Registry.LocalMachine.OpenSubKey(
                string.Format(@"{0}\{1}", "SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\App Paths", "CoolSim 5.1.exe"));
            object dir = null;

            if (myKey != null)
            {
                // The key's default (unnamed) value is read. If the key exists but holds no such
                // value, dir stays null.
                dir = myKey.GetValue(string.Empty);
            }
            myKey?.Close();

            // ToString turns the registry object into text. With no registered path, the running
            // assembly's file path is used.
            string path = (dir ?? System.Reflection.Assembly.GetExecutingAssembly().Location).ToString();
            // Everything before the last (back)slash is kept, dropping the file name, and
            // "WeatherData" is added to that folder.
            string[] arr = path.Split(@"\/".ToCharArray());
            // Starting from null works because += on a null string appends to nothing. If the path
            // has no slash, the loop adds nothing and the result is just "WeatherData", relative
            // to the current directory.
            path = null;
            // Example: "C:\Apps\CoolSim 5.1.exe" splits into "C:", "Apps" and "CoolSim 5.1.exe".
            // The loop keeps the first two, giving "C:\Apps\", and then "C:\Apps\WeatherData".
            for (int i = 0; i < arr.Count() - 1; i++)
            {
                path += (arr[i] + @"\");
            }
            path += "WeatherData";

            // A missing folder or file makes OpenRead throw. The exception reaches the catch in
            // HandleCommandEvent and is reported there.
            StreamReader sr = new StreamReader(File.OpenRead(path + "\\stateUrlList.csv"));
            var list = new List<string>();
            while (!sr.EndOfStream)
            {
                // Only the second comma-separated column is kept. A line without a comma throws
                // IndexOutOfRangeException, which is reported the same way.
                var split = sr.ReadLine().Split(',');
                list.Add(split[1]);
            }
            sr.Close();
            // Skip(1) drops the file's first line as a header row.
            string[] arrays = list.Skip(1).ToArray();
            // AutoCompleteStringCollection is the type WinForms text boxes take as a custom
            // auto-complete source.
            var states = new AutoCompleteStringCollection();
            states.AddRange(arrays);

            var data = new Dictionary<string, object>();
            data.Add("SourceForStates", states);
            CommandEventArgs args = CreateCommandEventArgs("ReloadState",
                                                           data);
            FireModelPropertyChanged(this, args);
        }
    }
}
