// Stand-in for System.DirectoryServices.AccountManagement, which Mono does not ship: the Windows domain
// (Active Directory) that 008's LDAP sign-in asks. No directory can be had here, so it knows no user and
// refuses every credential; the other sign-in paths of the program run beside it.
namespace System.DirectoryServices.AccountManagement
{
    public enum ContextType
    {
        Machine = 0,
        Domain = 1,
        ApplicationDirectory = 2,
    }

    public class PrincipalContext : IDisposable
    {
        public PrincipalContext(ContextType contextType, string name)
        {
            ContextType = contextType;
            Name = name;
        }

        public ContextType ContextType { get; }

        public string Name { get; }

        public bool ValidateCredentials(string userName, string password)
        {
            return false;
        }

        public void Dispose()
        {
        }
    }
}
