// Stand-in for ActiveDs.ADSystemInfoClass (the ADSystemInfo COM object of Active Directory Service Interfaces).
// Only a computer joined to an Active Directory domain can answer it; this stand-in serves machines that are
// not, so it fails the way ADSystemInfo does there.
using System.Runtime.InteropServices;

namespace ActiveDs
{
    public class ADSystemInfoClass
    {
        // ERROR_NO_SUCH_DOMAIN as an HRESULT
        private const int NoSuchDomain = unchecked((int)0x8007054B);

        public string DomainShortName
        {
            get { throw new COMException("The specified domain either does not exist or could not be contacted.", NoSuchDomain); }
        }
    }
}
