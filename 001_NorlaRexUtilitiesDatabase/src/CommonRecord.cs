/*
 * Represents one record as a dictionary from field name to value, with helpers to add fields,
 * render them as text and enumerate them as key/value pairs. It also exposes two mappings from an
 * ADO DataTypeEnum to EGW_FieldtypeNew. The second mapping also returns, through ref strings, a
 * delimiter and a key value for each type category. Neither mapping reads the Fields dictionary,
 * so both give the same answer on any instance. Here currency, single, double, decimal and numeric
 * map to egw_Integer along with the small signed integers, which differs from the CommonFieldDef
 * mapping.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using ADODB;
using NorlaRex.Utilities.InterfaceDef;

namespace NorlaRex.Utilities.Database
{
    /// <summary>
    /// 統一的記錄物件
    /// </summary>
    public class CommonRecord : IEnumerable
    {
        #region Member

        /// <summary>
        /// 統一記錄型態中的欄位集合，以欄位名稱為Key Ex:Fields["Id"]->值
        /// </summary>
        public Dictionary<String, Object> Fields;

        #endregion

        #region Constructor

        public CommonRecord()
        {
            // Uses the default string comparer, which is ordinal and case-sensitive, so "Id" and
            // "ID" become two separate fields.
            Fields = new Dictionary<String, Object>();
        }

        #endregion

        #region Method

        /// <summary>
        /// Starts with a newline, then writes one line per field with the name left-aligned in 40
        /// columns. For example, key "Id" with value 5 gives "Field : Id" followed by 38 spaces and
        /// then "Value : 5". A null value prints as nothing after "Value : ". Lines follow the
        /// dictionary's enumeration order.
        /// </summary>
        public override string ToString()
        {
            string displayString = string.Format("\n");
            foreach (KeyValuePair<string, object> kvp in Fields)
            {
                displayString += string.Format("Field : {0,-40}Value : {1}\n", kvp.Key, kvp.Value);
            }
            return displayString;
        }

        /// <summary>
        /// Dictionary.Add throws ArgumentException for a name already present and
        /// ArgumentNullException for a null name. The catch rethrows these unchanged, so the record
        /// is never silently overwritten.
        /// </summary>
        public void Add(string fieldName, object fieldValue)
        {
            try
            {
                Fields.Add(fieldName, fieldValue);
            }
            catch (Exception)
            {
                throw;
            }
        }

        #region From IEnumerable

        /// <summary>
        /// Yields each entry as a boxed KeyValuePair&lt;string, object&gt;, so callers of the
        /// non-generic enumerator must cast. Adding to Fields while iterating makes the dictionary
        /// enumerator throw InvalidOperationException.
        /// </summary>
        public IEnumerator GetEnumerator()
        {
            foreach (KeyValuePair<string, object> field in Fields)
            {
                yield return field;
            }
        }

        #endregion

        #region From NorlaRex.Interface.Util

        /// <summary>
        /// Same case list as the overload below, minus the ref outputs. Floating, fixed-point and
        /// currency types land in egw_Integer here, and only the signed 32-bit and unsigned types
        /// up to 32 bits give egw_Long. Unlisted enum values fall to default and give egw_Other.
        /// </summary>
        public EGW_FieldtypeNew TransformADOTypeToEnum(ADODB.DataTypeEnum aDOType)
        {
            EGW_FieldtypeNew eGWType;

            switch (aDOType)
            {
                case DataTypeEnum.adBigInt:
                case DataTypeEnum.adUnsignedBigInt:
                    eGWType = EGW_FieldtypeNew.egw_BigInt;
                    break;
                case DataTypeEnum.adBSTR:
                case DataTypeEnum.adChar:
                case DataTypeEnum.adWChar:
                case DataTypeEnum.adVarChar:
                case DataTypeEnum.adVarWChar:
                    eGWType = EGW_FieldtypeNew.egw_String;
                    break;
                case DataTypeEnum.adBoolean:
                    eGWType = EGW_FieldtypeNew.egw_Boolean;
                    break;
                case DataTypeEnum.adSmallInt:
                case DataTypeEnum.adSingle:
                case DataTypeEnum.adDouble:
                case DataTypeEnum.adCurrency:
                case DataTypeEnum.adDecimal:
                case DataTypeEnum.adTinyInt:
                case DataTypeEnum.adNumeric:
                    eGWType = EGW_FieldtypeNew.egw_Integer;
                    break;
                case DataTypeEnum.adDate: //date yyyy/mm/dd
                case DataTypeEnum.adDBDate: //date yyyy/mm/dd
                case DataTypeEnum.adDBTime:
                case DataTypeEnum.adDBTimeStamp: //+date yyyy/mm/dd hh:mm:ss
                    eGWType = EGW_FieldtypeNew.egw_DateTime;
                    break;
                case DataTypeEnum.adInteger:
                case DataTypeEnum.adUnsignedTinyInt:
                case DataTypeEnum.adUnsignedSmallInt:
                case DataTypeEnum.adUnsignedInt:
                    eGWType = EGW_FieldtypeNew.egw_Long;
                    break;
                case DataTypeEnum.adLongVarBinary:
                    eGWType = EGW_FieldtypeNew.egw_Image;
                    break;
                case DataTypeEnum.adLongVarChar:
                case DataTypeEnum.adLongVarWChar:
                    eGWType = EGW_FieldtypeNew.egw_Memo;
                    break;
                case DataTypeEnum.adEmpty:
                case DataTypeEnum.adIDispatch:
                case DataTypeEnum.adError:
                case DataTypeEnum.adVariant:
                case DataTypeEnum.adIUnknown:
                case DataTypeEnum.adFileTime:
                case DataTypeEnum.adGUID:
                case DataTypeEnum.adBinary:
                case DataTypeEnum.adUserDefined:
                case DataTypeEnum.adChapter:
                case DataTypeEnum.adPropVariant:
                case DataTypeEnum.adVarNumeric:
                case DataTypeEnum.adVarBinary:
                case DataTypeEnum.adArray:
                    eGWType = EGW_FieldtypeNew.egw_Unknown;
                    break;
                default:
                    eGWType = EGW_FieldtypeNew.egw_Other;
                    break;
            }
            return eGWType;
        }

        /// <summary>
        /// Every branch assigns both ref strings, so the caller's earlier values are always
        /// overwritten and the caller must pass initialized variables, as ref requires. Example:
        /// adVarWChar returns egw_String with whereDelimitor "'" and insertKeyValue "99999", while
        /// adDBTimeStamp returns egw_DateTime with "#" and "1900/01/01".
        /// </summary>
        public EGW_FieldtypeNew TransformADOTypeToEnum(ADODB.DataTypeEnum aDOType, ref string whereDelimitor,
            ref string insertKeyValue)
        {
            EGW_FieldtypeNew eGWType;

            switch (aDOType)
            {
                case DataTypeEnum.adBigInt:
                case DataTypeEnum.adUnsignedBigInt:
                    eGWType = EGW_FieldtypeNew.egw_BigInt;
                    // Numeric-like and boolean categories get no delimiter and "-1"; only string,
                    // memo and date categories get a delimiter.
                    whereDelimitor = "";
                    insertKeyValue = "-1";
                    break;
                case DataTypeEnum.adBSTR:
                case DataTypeEnum.adChar:
                case DataTypeEnum.adWChar:
                case DataTypeEnum.adVarChar:
                case DataTypeEnum.adVarWChar:
                    eGWType = EGW_FieldtypeNew.egw_String;
                    whereDelimitor = "'";
                    insertKeyValue = "99999";
                    break;
                case DataTypeEnum.adBoolean:
                    eGWType = EGW_FieldtypeNew.egw_Boolean;
                    whereDelimitor = "";
                    insertKeyValue = "-1";
                    break;
                case DataTypeEnum.adSmallInt:
                case DataTypeEnum.adSingle:
                case DataTypeEnum.adDouble:
                case DataTypeEnum.adCurrency:
                case DataTypeEnum.adDecimal:
                case DataTypeEnum.adTinyInt:
                case DataTypeEnum.adNumeric:
                    eGWType = EGW_FieldtypeNew.egw_Integer;
                    whereDelimitor = "";
                    insertKeyValue = "-1";
                    break;
                case DataTypeEnum.adDate: //date yyyy/mm/dd
                case DataTypeEnum.adDBDate: //date yyyy/mm/dd
                case DataTypeEnum.adDBTime:
                case DataTypeEnum.adDBTimeStamp: //+date yyyy/mm/dd hh:mm:ss
                    eGWType = EGW_FieldtypeNew.egw_DateTime;
                    // Dates use "#" rather than a quote, and their key value is the date text
                    // "1900/01/01".
                    whereDelimitor = "#";
                    insertKeyValue = "1900/01/01";
                    break;
                case DataTypeEnum.adInteger:
                case DataTypeEnum.adUnsignedTinyInt:
                case DataTypeEnum.adUnsignedSmallInt:
                case DataTypeEnum.adUnsignedInt:
                    eGWType = EGW_FieldtypeNew.egw_Long;
                    whereDelimitor = "";
                    insertKeyValue = "-1";
                    break;
                case DataTypeEnum.adLongVarBinary:
                    eGWType = EGW_FieldtypeNew.egw_Image;
                    whereDelimitor = "";
                    // Image is the only category whose key value is "1".
                    insertKeyValue = "1";
                    break;
                case DataTypeEnum.adLongVarChar:
                case DataTypeEnum.adLongVarWChar:
                    eGWType = EGW_FieldtypeNew.egw_Memo;
                    whereDelimitor = "'";
                    // Memo shares the single-quote delimiter with strings but uses "MEMO" as its
                    // key value.
                    insertKeyValue = "MEMO";
                    break;
                case DataTypeEnum.adEmpty:
                case DataTypeEnum.adIDispatch:
                case DataTypeEnum.adError:
                case DataTypeEnum.adVariant:
                case DataTypeEnum.adIUnknown:
                case DataTypeEnum.adFileTime:
                case DataTypeEnum.adGUID:
                case DataTypeEnum.adBinary:
                case DataTypeEnum.adUserDefined:
                case DataTypeEnum.adChapter:
                case DataTypeEnum.adPropVariant:
                case DataTypeEnum.adVarNumeric:
                case DataTypeEnum.adVarBinary:
                case DataTypeEnum.adArray:
                    eGWType = EGW_FieldtypeNew.egw_Unknown;
                    whereDelimitor = "";
                    insertKeyValue = "-1";
                    break;
                default:
                    // Any enum value not listed above lands here with no delimiter and "-1", the
                    // same outputs as the egw_Unknown group.
                    eGWType = EGW_FieldtypeNew.egw_Other;
                    whereDelimitor = "";
                    insertKeyValue = "-1";
                    break;
            }
            return eGWType;
        }

        #endregion

        #endregion
    }
}
