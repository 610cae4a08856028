' Declares the shared state and construction logic for a custom EDD handler derived from
' EddCustomHandler. The state covers table references, lookup caches, option defaults,
' logger-parsing constants and well-redevelopment column names. The constructor first creates a
' Result checker bound to the handler. It then resets the comment indicator from application
' options when DetermineIsEdge returns True, and finally builds the keyed schema of the _dbSamples
' cache. CommentIndicator hides the base property and, when the base value is empty, falls back to
' the indicator held by Efd. Assigning Err switches a fixed set of error codes off or to warning,
' and ErrorMessage maps selected codes to resource strings, deferring to the base class for the
' rest.
Imports SyreRa.EDP
Imports SyreRa.EDP.Checks
Imports System.Collections.Specialized

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler

#Region "Global Variables"

#Region "Form Variables"
    ''' <summary>
    ''' Starts as Nothing, so any code that reads it must first check that a connection has been
    ''' assigned.
    ''' </summary>
    Private Connection As SyreRa.Common.Data.Connection = Nothing
    ''' <summary>
    ''' Read by the CommentIndicator getter; while it is Nothing the getter returns the base value
    ''' as it stands, which may still be Nothing or empty.
    ''' </summary>
    Private Efd As EddFormatDefinition = Nothing

    '++++++++++++++++++++++++++++++++++
    '+ Variables
    '++++++++++++++++++++++++++++++++++
    Dim sampleTypeCode_for_ERR21 As New STRINGCOLLECTION

    '++++++++++++++++++++++++++++++++++
    '+ database edd sample cache
    '++++++++++++++++++++++++++++++++++
    Private _dbSamples As New DataTable()
    '++++++++++++++++++++++++++++++++++
    '+ LOAD Hash tables
    '++++++++++++++++++++++++++++++++++
    Private _dbLocations As New Dictionary(Of String, Boolean)

    '++++++++++++++++++++++++++++++++++
    '+ EDGE_Handler Tables
    '++++++++++++++++++++++++++++++++++
    Private DataProvider As DataTable  'Join View for Batch Processing

    ''' <summary>
    ''' None of these table fields gets a value at declaration, so each is Nothing until assigned,
    ''' and reading a member through one earlier raises NullReferenceException.
    ''' </summary>
    Private FieldResults_v1 As EddTable
    Private Location_v1 As EddTable
    Private LocationParameter_v1 As EddTable
    Private Equipment_v1 As EddTable
    Private EDGE_Historical As EddTable
    Private Activity_History As EddTable
    Private contractMagSPM_Bottles As EddTable
    ''' <summary>
    ''' Typed as a plain DataTable rather than EddTable, so only DataTable members can be used on
    ''' it.
    ''' </summary>
    Private Well_v1 As DataTable 'POV TABLE
    Private FieldSample_v1 As EddTable
    Private Facility_Parameter As EddTable
    Private WaterLevel_v1 As EddTable
    Private WellConstruction_v1 As EddTable
    Private Files_v1 As EddTable
    'RETRIEVAL TABLE
    Private SoilGas As EddTable
    Private WaterLevel_Purge As EddTable
    Private Well_Redevelopment As EddTable
    Private sampleCOCspm As EddTable
    Private Facility_ReadOnly As EddTable
    Private Lithology_field_geo As EddTable
    Private DrillParameter_geo As EddTable
    Private DrillActivity As EddTable
    Private Task_v1 As EddTable

    Private SafetyTable As EddTable
    Private Note As EddTable
    ''' <summary>
    ''' EDDTable and EddTable name the same type, because Visual Basic identifiers are not
    ''' case-sensitive.
    ''' </summary>
    Private DrillParameter As EDDTable
    Private Flow As EDDTable
    Private FlowMeasurement As EDDTable
    Private Measurement_equipment As EDDTable
    Private GeoSample_v1 As EDDTable

    'tables needed for calibration
    Private YSIPreTripCalib_PH As EDDTable
    Private Equip_Calibration As EDDTable
    Private Op_Check_General As EDDTable
    Private Op_Check_PH_ORP_COND As EDDTable
    Private Op_Check_DO As EDDTable
    Private Op_Check_Turb As EDDTable
    Private YSIPreTripCalib_DO As EDDTable
    Private YSIPreTripCalib_ORP As EDDTable
    Private YSIPreTripCalib_Temp As EDDTable
    Private FieldSample_MultiLocation As EDDTable
    Private YSIPreTripCalib_SpCond As EDDTable

    ''' <summary>
    ''' Captured once when the handler is constructed, from the current UI culture, so a later
    ''' culture change on the thread does not update it; under en-US it holds M/d/yyyy.
    ''' </summary>
    Private MyDateformat As String = System.Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern
    Private sampleRow As DataRow

    ''' <summary>
    ''' Created as an empty list rather than Nothing, so Add and Count work without a prior check.
    ''' </summary>
    Dim actionLevelsList As List(Of ActionLevel) = New List(Of ActionLevel)

    ''' <summary>
    ''' Starts False; the constructor calls DetermineIsEdge but does not store the result in this
    ''' field.
    ''' </summary>
    Private IsEdge As Boolean = False
    ''' <summary>
    ''' These four string defaults are fixed text values that are set at declaration and not changed
    ''' anywhere in this part of the class.
    ''' </summary>
    Dim analytic_method As String = "FIELD MEASURE"
    Dim fraction As String = "N"
    Dim test_type As String = "INITIAL"
    Dim column_number As String = "NA"
    ''' <summary>
    ''' Boolean flags default to False, so any behavior they gate is off until the flag is set.
    ''' </summary>
    Private IsLoading As Boolean = False
    Private IsEdgeText As Boolean = False
    Private iGW As Int32 = 0
    Private setreportableyn As String = "Y"

