namespace prileno.vCCAPI.Helper
{
  /// <summary>
  /// Accessor for the ITraceLog interface. Enables unique access for the interface.
  /// </summary>
  public class TraceLogAccessor
  {
    /// <summary>
    /// Set once: the first non-null value wins and later assignments are silently ignored.
    /// </summary>
    private static ITraceLog m_TraceLog;

    public static ITraceLog TraceLog
    {
      get
      {
        return m_TraceLog;
      }
      set
      {
        // A null assignment leaves the field null, so a later assignment can still set it.
        if (m_TraceLog == null)
          m_TraceLog = value;
      }
    }
  }
}
