namespace NorlaRex.Utilities.InterfaceDef
{
    /// <summary>
    /// The suite's field categories that CommonFieldDef and CommonRecord map ADO types to.
    /// </summary>
    public enum EGW_FieldtypeNew
    {
        egw_BigInt,
        egw_String,
        egw_Boolean,
        egw_Currency,
        egw_Double,
        egw_Integer,
        egw_DateTime,
        egw_Long,
        egw_Image,
        egw_Memo,
        egw_Unknown,
        egw_Other
    }
}
