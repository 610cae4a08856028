Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property Abnormalities() As String
            Get
                Return ResourceManager.GetString("Abnormalities", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Add() As String
            Get
                Return ResourceManager.GetString("Add", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Add_New() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Add_New", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Age() As String
            Get
                Return ResourceManager.GetString("Age", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AnalyticalLab() As String
            Get
                Return ResourceManager.GetString("AnalyticalLab", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Attachments() As String
            Get
                Return ResourceManager.GetString("Attachments", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BackfillDiameter() As String
            Get
                Return ResourceManager.GetString("BackfillDiameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BaseBackfill() As String
            Get
                Return ResourceManager.GetString("BaseBackfill", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BaseOfBaseBackfill() As String
            Get
                Return ResourceManager.GetString("BaseOfBaseBackfill", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BaseOfBaseBackfillUnit() As String
            Get
                Return ResourceManager.GetString("BaseOfBaseBackfillUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BaseOfFilter() As String
            Get
                Return ResourceManager.GetString("BaseOfFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BaseOfFilterUnit() As String
            Get
                Return ResourceManager.GetString("BaseOfFilterUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BaseOfScreen() As String
            Get
                Return ResourceManager.GetString("BaseOfScreen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BaseOfScreenUnit() As String
            Get
                Return ResourceManager.GetString("BaseOfScreenUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BaseOfSump() As String
            Get
                Return ResourceManager.GetString("BaseOfSump", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BaseOfSumpUnit() As String
            Get
                Return ResourceManager.GetString("BaseOfSumpUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BoreholeDiameter() As String
            Get
                Return ResourceManager.GetString("BoreholeDiameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BoreholeDiameterUnit() As String
            Get
                Return ResourceManager.GetString("BoreholeDiameterUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChainOfCustody() As String
            Get
                Return ResourceManager.GetString("ChainOfCustody", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Classifications() As String
            Get
                Return ResourceManager.GetString("Classifications", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClickToSaveEdd() As String
            Get
                Return ResourceManager.GetString("ClickToSaveEdd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CollectedBy() As String
            Get
                Return ResourceManager.GetString("CollectedBy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CollectedDate() As String
            Get
                Return ResourceManager.GetString("CollectedDate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Comments() As String
            Get
                Return ResourceManager.GetString("Comments", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Copy() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Copy", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CreateSelectTask() As String
            Get
                Return ResourceManager.GetString("CreateSelectTask", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError1() As String
            Get
                Return ResourceManager.GetString("CustomError1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError10() As String
            Get
                Return ResourceManager.GetString("CustomError10", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError101() As String
            Get
                Return ResourceManager.GetString("CustomError101", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError11() As String
            Get
                Return ResourceManager.GetString("CustomError11", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError12() As String
            Get
                Return ResourceManager.GetString("CustomError12", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError13() As String
            Get
                Return ResourceManager.GetString("CustomError13", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError14() As String
            Get
                Return ResourceManager.GetString("CustomError14", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError15() As String
            Get
                Return ResourceManager.GetString("CustomError15", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError16() As String
            Get
                Return ResourceManager.GetString("CustomError16", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError17() As String
            Get
                Return ResourceManager.GetString("CustomError17", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError18() As String
            Get
                Return ResourceManager.GetString("CustomError18", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError19() As String
            Get
                Return ResourceManager.GetString("CustomError19", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError2() As String
            Get
                Return ResourceManager.GetString("CustomError2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError20() As String
            Get
                Return ResourceManager.GetString("CustomError20", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError21() As String
            Get
                Return ResourceManager.GetString("CustomError21", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError22() As String
            Get
                Return ResourceManager.GetString("CustomError22", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError23() As String
            Get
                Return ResourceManager.GetString("CustomError23", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError24() As String
            Get
                Return ResourceManager.GetString("CustomError24", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError25() As String
            Get
                Return ResourceManager.GetString("CustomError25", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError26() As String
            Get
                Return ResourceManager.GetString("CustomError26", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError3() As String
            Get
                Return ResourceManager.GetString("CustomError3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError4() As String
            Get
                Return ResourceManager.GetString("CustomError4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError5() As String
            Get
                Return ResourceManager.GetString("CustomError5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError50() As String
            Get
                Return ResourceManager.GetString("CustomError50", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError51() As String
            Get
                Return ResourceManager.GetString("CustomError51", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError52() As String
            Get
                Return ResourceManager.GetString("CustomError52", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError53() As String
            Get
                Return ResourceManager.GetString("CustomError53", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError54() As String
            Get
                Return ResourceManager.GetString("CustomError54", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError55() As String
            Get
                Return ResourceManager.GetString("CustomError55", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError56() As String
            Get
                Return ResourceManager.GetString("CustomError56", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError57() As String
            Get
                Return ResourceManager.GetString("CustomError57", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError58() As String
            Get
                Return ResourceManager.GetString("CustomError58", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError59() As String
            Get
                Return ResourceManager.GetString("CustomError59", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError6() As String
            Get
                Return ResourceManager.GetString("CustomError6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError60() As String
            Get
                Return ResourceManager.GetString("CustomError60", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError61() As String
            Get
                Return ResourceManager.GetString("CustomError61", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError63() As String
            Get
                Return ResourceManager.GetString("CustomError63", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError64() As String
            Get
                Return ResourceManager.GetString("CustomError64", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError65() As String
            Get
                Return ResourceManager.GetString("CustomError65", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError66() As String
            Get
                Return ResourceManager.GetString("CustomError66", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError67() As String
            Get
                Return ResourceManager.GetString("CustomError67", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError68() As String
            Get
                Return ResourceManager.GetString("CustomError68", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError69() As String
            Get
                Return ResourceManager.GetString("CustomError69", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError7() As String
            Get
                Return ResourceManager.GetString("CustomError7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError70() As String
            Get
                Return ResourceManager.GetString("CustomError70", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError71() As String
            Get
                Return ResourceManager.GetString("CustomError71", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError72() As String
            Get
                Return ResourceManager.GetString("CustomError72", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError8() As String
            Get
                Return ResourceManager.GetString("CustomError8", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomError9() As String
            Get
                Return ResourceManager.GetString("CustomError9", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dates() As String
            Get
                Return ResourceManager.GetString("Dates", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Delete", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DepthToWater() As String
            Get
                Return ResourceManager.GetString("DepthToWater", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DepthUnit() As String
            Get
                Return ResourceManager.GetString("DepthUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DipElev() As String
            Get
                Return ResourceManager.GetString("DipElev", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DrillerNotes() As String
            Get
                Return ResourceManager.GetString("DrillerNotes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dry() As String
            Get
                Return ResourceManager.GetString("Dry", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Duration() As String
            Get
                Return ResourceManager.GetString("Duration", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EddSignedAndSaved() As String
            Get
                Return ResourceManager.GetString("EddSignedAndSaved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EddSignedAndSavedFailed() As String
            Get
                Return ResourceManager.GetString("EddSignedAndSavedFailed", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property edit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("edit", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Edits() As String
            Get
                Return ResourceManager.GetString("Edits", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Eggs() As String
            Get
                Return ResourceManager.GetString("Eggs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EndCapType() As String
            Get
                Return ResourceManager.GetString("EndCapType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EnterPasswordForSubmitter() As String
            Get
                Return ResourceManager.GetString("EnterPasswordForSubmitter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EnterPasswordForSubmitterAcct() As String
            Get
                Return ResourceManager.GetString("EnterPasswordForSubmitterAcct", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Facility() As String
            Get
                Return ResourceManager.GetString("Facility", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FacilityReq() As String
            Get
                Return ResourceManager.GetString("FacilityReq", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property File() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("File", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Files() As String
            Get
                Return ResourceManager.GetString("Files", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FilletWeight() As String
            Get
                Return ResourceManager.GetString("FilletWeight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FillType() As String
            Get
                Return ResourceManager.GetString("FillType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FilterpackType() As String
            Get
                Return ResourceManager.GetString("FilterpackType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FlowRateData() As String
            Get
                Return ResourceManager.GetString("FlowRateData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FlowRateUnit() As String
            Get
                Return ResourceManager.GetString("FlowRateUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Form() As String
            Get
                Return ResourceManager.GetString("Form", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property From() As String
            Get
                Return ResourceManager.GetString("From", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GroundFilletWeight() As String
            Get
                Return ResourceManager.GetString("GroundFilletWeight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GWElevation() As String
            Get
                Return ResourceManager.GetString("GWElevation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HP() As String
            Get
                Return ResourceManager.GetString("HP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InjectionDepth() As String
            Get
                Return ResourceManager.GetString("InjectionDepth", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InjectionFlowRate() As String
            Get
                Return ResourceManager.GetString("InjectionFlowRate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InjectionPointVolume() As String
            Get
                Return ResourceManager.GetString("InjectionPointVolume", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InspectionItems() As String
            Get
                Return ResourceManager.GetString("InspectionItems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property intelliTabProcessed() As String
            Get
                Return ResourceManager.GetString("intelliTabProcessed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsSample() As String
            Get
                Return ResourceManager.GetString("IsSample", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabSampleWeight() As String
            Get
                Return ResourceManager.GetString("LabSampleWeight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LinePressure1() As String
            Get
                Return ResourceManager.GetString("LinePressure1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LinePressure2() As String
            Get
                Return ResourceManager.GetString("LinePressure2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LiteExportImpossible() As String
            Get
                Return ResourceManager.GetString("LiteExportImpossible", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LithologyField() As String
            Get
                Return ResourceManager.GetString("LithologyField", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Load() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Load", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Loads() As String
            Get
                Return ResourceManager.GetString("Loads", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Location() As String
            Get
                Return ResourceManager.GetString("Location", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LocationCode() As String
            Get
                Return ResourceManager.GetString("LocationCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LocationID() As String
            Get
                Return ResourceManager.GetString("LocationID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property locationInfo() As String
            Get
                Return ResourceManager.GetString("locationInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LocationName() As String
            Get
                Return ResourceManager.GetString("LocationName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Map_Location() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Map_Location", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Max_Restore() As String
            Get
                Return ResourceManager.GetString("Max_Restore", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property MaxIcon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MaxIcon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MeasuredBy() As String
            Get
                Return ResourceManager.GetString("MeasuredBy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MeasuredWellDepth() As String
            Get
                Return ResourceManager.GetString("MeasuredWellDepth", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MeasurementMethod() As String
            Get
                Return ResourceManager.GetString("MeasurementMethod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Memo() As String
            Get
                Return ResourceManager.GetString("Memo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_DepthRequired() As String
            Get
                Return ResourceManager.GetString("msg_DepthRequired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_ExportEnabled() As String
            Get
                Return ResourceManager.GetString("msg_ExportEnabled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_MultiLocationSelected() As String
            Get
                Return ResourceManager.GetString("msg_MultiLocationSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_NoDataToPaste() As String
            Get
                Return ResourceManager.GetString("msg_NoDataToPaste", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_NoLiteManager() As String
            Get
                Return ResourceManager.GetString("msg_NoLiteManager", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_NotSupported() As String
            Get
                Return ResourceManager.GetString("msg_NotSupported", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_NotSupportedLocation() As String
            Get
                Return ResourceManager.GetString("msg_NotSupportedLocation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_NoWellData() As String
            Get
                Return ResourceManager.GetString("msg_NoWellData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_NoWellDataForLocation() As String
            Get
                Return ResourceManager.GetString("msg_NoWellDataForLocation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_PasteDataOverwriteData() As String
            Get
                Return ResourceManager.GetString("msg_PasteDataOverwriteData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_PasteSuccess() As String
            Get
                Return ResourceManager.GetString("msg_PasteSuccess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_RemoveWellInfo() As String
            Get
                Return ResourceManager.GetString("msg_RemoveWellInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_RowExist() As String
            Get
                Return ResourceManager.GetString("msg_RowExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_SelectLocation() As String
            Get
                Return ResourceManager.GetString("msg_SelectLocation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_SelectLocationDataEntry() As String
            Get
                Return ResourceManager.GetString("msg_SelectLocationDataEntry", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_SelectLocationToCopy() As String
            Get
                Return ResourceManager.GetString("msg_SelectLocationToCopy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_SelectOnlyOneLocation() As String
            Get
                Return ResourceManager.GetString("msg_SelectOnlyOneLocation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_SelectValidLocation() As String
            Get
                Return ResourceManager.GetString("msg_SelectValidLocation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_UnableToExportToLite() As String
            Get
                Return ResourceManager.GetString("msg_UnableToExportToLite", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_UnableToReceiveRows() As String
            Get
                Return ResourceManager.GetString("msg_UnableToReceiveRows", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msg_WellFormCopy() As String
            Get
                Return ResourceManager.GetString("msg_WellFormCopy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Navigation() As String
            Get
                Return ResourceManager.GetString("Navigation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumberProcessed() As String
            Get
                Return ResourceManager.GetString("NumberProcessed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OffalWeight() As String
            Get
                Return ResourceManager.GetString("OffalWeight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Password() As String
            Get
                Return ResourceManager.GetString("Password", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PasswordReq() As String
            Get
                Return ResourceManager.GetString("PasswordReq", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Paste() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Paste", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Pastes() As String
            Get
                Return ResourceManager.GetString("Pastes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PressureData() As String
            Get
                Return ResourceManager.GetString("PressureData", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Print() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Print", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Prints() As String
            Get
                Return ResourceManager.GetString("Prints", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProcessDate() As String
            Get
                Return ResourceManager.GetString("ProcessDate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProcessedBy() As String
            Get
                Return ResourceManager.GetString("ProcessedBy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProcessMethod() As String
            Get
                Return ResourceManager.GetString("ProcessMethod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProtectiveCoverType() As String
            Get
                Return ResourceManager.GetString("ProtectiveCoverType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PumpPressure() As String
            Get
                Return ResourceManager.GetString("PumpPressure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReagentData() As String
            Get
                Return ResourceManager.GetString("ReagentData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReagentPh() As String
            Get
                Return ResourceManager.GetString("ReagentPh", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReagentTemp() As String
            Get
                Return ResourceManager.GetString("ReagentTemp", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Record() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Record", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RecordList() As String
            Get
                Return ResourceManager.GetString("RecordList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Recovery() As String
            Get
                Return ResourceManager.GetString("Recovery", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RefElevation() As String
            Get
                Return ResourceManager.GetString("RefElevation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Remark() As String
            Get
                Return ResourceManager.GetString("Remark", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Remarks() As String
            Get
                Return ResourceManager.GetString("Remarks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Remove() As String
            Get
                Return ResourceManager.GetString("Remove", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RockSoil() As String
            Get
                Return ResourceManager.GetString("RockSoil", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RQDLength() As String
            Get
                Return ResourceManager.GetString("RQDLength", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SampleDeliveryGroup() As String
            Get
                Return ResourceManager.GetString("SampleDeliveryGroup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SampleDesignation() As String
            Get
                Return ResourceManager.GetString("SampleDesignation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SampleID() As String
            Get
                Return ResourceManager.GetString("SampleID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SampleMatrixClass() As String
            Get
                Return ResourceManager.GetString("SampleMatrixClass", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SampleMatrixCode() As String
            Get
                Return ResourceManager.GetString("SampleMatrixCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SampleNum() As String
            Get
                Return ResourceManager.GetString("SampleNum", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SampleReceiptDate() As String
            Get
                Return ResourceManager.GetString("SampleReceiptDate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SamplerRemark() As String
            Get
                Return ResourceManager.GetString("SamplerRemark", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SamplingMethods() As String
            Get
                Return ResourceManager.GetString("SamplingMethods", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Save() As String
            Get
                Return ResourceManager.GetString("Save", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Save1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Save1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SaveChanges() As String
            Get
                Return ResourceManager.GetString("SaveChanges", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveDataFileAs() As String
            Get
                Return ResourceManager.GetString("SaveDataFileAs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SavePassword() As String
            Get
                Return ResourceManager.GetString("SavePassword", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ScreenDiameter() As String
            Get
                Return ResourceManager.GetString("ScreenDiameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ScreenDiameterUnit() As String
            Get
                Return ResourceManager.GetString("ScreenDiameterUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ScreenType() As String
            Get
                Return ResourceManager.GetString("ScreenType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SealType() As String
            Get
                Return ResourceManager.GetString("SealType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SentToLabDate() As String
            Get
                Return ResourceManager.GetString("SentToLabDate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SexMF() As String
            Get
                Return ResourceManager.GetString("SexMF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowCOC() As String
            Get
                Return ResourceManager.GetString("ShowCOC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowContainers() As String
            Get
                Return ResourceManager.GetString("ShowContainers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowFR() As String
            Get
                Return ResourceManager.GetString("ShowFR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowWL() As String
            Get
                Return ResourceManager.GetString("ShowWL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Sign() As String
            Get
                Return ResourceManager.GetString("Sign", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SignAndSubmit() As String
            Get
                Return ResourceManager.GetString("SignAndSubmit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property signature_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("signature_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Sketch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sketch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Sketchs() As String
            Get
                Return ResourceManager.GetString("Sketchs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SlotSize() As String
            Get
                Return ResourceManager.GetString("SlotSize", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SlotSizeUnit() As String
            Get
                Return ResourceManager.GetString("SlotSizeUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SlotType() As String
            Get
                Return ResourceManager.GetString("SlotType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SodiumSulfateWeight() As String
            Get
                Return ResourceManager.GetString("SodiumSulfateWeight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SpeciesName() As String
            Get
                Return ResourceManager.GetString("SpeciesName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Submit() As String
            Get
                Return ResourceManager.GetString("Submit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SubmitEddError() As String
            Get
                Return ResourceManager.GetString("SubmitEddError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SumpDiameter() As String
            Get
                Return ResourceManager.GetString("SumpDiameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SumpType() As String
            Get
                Return ResourceManager.GetString("SumpType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SwitchPosition() As String
            Get
                Return ResourceManager.GetString("SwitchPosition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TaskCode() As String
            Get
                Return ResourceManager.GetString("TaskCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeFlag() As String
            Get
                Return ResourceManager.GetString("TimeFlag", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Title_Copy() As String
            Get
                Return ResourceManager.GetString("Title_Copy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Title_DeleteRow() As String
            Get
                Return ResourceManager.GetString("Title_DeleteRow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Title_Information() As String
            Get
                Return ResourceManager.GetString("Title_Information", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Title_NoLocationSelected() As String
            Get
                Return ResourceManager.GetString("Title_NoLocationSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Title_StartingDepthRequired() As String
            Get
                Return ResourceManager.GetString("Title_StartingDepthRequired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Title_Success() As String
            Get
                Return ResourceManager.GetString("Title_Success", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Title_UnableToAddRow() As String
            Get
                Return ResourceManager.GetString("Title_UnableToAddRow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Title_UnableToDeleteRow() As String
            Get
                Return ResourceManager.GetString("Title_UnableToDeleteRow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Title_Warning() As String
            Get
                Return ResourceManager.GetString("Title_Warning", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfBaseBackfill() As String
            Get
                Return ResourceManager.GetString("TopOfBaseBackfill", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfBedrock() As String
            Get
                Return ResourceManager.GetString("TopOfBedrock", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfBedrockUnit() As String
            Get
                Return ResourceManager.GetString("TopOfBedrockUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfFill() As String
            Get
                Return ResourceManager.GetString("TopOfFill", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfFillUnit() As String
            Get
                Return ResourceManager.GetString("TopOfFillUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfFilter() As String
            Get
                Return ResourceManager.GetString("TopOfFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfFilterUnit() As String
            Get
                Return ResourceManager.GetString("TopOfFilterUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfProtectiveCover() As String
            Get
                Return ResourceManager.GetString("TopOfProtectiveCover", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfProtectiveCoverUnit() As String
            Get
                Return ResourceManager.GetString("TopOfProtectiveCoverUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfScreen() As String
            Get
                Return ResourceManager.GetString("TopOfScreen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfScreenUnit() As String
            Get
                Return ResourceManager.GetString("TopOfScreenUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfSeal() As String
            Get
                Return ResourceManager.GetString("TopOfSeal", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfSealUnit() As String
            Get
                Return ResourceManager.GetString("TopOfSealUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfSump() As String
            Get
                Return ResourceManager.GetString("TopOfSump", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfWellRiser() As String
            Get
                Return ResourceManager.GetString("TopOfWellRiser", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TopOfWEllRiserUnit() As String
            Get
                Return ResourceManager.GetString("TopOfWEllRiserUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Tos() As String
            Get
                Return ResourceManager.GetString("Tos", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TotalDepth() As String
            Get
                Return ResourceManager.GetString("TotalDepth", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TotalDepthUnit() As String
            Get
                Return ResourceManager.GetString("TotalDepthUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TotalizerReading() As String
            Get
                Return ResourceManager.GetString("TotalizerReading", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TotalLength() As String
            Get
                Return ResourceManager.GetString("TotalLength", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TotalWeight() As String
            Get
                Return ResourceManager.GetString("TotalWeight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TransmitEddError() As String
            Get
                Return ResourceManager.GetString("TransmitEddError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TransmitEddSuccess() As String
            Get
                Return ResourceManager.GetString("TransmitEddSuccess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnableToFindDateIDColumn() As String
            Get
                Return ResourceManager.GetString("UnableToFindDateIDColumn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnableToZipEdd() As String
            Get
                Return ResourceManager.GetString("UnableToZipEdd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Unit() As String
            Get
                Return ResourceManager.GetString("Unit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Upload() As String
            Get
                Return ResourceManager.GetString("Upload", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UploadUrlFtp() As String
            Get
                Return ResourceManager.GetString("UploadUrlFtp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UrlFtpIsReq() As String
            Get
                Return ResourceManager.GetString("UrlFtpIsReq", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UserAndPassNotAccepted() As String
            Get
                Return ResourceManager.GetString("UserAndPassNotAccepted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UserName() As String
            Get
                Return ResourceManager.GetString("UserName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UsernameReq() As String
            Get
                Return ResourceManager.GetString("UsernameReq", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value() As String
            Get
                Return ResourceManager.GetString("Value", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property View() As String
            Get
                Return ResourceManager.GetString("View", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property voice() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("voice", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property VolumeData() As String
            Get
                Return ResourceManager.GetString("VolumeData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VolumeUnit() As String
            Get
                Return ResourceManager.GetString("VolumeUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WaterNotes() As String
            Get
                Return ResourceManager.GetString("WaterNotes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WellCapType() As String
            Get
                Return ResourceManager.GetString("WellCapType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WellRiserDiameter() As String
            Get
                Return ResourceManager.GetString("WellRiserDiameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WellRiserDiameterUnit() As String
            Get
                Return ResourceManager.GetString("WellRiserDiameterUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WellRiserType() As String
            Get
                Return ResourceManager.GetString("WellRiserType", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
