' Decides, column by column, whether a source data row carries a usable reading, and supplies the
' parameter code and unit for that reading. Each reading column has a trio of methods with the
' same (eddRow, targetRow) signature: a HasXReading predicate, a GetXParamCode getter and a
' GetXUnit getter; ADJ-SP has only the unit getter. Each predicate first calls StoreUnit with the
' current row whenever the shared units collection has no key for its column. It then requires a
' non-empty cell and a non-empty parameter code. A non-null "CHOSEN 1" cell makes the row report
' the CHOSEN 1 reading alone, except for SITECHOSEN 6, which is gated on sys_loc_code instead.
Imports SyreRa.EDP
Imports SyreRa.Common
Imports SyreRa.EDGE
Imports SyreRa.EDGE.Extra
Imports SyreRa.EDGE.BaseForms
Imports SyreRa.EDGE.GenericForms
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors

Partial Public Class EDGE_Handler
    Inherits SyreRa.EDP.EddCustomHandler

#Region "Units Customizations"
    'Units Customizations

#Region "ADJ_SP"
    ''' <summary>
    ''' Unlike the other columns, ADJ-SP has no predicate or parameter-code getter here, and this
    ''' method does not go through StoreUnit. Nothing in this method records an ADJ-SP entry in
    ''' units before GetUnit is asked for it. Both row arguments are accepted for the common
    ''' signature but are not read.
    ''' </summary>
    Public Function GetADJSPUnit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        ' The key is the column name with its hyphen; the underscore form in the region label is
        ' not used as a key anywhere.
        Return GetUnit("ADJ-SP")
    End Function
#End Region

#Region "ADJ_DP"
    ''' <summary>
    ''' This is the pattern most predicates below follow. The result is True only when four tests
    ''' pass in order: "CHOSEN 1" is null, "ADJ-DP" is not null, its text is non-empty, and
    ''' GetParamCode for ADJ-DP is non-empty. For example, CHOSEN 1 = DBNull, ADJ-DP = 3.2 and a
    ''' non-empty parameter code give True; the same row with CHOSEN 1 = "A" gives False.
    ''' </summary>
    Public Function HasADJDPReading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        ' StoreUnit runs before the availability tests, so it receives the row even when that row
        ' later turns out to have no ADJ-DP reading. Once units contains "ADJ-DP", later calls
        ' skip StoreUnit.
        If Not units.ContainsKey("ADJ-DP") Then StoreUnit(eddRow, "ADJ-DP")
        ' AndAlso evaluates left to right and stops at the first False. A row with a CHOSEN 1
        ' value therefore returns without reading ADJ-DP or calling GetParamCode. DataRow.IsNull
        ' by name throws ArgumentException if the table has no "CHOSEN 1" or "ADJ-DP" column.
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("ADJ-DP") AndAlso eddRow.Item("ADJ-DP").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "ADJ-DP").Length > 0
    End Function

    ''' <summary>
    ''' Returns the same call that HasADJDPReading tests last, so the predicate is True only for
    ''' rows where this value had a length above zero.
    ''' </summary>
    Public Function GetADJDPParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "ADJ-DP")
    End Function

    ''' <summary>
    ''' The unit is looked up by column key alone, and both rows are ignored. Any row-specific unit
    ''' information can therefore reach it only through the StoreUnit call made in HasADJDPReading.
    ''' </summary>
    Public Function GetADJDPUnit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("ADJ-DP")
    End Function
#End Region

