/*
 * Holds the description of one column (name, ADO data type, defined size, numeric scale, position
 * and a first value) and derives a coarser EGW_FieldtypeNew category from the ADO type. The link
 * between the two type fields lives in the ADODataType setter: every assignment runs
 * TransformADOTypeToEnum and stores its result in EGWFieldType, so the category always follows the
 * ADO type. Both type setters are private, so only the five-argument constructor can set them.
 * Name, DefinedSize, NumericScale, Index and FirstValue stay freely writable afterwards.
 */
using NorlaRex.Utilities.InterfaceDef;

namespace NorlaRex.Utilities.Database
{
    using ADODB;
    /// <summary>
    /// 統一的欄位定義
    /// </summary>
    public class CommonFieldDef
    {
        #region Member

        /// <summary>
        /// Derived value: the ADODataType setter writes it, and nothing else in the class assigns
        /// it.
        /// </summary>
        private EGW_FieldtypeNew _EGWFieldType;
        private DataTypeEnum _ADODataType;
        private string _name;
        private int _definedSize;
        private byte _numericScale;
        private object _firstValue;
        private int _index;

        #endregion

        #region Constructor

        /// <summary>
        /// Leaves every field at its default. The ADODataType setter never runs here, so
        /// EGWFieldType is not computed from any ADO type.
        /// </summary>
        public CommonFieldDef()
        {
        }

        /// <summary>
        /// Assigns through the properties rather than the fields, so setting ADODataType also fills
        /// EGWFieldType. For example, passing adNumeric gives EGWFieldType egw_Double, and
        /// adUnsignedSmallInt gives egw_Long.
        /// </summary>
        public CommonFieldDef(string name, DataTypeEnum aDODataType, int definedSize, byte numericScale, int index)
        {
            Name = name;
            ADODataType = aDODataType;
            DefinedSize = definedSize;
            NumericScale = numericScale;
            Index = index;
        }

        #endregion

        #region Method

        /// <summary>
        /// Groups ADO types by size and kind. Single, double, decimal and numeric go to egw_Double,
        /// and currency to egw_Currency. Signed 16- and 8-bit integers go to egw_Integer, while
        /// signed 32-bit and all unsigned types up to 32 bits go to egw_Long. Both 64-bit types go
        /// to egw_BigInt. The explicitly listed types with no category give egw_Unknown, and any
        /// value not named in a case falls to default and gives egw_Other.
        /// </summary>
        private EGW_FieldtypeNew TransformADOTypeToEnum(DataTypeEnum aDOType)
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
                case DataTypeEnum.adCurrency:
                    eGWType = EGW_FieldtypeNew.egw_Currency;
                    break;
                case DataTypeEnum.adSingle:
                case DataTypeEnum.adDouble:
                case DataTypeEnum.adDecimal:
                case DataTypeEnum.adNumeric:
                    eGWType = EGW_FieldtypeNew.egw_Double;
                    break;
                case DataTypeEnum.adSmallInt:
                case DataTypeEnum.adTinyInt:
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

        #endregion

        #region IndexProperty

        public string Name
        {
            get
            {
                return _name;
            }
            set
            {
                _name = value;
            }
        }

        public EGW_FieldtypeNew EGWFieldType
        {
            get
            {
                return _EGWFieldType;
            }
            private set
            {
                _EGWFieldType = value;
            }
        }

        public DataTypeEnum ADODataType
        {
            get
            {
                return _ADODataType;
            }
            // Private, so callers outside the class cannot change the ADO type after construction
            // and leave EGWFieldType stale.
            private set
            {
                //連動設定,將自己轉成EGWType取得對映實際型別
                EGWFieldType = TransformADOTypeToEnum(value);
                _ADODataType = value;
            }
        }

        public int DefinedSize
        {
            get
            {
                return _definedSize;
            }
            set
            {
                _definedSize = value;
            }
        }

        public byte NumericScale
        {
            get
            {
                return _numericScale;
            }
            set
            {
                _numericScale = value;
            }
        }

        /// <summary>
        /// Accepts any object, including null. This class never reads or checks it.
        /// </summary>
        public object FirstValue
        {
            get
            {
                return _firstValue;
            }
            set
            {
                _firstValue = value;
            }
        }

        /// <summary>
        /// Stored exactly as given. Nothing here checks its range or whether another field already
        /// uses the same position.
        /// </summary>
        public int Index
        {
            get
            {
                return _index;
            }
            set
            {
                _index = value;
            }
        }

        #endregion
    }
}