#End Region
#Region "Vistas Generic Form Variables"

    ''' <summary>
    ''' Assigned in the constructor before any other step there, with this handler instance passed
    ''' to the Result constructor.
    ''' </summary>
    Private resultChecker As Result

    Private PersistentWeatherData As Boolean = True
    'FIELD_SAMPLE_PARAMETER.segment_iq Lookup Values
    Private segment_END_CAP As String
    ''' <summary>
    ''' String fields without an initializer start as Nothing; the Visual Basic = operator treats
    ''' Nothing and "" as equal, but calling a member such as Length on them throws.
    ''' </summary>
    Private segment_FILTER_PACK As String
    Private segment_GROUTED_ANNULUS As String
    Private segment_PROTECTIVE_COVER As String
    Private segment_SCREEN As String
    Private segment_SUMP As String
    Private segment_SEAL As String
    Private segment_SOLID_WELL_RISER As String
    Private segment_TOP_OF_CAP As String
    Private segment_BASE_BACKFILL As String


#End Region

    'EDD input variables. These should be updated at every cancel call.
    Private schemaSPM As String = String.Empty 'lab_name_code or lab_contact_code
    ''' <summary>
    ''' Defaults to the one-letter text N; these option fields hold Y/N text, not Booleans, so
    ''' checks must compare strings.
    ''' </summary>
    Private normalType As String = "N" 'sample type_code that will get normalized
    Private filtered_id As String = "N" 'Y for filtered sample, B for Blank Samples
    Private Comp_Check As String = "N" 'Y for Composite sample, N for Grab sample
    Private geoSchemaId As String = String.Empty
    ''' <summary>
    ''' Defaults to False, so the behavior this flag gates is off unless an option turns it on.
    ''' </summary>
    Private generateEquipment As Boolean = False
    ''' <summary>
    ''' Unlike most flags here, this one defaults to True.
    ''' </summary>
    Private solinstGoldCreateLevelSeries As Boolean = True
    'Lab contract values
    Private schemaCOCId As String = String.Empty
    ''' <summary>
    ''' These schema values start as String.Empty rather than Nothing, so Length and string methods
    ''' are safe on them before assignment.
    ''' </summary>
    Private schemaDate As String = String.Empty
    Private cocDate As String = String.Empty
    Private schemaDateToEnd As String = String.Empty
    Private schemaSep As String = String.Empty
    Private schemaID As String = String.Empty
    ''' <summary>
    ''' Y/N text defaulting to Y, as does StartEndDepth below; a lowercase y would not match an
    ''' ordinal comparison with "Y".
    ''' </summary>
    Private ConvertToUpper As String = "Y"
    Private StartEndDepth As String = "Y"
    Private schemaActionLevelMatrixCheck As Boolean = False
    ''' <summary>
    ''' Created empty at declaration, as is edgeLocTypes further down, so lookups such as Contains
    ''' return False rather than throwing.
    ''' </summary>
    Private equipmentPersistenceSampleTypes As New List(Of String)
    Private purgeSchemaField As String = String.Empty
    Private locationSchemaID As String = String.Empty
    Private calculateWLElev As String = String.Empty
    Private edgeLocTypes As New List(Of String)
    ''' <summary>
    ''' Defaults to the text dt_drill_parameter; mapLocationParameter below follows the same pattern
    ''' with dt_location_parameter.
    ''' </summary>
    Private map_param As String = "dt_drill_parameter"
    Private isPopulatedDrillParamBool As Boolean = False
    Private isPopulateddownholeBool As Boolean = False
    Private isPopulatedSampleParamBool As Boolean = False
    Private signSubmitURL As String = String.Empty
    ''' <summary>
    ''' Both counters start at zero when the handler is constructed.
    ''' </summary>
    Private publicCounter As Integer = 0
    Private copyCounter As Integer = 0
    ''' <summary>
    ''' Defaults to False.
    ''' </summary>
    Private cancelColChangeHandler As Boolean = False
    Private fieldChecks As Boolean = False
    Private purgecalcmethod As String = String.Empty
    Private enum_landtec_fac As String = String.Empty
    Private cocCreateEnum As String = String.Empty
    Private mapLocationParameter As String = "dt_location_parameter"
    ''' <summary>
    ''' Y/N text defaulting to N, as does useAdvanceActionLevels below.
    ''' </summary>
    Private UseFacilityCode As String = "N"
    Private pDisableSampleCodeGeneration As Boolean = False
    Private performSpmDateCheck As Boolean = False
    ''' <summary>
    ''' Created empty, so it can be searched or added to without a Nothing check.
    ''' </summary>
    Private nonReportedResults As New List(Of String)
    Private qcUpdateSysLocCode As Boolean = False
    ''' <summary>
    ''' Defaults to the text Primary.
    ''' </summary>
    Private primaryorsecondary As String = "Primary"
    ''' <summary>
    ''' Each of these equipment activity values starts as String.Empty, not Nothing.
    ''' </summary>
    Private equipmentActivityType As String = String.Empty
    Private equipmentActivityTypeCheck As String = String.Empty
    Private equipmentActivityStatus As String = String.Empty
    Private equipmentActivityInstalled As String = String.Empty
    Private equipmentActivityInstalledDate As String = String.Empty
    Private equipmentActivityInuse As String = String.Empty
    Private equipmentActivityInstorage As String = String.Empty
    Private equipmentActivityTestname As String = String.Empty
    Private useAdvanceActionLevels As String = "N"

    ''' <summary>
    ''' Initialised to "", which is the same value as String.Empty used by the neighbouring fields.
    ''' </summary>
    Private fldQualifierValue As String = ""
    Private fldQualifierWarning As String = String.Empty
    ''' <summary>
    ''' Starts as String.Empty, so a comparison made before any value is stored sees an empty code.
    ''' </summary>
    Private sysSampleCodeBeforeChange As String = String.Empty
    ''' <summary>
    ''' Column names kept as fields; a code that refers to the column through these fields picks up
    ''' a change made here.
    ''' </summary>
    Private edgeParentRowId As String = "EDGE_parent_rowID"
    Private colSysSampleCode As String = "sys_sample_code"
    Private PurgeStartDate As String = String.Empty

    ''' <summary>
    ''' Y/N text defaulting to Y.
    ''' </summary>
    Private datumUpdate As String = "Y"
    ''' <summary>
    ''' Backing store for both Url and edpSubmit_Url; it starts as String.Empty, so the override
    ''' returns an empty string until Url is set.
    ''' </summary>
    Private _url As String = String.Empty

    ''' <summary>
    ''' Read/write access to the same field that edpSubmit_Url returns, so setting Url changes what
    ''' the base-class override reports.
    ''' </summary>
    Public Property Url() As String
        Get
            Return _url
        End Get
        Set(ByVal value As String)
            _url = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only override with no setter of its own; the only way to change its value is through
    ''' Url.
    ''' </summary>
    Public Overrides ReadOnly Property edpSubmit_Url() As String
        Get
            Return _url
        End Get
    End Property

#Region "Lithology Variables"
    ''' <summary>
    ''' Starts as Nothing, so code must check it before reading columns from it.
    ''' </summary>
    Private currentUpdatingLithologyRow As DataRow
    Private updatingLithology As Boolean = False