#Region "ADJ_TEMP"
    ''' <summary>
    ''' ADJ-TEMP follows the ADJ-DP pattern. Trace: CHOSEN 1 = DBNull and ADJ-TEMP = 21.4 give
    ''' ToString "21.4", length 4, so the outcome rests on GetParamCode. If GetParamCode returns "",
    ''' the result is False even though the cell holds a value.
    ''' </summary>
    Public Function HasADJTEMPReading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("ADJ-TEMP") Then StoreUnit(eddRow, "ADJ-TEMP")
        ' The length test is on the text form, not the number. A reading of 0 becomes "0" with
        ' length 1 and counts as present; a cell holding "" is rejected; a cell holding only
        ' spaces passes.
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("ADJ-TEMP") AndAlso eddRow.Item("ADJ-TEMP").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "ADJ-TEMP").Length > 0
    End Function

    Public Function GetADJTEMPParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        ' Passes targetRow through unchanged. This getter neither checks the row nor calls
        ' StoreUnit, so it returns whatever GetParamCode gives, even for a row the predicate would
        ' reject.
        Return GetParamCode(eddRow, targetRow, "ADJ-TEMP")
    End Function

    Public Function GetADJTEMPUnit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("ADJ-TEMP")
    End Function
#End Region

#Region "ADJ_FLOW"
    ''' <summary>
    ''' ADJ-FLOW uses the same four-step test. Nothing links the ADJ and INI readings of the same
    ''' quantity, so HasADJFLOWReading and HasINIFLOWReading can both be True for one row.
    ''' </summary>
    Public Function HasADJFLOWReading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("ADJ-FLOW") Then StoreUnit(eddRow, "ADJ-FLOW")
        ' The "ADJ-FLOW" string here must match the key used in the StoreUnit guard above and in
        ' GetADJFLOWUnit. If only one of them is renamed, the unit would be stored and read under
        ' different keys.
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("ADJ-FLOW") AndAlso eddRow.Item("ADJ-FLOW").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "ADJ-FLOW").Length > 0
    End Function

    Public Function GetADJFLOWParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "ADJ-FLOW")
    End Function

    Public Function GetADJFLOWUnit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("ADJ-FLOW")
    End Function
#End Region

#Region "ADJ_POWER"
    ''' <summary>
    ''' ADJ-POWER is gated by CHOSEN 1 like the other ADJ columns. A row with CHOSEN 1 = "X" and
    ''' ADJ-POWER = 5 reports no ADJ-POWER reading.
    ''' </summary>
    Public Function HasADJPOWERReading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("ADJ-POWER") Then StoreUnit(eddRow, "ADJ-POWER")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("ADJ-POWER") AndAlso eddRow.Item("ADJ-POWER").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "ADJ-POWER").Length > 0
    End Function

    Public Function GetADJPOWERParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "ADJ-POWER")
    End Function

    Public Function GetADJPOWERUnit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        ' Like the other unit getters, the result does not depend on which row is passed, so every
        ' row reported for ADJ-POWER gets the same unit within one handler instance.
        Return GetUnit("ADJ-POWER")
    End Function
#End Region

#Region "INI_SP"
    ''' <summary>
    ''' INI-SP has a full trio, while its ADJ counterpart above has only a unit getter. The test
    ''' itself is the standard one: CHOSEN 1 null, INI-SP present and non-empty, parameter code
    ''' non-empty.
    ''' </summary>
    Public Function HasINISPReading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        ' Because of the ContainsKey guard, the StoreUnit call for INI-SP is made with the row
        ' that reaches this line while units has no INI-SP key.
        If Not units.ContainsKey("INI-SP") Then StoreUnit(eddRow, "INI-SP")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("INI-SP") AndAlso eddRow.Item("INI-SP").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "INI-SP").Length > 0
    End Function

    Public Function GetINISPParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "INI-SP")
    End Function

    Public Function GetINISPUnit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("INI-SP")
    End Function
#End Region

#Region "INI_DP"
    ''' <summary>
    ''' INI-DP uses the same gating. Example: CHOSEN 1 = DBNull and INI-DP = DBNull give False at
    ''' the second test, without converting INI-DP to text or calling GetParamCode.
    ''' </summary>
    Public Function HasINIDPReading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("INI-DP") Then StoreUnit(eddRow, "INI-DP")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("INI-DP") AndAlso eddRow.Item("INI-DP").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "INI-DP").Length > 0
    End Function

    Public Function GetINIDPParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "INI-DP")
    End Function

    Public Function GetINIDPUnit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("INI-DP")
    End Function
#End Region

#Region "INI_TEMP"
    ''' <summary>
    ''' INI-TEMP predicate. A row whose INI-TEMP cell holds an empty string (not DBNull) passes the
    ''' null test but fails the length test, so it is rejected the same way as a missing value.
    ''' </summary>
    Public Function HasINITEMPReading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("INI-TEMP") Then StoreUnit(eddRow, "INI-TEMP")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("INI-TEMP") AndAlso eddRow.Item("INI-TEMP").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "INI-TEMP").Length > 0
    End Function

    Public Function GetINITEMPParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "INI-TEMP")
    End Function

    Public Function GetINITEMPUnit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("INI-TEMP")
    End Function
