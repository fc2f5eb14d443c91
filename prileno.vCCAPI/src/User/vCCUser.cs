namespace prileno.vCCAPI.User
{
  /// <summary>
  /// Helper class to get user information.
  /// </summary>
  public class vCCUser
  {
    /// <summary>
    /// Gets the user information of the current user.
    /// </summary>
    /// <returns>vCCIdentity instance</returns>
    public static IvCCIdentity GetUserIdentity()
    {
      // The cast throws InvalidCastException if the thread principal's identity does not implement
      // IvCCIdentity, and a null principal gives NullReferenceException.
      return (IvCCIdentity)System.Threading.Thread.CurrentPrincipal.Identity;
    }
  }
}