#End Region

#Region "Var For Checks to Ignore"
    ''' <summary>
    ''' Defaults to False.
    ''' </summary>
    Private ignoreFieldResultChecks As Boolean = False
#End Region

#Region "Purge Variables"
    ''' <summary>
    ''' Both purge values are strings that start as Nothing.
    ''' </summary>
    Private _volPurge As String
    Private _ElaspsedTime As String
#End Region

#Region "LNAPL Fields"
    ''' <summary>
    ''' Constant text DNAPL_Sampling_v1, fixed at compile time.
    ''' </summary>
    Private Const DNAPL_SAMPLING_NAME As String = "DNAPL_Sampling_v1"
    Private lnaplGroupCode As String = "lnapl_location"
    ''' <summary>
    ''' Explicitly Nothing and not created here, so calling Add or indexing it before it is
    ''' constructed throws NullReferenceException.
    ''' </summary>
    Private mappingChemNameToMethod As Dictionary(Of String, String) = Nothing
    ''' <summary>
    ''' Like the other EddTable fields, these start as Nothing.
    ''' </summary>
    Private SiteInspectionTable As EddTable
    ' EQuIS 7 Database GeoViewer tables
    Private SiteInspectionASTTable As EddTable
    Private SiteInspectionUSTTable As EddTable

    ''' <summary>
    ''' Explicitly Nothing rather than String.Empty.
    ''' </summary>
    Private currentSiteInspectionFacilityId As String = Nothing
#End Region

#Region "PSW Metadata Form"

    'Cache for storing the cocRowId in Metadata Form while Adding data. 
    'Dictionary is used with generic sysLoc as the key.After data is updated, the entry is deleted.
    Private _cocIdCache As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Created empty at declaration, like _cocIdCache.
    ''' </summary>
    Private _sampleIdCache As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' These three caches are declared without New, so each is Nothing until created, unlike
    ''' _cocIdCache and _sampleIdCache above.
    ''' </summary>
    Private _cocMagIdsCache As Dictionary(Of String, Integer)
    Private _cocMagMembersIdsCache As Dictionary(Of String, Integer)
    Private _cocMagContIdsCache As Dictionary(Of String, Integer)