#End Region

#Region "INI_FLOW"
    ''' <summary>
    ''' INI-FLOW predicate. Like the other INI predicates, it does not consult the matching ADJ
    ''' column.
    ''' </summary>
    Public Function HasINIFLOWReading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("INI-FLOW") Then StoreUnit(eddRow, "INI-FLOW")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("INI-FLOW") AndAlso eddRow.Item("INI-FLOW").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "INI-FLOW").Length > 0
    End Function

    Public Function GetINIFLOWParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "INI-FLOW")
    End Function

    Public Function GetINIFLOWUnit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("INI-FLOW")
    End Function
#End Region

#Region "INI_POWER"
    ''' <summary>
    ''' INI-POWER predicate, same four tests. Note that StoreUnit may still be reached for a row
    ''' whose CHOSEN 1 is filled, since it runs before the gate.
    ''' </summary>
    Public Function HasINIPOWERReading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("INI-POWER") Then StoreUnit(eddRow, "INI-POWER")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("INI-POWER") AndAlso eddRow.Item("INI-POWER").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "INI-POWER").Length > 0
    End Function

    Public Function GetINIPOWERParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "INI-POWER")
    End Function

    Public Function GetINIPOWERUnit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("INI-POWER")
    End Function
#End Region

#Region "CHOSEN_1"
    ''' <summary>
    ''' This predicate is the inverse gate of the others: it needs "CHOSEN 1" to be non-null and
    ''' non-empty, plus a non-empty parameter code for it. Every other predicate here except
    ''' HasSITECHOSEN6Reading needs CHOSEN 1 to be null. With CHOSEN 1 = "B", only this predicate
    ''' (and possibly SITECHOSEN 6) can be True for the row.
    ''' </summary>
    Public Function HasCHOSEN1Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("CHOSEN 1") Then StoreUnit(eddRow, "CHOSEN 1")
        ' Edge case: if CHOSEN 1 holds an empty string rather than DBNull, this returns False on
        ' length. The other predicates also return False, because IsNull is False for "". Such a
        ' row reports nothing, except possibly SITECHOSEN 6.
        Return Not eddRow.IsNull("CHOSEN 1") AndAlso eddRow.Item("CHOSEN 1").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "CHOSEN 1").Length > 0
    End Function

    Public Function GetCHOSEN1ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        ' Same GetParamCode route as the other columns, keyed by "CHOSEN 1" with its space.
        Return GetParamCode(eddRow, targetRow, "CHOSEN 1")
    End Function

    Public Function GetCHOSEN1Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("CHOSEN 1")
    End Function
#End Region

#Region "CHOSEN_2"
    ''' <summary>
    ''' CHOSEN 2 is treated as an ordinary reading that gives way to CHOSEN 1. CHOSEN 1 = DBNull and
    ''' CHOSEN 2 = "Y" with a parameter code give True, while CHOSEN 1 = "Z" gives False whatever
    ''' CHOSEN 2 holds.
    ''' </summary>
    Public Function HasCHOSEN2Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("CHOSEN 2") Then StoreUnit(eddRow, "CHOSEN 2")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("CHOSEN 2") AndAlso eddRow.Item("CHOSEN 2").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "CHOSEN 2").Length > 0
    End Function

    Public Function GetCHOSEN2ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "CHOSEN 2")
    End Function

    Public Function GetCHOSEN2Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("CHOSEN 2")
    End Function
#End Region

#Region "CHOSEN_3"
    ''' <summary>
    ''' CHOSEN 3 follows the CHOSEN 2 rule: it is counted only when CHOSEN 1 is null.
    ''' </summary>
    Public Function HasCHOSEN3Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("CHOSEN 3") Then StoreUnit(eddRow, "CHOSEN 3")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("CHOSEN 3") AndAlso eddRow.Item("CHOSEN 3").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "CHOSEN 3").Length > 0
    End Function

    Public Function GetCHOSEN3ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "CHOSEN 3")
    End Function

    Public Function GetCHOSEN3Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("CHOSEN 3")
    End Function
#End Region

