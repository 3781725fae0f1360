/*
 * Declares a package, a document that holds other documents by name. It tracks where its file was
 * loaded from and carries request and result objects, a remote connector and signatories.
 * GetPackage opens a package and CreatePackage makes one; each has an overload that adds a restore
 * or autosave flag. Backups go through BackupName, GetBackupPath, PerformBackup and RestoreBackup.
 */
using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using FirebirdSql.Data.FirebirdClient;
using Welvoro.Comm.Commands;

namespace Welvoro.Comm.Containers
{
	public interface IPackageComm : IDocumentComm
	{
		string LastKnownFileLocation { get; set; }

		string LastKnownUserSetFileLocation { get; set; }

		string LastKnownShortFileName { get; set; }

		string FileLoadedFrom { get; set; }

		string BackupName { get; set; }

		IRequestComm Request { get; set; }

		IResultComm Result { get; set; }

		bool IsModified { get; set; }

		bool IsPostModified { get; set; }

		bool IsModelModified { get; set; }

		bool CanModify { get; set; }

		bool SaveNew { get; set; }

		IRemoteConnect Connector { get; set; }

		string URL { get; set; }

        IDataSignatoryContainer Signatories { get; set; }

        IDocumentComm GetDocument(string name);

		void Touch(ICommContext context);

		void AddDocument(IDocumentComm doc);

		bool GetPackage(string filename, ICommContext context);
		bool GetPackage(string filename, bool isRestore, ICommContext context);

		bool CreatePackage(string filename, ICommContext context);
		bool CreatePackage(string filename, bool isAutosave, ICommContext context);

		/// <summary>
		/// Returns a package, while GetPackage and CreatePackage report only a bool.
		/// </summary>
		IPackageComm SendPackage(ICommContext context);


		bool IsOkToRemove(bool notify, ICommContext context);

		string GetDirectory(bool create, ICommContext context);

		string GetFilename(bool includeExtension, ICommContext context);

		string GetExtension(ICommContext context);

		void SetAsActivePackage(ICommContext context);

		void RestoreBackup(string backup, ICommContext context);
		string GetBackupPath(ICommContext context);

		void PerformBackup(ICommContext context);

	}
}