#End Region

#Region "Live Logger Variables"

    ''' <summary>
    ''' Created empty at declaration, as are loggerIds, retrievedConstantValues, transducerSeries
    ''' and units below, so they can be used without a Nothing check.
    ''' </summary>
    Private seriesIds As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
    Private loggerIds As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
    Private currentDataLoggerId As String = String.Empty
    Private currentDataLoggerCode As String = String.Empty
    Private retrievedConstantValues As Dictionary(Of String, ConstanValues) = New Dictionary(Of String, ConstanValues)
    ''' <summary>
    ''' Double fields start at 0, which cannot be told apart from a real zero reading.
    ''' </summary>
    Private currentPSIValue As Double
    Private currentWaterDepth As Double
    Private transducerSeries As Dictionary(Of String, Boolean) = New Dictionary(Of String, Boolean)
    ''' <summary>
    ''' Both start as String.Empty.
    ''' </summary>
    Private lastCode As String = String.Empty
    Private lastValue As String = String.Empty
    ''' <summary>
    ''' DataRow fields start as Nothing.
    ''' </summary>
    Private _lastSampleDataRow As DataRow
    ''' <summary>
    ''' Defaults to False.
    ''' </summary>
    Private _inSituUnistStored As Boolean = False
    Private units As Dictionary(Of String, String) = New Dictionary(Of String, String)

    ''' <summary>
    ''' Constant table name text field_logger_data.
    ''' </summary>
    Private Const TABLE_FIELD_LOGGER_DATA As String = "field_logger_data"
    Private _lastDataLoggerSampleDataRow As DataRow
    ''' <summary>
    ''' Double starting at 0.
    ''' </summary>
    Private _tempParseDouble As Double

    ''' <summary>
    ''' Constant table and series names that this partial class declares but does not use.
    ''' </summary>
    Private Const TABLE_LIVE_LOGGER_DATA As String = "Live_Logger_Data"
    Private Const SERIES_LEVEL As String = "Level"
    Private Const SERIES_ELEVATION As String = "Elevation"

    ''' <summary>
    ''' Each comment key begins with #; #Offset uses mixed case, so an ordinal comparison must match
    ''' that casing exactly.
    ''' </summary>
    Private Const COMMENT_SYS_LOC_CODE As String = "#sys_loc_code"
    Private Const COMMENT_LOGGER_ID As String = "#loggerid"
    Private Const COMMENT_SERIES As String = "#series"
    Private Const COMMENT_UNITS As String = "#units"
    Private Const COMMENT_DEPTH As String = "#depth"
    Private Const COMMENT_DEPTH_UNIT As String = "#depth_unit"
    Private Const COMMENT_OFFSET As String = "#Offset"

    ''' <summary>
    ''' Zero-based positions, with 0 for the first element and 1 for the second.
    ''' </summary>
    Private Const COMMENT_NAME_POSITION As Integer = 0
    Private Const COMMENT_DATA_POSITION As Integer = 1

    ''' <summary>
    ''' Zero-based column positions, with 0 for the first column and 1 for the second.
    ''' </summary>
    Private Const COLUMN_DATE_POSITION As Integer = 0
    Private Const COLUMN_FIELD_POSITION As Integer = 1

#End Region

#Region "Solinst Variables"

    ''' <summary>
    ''' Constant table names for the logger sources, fixed at compile time.
    ''' </summary>
    Private Const TABLE_SOLINST_BAROLOGGER As String = "Solinst_Barologger"
    Private Const TABLE_SOLINST_GOLDLEVEL As String = "Solinst_GoldLevel"
    Private Const TABLE_INSITU_TROLL As String = "In-Situ_LevelTroll"
    Private Const TABLE_INSITU_LEVEL500 As String = "In-Situ_Level500"
    Private Const TABLE_LANDTEC_GA2000 As String = "Landtec_GEM2000_GA2000"
    ''' <summary>
    ''' Nullable Single fields start with HasValue False, so reading Value before assignment throws
    ''' InvalidOperationException.
    ''' </summary>
    Private _elevationValue As Nullable(Of Single)
    Private _heightOfTransducer As Nullable(Of Single)
    ''' <summary>
    ''' Defaults to True.
    ''' </summary>
    Private lastDataRetrivalResult As Boolean = True
    ''' <summary>
    ''' Defaults to False.
    ''' </summary>
    Private _waterLevelDataCheckReset As Boolean = False