#Region "CHOSEN_4"
    ''' <summary>
    ''' CHOSEN 4 predicate. Like CHOSEN 2 to 8, it does not depend on lower-numbered CHOSEN columns
    ''' other than 1, so a row may report CHOSEN 4 with CHOSEN 2 and 3 empty.
    ''' </summary>
    Public Function HasCHOSEN4Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("CHOSEN 4") Then StoreUnit(eddRow, "CHOSEN 4")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("CHOSEN 4") AndAlso eddRow.Item("CHOSEN 4").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "CHOSEN 4").Length > 0
    End Function

    Public Function GetCHOSEN4ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "CHOSEN 4")
    End Function

    Public Function GetCHOSEN4Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("CHOSEN 4")
    End Function
#End Region

#Region "CHOSEN_5"
    ''' <summary>
    ''' CHOSEN 5 predicate, gated by CHOSEN 1 being null.
    ''' </summary>
    Public Function HasCHOSEN5Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("CHOSEN 5") Then StoreUnit(eddRow, "CHOSEN 5")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("CHOSEN 5") AndAlso eddRow.Item("CHOSEN 5").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "CHOSEN 5").Length > 0
    End Function

    Public Function GetCHOSEN5ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "CHOSEN 5")
    End Function

    Public Function GetCHOSEN5Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("CHOSEN 5")
    End Function
#End Region

#Region "CHOSEN_6"
    ''' <summary>
    ''' CHOSEN 6 predicate. Its gate is CHOSEN 1, unlike SITECHOSEN 6 further down, which uses
    ''' sys_loc_code.
    ''' </summary>
    Public Function HasCHOSEN6Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("CHOSEN 6") Then StoreUnit(eddRow, "CHOSEN 6")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("CHOSEN 6") AndAlso eddRow.Item("CHOSEN 6").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "CHOSEN 6").Length > 0
    End Function

    Public Function GetCHOSEN6ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "CHOSEN 6")
    End Function

    Public Function GetCHOSEN6Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("CHOSEN 6")
    End Function
#End Region

#Region "CHOSEN_7"
    ''' <summary>
    ''' CHOSEN 7 predicate with the standard four tests.
    ''' </summary>
    Public Function HasCHOSEN7Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("CHOSEN 7") Then StoreUnit(eddRow, "CHOSEN 7")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("CHOSEN 7") AndAlso eddRow.Item("CHOSEN 7").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "CHOSEN 7").Length > 0
    End Function

    Public Function GetCHOSEN7ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "CHOSEN 7")
    End Function

    Public Function GetCHOSEN7Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("CHOSEN 7")
    End Function
#End Region

#Region "CHOSEN_8"
    ''' <summary>
    ''' CHOSEN 8 predicate. It is the last of the CHOSEN series, and the same CHOSEN 1 gate applies.
    ''' </summary>
    Public Function HasCHOSEN8Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("CHOSEN 8") Then StoreUnit(eddRow, "CHOSEN 8")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("CHOSEN 8") AndAlso eddRow.Item("CHOSEN 8").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "CHOSEN 8").Length > 0
    End Function

    Public Function GetCHOSEN8ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "CHOSEN 8")
    End Function

    Public Function GetCHOSEN8Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("CHOSEN 8")
    End Function
#End Region

#Region "ANSWER_1"
    ''' <summary>
    ''' ANSWER 1 is gated by CHOSEN 1 like the CHOSEN 2 to 8 columns. Free text is accepted as long
    ''' as its ToString length is above zero.
    ''' </summary>
    Public Function HasANSWER1Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("ANSWER 1") Then StoreUnit(eddRow, "ANSWER 1")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("ANSWER 1") AndAlso eddRow.Item("ANSWER 1").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "ANSWER 1").Length > 0
    End Function

    Public Function GetANSWER1ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "ANSWER 1")
    End Function

    Public Function GetANSWER1Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("ANSWER 1")
    End Function
#End Region

#Region "ANSWER_2"
    ''' <summary>
    ''' ANSWER 2 predicate. A row whose CHOSEN 1 is set never reports ANSWER 2, however it is
    ''' filled.
    ''' </summary>
    Public Function HasANSWER2Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("ANSWER 2") Then StoreUnit(eddRow, "ANSWER 2")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("ANSWER 2") AndAlso eddRow.Item("ANSWER 2").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "ANSWER 2").Length > 0
    End Function

    Public Function GetANSWER2ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "ANSWER 2")
    End Function

    Public Function GetANSWER2Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("ANSWER 2")
    End Function
#End Region

#Region "ANSWER_3"
    ''' <summary>
    ''' ANSWER 3 predicate, same rule. The column key contains a space and must match the column
    ''' name in eddRow's table.
    ''' </summary>
    Public Function HasANSWER3Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("ANSWER 3") Then StoreUnit(eddRow, "ANSWER 3")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("ANSWER 3") AndAlso eddRow.Item("ANSWER 3").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "ANSWER 3").Length > 0
    End Function

    Public Function GetANSWER3ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "ANSWER 3")
    End Function

    Public Function GetANSWER3Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("ANSWER 3")
    End Function
#End Region

#Region "SITECHOSEN_1"
    ''' <summary>
    ''' SITECHOSEN 1 uses the CHOSEN 1 gate, not sys_loc_code. Among the SITECHOSEN columns, only
    ''' number 6 differs.
    ''' </summary>
    Public Function HasSITECHOSEN1Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("SITECHOSEN 1") Then StoreUnit(eddRow, "SITECHOSEN 1")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("SITECHOSEN 1") AndAlso eddRow.Item("SITECHOSEN 1").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "SITECHOSEN 1").Length > 0
    End Function

    Public Function GetSITECHOSEN1ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "SITECHOSEN 1")
    End Function

    Public Function GetSITECHOSEN1Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("SITECHOSEN 1")
    End Function
#End Region

#Region "SITECHOSEN_2"
    ''' <summary>
    ''' SITECHOSEN 2 predicate with the standard four tests.
    ''' </summary>
    Public Function HasSITECHOSEN2Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("SITECHOSEN 2") Then StoreUnit(eddRow, "SITECHOSEN 2")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("SITECHOSEN 2") AndAlso eddRow.Item("SITECHOSEN 2").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "SITECHOSEN 2").Length > 0
    End Function

    Public Function GetSITECHOSEN2ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "SITECHOSEN 2")
    End Function

    Public Function GetSITECHOSEN2Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("SITECHOSEN 2")
    End Function
