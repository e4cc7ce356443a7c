/*
 * Builds four column definitions, prints each with the category CommonFieldDef derives, copies
 * their first values into a CommonRecord and prints it, then prints what the record's query
 * mapping gives for each ADO type.
 */
using System;
using ADODB;
using NorlaRex.Utilities.Database;

// Reads a few columns as an ADO reader would describe them, fills a record and shows how each
// type maps for query building.
class Program
{
    static void Main()
    {
        var columns = new[]
        {
            new CommonFieldDef("Id", DataTypeEnum.adInteger, 4, 0, 0) { FirstValue = 1 },
            new CommonFieldDef("Name", DataTypeEnum.adVarWChar, 50, 0, 1) { FirstValue = "Widget" },
            new CommonFieldDef("Price", DataTypeEnum.adCurrency, 8, 4, 2) { FirstValue = 9.95m },
            new CommonFieldDef("Note", DataTypeEnum.adLongVarWChar, 1073741823, 0, 3) { FirstValue = "Fragile" },
        };

        var record = new CommonRecord();
        foreach (var column in columns)
        {
            Console.WriteLine("{0,-6} {1,-16} {2}", column.Name, column.ADODataType, column.EGWFieldType);
            record.Add(column.Name, column.FirstValue);
        }
        // The record's text form lists one field per line, as "Field : " with the name padded to
        // 40, then "Value : " and the value.
        Console.Write(record);

        foreach (var column in columns)
        {
            string where = null, insert = null;
            // Both outputs come back through the ref arguments, and the category can differ from
            // EGWFieldType: adCurrency gives egw_Integer here but egw_Currency from
            // CommonFieldDef.
            var type = record.TransformADOTypeToEnum(column.ADODataType, ref where, ref insert);
            Console.WriteLine("{0,-16} {1,-12} where {2}value{2}  key placeholder {3}",
                column.ADODataType, type, where, insert);
        }
    }
}
