namespace prileno.vCCAPI.Resources
{
  /// <summary>
  /// Helper class for global module access. Use the static public properties to set
  /// or get the interfaces relevant to accessing standard resources
  /// </summary>
  public class ResourcesAccessor
  {
    /// <summary>
    /// Each resource accessor is set independently and only once; later assignments to a set
    /// property are ignored.
    /// </summary>
    private static IStandardImages m_Images;
    private static IStandardStrings m_Strings;

    #region public property
    public static IStandardImages StandardImages
    {
      get
      {
        return ResourcesAccessor.m_Images;
      }
      set
      {
        if (ResourcesAccessor.m_Images == null)
          ResourcesAccessor.m_Images = value;
      }
    }

    public static IStandardStrings StandardStrings
    {
      get
      {
        return ResourcesAccessor.m_Strings;
      }
      set
      {
        if (ResourcesAccessor.m_Strings == null)
          ResourcesAccessor.m_Strings = value;
      }
    }
    #endregion
  }
}