#End Region

#Region "SITECHOSEN_3"
    ''' <summary>
    ''' SITECHOSEN 3 predicate, gated by CHOSEN 1.
    ''' </summary>
    Public Function HasSITECHOSEN3Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("SITECHOSEN 3") Then StoreUnit(eddRow, "SITECHOSEN 3")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("SITECHOSEN 3") AndAlso eddRow.Item("SITECHOSEN 3").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "SITECHOSEN 3").Length > 0
    End Function

    Public Function GetSITECHOSEN3ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "SITECHOSEN 3")
    End Function

    Public Function GetSITECHOSEN3Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("SITECHOSEN 3")
    End Function
#End Region

#Region "SITECHOSEN_4"
    ''' <summary>
    ''' SITECHOSEN 4 predicate, gated by CHOSEN 1.
    ''' </summary>
    Public Function HasSITECHOSEN4Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("SITECHOSEN 4") Then StoreUnit(eddRow, "SITECHOSEN 4")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("SITECHOSEN 4") AndAlso eddRow.Item("SITECHOSEN 4").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "SITECHOSEN 4").Length > 0
    End Function

    Public Function GetSITECHOSEN4ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "SITECHOSEN 4")
    End Function

    Public Function GetSITECHOSEN4Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("SITECHOSEN 4")
    End Function
#End Region

