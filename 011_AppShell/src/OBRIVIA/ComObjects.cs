using System;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;

namespace OBRIVIA
{
    // There is no COM here: the class made for a CLSID is the class of the program that bears that CLSID as its
    // Guid attribute (stubs/Excel stands in for Excel's automation object), and only COM objects are released.
    // Excel.cs calls these two in place of Marshal's.
    internal static class ComObjects
    {
        internal static Type GetTypeFromCLSID(Guid clsid) => AppDomain.CurrentDomain.GetAssemblies()
            .Where(assembly => !assembly.IsDynamic).SelectMany(ExportedTypes)
            .FirstOrDefault(type => type.IsClass && type.GetCustomAttribute<GuidAttribute>() is GuidAttribute guid && new Guid(guid.Value) == clsid)
            ?? Marshal.GetTypeFromCLSID(clsid);

        internal static int ReleaseComObject(object o) => Marshal.IsComObject(o) ? Marshal.ReleaseComObject(o) : 0;

        private static Type[] ExportedTypes(Assembly assembly)
        {
            try
            {
                return assembly.GetExportedTypes();
            }
            catch (Exception)
            {
                return Type.EmptyTypes;
            }
        }
    }
}
