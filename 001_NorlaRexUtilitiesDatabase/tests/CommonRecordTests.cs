/*
 * Tests CommonRecord as a name-to-value store and as a mapper from ADO types to query categories.
 * Fields are enumerated in the order they were added, and ToString gives one line per field. A
 * repeated or null name throws without changing what is stored. The query mapping is checked both
 * on its own and with its ref outputs, the value delimiter and the key placeholder.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ADODB;
using NorlaRex.Utilities.InterfaceDef;
using Xunit;

namespace NorlaRex.Utilities.Database.Tests
{
    public class CommonRecordTests
    {
        [Fact]
        public void RecordKeepsItsFieldsAndListsThemOneALine()
        {
            var record = new CommonRecord();
            record.Add("Id", 7);
            record.Add("Name", "Ann");

            Assert.Equal(7, record.Fields["Id"]);
            Assert.Equal(new[] { "Id", "Name" }, record.Cast<KeyValuePair<string, object>>().Select(f => f.Key));
            // The text starts with a newline, and each line ends with one.
            Assert.Equal("\nField : " + "Id".PadRight(40) + "Value : 7\nField : " + "Name".PadRight(40) + "Value : Ann\n",
                record.ToString());
        }

        [Fact]
        public void RepeatedOrNullNameReachesTheCaller()
        {
            var record = new CommonRecord();
            record.Add("Id", 1);

            // After the duplicate throws, the check on Fields shows that the first value, 1, stays
            // in place.
            Assert.Throws<ArgumentException>(() => record.Add("Id", 2));
            Assert.Throws<ArgumentNullException>(() => record.Add(null, 3));
            Assert.Equal(1, record.Fields["Id"]);
        }

        /// <summary>
        /// Unlike CommonFieldDef, this mapping puts adCurrency and adDouble under egw_Integer and
        /// adInteger under egw_Long.
        /// </summary>
        [Theory]
        [InlineData(DataTypeEnum.adCurrency, EGW_FieldtypeNew.egw_Integer)]
        [InlineData(DataTypeEnum.adDouble, EGW_FieldtypeNew.egw_Integer)]
        [InlineData(DataTypeEnum.adInteger, EGW_FieldtypeNew.egw_Long)]
        [InlineData((DataTypeEnum)137, EGW_FieldtypeNew.egw_Other)]
        public void QueryMappingPutsMoneyAndFloatsUnderInteger(DataTypeEnum adoType, EGW_FieldtypeNew expected)
        {
            Assert.Equal(expected, new CommonRecord().TransformADOTypeToEnum(adoType));
        }

        [Theory]
        [InlineData(DataTypeEnum.adBigInt, EGW_FieldtypeNew.egw_BigInt, "", "-1")]
        [InlineData(DataTypeEnum.adChar, EGW_FieldtypeNew.egw_String, "'", "99999")]
        [InlineData(DataTypeEnum.adBoolean, EGW_FieldtypeNew.egw_Boolean, "", "-1")]
        [InlineData(DataTypeEnum.adDecimal, EGW_FieldtypeNew.egw_Integer, "", "-1")]
        [InlineData(DataTypeEnum.adDBDate, EGW_FieldtypeNew.egw_DateTime, "#", "1900/01/01")]
        [InlineData(DataTypeEnum.adUnsignedInt, EGW_FieldtypeNew.egw_Long, "", "-1")]
        [InlineData(DataTypeEnum.adLongVarBinary, EGW_FieldtypeNew.egw_Image, "", "1")]
        [InlineData(DataTypeEnum.adLongVarWChar, EGW_FieldtypeNew.egw_Memo, "'", "MEMO")]
        [InlineData(DataTypeEnum.adVariant, EGW_FieldtypeNew.egw_Unknown, "", "-1")]
        [InlineData((DataTypeEnum)137, EGW_FieldtypeNew.egw_Other, "", "-1")]
        public void QueryMappingGivesDelimiterAndKeyPlaceholder(DataTypeEnum adoType, EGW_FieldtypeNew expected,
            string delimiter, string placeholder)
        {
            // Seeding both with "x" makes the asserts prove that each output is written, including
            // the empty delimiter.
            string where = "x", insert = "x";

            Assert.Equal(expected, new CommonRecord().TransformADOTypeToEnum(adoType, ref where, ref insert));
            Assert.Equal(delimiter, where);
            Assert.Equal(placeholder, insert);
        }
    }
}
