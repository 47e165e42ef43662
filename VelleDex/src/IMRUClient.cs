namespace VelleDex
{
  /// <summary>
  /// This Interface supports the capablities of adding a list of most recently used (MRU) data base names with a host
  /// application that has an MRU system of its own.
  /// </summary>
  public interface IMRUClient
  {
    /// <summary>
    /// This method opens the databases associated with the MRU file name.
    /// </summary>
    void OpenMRUFile(string m_fileName);
  }
}
