using System.Security.Principal;

namespace prileno.vCCAPI.User
{
    /// <summary>
    /// Identity of the logged on vCC user.
    /// </summary>
    public interface IvCCIdentity : IIdentity
    {
        /// <summary>
        /// Gets the full name of the user.
        /// </summary>
        string FullName { get; }

        /// <summary>
        /// Gets the name of the user in the form domain\user.
        /// </summary>
        string FullNameNT4 { get; }

        /// <summary>
        /// Gets the domain of the user.
        /// </summary>
        string Domain { get; }
    }
}
