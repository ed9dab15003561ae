using System.Drawing;

namespace OBRIVIA.Utilities.SQL
{
    public enum eErrorLevel
    {
        SYSTEM     = 0,     // Windows SYSTEM
        APPLICATION= 1,     // A .Net APPLICATION.
        DATABASE   = 2,     // A DATABASE ISSUE
        ENTITY     = 3,     // A DB or OBJECT ENTITY ISSUE
        PROCESS    = 4,     // A PROCESS email or message notification of PROCESS.
        CONTROLLER = 5,     // A CONTROLLER subSystem like Motor control , Image Control , Video etc..
        INTERF     = 6,     // A INTERFACE SERVER TO SERVER .
        SECURITY   = 7,     // The SECURITY category is designed to log information such as breached security
        Controller_Level  = CONTROLLER,  // The levels that 005's Sentinel logs at.
        Controllers_Level = CONTROLLER,
        Objects_Level     = ENTITY,
        Processes_Level   = PROCESS,

    }
}