#End Region

#Region "Well Volume Calculator Variables"
    ''' <summary>
    ''' Created empty at declaration.
    ''' </summary>
    Private flowCoeff As Dictionary(Of String, Coefficients) = New Dictionary(Of String, Coefficients)
#End Region

    ''' <summary>
    ''' Declared without New, so it is Nothing until a list is assigned.
    ''' </summary>
    Private _PluginHandlerObjects As List(Of Object)

    ''' <summary>
    ''' Starts as Nothing.
    ''' </summary>
    Private _customSampleCodeObject As Object

#Region "Well Redevelopment Constants"
    ''' <summary>
    ''' Column names for the well redevelopment data, kept together so each name is spelled in one
    ''' place.
    ''' </summary>
    Private Const COLUMN_WELL_DEV_DATE As String = "redevelopment_date"
    Private Const COLUMN_WELL_DEV_START_TIME As String = "StartTime"
    Private Const COLUMN_WELL_DEV_STOP_TIME As String = "StopTime"
    Private Const COLUMN_WELL_DEV_TOTAL_TIME As String = "TotalTime"
    Private Const COLUMN_WELL_DEV_TOTAL_VOL As String = "TotalVol"
    Private Const COLUMN_WELL_DEV_TOTAL_VOL_DEV As String = "TotalVolDev"
    Private Const COLUMN_WELL_DEV_FLOW As String = "FlowRate"
    Private Const COLUMN_WELL_DEV_FLOW_DEV As String = "FlowRateDev"
    ''' <summary>
    ''' Constant remap codes, fixed at compile time.
    ''' </summary>
    Private Const REMAP_CODE_WELL_DEV As String = "EDGE_Well_Redevelop"
    Private Const REMAP_CODE_WELL_DEV_PARM As String = "DEV_PARAMETER"
    Private Const REMAP_CODE_WELL_DEV_UNIT As String = "DEV_PARAM_UNIT"
