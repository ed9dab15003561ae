/*
 * Checks that Security.getIdentity returns null for a null principal or for one with only an
 * unauthenticated identity. Otherwise it returns the authenticated identity, whether that is a
 * claims identity or a generic one.
 */
using System.Security.Claims;
using System.Security.Principal;
using OBRIVIA.Utilities.General;
using Xunit;

namespace Backend.Tests
{
    public class SecurityTests : ProgramTest
    {
        [Fact]
        public void OnlyASignedInIdentityIsGiven()
        {
            Assert.Null(Security.getIdentity(null));
            Assert.Null(Security.getIdentity(new ClaimsPrincipal(new ClaimsIdentity())));
            var signedIn = new ClaimsIdentity(new[] { new Claim(ClaimTypes.Name, "ana") }, "Cookies");
            // The signed-in identity comes second here, so the lookup must pass over the empty,
            // unauthenticated identity before it.
            Assert.Equal("ana", Security.getIdentity(new ClaimsPrincipal(new[] { new ClaimsIdentity(), signedIn })).Name);
            Assert.Equal("ana", Security.getIdentity(new GenericPrincipal(new GenericIdentity("ana", "Forms"), null)).Name);
        }
    }
}
