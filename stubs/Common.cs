// Stand-in for the host framework (namespace Exact.Common): only what the project calls.
namespace Exact.Common
{
    public enum UserLicenseType { External, User, Light, ClientUser, SelfServe, Professional }

    public enum DateTimeFormat { Default, Date, Date_Compact, Time }

    public enum BCActions { New = 0, Update = 1 }

    /// <summary>Imported by the import page; it calls nothing in it.</summary>
    public static class Functions { }
}