#End Region

#End Region


#Region "Initialization"
    '*****************************************************************
    'NOTE that the subs below should remain very lite
    '  If you are not 100% then DON'T put it here.
    '*****************************************************************
    Public Sub New()
        ' A Visual Basic constructor must call the base constructor as its first statement, before
        ' any field of this class is used.
        MyBase.New()

        ' Created first so that the checker exists before the rest of the constructor runs.
        resultChecker = New Result(Me)

        ' Only when DetermineIsEdge returns True is the indicator overwritten from application
        ' options; otherwise it stays as the base class left it, and the getter may later fill it
        ' from Efd.
        If DetermineIsEdge() Then
            SetCommentIndicator()
        End If

        ' "STRING".GetType() yields System.String, the same as GetType(String); the cache
        ' therefore holds two string columns and one DateTime column.
        _dbSamples.Columns.Add("sys_sample_code", "STRING".GetType())
        _dbSamples.Columns.Add("sample_date", GetType(DateTime))
        _dbSamples.Columns.Add("sys_loc_code", "STRING".GetType())

        ' Making sys_sample_code the primary key makes it unique and non-null and lets Rows.Find
        ' look rows up by code; a duplicate Add raises ConstraintException, and because
        ' DataTable.CaseSensitive defaults to False, ABC and abc collide.
        _dbSamples.PrimaryKey = New DataColumn() {_dbSamples.Columns.Item("sys_sample_code")}
    End Sub

    ''' <summary>
    ''' Shadows hides the base property rather than overriding it, so code holding this object
    ''' through a base-class reference reads the base value and bypasses the Efd fallback.
    ''' </summary>
    Public Shadows Property CommentIndicator As String()
        Get
            ' OrElse short-circuits, so Length is never read when the base value is Nothing.
            If MyBase.CommentIndicator Is Nothing OrElse MyBase.CommentIndicator.Length = 0 Then
                If Efd IsNot Nothing Then
                    ' Writing into the base property means later reads find a non-empty value and
                    ' skip this fallback.
                    MyBase.CommentIndicator = Efd.CommentIndicator
                End If
            End If
            Return MyBase.CommentIndicator
        End Get
        Set(ByVal value As String())
            ' The setter passes the value straight through with no fallback or check.
            MyBase.CommentIndicator = value
        End Set
    End Property

    ''' <summary>
    ''' Takes the element at index 0 of the options' CommentIndicator, converts it with CStr, and
    ''' wraps it in a one-element array, so only that single indicator is kept; the assignment goes
    ''' through the shadowing setter.
    ''' </summary>
    Public Sub SetCommentIndicator()
        CommentIndicator = New String() {CStr(SyreRa.EDGE.Forms.Main.GetInstance().GetEdpOptions().GeneralOptions.CommentIndicator(0))}
    End Sub

#Region "Errors"

    ''' <summary>
    ''' Every assignment stores the new EddError and then re-applies this list of statuses, so any
    ''' status set earlier on that object for these codes is overwritten; assigning Nothing makes
    ''' the first SetStatus call throw.
    ''' </summary>
    Public Overrides Property Err() As EddError
        Get
            Return MyBase.Err
        End Get
        Set(ByVal Value As EddError)
            _Err = Value
            _Err.SetStatus(EddErrors.INVALID_LAB_BATCH_VALUE, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.INVALID_SUBMISSION_VALUE, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.INVALID_TEMP_VALUE, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.SAMPLE_CODE_MUST_BE_CI_UNIQUE, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.SAMPLE_ALREADY_EXISTS, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.RESULT_ALREADY_EXISTS, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.FIELD_MEASUREMENT_ALREADY_EXISTS, EddError.ErrorStatus.Off)
            ' PARAMETER_ALREADY_EXISTS is set to warning rather than off;
            ' NO_PARAMETERS_ARE_EXPORTED and NO_VALID_RECORDS_EXPORTED below are treated the same
            ' way.
            _Err.SetStatus(EddErrors.PARAMETER_ALREADY_EXISTS, EddError.ErrorStatus.Warning)
            _Err.SetStatus(EddErrors.WATER_LEVEL_ALREADY_EXISTS, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.CHAIN_OF_CUSTODY_ALREADY_EXISTS, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.DATA_STORED_IN_EDD_LOOKUP_TABLES_DOES_NOT_MATCH_USER_CUSTOMIZED_LOOKUP_TABLES, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.MEASURED_PH_MISSING, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.SAMPLE_NUMBER, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.SAMPLE_NAME, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.SAMPLE_OMITTED, EddError.ErrorStatus.Off)    '#15950
            _Err.SetStatus(EddErrors.RECORDS_NOT_SELECTED_UPLOAD, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.RECORDS_NOT_SELECTED_DOWNLOAD, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.COPED_RECORD_FROM_SEVERAL_TABLES, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.INVALID_SYS_SAMPLE_CODE_VALUE, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.FIELD_SAMPLE_TYPE_CODE_DOES_NOT_EXIST, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.LAB_SAMPLE_TYPE_CODE_DOES_NOT_EXIST, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.SAMPLE_DATE_DOES_NOT_EXIST, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.NO_PARAMETERS_ARE_EXPORTED, EddError.ErrorStatus.Warning)
            _Err.SetStatus(EddErrors.NO_VALID_RECORDS_EXPORTED, EddError.ErrorStatus.Warning)
            _Err.SetStatus(EddErrors.INVALID_URI_VALUE, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.STATION_NOT_FOUND, EddError.ErrorStatus.Off)
            _Err.SetStatus(EddErrors.RESULT_ANALYSIS_DATE_AND_TIME_DOES_NOT_EXIST, EddError.ErrorStatus.Off)

        End Set
    End Property
    ''' <summary>
    ''' Select Case returns the first matching resource string. Codes that are switched off in Err
    ''' still have messages here, so turning a code back on in Err keeps its custom text. Any code
    ''' not listed falls through to the base message.
    ''' </summary>
    Public Overrides Function ErrorMessage(ByVal err As EddErrors) As String
        Select Case (err)
            Case EddErrors.STATION_NOT_FOUND
                Return My.Resources.CustomError1
            Case EddErrors.SAMPLE_WITHOUT_LOCATION
                Return My.Resources.CustomError2
            Case EddErrors.RESULT_WITHOUT_SAMPLE
                Return My.Resources.CustomError3
            Case EddErrors.FLAGGING_INFORMATION_FOR_CHEMISTRY_MISSING
                Return My.Resources.CustomError4
            Case EddErrors.VERIFIABLE_QUALIFIERS_MISSING_MDL_AND_LOD
                Return My.Resources.CustomError5
            Case EddErrors.PARAMETER_VALUE_DOES_NOT_MATCH_CAS_NUMBER
                Return My.Resources.CustomError6
            Case EddErrors.LOCATION_WITHOUT_PARENT
                Return My.Resources.CustomError7
            Case EddErrors.INCOMPLETE_BUT_REQUIRED_INFORMATION
                Return My.Resources.CustomError8
            Case EddErrors.SAMPLE_COLLECTED_AFTER_ANALYSIS
                Return My.Resources.CustomError9
            Case EddErrors.UNIT_CONVERSIONS
                Return My.Resources.CustomError10
            Case EddErrors.SAMPLE_IDENTITIES_DO_NOT_MATCH
                Return My.Resources.CustomError11
            Case EddErrors.INVALID_QUALIFIER_CODE_VALUE
                Return My.Resources.CustomError12
            Case EddErrors.INVALID_LAB_BATCH_VALUE
                Return My.Resources.CustomError13
            Case EddErrors.INVALID_SUBMISSION_VALUE
                Return My.Resources.CustomError14
            Case EddErrors.MISSING_OR_INVALID_DATE_TIME_VALUE
                Return My.Resources.CustomError15
            Case EddErrors.INVALID_URI_VALUE
                Return My.Resources.CustomError16
            Case EddErrors.INVALID_TEMP_VALUE
                Return My.Resources.CustomError17
            Case EddErrors.INVALID_COND_VALUE
                Return My.Resources.CustomError18
            Case EddErrors.INVALID_PH_VALUE
                Return My.Resources.CustomError19
            Case EddErrors.INVALID_ORP_VALUE
                Return My.Resources.CustomError20
            Case EddErrors.INVALID_DO_VALUE
                Return My.Resources.CustomError21
            Case EddErrors.INVALID_DEPTH_VALUE
                Return My.Resources.CustomError22
            Case EddErrors.INVALID_PARAMETER_VALUE
                Return My.Resources.CustomError23
            Case EddErrors.INVALID_RESULT_TYPE_CODE_VALUE
                Return My.Resources.CustomError24
            Case EddErrors.INVALID_METHOD_REFERENCE_OR_DETECTION_LIMIT_TYPE_VALUES
                Return My.Resources.CustomError25
            Case EddErrors.MISSING_OR_INVALID_QC_TYPE_VALUE
                Return My.Resources.CustomError26
            Case EddErrors.SAMPLE_CODE_MUST_BE_CI_UNIQUE
                Return My.Resources.CustomError50
            Case EddErrors.SAMPLE_ALREADY_EXISTS
                Return My.Resources.CustomError51
            Case EddErrors.DISCRETE_SAMPLE_ALREADY_EXISTS
                Return My.Resources.CustomError52
            Case EddErrors.RESULT_ALREADY_EXISTS
                Return My.Resources.CustomError53
            Case EddErrors.FIELD_MEASUREMENT_ALREADY_EXISTS
                Return My.Resources.CustomError54
            Case EddErrors.PARAMETER_ALREADY_EXISTS
                Return My.Resources.CustomError55
            Case EddErrors.WATER_LEVEL_ALREADY_EXISTS
                Return My.Resources.CustomError56
            Case EddErrors.CHAIN_OF_CUSTODY_ALREADY_EXISTS
                Return My.Resources.CustomError57
            Case EddErrors.DATA_STORED_IN_EDD_LOOKUP_TABLES_DOES_NOT_MATCH_USER_CUSTOMIZED_LOOKUP_TABLES
                Return My.Resources.CustomError58
            Case EddErrors.MEASURED_PH_MISSING
                Return My.Resources.CustomError59
            Case EddErrors.SAMPLE_NUMBER
                Return My.Resources.CustomError60
            Case EddErrors.SAMPLE_NAME
                Return My.Resources.CustomError61
            Case EddErrors.SAMPLE_OMITTED
                Return My.Resources.CustomError63
            Case EddErrors.RECORDS_NOT_SELECTED_UPLOAD
                Return My.Resources.CustomError64
            Case EddErrors.RECORDS_NOT_SELECTED_DOWNLOAD
                Return My.Resources.CustomError65
            Case EddErrors.COPED_RECORD_FROM_SEVERAL_TABLES
                Return My.Resources.CustomError66
            Case EddErrors.INVALID_SYS_SAMPLE_CODE_VALUE
                Return My.Resources.CustomError67
            Case EddErrors.FIELD_SAMPLE_TYPE_CODE_DOES_NOT_EXIST
                Return My.Resources.CustomError68
            Case EddErrors.LAB_SAMPLE_TYPE_CODE_DOES_NOT_EXIST
                Return My.Resources.CustomError69
            Case EddErrors.SAMPLE_DATE_DOES_NOT_EXIST
                Return My.Resources.CustomError70
            Case EddErrors.NO_PARAMETERS_ARE_EXPORTED
                Return My.Resources.CustomError71
            Case EddErrors.NO_VALID_RECORDS_EXPORTED
                Return My.Resources.CustomError72
            Case EddErrors.RESULT_ANALYSIS_DATE_AND_TIME_DOES_NOT_EXIST
                Return My.Resources.CustomError101
            Case Else
                ' Anything not mapped above uses the base handler's message.
                Return MyBase.ErrorMessage(err)
        End Select
    End Function

 
#End Region

    ''' <summary>
    ''' Returns True whatever EnumName holds, Nothing included, so every caller is told to use this
    ''' handler.
    ''' </summary>
    Public Function UseHandler(ByVal EnumName As String) As Boolean
        Return True
    End Function

#End Region

End Class
