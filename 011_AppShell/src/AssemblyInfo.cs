using System.Reflection;
using System.Runtime.InteropServices;

// General Information about an assembly is controlled through the following 
// set of attributes. Change these attribute values to modify the information
// associated with an assembly.

// Review the values of the assembly attributes

[assembly: AssemblyTitle("elvavelExcel ")] 
[assembly: AssemblyDescription("")] 
[assembly: AssemblyCompany("Microsoft")] 
[assembly: AssemblyProduct("elvavelExcel")] 
[assembly: AssemblyCopyright("Copyright © Microsoft 2011")] 
[assembly: AssemblyTrademark("")] 
[assembly: ComVisible(false)]

//The following GUID is for the ID of the typelib if this project is exposed to COM

[assembly: Guid("b1306cfa-40c6-466e-80b4-cfbcd2c71575")] 

// Version information for an assembly consists of the following four values:
//
//      Major Version
//      Minor Version 
//      Build Number
//      Revision
//

[assembly: AssemblyVersion("5.5.0.6")] 

[assembly: System.CLSCompliant(true)]
