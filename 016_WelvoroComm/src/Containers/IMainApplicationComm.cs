/*
 * Declares the main application contract. It joins the application, recorder and document
 * contracts and adds unit-preference lookups, command-line argument state, library management and
 * a check for whether a package may close. Most unit methods take an ICommContext and return units
 * or display text as strings. Their overloads add a unit system and then a category to narrow the
 * lookup.
 */
using System.Collections.Generic;

using Welvoro;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Commands;

namespace Welvoro.Comm.Containers
{
	public interface IMainApplicationComm : IApplicationComm, IRecorderComm, IDocumentComm
	{
		string UnitsCategory { get; set; }

		string CurrentLocale { get; set; }

		/// <summary>
		/// Arguments and their handled flags are two separate lists, and nothing in the type keeps
		/// their lengths in step, so code that pairs them by index must update both together.
		/// </summary>
		List<string> CommandLineArguments { get; set; }
		List<bool> CommandLineArgHandled { get; set; }

		void InitializePreferences(ICommContext context);

		string GetPreferredUnitSystem(ICommContext context);
		string GetPreferredUnitsForQuantity(string quantity, ICommContext context);
		/// <summary>
		/// Here category comes after context, while the GetApplicationSpecificUnits overloads keep
		/// context last, so positional arguments do not line up between the two families.
		/// </summary>
		string GetPreferredUnitsForQuantity(string quantity, ICommContext context, string category);
		string GetApplicationSpecificUnits(string userId, string units, string quantity, ICommContext context);
		string GetApplicationSpecificUnits(string userId, string units, string quantity, string system, ICommContext context);
		string GetApplicationSpecificUnits(string userId, string units, string quantity, string system, string category, ICommContext context);
		Dictionary<string, string> GetAllEquivalenceUnits(string units, string quantity, string system, string category, ICommContext context);
		string GetDisplayStringForUnits(double data, string quantity, string units, ICommContext context);
		string GetPreferredDisplayString(double data, string quantity, ICommContext context);
		List<string> GetAllAvailableUnitsForQuanitity(string quantity, ICommContext context);
		string GetUnitsForQuantityFromPreferrence(string quantity, string origUnits, ICommContext context, string category);

		string GetUnitsRepresentation(string repId, string units, string quantity, string system, string category);

		void AddLibrary(ILibraryComm library);

		ILibraryComm CreateLibrary(string name, string path, bool overwrite, ICommContext context);

		ILibraryComm GetLibrary(string name);

		List<ILibraryComm> GetLibraries();

		bool IsOkToClosePackage(IPackageComm package, bool notify, ICommContext context);
		string GetUnitsForQuantitySystemAndCategory(string quantity, string prefSystem, string category, ICommContext context);
	}
}
