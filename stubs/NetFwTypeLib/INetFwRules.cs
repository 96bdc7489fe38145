// Stand-in for the Windows Firewall COM type library (NetFwTypeLib, hnetcfg.dll), which can't be
// had here: its interop types are embedded in the program that uses them, as INetFwPolicy2 is in
// 007, and this is the one more it names. No member of it is called.
using System.Runtime.InteropServices;

namespace NetFwTypeLib
{
    [ComImport]
    [Guid("9C4C6277-5027-441E-AFAE-CA1F542DA009")]
    [TypeIdentifier]
    public interface INetFwRules
    {
    }
}
