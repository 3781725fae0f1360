/*
 * Gathers code access security information. It walks the assemblies loaded in the current
 * application domain to build a text report. It also walks a policy level's code group tree,
 * merging the named permission sets it meets into a static set shared across calls, until one
 * proves to be full trust.
 */
#region USINGZ

using System;
using System.Text;
using System.Reflection;
using System.Security;
using System.Security.Policy;

#endregion

namespace Welvoro.Comm.Utils
{
    public class SecurityHandler
    {
        #region PROPERTIEZ

        private static PermissionSet finalSet = new NamedPermissionSet("FinalAssemblySet");
		private static PermissionSet permSet = null;
		private static bool fullTrust = true;
		private const string sFullTrust = "FullTrust";

        #endregion

        #region METHODZ

        public string GetAllSecurityInformation()
        {
            finalSet = new NamedPermissionSet("FinalAssemblySet");
            StringBuilder builder = new StringBuilder();
            foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
            {
                builder.AppendFormat("Loaded: {0}\nSecurity Information:\n", assembly.FullName);
                builder.Append(GetSecurityInformationForAssembly(assembly));
            }
            return builder.ToString();
        }

        public string GetSecurityInformationForAssembly(Assembly assembly)
        {
            StringBuilder builder = new StringBuilder();
            return builder.ToString();
        }

        /// <summary>
        /// Returns true as soon as the parent's set or any descendant's set is full trust.
        /// Otherwise it unions every set it sees into the static permSet, which keeps growing
        /// across calls, and returns false.
        /// </summary>
        public static bool ResGroups(CodeGroup parent, PolicyLevel pl)
        {
            NamedPermissionSet nps = pl.GetNamedPermissionSet(parent.PermissionSetName);

            if (IsFullTrust(nps))
            {
                return true;
            }

            // The first set seen starts the accumulation and later ones are unioned in, so sets A
            // then B leave permSet as A ∪ B.
            if (permSet == null)
            {
                permSet = nps;
            }
            else
            {
                permSet = permSet.Union(nps);
            }

            if (parent.Children.Count > 0)
            {
                foreach (CodeGroup cg in parent.Children)
                {
                    // Children that have children of their own recurse. Leaves are looked up
                    // directly and skipped when the level holds no set of that name.
                    if (cg.Children.Count > 0)
                    {
                        if (ResGroups(cg, pl))
                        {
                            return true;
                        }
                    }
                    else
                    {
                        NamedPermissionSet newPs = pl.GetNamedPermissionSet(cg.PermissionSetName);
                        if (newPs != null)
                        {
                            if (IsFullTrust(newPs))
                            {
                                return true;
                            }
                            else
                            {
                                permSet = permSet.Union(newPs);
                            }
                        }
                    }
                }
            }

            return false;
        }

        public static bool IsFullTrust(NamedPermissionSet nps)
        {
            // Full trust is judged only by an exact, case-sensitive match of the set's name with
            // FullTrust.
            return nps.Name.Equals(sFullTrust);
        }

        public static string GeneratePermissionInfo(PermissionSet ps)
        {
            StringBuilder builder = new StringBuilder();
            // Appends each permission's string form in the set's enumeration order, with no
            // separator.
            System.Collections.IEnumerator enumu = ps.GetEnumerator();
            while (enumu.MoveNext())
            {
                builder.Append(enumu.Current);
            }
            return builder.ToString();
        }

        #endregion
    }
}
