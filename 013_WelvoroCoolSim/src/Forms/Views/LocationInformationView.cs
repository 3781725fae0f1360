/*
 * Lets the user pick a country, state and weather location, then sends the choice with the
 * location's id, latitude and longitude to the controller. The controller talks to it only through
 * HandleCommandEvent, which fills the boxes or their item lists. The view answers through
 * FireViewPropertyChanged. Location rows are read from a per-state CSV file under a WeatherData
 * folder beside the registered program path. They are kept in parallel lists and arrays that
 * buttonApply_Click indexes into. The state box must be filled before the location box, and the
 * location box before Apply can find a row.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using System.Linq;
using System.IO;
using Microsoft.Win32;

namespace Welvoro.CoolSim.Forms.Views
{
    public class LocationInformationView : ViewBase
    {
        /// <summary>
        /// Every CSV row of the last state read, first row included; the four lists share one index
        /// per row.
        /// </summary>
        private List<string> location = new List<string>();
        private List<string> locationId = new List<string>();
        private List<string> latitude = new List<string>();
        private List<string> longitude = new List<string>();
        private string[] locationArr = null;
        /// <summary>
        /// The arrays hold the same rows minus the first, so array index i matches list index i +
        /// 1.
        /// </summary>
        private string[] locationIdArr;
        private string[] lattitudeArr;
        private string[] longitudeArr;

        private IContainer components;
        private GroupBox groupBoxLocation;
        private Label labelLocation;
        private Label labelState;
        private Button buttonClose;
        private Button buttonApply;
        private ComboBox comboBoxCountry;
        private Label labelCountry;
        private ComboBox comboBoxState;
        private ComboBox comboBoxLocation;

        public LocationInformationView(ICommContext context)
            : base(context)
        {
            InitializeComponent();
        }

        #region Public Methods
        /// <summary>
        /// Command names not matched here are ignored.
        /// </summary>
        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            if (args.CommandName == "UpdateAndShowDialog")
            {
                ShowDialogData(args.Data);
            }
            else if (args.CommandName == "Refresh")
            {
                refresh(args.Data);
            }
            else if (args.CommandName == "ReloadCountry")
            {
                reloadCountry(args.Data);
            }
            else if (args.CommandName == "ReloadState")
            {
                reloadState(args.Data);
            }
            else if (args.CommandName == "ReloadLocation")
            {
                reloadLocation(args.Data);
            }
        }
        #endregion

        #region Private Methods

        private void ShowDialogData(Dictionary<string, object> data)
        {
            // The location kept is picked in the boxes, each list filled first as a click on its
            // box fills it.
            if (data.ContainsKey("CountryName"))
            {
                comboBoxCountry.Text = data["CountryName"] as string;
                comboBoxState_Click(comboBoxState, EventArgs.Empty);
                comboBoxState.Text = data["StateName"] as string;
                comboBoxLocation_Click(comboBoxLocation, EventArgs.Empty);
                comboBoxLocation.Text = data["LocationName"] as string;
            }
            ShowDialog();
        }

        /// <summary>
        /// Sends the chosen country name on to the controller as UpdateCountry.
        /// </summary>
        private void comboBoxCountry_SelectedIndexChanged(object sender, EventArgs e)
        {
            CommandEventArgs ceArgs = CreateCommandEventArgs("UpdateCountry",
                       new Dictionary<string, object>
                        {
{"CountryName",comboBoxCountry.Text}
                        });
            FireViewPropertyChanged(this, ceArgs);
        }

        private void reloadCountry(Dictionary<string, object> data)
        {
            // A missing key or a non-string value leaves the country box unchanged.
            if (data.ContainsKey("ReloadedCountryName") && data["ReloadedCountryName"] is string)
            {
                string countryName = Convert.ToString(data["ReloadedCountryName"]);
                comboBoxCountry.Text = countryName;

            }
        }

         
        /// <summary>
        /// Copies the three names into the boxes; the id and coordinate keys only count toward the
        /// test and are not read.
        /// </summary>
        private void refresh(Dictionary<string, object> data)
        {
            if (data.ContainsKey("CountryName") || data.ContainsKey("StateName") || data.ContainsKey("LocationName") || data.ContainsKey("LocationId") || data.ContainsKey("Lattitude") || data.ContainsKey("Longitude"))
            {
                comboBoxCountry.Text = data["CountryName"] as string;
                comboBoxState.Text = data["StateName"] as string;
                comboBoxLocation.Text = data["LocationName"] as string;
            }


        }
        private void buttonClose_Click(object sender, EventArgs e)
        {
            this.Close();

        }

        /// <summary>
        /// IndexOf searches the list that still holds the first row, so pos - 1 is the array index.
        /// Example: with rows "Name", "A", "B", choosing "B" gives pos 2 and reads the values at
        /// array index 1. A location not found gives -1, and the method returns with the dialog
        /// still open and nothing sent.
        /// </summary>
        private void buttonApply_Click(object sender, EventArgs e)
        {
            Dictionary<string, object> dictionary = new Dictionary<string, object>();
            dictionary.Add("CountryName", comboBoxCountry.Text);
            dictionary.Add("StateName",comboBoxState.Text);
            dictionary.Add("LocationName", comboBoxLocation.Text);
            int pos = location.IndexOf(comboBoxLocation.Text);
            if (locationIdArr == null || pos < 1 || pos > locationIdArr.Length)
            {
                return;
            }
            dictionary.Add("LocationId", locationIdArr[pos - 1]);
            dictionary.Add("Lattitude", lattitudeArr[pos - 1]);
            dictionary.Add("Longitude", longitudeArr[pos - 1]);
            CommandEventArgs ceArgs = CreateCommandEventArgs("ApplyData", dictionary);                   
            this.FireViewPropertyChanged(this, ceArgs);
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        /// <summary>
        /// Drops the location items of the previous state; the next click on the location box reads
        /// the new state's file.
        /// </summary>
        private void comboBoxState_SelectedIndexChanged(object sender, EventArgs e)
        {
          comboBoxLocation.DataSource = null;
        }

        private void reloadState(Dictionary<string, object> data) 
        {
            // Only an AutoCompleteStringCollection is accepted as the state list; any other value
            // leaves it unchanged.
            if (data.ContainsKey("SourceForStates") && data["SourceForStates"] is AutoCompleteStringCollection)        
            {

                AutoCompleteStringCollection dataSource =data["SourceForStates"] as AutoCompleteStringCollection;    
                comboBoxState.DataSource = dataSource; 

            }
        }

        private void reloadLocation(Dictionary<string, object> data)
        {
            if (data.ContainsKey("SourceForLocations") && data["SourceForLocations"] is AutoCompleteStringCollection)
            {

                AutoCompleteStringCollection dataSource = data["SourceForLocations"] as AutoCompleteStringCollection;
                // Locations are shown only while the country box reads "United States".
                if (comboBoxCountry.Text == "United States")
                {
                    comboBoxLocation.DataSource = dataSource;
                }

            }
        }

        /// <summary>
        /// Asks the controller for states with an empty payload, and only when the country is
        /// "United States".
        /// </summary>
        private void comboBoxState_Click(object sender, EventArgs e)
        {
            if (!(comboBoxCountry.Text != "United States"))
            {

                CommandEventArgs ceArgs = CreateCommandEventArgs("UpdateState",
                                            new Dictionary<string, object>
                            {
                            });
                FireViewPropertyChanged(this, ceArgs);
            }

        }

        /// <summary>
        /// Clears the rows and arrays before each read, so every click rereads the file for the
        /// current state.
        /// </summary>
        private void comboBoxLocation_Click(object sender, EventArgs e)
        {
            locationArr = null;
            this.location.Clear();
            locationId.Clear();
            latitude.Clear();
            longitude.Clear();
            AutoCompleteStringCollection source = new AutoCompleteStringCollection();
            RegistryKey myKey = Registry.LocalMachine.OpenSubKey(string.Format("{0}\\{1}", "SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\App Paths", "CoolSim 5.1.exe"));

            Object exe = null;
            if (myKey != null)
            {
                // The key's default (unnamed) value holds the program's full path.
                exe = myKey.GetValue(string.Empty);
                myKey.Close();
            }
            // Without a registered install path (off Windows) the running program's is taken.
            string finalPath = (exe ?? System.Reflection.Assembly.GetExecutingAssembly().Location).ToString();
            // Keeps every path segment but the last and appends WeatherData. Example:
            // C:\Apps\Sim\prog.exe becomes C:\Apps\Sim\WeatherData.
            string[] trimPath = finalPath.Split('\\', '/');
            finalPath = null;
            for (Int32 i = 0; i < trimPath.Count() - 1; i++)
            {
                finalPath = finalPath + trimPath[i] + "\\";
            }
            finalPath = finalPath + "WeatherData";

            if ((comboBoxState.Text != "") && (comboBoxCountry.Text != ""))
            {
                comboBoxLocation.Enabled = true;

                // Each line is split on commas and only its first four fields are used: name, id,
                // latitude, longitude.
                using (StreamReader sr = new StreamReader(File.OpenRead(finalPath + "\\" + comboBoxState.Text + ".csv")))
                {
                while (!sr.EndOfStream)
                {
                    string[] result = sr.ReadLine().Split(',');

                    location.Add(result[0]);
                    locationId.Add(result[1]);
                    latitude.Add(result[2]);
                    longitude.Add(result[3]);
                }
                }
                // The first row of the file is left out of the arrays and of the items offered in
                // the box.
                this.locationArr = this.location.Skip(1).ToArray();
                locationIdArr = locationId.Skip(1).ToArray();
                lattitudeArr = latitude.Skip(1).ToArray();
                longitudeArr = longitude.Skip(1).ToArray();
                source.AddRange(locationArr);
                comboBoxLocation.DataSource = source;
            }
            else
            {
                // With an empty state or country, the box is disabled if the country text is null;
                // otherwise a warning is shown.
                if (comboBoxCountry.Text == null)
                {
                    comboBoxLocation.Enabled = false;
                }
                else
                {
                    DaylightMessageBox.Show(
           "Some location values aren't valid.\nCheck the entries, then try again.",
           "Location Information",
           MessageBoxButtons.OK,
           MessageBoxIcon.Exclamation);
                }

            }
        }


        #endregion

        #region Assembly

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// All three boxes are drop-down lists, so setting Text only selects an existing item. The
        /// country box starts with the one item "United States".
        /// </summary>
        private void InitializeComponent()
        {
            this.groupBoxLocation = new System.Windows.Forms.GroupBox();
            this.comboBoxLocation = new System.Windows.Forms.ComboBox();
            this.comboBoxState = new System.Windows.Forms.ComboBox();
            this.comboBoxCountry = new System.Windows.Forms.ComboBox();
            this.labelCountry = new System.Windows.Forms.Label();
            this.buttonClose = new System.Windows.Forms.Button();
            this.buttonApply = new System.Windows.Forms.Button();
            this.labelLocation = new System.Windows.Forms.Label();
            this.labelState = new System.Windows.Forms.Label();
            this.groupBoxLocation.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBoxLocation
            // 
            this.groupBoxLocation.Controls.Add(this.comboBoxLocation);
            this.groupBoxLocation.Controls.Add(this.comboBoxState);
            this.groupBoxLocation.Controls.Add(this.comboBoxCountry);
            this.groupBoxLocation.Controls.Add(this.labelCountry);
            this.groupBoxLocation.Controls.Add(this.buttonClose);
            this.groupBoxLocation.Controls.Add(this.buttonApply);
            this.groupBoxLocation.Controls.Add(this.labelLocation);
            this.groupBoxLocation.Controls.Add(this.labelState);
            this.groupBoxLocation.Location = new System.Drawing.Point(5, -2);
            this.groupBoxLocation.Name = "groupBoxLocation";
            this.groupBoxLocation.Size = new System.Drawing.Size(228, 145);
            this.groupBoxLocation.TabIndex = 0;
            this.groupBoxLocation.TabStop = false;
            // 
            // comboBoxLocation
            // 
            this.comboBoxLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxLocation.FormattingEnabled = true;
            this.comboBoxLocation.Location = new System.Drawing.Point(90, 86);
            this.comboBoxLocation.Name = "comboBoxLocation";
            this.comboBoxLocation.Size = new System.Drawing.Size(121, 21);
            this.comboBoxLocation.TabIndex = 10;
            this.comboBoxLocation.Click += new System.EventHandler(this.comboBoxLocation_Click);
            // 
            // comboBoxState
            // 
            this.comboBoxState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxState.FormattingEnabled = true;
            this.comboBoxState.Location = new System.Drawing.Point(90, 48);
            this.comboBoxState.Name = "comboBoxState";
            this.comboBoxState.Size = new System.Drawing.Size(121, 21);
            this.comboBoxState.TabIndex = 1;
            this.comboBoxState.SelectedIndexChanged += new System.EventHandler(this.comboBoxState_SelectedIndexChanged);
            this.comboBoxState.Click += new System.EventHandler(this.comboBoxState_Click);
            // 
            // comboBoxCountry
            // 
            this.comboBoxCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxCountry.FormattingEnabled = true;
            this.comboBoxCountry.Items.AddRange(new object[] {
            "United States"});
            this.comboBoxCountry.Location = new System.Drawing.Point(90, 14);
            this.comboBoxCountry.Name = "comboBoxCountry";
            this.comboBoxCountry.Size = new System.Drawing.Size(128, 21);
            this.comboBoxCountry.TabIndex = 9;
            this.comboBoxCountry.SelectedIndexChanged += new System.EventHandler(this.comboBoxCountry_SelectedIndexChanged);
            // 
            // labelCountry
            // 
            this.labelCountry.AutoSize = true;
            this.labelCountry.Location = new System.Drawing.Point(10, 23);
            this.labelCountry.Name = "labelCountry";
            this.labelCountry.Size = new System.Drawing.Size(49, 13);
            this.labelCountry.TabIndex = 8;
            this.labelCountry.Text = "Country :";
            // 
            // buttonClose
            // 
            this.buttonClose.Location = new System.Drawing.Point(143, 113);
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.Size = new System.Drawing.Size(75, 23);
            this.buttonClose.TabIndex = 5;
            this.buttonClose.Text = "Close";
            this.buttonClose.UseVisualStyleBackColor = true;
            this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
            // 
            // buttonApply
            // 
            this.buttonApply.Location = new System.Drawing.Point(7, 113);
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Size = new System.Drawing.Size(75, 23);
            this.buttonApply.TabIndex = 4;
            this.buttonApply.Text = "Apply";
            this.buttonApply.UseVisualStyleBackColor = true;
            this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
            // 
            // labelLocation
            // 
            this.labelLocation.AutoSize = true;
            this.labelLocation.Location = new System.Drawing.Point(10, 85);
            this.labelLocation.Name = "labelLocation";
            this.labelLocation.Size = new System.Drawing.Size(54, 13);
            this.labelLocation.TabIndex = 1;
            this.labelLocation.Text = "Location :";
            // 
            // labelState
            // 
            this.labelState.AutoSize = true;
            this.labelState.Location = new System.Drawing.Point(10, 56);
            this.labelState.Name = "labelState";
            this.labelState.Size = new System.Drawing.Size(38, 13);
            this.labelState.TabIndex = 0;
            this.labelState.Text = "State :";
            // 
            // LocationInformationView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(236, 146);
            this.ControlBox = false;
            this.Controls.Add(this.groupBoxLocation);
            this.Name = "LocationView";
            this.Text = "Location for Weather Consideration";
            this.groupBoxLocation.ResumeLayout(false);
            this.groupBoxLocation.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

    }
}
