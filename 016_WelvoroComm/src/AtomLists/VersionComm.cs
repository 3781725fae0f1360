using Welvoro.Comm;
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// How much of two versions is compared: All compares major, minor, sub minor and build; the
    /// others stop after the part they name.
    /// </summary>
    public enum VersionComparison
    {
        All,
        Major,
        Minor,
        SubMinor,
    }

    /// <summary>
    /// A version of four integers, Major, Minor, SubMinor and Build, kept like IntegerQuadComm.
    /// </summary>
    public class VersionComm : IntegerListComm
    {
        public virtual IntegerComm Major { get { return (IntegerComm)this["Major"]; } }

        public virtual IntegerComm Minor { get { return (IntegerComm)this["Minor"]; } }

        public virtual IntegerComm SubMinor { get { return (IntegerComm)this["SubMinor"]; } }

        public virtual IntegerComm Build { get { return (IntegerComm)this["Build"]; } }

        /// <summary>
        /// A version is valid when none of its parts is negative and not all of them are zero.
        /// </summary>
        public virtual bool IsValidVersion
        {
            get
            {
                return Major.Value >= 0 && Minor.Value >= 0 && SubMinor.Value >= 0 && Build.Value >= 0
                    && (Major.Value + Minor.Value + SubMinor.Value + Build.Value) > 0;
            }
        }

        public VersionComm()
            : base()
        {
            this.Add("Major", new IntegerComm());
            this.Add("Minor", new IntegerComm());
            this.Add("SubMinor", new IntegerComm());
            this.Add("Build", new IntegerComm());
        }

        /// <summary>
        /// Returns 1 if this version is higher than the other, -1 if lower and 0 if the compared
        /// parts are the same; -99 if there is no other version to compare with.
        /// </summary>
        public virtual int CompareWith(VersionComm other, VersionComparison compType)
        {
            if (other == null)
                return -99;
            int[] mine = new int[] { Major.Value, Minor.Value, SubMinor.Value, Build.Value };
            int[] theirs = new int[] { other.Major.Value, other.Minor.Value, other.SubMinor.Value, other.Build.Value };
            int parts = compType == VersionComparison.Major ? 1 : compType == VersionComparison.Minor ? 2 : compType == VersionComparison.SubMinor ? 3 : 4;
            for (int i = 0; i < parts; i++)
            {
                if (mine[i] != theirs[i])
                    return mine[i] > theirs[i] ? 1 : -1;
            }
            return 0;
        }

        public override string ToString()
        {
            return string.Format("{0}.{1}.{2}.{3}", Major.Value, Minor.Value, SubMinor.Value, Build.Value);
        }
    }
}