#Region "SITECHOSEN_5"
    ''' <summary>
    ''' SITECHOSEN 5 predicate, gated by CHOSEN 1.
    ''' </summary>
    Public Function HasSITECHOSEN5Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("SITECHOSEN 5") Then StoreUnit(eddRow, "SITECHOSEN 5")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("SITECHOSEN 5") AndAlso eddRow.Item("SITECHOSEN 5").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "SITECHOSEN 5").Length > 0
    End Function

    Public Function GetSITECHOSEN5ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "SITECHOSEN 5")
    End Function

    Public Function GetSITECHOSEN5Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("SITECHOSEN 5")
    End Function
#End Region

#Region "SITECHOSEN_6"
    ''' <summary>
    ''' The one predicate not gated by CHOSEN 1. It rejects rows whose sys_loc_code text starts with
    ''' "Unit_Row", so it can be True on the same row as HasCHOSEN1Reading. Example: sys_loc_code
    ''' "Unit_Row3" gives False; "Well-01" with a non-empty SITECHOSEN 6 and parameter code gives
    ''' True.
    ''' </summary>
    Public Function HasSITECHOSEN6Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("SITECHOSEN 6") Then StoreUnit(eddRow, "SITECHOSEN 6")
        ' StartsWith here is case-sensitive, so "unit_row3" is not excluded. A DBNull sys_loc_code
        ' turns into "" through ToString and is not excluded either. Reading Item("sys_loc_code")
        ' throws ArgumentException if the table lacks that column.
        Return Not eddRow.Item("sys_loc_code").ToString.StartsWith("Unit_Row") AndAlso Not eddRow.IsNull("SITECHOSEN 6") AndAlso eddRow.Item("SITECHOSEN 6").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "SITECHOSEN 6").Length > 0
    End Function

    Public Function GetSITECHOSEN6ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "SITECHOSEN 6")
    End Function

    Public Function GetSITECHOSEN6Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("SITECHOSEN 6")
    End Function
#End Region

#Region "SITECHOSEN_7"
    ''' <summary>
    ''' SITECHOSEN 7 returns to the CHOSEN 1 gate, unlike SITECHOSEN 6 just above.
    ''' </summary>
    Public Function HasSITECHOSEN7Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("SITECHOSEN 7") Then StoreUnit(eddRow, "SITECHOSEN 7")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("SITECHOSEN 7") AndAlso eddRow.Item("SITECHOSEN 7").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "SITECHOSEN 7").Length > 0
    End Function

    Public Function GetSITECHOSEN7ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "SITECHOSEN 7")
    End Function

    Public Function GetSITECHOSEN7Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("SITECHOSEN 7")
    End Function
#End Region

#Region "SITECHOSEN_8"
    ''' <summary>
    ''' SITECHOSEN 8 predicate, gated by CHOSEN 1.
    ''' </summary>
    Public Function HasSITECHOSEN8Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("SITECHOSEN 8") Then StoreUnit(eddRow, "SITECHOSEN 8")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("SITECHOSEN 8") AndAlso eddRow.Item("SITECHOSEN 8").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "SITECHOSEN 8").Length > 0
    End Function

    Public Function GetSITECHOSEN8ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "SITECHOSEN 8")
    End Function

    Public Function GetSITECHOSEN8Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("SITECHOSEN 8")
    End Function
#End Region

#Region "SITEANSWER_1"
    ''' <summary>
    ''' SITEANSWER 1 predicate. It checks its own cell and CHOSEN 1 only, not any SITECHOSEN column.
    ''' </summary>
    Public Function HasSITEANSWER1Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("SITEANSWER 1") Then StoreUnit(eddRow, "SITEANSWER 1")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("SITEANSWER 1") AndAlso eddRow.Item("SITEANSWER 1").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "SITEANSWER 1").Length > 0
    End Function

    Public Function GetSITEANSWER1ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "SITEANSWER 1")
    End Function

    Public Function GetSITEANSWER1Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("SITEANSWER 1")
    End Function
#End Region

#Region "SITEANSWER_2"
    ''' <summary>
    ''' SITEANSWER 2 predicate with the standard four tests.
    ''' </summary>
    Public Function HasSITEANSWER2Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("SITEANSWER 2") Then StoreUnit(eddRow, "SITEANSWER 2")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("SITEANSWER 2") AndAlso eddRow.Item("SITEANSWER 2").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "SITEANSWER 2").Length > 0
    End Function

    Public Function GetSITEANSWER2ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "SITEANSWER 2")
    End Function

    Public Function GetSITEANSWER2Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("SITEANSWER 2")
    End Function
#End Region

#Region "SITEANSWER_3"
    ''' <summary>
    ''' SITEANSWER 3 predicate, gated by CHOSEN 1.
    ''' </summary>
    Public Function HasSITEANSWER3Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("SITEANSWER 3") Then StoreUnit(eddRow, "SITEANSWER 3")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("SITEANSWER 3") AndAlso eddRow.Item("SITEANSWER 3").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "SITEANSWER 3").Length > 0
    End Function

    Public Function GetSITEANSWER3ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "SITEANSWER 3")
    End Function

    Public Function GetSITEANSWER3Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("SITEANSWER 3")
    End Function
#End Region

