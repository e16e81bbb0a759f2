// Stand-in for the type libraries that the X5 interop declarations (IxvaBex, LorveLio) name
// but that can't be had here: ADODB (Microsoft ActiveX Data Objects), VBA (Visual Basic for
// Applications) and SQLDMO (SQL Distributed Management Objects). Only the names used by those
// declarations are declared; they carry no members. Enum values are ADO's own.

namespace ADODB
{
    /// <summary>Stand-in for ADODB.Connection.</summary>
    public interface Connection
    {
    }

    /// <summary>Stand-in for ADODB.Recordset.</summary>
    public interface Recordset
    {
    }

    public enum CursorTypeEnum
    {
        adOpenStatic = 3,
    }

    public enum LockTypeEnum
    {
        adLockOptimistic = 3,
    }

    public enum CursorLocationEnum
    {
        adUseClient = 3,
    }
}

namespace VBA
{
    /// <summary>Stand-in for VBA.Collection.</summary>
    public interface Collection
    {
    }
}

namespace SQLDMO
{
    /// <summary>Stand-in for SQLDMO._SQLServer.</summary>
    public interface _SQLServer
    {
    }
}
