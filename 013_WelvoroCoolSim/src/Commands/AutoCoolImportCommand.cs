/*
 * Imports a component from a packaged ".cfa" file. run asks the user to pick a file; cancelling
 * ends the command with no import. Otherwise ReadAutoCoolXML unpacks the archive into a temporary
 * folder and deserializes "Object.xml" into an ExportCollection. AutoCoolImporter then uploads
 * that collection into the context.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using System;
using System.Linq;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Utility;
using System.Windows.Forms;
using System.IO;
using System.Xml.Serialization;

namespace Welvoro.CoolSim.Commands
{
    internal class AutoCoolImportCommand : Welvoro.Comm.Commands.ModelCommand
    {
        public AutoCoolImportCommand()
        {
            CommandKey = "ImportAutoolComponent";
            m_dataArgPropertyNames = "TargetPaths";
        }

        protected override void run(Welvoro.Comm.Base.ICommBase sender, Welvoro.Comm.Commands.CommandEventArgs args)
        {
            string FilePath = opentextfile();
            if (FilePath != null)
            {
                ExportCollection component = ReadAutoCoolXML(FilePath, args.Context);
                new Welvoro.CoolSim.Utility.AutoCoolImporter().Upload(component, args.Context);
            }
        }
        /// <summary>
        /// Returns null when the dialog is cancelled, otherwise the chosen path. Multiselect is not
        /// set, so FileNames holds a single entry.
        /// </summary>
        private string opentextfile()
        {
            OpenFileDialog opendia = new OpenFileDialog();
            opendia.Title = "Import from AutoCAD";
            opendia.Filter = "AutoCool File|*.cfa";
            if (opendia.ShowDialog() == DialogResult.Cancel)
                return null;
            return opendia.FileNames[0];
        }

        public ExportCollection ReadAutoCoolXML(string FilePath, ICommContext context)
        {
            string Overall_File_Location = FilePath;
            // The extraction folder is the application's temporary directory joined with this
            // command's GUID, not the file's own location. Imports run by the same command
            // instance therefore unpack into the same folder.
            Overall_File_Location = System.IO.Path.Combine(context.CurrentApplication.GetTemporaryDirectory(context), this.GUID);
            using (System.IO.Compression.ZipArchive archive = Welvoro.Comm.Utils.PackageZip.OpenRead(FilePath))
            {
                System.IO.Directory.CreateDirectory(Overall_File_Location);
                Welvoro.Comm.Utils.PackageZip.ExtractAll(archive, Overall_File_Location, null);
            }
            // Object.xml must sit at the top level of the archive; if it is absent, the
            // StreamReader constructor throws FileNotFoundException.
            string Current_File_Path = System.IO.Path.Combine(Overall_File_Location, "Object.xml");
            XmlSerializer objser = new XmlSerializer(typeof(ExportCollection));
            StreamReader strRead = new StreamReader(Current_File_Path);
            ExportCollection Temp_Comm = new ExportCollection();
            var Temp_Object = objser.Deserialize(strRead);
            Temp_Comm = Temp_Object as ExportCollection;
            strRead.Close();
            return Temp_Comm;
        }
    }
}
