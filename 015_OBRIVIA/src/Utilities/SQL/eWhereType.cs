using System.Data.SqlClient;
using System.Security.Cryptography.X509Certificates;
using System.Security.Principal;
using System.Security.Claims;
using Newtonsoft.Json.Linq;

namespace OBRIVIA.Utilities.SQL
{
    /// <summary>
    /// Where clause type
    /// </summary>
    public enum eWhereType
    {
        /// <summary>
        /// normal 
        /// </summary>
        Normal,
        /// <summary>
        /// table produces A..B
        /// </summary>
        Table,
        /// <summary>
        /// Print produces statement like 'A=B' for and 'A OR B='
        /// </summary>
        Print
    }
 }
