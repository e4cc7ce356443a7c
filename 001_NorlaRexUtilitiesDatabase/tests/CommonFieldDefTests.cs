/*
 * Checks that a CommonFieldDef keeps the ADO type and first value it is given and derives its
 * field category from that ADO type. The theory takes one ADO type from each category group, down
 * to a value with no named enum member.
 */
using ADODB;
using NorlaRex.Utilities.InterfaceDef;
using Xunit;

namespace NorlaRex.Utilities.Database.Tests
{
    public class CommonFieldDefTests
    {
        [Fact]
        public void ColumnDefinitionKeepsItsMetadataAndGetsItsCategory()
        {
            // Price is adCurrency, so its category is expected to be egw_Currency; the record's
            // query mapping puts the same type under egw_Integer instead.
            var price = new CommonFieldDef("Price", DataTypeEnum.adCurrency, 8, 4, 2) { FirstValue = 12.5m };

            Assert.Equal(EGW_FieldtypeNew.egw_Currency, price.EGWFieldType);
            Assert.Equal(DataTypeEnum.adCurrency, price.ADODataType);
            Assert.Equal(12.5m, price.FirstValue);
        }

        /// <summary>
        /// A named type such as adGUID is expected to give egw_Unknown, while 137, which has no
        /// named DataTypeEnum member, gives egw_Other, so the two fallbacks stay apart.
        /// </summary>
        [Theory]
        [InlineData(DataTypeEnum.adUnsignedBigInt, EGW_FieldtypeNew.egw_BigInt)]
        [InlineData(DataTypeEnum.adVarWChar, EGW_FieldtypeNew.egw_String)]
        [InlineData(DataTypeEnum.adBoolean, EGW_FieldtypeNew.egw_Boolean)]
        [InlineData(DataTypeEnum.adNumeric, EGW_FieldtypeNew.egw_Double)]
        [InlineData(DataTypeEnum.adTinyInt, EGW_FieldtypeNew.egw_Integer)]
        [InlineData(DataTypeEnum.adDBTimeStamp, EGW_FieldtypeNew.egw_DateTime)]
        [InlineData(DataTypeEnum.adUnsignedTinyInt, EGW_FieldtypeNew.egw_Long)]
        [InlineData(DataTypeEnum.adLongVarBinary, EGW_FieldtypeNew.egw_Image)]
        [InlineData(DataTypeEnum.adLongVarChar, EGW_FieldtypeNew.egw_Memo)]
        [InlineData(DataTypeEnum.adGUID, EGW_FieldtypeNew.egw_Unknown)]
        [InlineData((DataTypeEnum)137, EGW_FieldtypeNew.egw_Other)]
        public void EachGroupOfAdoTypesGetsItsCategory(DataTypeEnum adoType, EGW_FieldtypeNew expected)
        {
            Assert.Equal(expected, new CommonFieldDef("c", adoType, 0, 0, 0).EGWFieldType);
        }
    }
}