#Region "SITEANSWER_4"
    ''' <summary>
    ''' SITEANSWER 4 predicate, gated by CHOSEN 1.
    ''' </summary>
    Public Function HasSITEANSWER4Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("SITEANSWER 4") Then StoreUnit(eddRow, "SITEANSWER 4")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("SITEANSWER 4") AndAlso eddRow.Item("SITEANSWER 4").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "SITEANSWER 4").Length > 0
    End Function

    Public Function GetSITEANSWER4ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "SITEANSWER 4")
    End Function

    Public Function GetSITEANSWER4Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("SITEANSWER 4")
    End Function
#End Region

#Region "SITEANSWER_5"
    ''' <summary>
    ''' SITEANSWER 5 predicate, gated by CHOSEN 1.
    ''' </summary>
    Public Function HasSITEANSWER5Reading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("SITEANSWER 5") Then StoreUnit(eddRow, "SITEANSWER 5")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("SITEANSWER 5") AndAlso eddRow.Item("SITEANSWER 5").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "SITEANSWER 5").Length > 0
    End Function

    Public Function GetSITEANSWER5ParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "SITEANSWER 5")
    End Function

    Public Function GetSITEANSWER5Unit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("SITEANSWER 5")
    End Function
#End Region

#Region "ANEMOMETER_VEL"
    ''' <summary>
    ''' The dot in "ANEMOMETER.VEL" is part of the column name. DataRow indexing by name treats it
    ''' literally, not as a path or expression.
    ''' </summary>
    Public Function HasANEMOMETERVELReading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("ANEMOMETER.VEL") Then StoreUnit(eddRow, "ANEMOMETER.VEL")
        ' A velocity of 0 becomes "0" and counts as present. Only DBNull or empty text makes this
        ' False once CHOSEN 1 is null.
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("ANEMOMETER.VEL") AndAlso eddRow.Item("ANEMOMETER.VEL").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "ANEMOMETER.VEL").Length > 0
    End Function

    Public Function GetANEMOMETERVELParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "ANEMOMETER.VEL")
    End Function

    Public Function GetANEMOMETERVELUnit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("ANEMOMETER.VEL")
    End Function
#End Region

#Region "ANEMOMETER_FLOW"
    ''' <summary>
    ''' ANEMOMETER.FLOW predicate. It is independent of ANEMOMETER.VEL, so either, both or neither
    ''' can be reported for one row.
    ''' </summary>
    Public Function HasANEMOMETERFLOWReading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("ANEMOMETER.FLOW") Then StoreUnit(eddRow, "ANEMOMETER.FLOW")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("ANEMOMETER.FLOW") AndAlso eddRow.Item("ANEMOMETER.FLOW").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "ANEMOMETER.FLOW").Length > 0
    End Function

    Public Function GetANEMOMETERFLOWParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "ANEMOMETER.FLOW")
    End Function

    Public Function GetANEMOMETERFLOWUnit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("ANEMOMETER.FLOW")
    End Function
#End Region

#Region "TECH_ID"
    ''' <summary>
    ''' TECH.ID uses the same test as the numeric readings. Any non-empty text passes, and its
    ''' content is not checked.
    ''' </summary>
    Public Function HasTECHIDReading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("TECH.ID") Then StoreUnit(eddRow, "TECH.ID")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("TECH.ID") AndAlso eddRow.Item("TECH.ID").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "TECH.ID").Length > 0
    End Function

    Public Function GetTECHIDParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "TECH.ID")
    End Function

    Public Function GetTECHIDUnit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetUnit("TECH.ID")
    End Function
#End Region

#Region "INTERNAL_FLOW"
    ''' <summary>
    ''' The space in "INTERNAL FLOW" is part of the key. The same string is used for the units
    ''' guard, for GetParamCode and for GetUnit, and all three must stay in step.
    ''' </summary>
    Public Function HasINTERNALFLOWReading( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As Boolean
        If Not units.ContainsKey("INTERNAL FLOW") Then StoreUnit(eddRow, "INTERNAL FLOW")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("INTERNAL FLOW") AndAlso eddRow.Item("INTERNAL FLOW").ToString.Length > 0 AndAlso GetParamCode(eddRow, targetRow, "INTERNAL FLOW").Length > 0
    End Function

    Public Function GetINTERNALFLOWParamCode( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        Return GetParamCode(eddRow, targetRow, "INTERNAL FLOW")
    End Function

    Public Function GetINTERNALFLOWUnit( _
        ByVal eddRow As DataRow, _
        ByVal targetRow As DataRow _
        ) As String

        ' The last unit getter. Like the rest, it ignores both rows and returns GetUnit for the
        ' column key.
        Return GetUnit("INTERNAL FLOW")
    End Function
#End Region
#End Region

End Class
