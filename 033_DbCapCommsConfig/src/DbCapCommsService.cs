namespace DbCapCommsConfig
{
  /// <summary>
  /// One DbCapComms service instance as ServiceManager.GetService reads it: the service's own
  /// values, the port from its Settings key, all as text.
  /// </summary>
  public class DbCapCommsService
  {
    public string Name;
    public string DisplayName;
    public string Description;
    public string State;
    public string StartupType;
    public string Port;
    public string LogOnAs;
    public string ExecutablePath;
  }
}
