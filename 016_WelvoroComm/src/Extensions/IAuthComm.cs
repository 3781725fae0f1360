/*
 * Credentials record with a user name, password and three ids; it is cloneable and can check a
 * given password and whether a guid object is authenticated for an AuthType.
 */
using System;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;


namespace Welvoro.Comm.Extensions {
  public interface IAuthComm : ICommBase, ICloneable {
    string Username { get; set; }
    string Password { get; set; }
    string MajorId { get; set; }
    string MinorId { get; set; }
    string LibraryId { get; set; }

    bool VerifyPassword(string pass);
    bool IsAuthenticated(IGuidComm guidComm, AuthType authType);
  }
}
