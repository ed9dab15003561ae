using System.Linq;
using System.Security.Claims;
using System.Security.Principal;

namespace OBRIVIA.Utilities.General
{
    public class Security
    {
        /// <summary>The signed-in identity of the principal, or null when nobody is signed in.</summary>
        public static IIdentity getIdentity(IPrincipal principal)
        {
            if (principal?.Identity != null && principal.Identity.IsAuthenticated)
                return principal.Identity;
            return (principal as ClaimsPrincipal)?.Identities.FirstOrDefault(identity => identity.IsAuthenticated);
        }

        /// <summary>The Windows identity the principal carries; the anonymous one when it has none.</summary>
        public static WindowsIdentity getWinowsIdentity(IPrincipal principal)
        {
            return principal?.Identity as WindowsIdentity
                ?? (principal as ClaimsPrincipal)?.Identities.OfType<WindowsIdentity>().FirstOrDefault()
                ?? WindowsIdentity.GetAnonymous();
        }
    }
}
