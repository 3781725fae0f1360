/*
 * Loads the CRAC library that ships as an application resource. The zipped resource is extracted
 * into a temp folder named after the command's GUID. The extracted data file is then parsed as XML
 * into an application library object and registered with the current application. Status events
 * are raised in this order: OpenStart before the work, OpenEnd after it, then Idle.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Actions;
using System.IO.Compression;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using Path = System.IO.Path;


namespace Welvoro.CoolSim.Commands
{
    public class LoadCracLibraryCommand : OpenCommand
    {
        public LoadCracLibraryCommand()
        {
            CommandKey = "OpenLibrary";
            m_currentStatus = OpenStatus.Idle;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            ICommContext context = args.Context;

            Status = OpenStatus.OpenStart;
            RaiseEvent(this, args.Context);

            //internal resource 를 불러와야 한다.
            //1. resource stream을 읽는다.
            //2. temp 경로 한곳에 zip 을 푼다.
            //3. read from stream 한다.
            var stream = context.CurrentApplication.GetResource("CRACLibrary.zip");

            //stream to file
            string tempPath = System.IO.Path.GetTempPath() + this.GUID;
            // The directory is created before ExtractAll so the extraction has a target. The
            // archive is disposed as soon as the files are written.
            using (ZipArchive zip = PackageZip.OpenRead(stream))
            {
                //UnZip the Library file to tempory directory
                System.IO.Directory.CreateDirectory(tempPath);
                PackageZip.ExtractAll(zip, tempPath);
            }

            var filePath = tempPath + System.IO.Path.DirectorySeparatorChar + "CRACLibrary.data";

            IApplicationLibraryComm appLibraryComm;
            // The file stream stays open only while CreateCommFromStream parses the XML.
            using (var fileStream = System.IO.File.OpenRead(filePath))
            {
                appLibraryComm = (IApplicationLibraryComm)CommFactory.CreateCommFromStream(XmlReader.Create(fileStream), args.Context);
            }

            context.CurrentApplication.AddApplicationLibrary(appLibraryComm);
            // The data file is deleted only after the library is added, because parsing has
            // already finished reading it.
            System.IO.File.Delete(filePath);

            Status = OpenStatus.OpenEnd;
            RaiseEvent(this, args.Context);

            // Resetting to Idle after OpenEnd shows listeners that the command is ready for
            // another open.
            Status = OpenStatus.Idle;
            RaiseEvent(this, args.Context);
        }
    }
}
