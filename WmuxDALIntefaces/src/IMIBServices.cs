using System;

namespace WmuxDALIntefaces
{
    /// <summary>IMIBServices</summary>
    public interface IMIBServices
    {
        /// <summary>GetName</summary>
        /// <param name="oid">.LISTPARAM System.String oid</param>
        /// <returns>System.String</returns>
        string GetName(string oid);

        /// <summary>GetOID</summary>
        /// <param name="name">.LISTPARAM System.String name</param>
        /// <returns>System.String</returns>
        string GetOID(string name);

        /// <summary>SyntaxByOID</summary>
        /// <param name="p_oid">.LISTPARAM System.String p_oid</param>
        /// <returns>System.String</returns>
        string SyntaxByOID(string p_oid);

        /// <summary>
        /// Disposal is part of this interface rather than inherited from IDisposable.
        /// </summary>
        void Dispose();
    }
}
