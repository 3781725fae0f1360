/*
 * Closes the application on "Exit". With a current package, it closes only if the package is
 * neither modified nor post-modified, or if IsOkToRemove(true, ...) agrees. Because of
 * short-circuiting, IsOkToRemove is consulted only for a modified package. Otherwise nothing
 * happens.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using FbSql = FirebirdSql.Data.FirebirdClient;

namespace Welvoro.Comm.Commands
{
    public class ExitCommand : ModelCommand
    {
        public ExitCommand()
            : base()
        {
            this.CommandKey = "Exit";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            if (args.Context.CurrentPackage != null)
            {
                if (!(args.Context.CurrentPackage.IsModified || args.Context.CurrentPackage.IsPostModified) || args.Context.CurrentPackage.IsOkToRemove(true, args.Context))
                {
                    args.Context.CurrentApplication.CloseOut(args.Context);
                }
            }
            else
            {
                args.Context.CurrentApplication.CloseOut(args.Context);
            }

        }
    }
    
    
}
