' Reads per-column values from a live logger DataRow whose data columns are named field1, field2
' and upward. The depth and depth-unit readers pass the column name and a constant key to
' GetHeaderInfo and return its result untouched. The numeric and qualifier readers split one cell
' into two outputs. The numeric reader parses the cell and records the outcome in the shared field
' lastDataRetrivalResult, and the qualifier reader uses that field to choose between the raw cell
' and DBNull, so for each column the numeric call must come first. The IsLiveField...Data checks
' decide whether a column holds data and whether its unit marks it as a remark rather than a
' number, and most numbered methods are wrappers that differ only in the column name they pass.
Imports System.Data
Imports system.Reflection
Imports System.Web

Imports SyreRa.EDP
Imports SyreRa.EDP.FORMS.Applications
Imports SyreRa.EDP.EDP_Handler
Imports SyreRa.EDGE.Extra

Partial Public Class EDGE_Handler
    Inherits SyreRa.EDP.EddCustomHandler

#Region "Comments tweaking"

    ''' <summary>
    ''' Shared lookup behind the numbered depth methods. It passes the constant COMMENT_DEPTH and
    ''' the caller's column name to GetHeaderInfo and returns the result as Object. Nothing here
    ''' checks the column name or converts a null result, so whatever GetHeaderInfo gives back
    ''' reaches the caller unchanged.
    ''' </summary>
    Public Function GetLiveSeriesDepth(ByVal eddRow As DataRow, column As String) As Object
        Return GetHeaderInfo(eddRow, COMMENT_DEPTH, column)
    End Function
    ''' <summary>
    ''' The numbered wrappers fix the column name inside the method, so callers choose a column by
    ''' choosing a method rather than passing a string. Here "field1" is passed. Adding a new column
    ''' means adding another wrapper in exactly this form, with the matching literal.
    ''' </summary>
    Public Function GetLiveField1Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field1")
    End Function

    Public Function GetLiveField2Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field2")
    End Function

    Public Function GetLiveField3Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field3")
    End Function

    Public Function GetLiveField4Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field4")
    End Function

    Public Function GetLiveField5Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field5")
    End Function

    Public Function GetLiveField6Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field6")
    End Function

    Public Function GetLiveField7Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field7")
    End Function

    Public Function GetLiveField8Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field8")
    End Function

    Public Function GetLiveField9Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field9")
    End Function

    ''' <summary>
    ''' The literal must match the number in the method name. A mismatch would silently return
    ''' another column's depth, because nothing checks the pairing.
    ''' </summary>
    Public Function GetLiveField10Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field10")
    End Function

    Public Function GetLiveField11Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field11")
    End Function

    Public Function GetLiveField12Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field12")
    End Function

    Public Function GetLiveField13Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field13")
    End Function

    Public Function GetLiveField14Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field14")
    End Function

    Public Function GetLiveField15Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field15")
    End Function

    Public Function GetLiveField16Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field16")
    End Function

    Public Function GetLiveField17Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field17")
    End Function

    Public Function GetLiveField18Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field18")
    End Function

    Public Function GetLiveField19Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field19")
    End Function

    Public Function GetLiveField20Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field20")
    End Function

    Public Function GetLiveField21Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field21")
    End Function

    Public Function GetLiveField22Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field22")
    End Function

    Public Function GetLiveField23Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field23")
    End Function

    Public Function GetLiveField24Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field24")
    End Function

    Public Function GetLiveField25Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field25")
    End Function

    Public Function GetLiveField26Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field26")
    End Function

    Public Function GetLiveField27Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field27")
    End Function

    Public Function GetLiveField28Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field28")
    End Function

    Public Function GetLiveField29Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field29")
    End Function

    ''' <summary>
    ''' Last of the depth wrappers. Column names run from field1 to field30 with no gap.
    ''' </summary>
    Public Function GetLiveField30Depth(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepth(eddRow, "field30")
    End Function

    ''' <summary>
    ''' Same shape as GetLiveSeriesDepth but keyed by COMMENT_DEPTH_UNIT. Depth and its unit are
    ''' separate lookups, so a caller that needs both makes two calls with the same column name.
    ''' </summary>
    Public Function GetLiveSeriesDepthUnit(ByVal eddRow As DataRow, column As String) As Object
        Return GetHeaderInfo(eddRow, COMMENT_DEPTH_UNIT, column)
    End Function
    ''' <summary>
    ''' Unit counterpart of GetLiveField1Depth. The two take the same column name, so a value and
    ''' its unit always refer to the same series.
    ''' </summary>
    Public Function GetLiveField1DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field1")
    End Function

    Public Function GetLiveField2DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field2")
    End Function

    Public Function GetLiveField3DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field3")
    End Function

    Public Function GetLiveField4DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field4")
    End Function

    Public Function GetLiveField5DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field5")
    End Function

    Public Function GetLiveField6DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field6")
    End Function

    Public Function GetLiveField7DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field7")
    End Function

    Public Function GetLiveField8DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field8")
    End Function

    Public Function GetLiveField9DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field9")
    End Function

    ''' <summary>
    ''' Like every unit wrapper, this only forwards the column name. Any change to how units are
    ''' found belongs in GetLiveSeriesDepthUnit or GetHeaderInfo, not here.
    ''' </summary>
    Public Function GetLiveField10DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field10")
    End Function

    Public Function GetLiveField11DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field11")
    End Function

    Public Function GetLiveField12DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field12")
    End Function

    Public Function GetLiveField13DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field13")
    End Function

    Public Function GetLiveField14DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field14")
    End Function

    Public Function GetLiveField15DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field15")
    End Function

    Public Function GetLiveField16DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field16")
    End Function

    Public Function GetLiveField17DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field17")
    End Function

    Public Function GetLiveField18DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field18")
    End Function

    Public Function GetLiveField19DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field19")
    End Function

    Public Function GetLiveField20DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field20")
    End Function

    Public Function GetLiveField21DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field21")
    End Function

    Public Function GetLiveField22DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field22")
    End Function

    Public Function GetLiveField23DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field23")
    End Function

    Public Function GetLiveField24DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field24")
    End Function

    Public Function GetLiveField25DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field25")
    End Function

    Public Function GetLiveField26DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field26")
    End Function

    Public Function GetLiveField27DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field27")
    End Function

    Public Function GetLiveField28DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field28")
    End Function

    Public Function GetLiveField29DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field29")
    End Function

    Public Function GetLiveField30DepthUnit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesDepthUnit(eddRow, "field30")
    End Function

    ''' <summary>
    ''' Returns the cell unchanged when it parses as a Double, otherwise DBNull. In both cases it
    ''' leaves the outcome in lastDataRetrivalResult for GetLiveFieldQualifier. Example: a cell
    ''' holding "12.5" parses, so the flag becomes True and "12.5" itself is returned. A cell
    ''' holding "n/a" fails, so the flag becomes False and DBNull is returned. The flag is a single
    ''' field on the handler, so each call overwrites the result of the previous one, whatever
    ''' column that was.
    ''' </summary>
    Public Function GetLiveFieldNumeric(ByVal eddRow As DataRow, columnName As String) As Object
        ' Passing Nothing as the out argument throws the parsed number away; only the success flag
        ' is used. The cell object is implicitly converted to String first. This overload of
        ' Double.TryParse uses the current culture, so under a culture with a comma decimal
        ' separator "12,5" parses as a number while under an invariant-style culture the same text
        ' may be read differently. An empty string never parses.
        If Double.TryParse(eddRow(columnName), Nothing) Then
            ' Set before returning, so the qualifier read that follows for this column sees a
            ' successful parse and blanks its own output.
            lastDataRetrivalResult = True
            ' The cell is indexed again rather than returning the parsed Double. The caller
            ' therefore gets the original object, in whatever type the DataTable stores it, with
            ' its original text.
            Return eddRow(columnName)
        Else
            ' False tells the following qualifier call that the cell is not numeric and should
            ' pass through on the qualifier side.
            lastDataRetrivalResult = False
            Return DBNull.Value
        End If
    End Function
    ''' <summary>
    ''' Complements GetLiveFieldNumeric: when called right after it for the same column, exactly one
    ''' of the pair returns the cell and the other returns DBNull. It does no parsing of its own and
    ''' relies on lastDataRetrivalResult, which holds the outcome of the most recent numeric call on
    ''' any column. Called first, or after a numeric call for a different column, it pairs with the
    ''' wrong result. Example: after the numeric call on "n/a" sets the flag False, this returns
    ''' "n/a".
    ''' </summary>
    Public Function GetLiveFieldQualifier(ByVal eddRow As DataRow, columnName As String) As Object
        ' A successful parse means the value already went out through the numeric path, so the
        ' qualifier side is blanked to avoid reporting it twice.
        If lastDataRetrivalResult Then
            Return DBNull.Value
        Else
            ' Returned as stored, with no trimming or conversion, so the qualifier carries the
            ' exact non-numeric text.
            Return eddRow(columnName)
        End If
    End Function


    ''' <summary>
    ''' Numeric and qualifier wrappers come in pairs per column. Within each pair the Numeric method
    ''' has to run before the Qualifier method on the same row, because the qualifier reads the flag
    ''' the numeric call just wrote.
    ''' </summary>
    Public Function GetLiveField1Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field1")
    End Function
    ''' <summary>
    ''' Returns field1 only when the preceding GetLiveField1Numeric call could not parse it, and
    ''' DBNull otherwise.
    ''' </summary>
    Public Function GetLiveField1Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field1")
    End Function

    Public Function GetLiveField2Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field2")
    End Function
    Public Function GetLiveField2Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field2")
    End Function

    Public Function GetLiveField3Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field3")
    End Function
    Public Function GetLiveField3Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field3")
    End Function

    Public Function GetLiveField4Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field4")
    End Function
    Public Function GetLiveField4Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field4")
    End Function

    Public Function GetLiveField5Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field5")
    End Function
    Public Function GetLiveField5Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field5")
    End Function

    Public Function GetLiveField6Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field6")
    End Function
    Public Function GetLiveField6Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field6")
    End Function

    Public Function GetLiveField7Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field7")
    End Function
    Public Function GetLiveField7Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field7")
    End Function

    Public Function GetLiveField8Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field8")
    End Function
    Public Function GetLiveField8Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field8")
    End Function

    Public Function GetLiveField9Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field9")
    End Function
    Public Function GetLiveField9Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field9")
    End Function

    ''' <summary>
    ''' Numeric half of the field10 pair. Its flag is what GetLiveField10Qualifier reads next, so no
    ''' other numeric call should come between them.
    ''' </summary>
    Public Function GetLiveField10Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field10")
    End Function
    Public Function GetLiveField10Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field10")
    End Function

    Public Function GetLiveField11Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field11")
    End Function
    Public Function GetLiveField11Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field11")
    End Function

    Public Function GetLiveField12Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field12")
    End Function
    Public Function GetLiveField12Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field12")
    End Function

    Public Function GetLiveField13Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field13")
    End Function
    Public Function GetLiveField13Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field13")
    End Function

    Public Function GetLiveField14Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field14")
    End Function
    Public Function GetLiveField14Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field14")
    End Function

    Public Function GetLiveField15Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field15")
    End Function
    Public Function GetLiveField15Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field15")
    End Function

    Public Function GetLiveField16Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field16")
    End Function
    Public Function GetLiveField16Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field16")
    End Function

    Public Function GetLiveField17Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field17")
    End Function
    Public Function GetLiveField17Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field17")
    End Function

    Public Function GetLiveField18Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field18")
    End Function
    Public Function GetLiveField18Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field18")
    End Function

    Public Function GetLiveField19Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field19")
    End Function
    Public Function GetLiveField19Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field19")
    End Function

    Public Function GetLiveField20Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field20")
    End Function
    Public Function GetLiveField20Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field20")
    End Function

    Public Function GetLiveField21Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field21")
    End Function
    Public Function GetLiveField21Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field21")
    End Function

    Public Function GetLiveField22Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field22")
    End Function
    ''' <summary>
    ''' Qualifier half of the field22 pair. Like the others it depends on the flag left by
    ''' GetLiveField22Numeric, so that call must come first.
    ''' </summary>
    Public Function GetLiveField22ualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field22")
    End Function

    Public Function GetLiveField23Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field23")
    End Function
    Public Function GetLiveField23Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field23")
    End Function

    Public Function GetLiveField24Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field24")
    End Function
    Public Function GetLiveField24Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field24")
    End Function

    Public Function GetLiveField25Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field25")
    End Function
    Public Function GetLiveField25Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field25")
    End Function

    Public Function GetLiveField26Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field26")
    End Function
    Public Function GetLiveField26Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field26")
    End Function

    Public Function GetLiveField27Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field27")
    End Function
    Public Function GetLiveField27Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field27")
    End Function

    Public Function GetLiveField28Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field28")
    End Function
    Public Function GetLiveField28Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field28")
    End Function

    Public Function GetLiveField29Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field29")
    End Function
    Public Function GetLiveField29Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field29")
    End Function

    Public Function GetLiveField30Numeric(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldNumeric(eddRow, "field30")
    End Function
    ''' <summary>
    ''' Last qualifier wrapper. The same ordering rule applies, against GetLiveField30Numeric.
    ''' </summary>
    Public Function GetLiveField30Qualifier(ByVal eddRow As DataRow) As Object
        Return GetLiveFieldQualifier(eddRow, "field30")
    End Function

    ''' <summary>
    ''' True when the field1 cell is not null and GetLiveSeriesName gives a non-empty name for that
    ''' column. AndAlso short-circuits, so the name lookup runs only for non-null cells. A non-null
    ''' cell whose series name is empty still counts as no data.
    ''' </summary>
    Public Function IsLiveField1Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field1")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field1")))
    End Function
    ''' <summary>
    ''' Numeric data is any present data whose series unit, as text, is not "remark". The comparison
    ''' ignores case, so "Remark" and "REMARK" also count as remark. Example: a unit of "m" makes
    ''' this True and IsLiveField1DataRemark False.
    ''' </summary>
    Public Function IsLiveField1DataNumeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField1Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field1").ToString(), "remark", True) <> 0)
    End Function
    ''' <summary>
    ''' Mirror of the numeric check, using = 0 instead of &lt;&gt; 0. For a row that passes
    ''' IsLiveField1Data, exactly one of the two returns True as long as the unit lookup gives the
    ''' same text both times. When IsLiveField1Data is False, both return False and the unit is
    ''' never read.
    ''' </summary>
    Public Function IsLiveField1DataRemark(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField1Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field1").ToString(), "remark", True) = 0)
    End Function
    ''' <summary>
    ''' The same presence test as field1, applied to field2. Each numbered trio repeats the pattern
    ''' with only the column name changed, so a change to the rule has to be made in every trio.
    ''' </summary>
    Public Function IsLiveField2Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field2")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field2")))
    End Function
    ''' <summary>
    ''' Calls IsLiveField2Data again instead of reusing an earlier answer. The null check and name
    ''' lookup are therefore evaluated anew for each of the three checks.
    ''' </summary>
    Public Function IsLiveField2DataNumeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField2Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field2").ToString(), "remark", True) <> 0)
    End Function
    Public Function IsLiveField2DataRemark(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField2Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field2").ToString(), "remark", True) = 0)
    End Function
    Public Function IsLiveField3Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field3")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field3")))
    End Function
    Public Function IsLiveField3DataNumeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField3Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field3").ToString(), "remark", True) <> 0)
    End Function
    Public Function IsLiveField3DataRemark(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField3Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field3").ToString(), "remark", True) = 0)
    End Function
    Public Function IsLiveField4Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field4")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field4")))
    End Function
    Public Function IsLiveField4DataNumeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField4Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field4").ToString(), "remark", True) <> 0)
    End Function
    Public Function IsLiveField4DataRemark(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField4Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field4").ToString(), "remark", True) = 0)
    End Function
    Public Function IsLiveField5Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field5")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field5")))
    End Function
    Public Function IsLiveField5DataNumeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField5Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field5").ToString(), "remark", True) <> 0)
    End Function
    Public Function IsLiveField5DataRemark(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField5Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field5").ToString(), "remark", True) = 0)
    End Function
    Public Function IsLiveField6Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field6")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field6")))
    End Function
    Public Function IsLiveField6DataNumeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField6Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field6").ToString(), "remark", True) <> 0)
    End Function
    Public Function IsLiveField6DataRemark(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField6Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field6").ToString(), "remark", True) = 0)
    End Function
    Public Function IsLiveField7Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field7")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field7")))
    End Function
    Public Function IsLiveField7DataNumeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField7Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field7").ToString(), "remark", True) <> 0)
    End Function
    Public Function IsLiveField7DataRemark(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField7Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field7").ToString(), "remark", True) = 0)
    End Function
    ''' <summary>
    ''' The null test uses the column name directly on the row, while the name and unit lookups go
    ''' through the shared helpers. Both must be given the same literal.
    ''' </summary>
    Public Function IsLiveField8Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field8")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field8")))
    End Function
    Public Function IsLiveField8DataNumeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField8Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field8").ToString(), "remark", True) <> 0)
    End Function
    Public Function IsLiveField8DataRemark(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField8Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field8").ToString(), "remark", True) = 0)
    End Function
    Public Function IsLiveField9Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field9")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field9")))
    End Function
    Public Function IsLiveField9DataNumeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField9Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field9").ToString(), "remark", True) <> 0)
    End Function
    Public Function IsLiveField9DataRemark(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField9Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field9").ToString(), "remark", True) = 0)
    End Function
    Public Function IsLiveField10Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field10")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field10")))
    End Function
    Public Function IsLiveField10DataNumeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField10Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field10").ToString(), "remark", True) <> 0)
    End Function
    Public Function IsLiveField10DataRemark(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField10Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field10").ToString(), "remark", True) = 0)
    End Function
    Public Function IsLiveField11Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field11")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field11")))
    End Function
    Public Function IsLiveField11DataNumeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField11Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field11").ToString(), "remark", True) <> 0)
    End Function
    Public Function IsLiveField11DataRemark(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField11Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field11").ToString(), "remark", True) = 0)
    End Function
    Public Function IsLiveField12Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field12")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field12")))
    End Function
    Public Function IsLiveField12DataNumeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField12Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field12").ToString(), "remark", True) <> 0)
    End Function
    Public Function IsLiveField12DataRemark(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField12Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field12").ToString(), "remark", True) = 0)
    End Function
    Public Function IsLiveField13Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field13")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field13")))
    End Function
    Public Function IsLiveField13DataNumeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField13Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field13").ToString(), "remark", True) <> 0)
    End Function
    Public Function IsLiveField13DataRemark(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField13Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field13").ToString(), "remark", True) = 0)
    End Function
    Public Function IsLiveField14Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field14")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field14")))
    End Function
    Public Function IsLiveField14DataNumeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField14Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field14").ToString(), "remark", True) <> 0)
    End Function
    Public Function IsLiveField14DataRemark(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField14Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field14").ToString(), "remark", True) = 0)
    End Function
    Public Function IsLiveField15Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field15")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field15")))
    End Function
    Public Function IsLiveField15DataNumeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField15Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field15").ToString(), "remark", True) <> 0)
    End Function
    Public Function IsLiveField15DataRemark(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return IsLiveField15Data(eddRow, targetRow) AndAlso (String.Compare(GetLiveSeriesUnit(eddRow, "field15").ToString(), "remark", True) = 0)
    End Function
    ''' <summary>
    ''' Presence check for field16, in the same form as the earlier ones: a non-null cell plus a
    ''' non-empty series name.
    ''' </summary>
    Public Function IsLiveField16Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (Not eddRow.IsNull("field16")) AndAlso (Not String.IsNullOrEmpty(GetLiveSeriesName(eddRow, "field16")))
    End Function
#End Region

End Class
