using System.Runtime.InteropServices;

namespace NetFwTypeLib
{
    /// <summary>
    /// COM interop view of the Windows Firewall rule collection, which INetFwPolicy2.Rules returns.
    /// No member of it is declared, so none can be called through it.
    /// </summary>
    [ComImport]
    [Guid("9C4C6277-5027-441E-AFAE-CA1F542DA009")]
    [TypeIdentifier]
    public interface INetFwRules
    {
    }
}
