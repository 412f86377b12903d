/*
 * Wraps a COM class that the runtime creates from its GUID; AsString is forwarded to the COM
 * object and returns a BSTR as a managed string.
 */
namespace GARLEDOR
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("E4156F1A-BE55-45D3-866F-75B63E85231C"), ClassInterface(ClassInterfaceType.None)]
    public class CVersionClass : _CVersion, CVersion
    {
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string AsString();
    }
}
