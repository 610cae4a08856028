' Supplies the EDGE handler's per-row presence checks, its id lookup and creation for
' chain-of-custody records, and the rebuilding of survey sample codes. Most functions report
' whether a named column of an EDD row holds a value, and some also require IsLocationParameter or
' IsLocationParameter_Sub. Chain-of-custody, method-analyte-group, member and container ids are
' resolved through dictionaries keyed by hyphen-joined text. The mag and member dictionaries are
' filled in one database pass for the COCs named in COC_Analysis_v1. The container dictionary is
' filled for the mags named in ContractMagSPM_Bottles, so it depends on the mag dictionary.
' Lookups that find nothing cache -1, which create-mode calls discard and replace with a fresh id,
' and a column-change handler rebuilds sys_sample_code from its parts.
Imports SyreRa.Common
Imports SyreRa.EDP
Imports System.Text

Partial Public Class EDGE_Handler

    Inherits SyreRa.EDP.EddCustomHandler

    ''' <summary>
    ''' Each check of this form returns True only when the named column of the row is not null.
    ''' DataRow.IsNull raises an error if the row's table lacks that column, so each check suits
    ''' only tables that define it.
    ''' </summary>
    Public Function HasContents(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("contents")
    End Function
    Public Function HasContentsConfirmed(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("contents_confirmed")
    End Function
    Public Function HasPreviousContents(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("previous_contents")
    End Function
    Public Function HasAssosiatedAst(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("assosiated_ast")
    End Function
    Public Function HasColocationUstAst(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("colocation_ust_ast")
    End Function
    Public Function HasPetroleumLayout(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("petroleum_layout")
    End Function
    Public Function HasSpillLeak(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("spill_leak")
    End Function
    Public Function HasAstBunded(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("ast_bunded")
    End Function
    Public Function HasBundVolumne(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("bund_volumne")
    End Function
    Public Function HasBundCondition(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("bund_condition")
    End Function
    Public Function HasBundDrain(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("bund_drain")
    End Function
    Public Function HasBundDrainValve(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("bund_drain_valve")
    End Function
    Public Function HasDrainValueLockable(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("drain_value_lockable")
    End Function
    Public Function HasBundSump(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("bund_sump")
    End Function
    Public Function HasBundSumpEmpty(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("bund_sump_empty")
    End Function
    Public Function HasSurfaceCoverAst(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("surface_cover_ast")
    End Function
    Public Function HasOtherPolSources(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("other_pol_sources")
    End Function
    Public Function HasExistingWells(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("existing_wells")
    End Function
    Public Function HasLocationWellEastings(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("loc_well_eastings")
    End Function
    Public Function HasLocationWellNorthings(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("loc_well_northings")
    End Function
    ''' <summary>
    ''' The column tested is spelled "locaction", so the check follows the column as defined in the
    ''' table rather than the function's name.
    ''' </summary>
    Public Function HasLocation(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("locaction")
    End Function
    Public Function HasWellServiceable(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("well_serviceable")
    End Function
    Public Function HasScreenInterval(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("screen_interval")
    End Function
    Public Function HasGroundwaterDepth(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("groundwater_depth")
    End Function
    Public Function HasWellDepth(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("well_depth")
    End Function
    Public Function HasNaplPresent(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("napl_present")
    End Function
    Public Function HasPhotographTaken(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("photograph_taken")
    End Function
    Public Function HasNewWellAccess(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("new_well_access")
    End Function
    Public Function HasComments(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("comments")
    End Function
    Public Function HasUstAge(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("ust_age")
    End Function
    Public Function HasLocationUstEastings(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("loc_ust_eastings")
    End Function

    Public Function HasLocationUstNorthings(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("loc_ust_northings")
    End Function
    Public Function HasAssosiatedUst(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("assosiated_ust")
    End Function
    Public Function HasSurfaceCovering(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("surface_covering")
    End Function
    ''' <summary>
    ''' The project, interview and site checks that follow use the same null test with no further
    ''' condition.
    ''' </summary>
    Public Function HasProjectName(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("project_name")
    End Function
    Public Function HasProjectNumber(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("project_number")
    End Function
    Public Function HasProjectDate(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("project_date")
    End Function

    Public Function HasCompletedBy(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("completed_by")
    End Function
    Public Function HasPropertyName(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("property_name")
    End Function
    Public Function HasPropertyContact(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("property_contact")
    End Function
    Public Function HasContactNumber(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("contact_number")
    End Function
    Public Function HasInterviewBy(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("interview_by")
    End Function
    Public Function HasPersonnelName(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("personnel_name")
    End Function
    Public Function HasPersonnelTitle(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("personnel_title")
    End Function
    Public Function HasRoleResponsibility(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("role_responsibility")
    End Function
    Public Function HasPropertyExperience(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("property_experience")
    End Function
    Public Function HasGeology(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("geology")
    End Function
    Public Function HasFlowDirection(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("flow_direction")
    End Function
    Public Function HasActivitiesConducted(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("activities_conducted")
    End Function
    Public Function HasEnviroReceptors(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("enviro_receptors")
    End Function
    Public Function HasPrefPathways(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("pref_pathways")
    End Function
    Public Function HasBelowServices(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("below_services")
    End Function
    Public Function HasAboveServices(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("above_services")
    End Function
    Public Function HasSurveyMarkers(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("survey_markers")
    End Function
    Public Function HasGpsInterference(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("gps_interference")
    End Function
    Public Function HasPreviousInvest(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("previous_invest")
    End Function
    Public Function HasUstTotal(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("ust_total")
    End Function
    Public Function HasAstTotal(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("ast_total")
    End Function

    Public Function HasUstGrouping(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("ust_grouping")
    End Function
    Public Function HasAstGrouping(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("ast_grouping")
    End Function

    Public Function HasAccessiblityIssues(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("accessiblity_issues")
    End Function
#Region "Caches"

    ''' <summary>
    ''' Built lazily: the first read while the field is Nothing runs GenerateCOCAnalysisDataCache,
    ''' which fills this dictionary and CocMagMembersIdsCache together. Keys are
    ''' "cocId-sampleId-magCode". Once built, even if empty, this getter does not rebuild it.
    ''' </summary>
    Public ReadOnly Property CocMagIdsCache() As Dictionary(Of String, Integer)
        Get
            If _cocMagIdsCache Is Nothing Then GenerateCOCAnalysisDataCache()
            Return _cocMagIdsCache
        End Get
    End Property

    ''' <summary>
    ''' Shares its builder with CocMagIdsCache, so reading either one first fills both. Keys join
    ''' six member fields with hyphens.
    ''' </summary>
    Public ReadOnly Property CocMagMembersIdsCache() As Dictionary(Of String, Integer)
        Get
            If _cocMagMembersIdsCache Is Nothing Then GenerateCOCAnalysisDataCache()
            Return _cocMagMembersIdsCache
        End Get
    End Property

    ''' <summary>
    ''' Built by GenerateCOCMagContCache, which resolves mag ids through CocMagIdsCache. The first
    ''' read here can therefore also trigger the COC analysis preload.
    ''' </summary>
    Public ReadOnly Property CocMagContIdsCache() As Dictionary(Of String, Integer)
        Get
            If _cocMagContIdsCache Is Nothing Then Me.GenerateCOCMagContCache()
            Return _cocMagContIdsCache
        End Get
    End Property


    'Pre-load coc_mag and coc_mag_member ids
    Public Sub GenerateCOCAnalysisDataCache()
        ' Both dictionaries are replaced, so calling this again discards any ids that
        ' GetCreateCOCMagId or CreateCOCMagMemberId added after the last preload.
        _cocMagIdsCache = New Dictionary(Of String, Integer)

        _cocMagMembersIdsCache = New Dictionary(Of String, Integer)

        ' Holds the SQL restriction. It stays empty when no COC ids are found, which skips both
        ' queries and leaves both dictionaries empty.
        Dim cocIdSb As New StringBuilder()

        'the coc ids from package table
        Dim cocIds As New List(Of Integer)
        ' GetCOCId is called without create, so each unknown chain_of_custody is logged once and
        ' cached as -1. The test below skips those -1 results and ids already collected.
        For Each er As DataRow In CType(Efd, DataSet).Tables("COC_Analysis_v1").Rows
            Dim cocId As Integer = Me.GetCOCId(er)
            If cocId >= 0 AndAlso Not cocIds.Contains(cocId) Then cocIds.Add(cocId)
        Next

        If cocIds.Count > 0 Then
            cocIdSb.Append(" and chain_of_custody_id IN (")
            For Each dbid In cocIds

                cocIdSb.Append(dbid.ToString & ", ")

            Next
            ' Example: ids 5 and 9 build " and chain_of_custody_id IN (5, 9, ". Removing the last
            ' two characters and appending ")" yields " and chain_of_custody_id IN (5, 9)".
            cocIdSb.Remove(cocIdSb.Length - 2, 2)
            cocIdSb.Append(")")

        End If


        If cocIdSb.Length > 0 Then

            Dim ckey As String = String.Empty
            Dim dsql As String = String.Empty

            'Add the coc_mags
            dsql = String.Format("select chain_of_custody_id, sample_id, method_analyte_group_code, chain_of_custody_mag_id from dt_chain_of_custody_mag where facility_id={0} {1}", Efd.package.Connection.FacilityId, cocIdSb.ToString())
            ' The facility id and the IN list are written into the SQL text as integers, so both
            ' queries share the same restriction.
            Efd.package.Connection.Open()
            Using idr As IDataReader = Efd.package.Connection.OpenReader(dsql)
                If idr IsNot Nothing Then
                    While idr.Read()
                        ' The key is "cocId-sampleId-magCode", with a null group code written as
                        ' empty text. This matches GetCOCMagId, where ToString of a null column
                        ' gives the same text; e.g. coc 12, sample 40 and a null code give
                        ' "12-40-". Dictionary.Add raises an error if two rows yield the same key.
                        ckey = String.Format("{0}-{1}-{2}", idr.GetInt32(0).ToString(), idr.GetInt32(1).ToString(), If(idr.IsDBNull(2), String.Empty, idr.GetString(2)))
                        _cocMagIdsCache.Add(ckey, idr.GetInt32(3))
                    End While
                End If
            End Using

            'Add the members
            dsql = String.Format("select chain_of_custody_id, chain_of_custody_mag_id, cas_rn, analytic_method, total_or_dissolved, spm_contract_method_id, chain_of_custody_mag_member_id from dt_chain_of_custody_mag_member where facility_id={0} {1}", Efd.package.Connection.FacilityId, cocIdSb.ToString())
            ' This second query opens and reads through the handler's Connection instead of
            ' Efd.package.Connection.
            Connection.Open()
            Using idr As IDataReader = Connection.OpenReader(dsql)
                If idr IsNot Nothing Then
                    While idr.Read()


                        ' The six-part key follows the order CreateCOCMagMemberId uses: coc id,
                        ' mag id, cas_rn, analytic_method, total_or_dissolved,
                        ' spm_contract_method_id. Nulls in the last three become empty text, e.g.
                        ' coc 12, mag 77, cas_rn "A", method "M", "T" and no contract method give
                        ' "12-77-A-M-T-".
                        ckey = String.Format("{0}-{1}-{2}-{3}-{4}-{5}", idr.GetInt32(0).ToString(), idr.GetInt32(1).ToString(), idr.GetString(2), If(idr.IsDBNull(3), String.Empty, idr.GetString(3)), If(idr.IsDBNull(4), String.Empty, idr.GetString(4)), If(idr.IsDBNull(5), String.Empty, idr.GetInt32(5).ToString()))

                        _cocMagMembersIdsCache.Add(ckey, idr.GetInt32(6))
                    End While
                End If
            End Using
        End If
    End Sub

    'Pre-load coc_mag_cont ids
    Public Sub GenerateCOCMagContCache()
        ' Replaces the container dictionary. An empty bottle table, or bottles whose mags cannot
        ' be resolved, leave it empty, and no query runs.
        _cocMagContIdsCache = New Dictionary(Of String, Integer)

        Dim magIdc As New StringBuilder()

        Dim cocMagIds As New List(Of Integer)
        For Each er As DataRow In CType(Efd, DataSet).Tables("ContractMagSPM_Bottles").Rows
            ' GetCOCMagId reads chain_of_custody, sys_sample_code and method_analyte_group_code
            ' from each bottle row, and it goes through CocMagIdsCache, which triggers the
            ' analysis preload if it has not run. Unresolved rows return -1 and are skipped.
            Dim magId As Integer = Me.GetCOCMagId(er)
            If magId >= 0 AndAlso Not cocMagIds.Contains(magId) Then cocMagIds.Add(magId)
        Next

        If cocMagIds.Count > 0 Then
            magIdc.Append(" and chain_of_custody_mag_id IN (")
            For Each dbid In cocMagIds

                magIdc.Append(dbid.ToString & ", ")

            Next
            ' Same list trimming as in GenerateCOCAnalysisDataCache: the trailing ", " is removed
            ' before the closing parenthesis is added.
            magIdc.Remove(magIdc.Length - 2, 2)
            magIdc.Append(")")

        End If

        If magIdc.Length > 0 Then
            Dim dsql As String = String.Format("select chain_of_custody_mag_id, container_code, chain_of_custody_mag_cont_id from dt_chain_of_custody_mag_cont where facility_id={0} {1}", Me.Connection.FacilityId, magIdc.ToString())
            Me.Connection.Open()
            Using idr As IDataReader = Connection.OpenReader(dsql)
                If idr IsNot Nothing Then
                    While idr.Read()


                        ' The key is "magId-containerCode", the form CreateCOCMagContId builds;
                        ' e.g. mag 77 with container "C1" gives "77-C1".
                        Dim ckey As String = String.Format("{0}-{1}", idr.GetInt32(0).ToString(), idr.GetString(1).ToString())
                        _cocMagContIdsCache.Add(ckey, idr.GetInt32(2))
                    End While
                End If
            End Using
        End If


    End Sub

    ''' <summary>
    ''' Create-mode wrapper: a chain_of_custody that cannot be found receives a new id instead of
    ''' -1.
    ''' </summary>
    Public Function GetCreateCOCId(ByVal eddRow As DataRow) As Integer
        Return GetCOCId(eddRow, True)
    End Function

    'Returns an existing chain_of_custody_id from the cache, the package dataset or the database. Will not create a new id. Logs an error if not found
    Public Function GetCOCId(ByVal eddRow As DataRow) As Integer
        Return GetCOCId(eddRow, False)
    End Function

    'Returns an existing chain_of_custody_id or creates a new one based on the "create" parameter
    Public Function GetCOCId(ByVal eddRow As DataRow, ByVal create As Boolean) As Integer
        Dim coc_key As String = eddRow("chain_of_custody").ToString()
        ' A -1 cached by an earlier non-create lookup is dropped, so a create call retries the
        ' lookup and can allocate an id. A non-create call keeps returning the cached -1 without
        ' logging again.
        If (create AndAlso _cocIdCache.ContainsKey(coc_key) AndAlso _cocIdCache(coc_key) = -1) Then
            _cocIdCache.Remove(coc_key) 'try again to create
        End If
        If Not _cocIdCache.ContainsKey(coc_key) Then
            ' Rows from COC_v1 skip the package table and go straight to the database query. For
            ' other tables, the package's dt_chain_of_custody rows are searched first, with single
            ' quotes doubled so the text fits inside the filter literal.
            If eddRow.Table.TableName <> "COC_v1" Then
                Dim rows() As DataRow = CType(Efd.package, DataSet).Tables("dt_chain_of_custody").Select(String.Format("facility_id={0} and chain_of_custody='{1}'", Efd.package.Connection.FacilityId, eddRow("chain_of_custody").ToString().Replace("'", "''")))
                If rows.Length > 0 Then
                    _cocIdCache.Add(coc_key, CType(rows(0)("chain_of_custody_id"), Integer))
                End If
            End If
            If Not _cocIdCache.ContainsKey(coc_key) Then
                ' The same match is run against the database. A null or DBNull result falls
                ' through to creation or to the -1 marker.
                Dim o As Object = Efd.package.Connection.ExecuteScalar(String.Format("select chain_of_custody_id from dt_chain_of_custody where facility_id={0} and chain_of_custody='{1}'", Efd.package.Connection.FacilityId, eddRow("chain_of_custody").ToString().Replace("'", "''")))
                If o IsNot Nothing AndAlso o IsNot DBNull.Value Then
                    _cocIdCache.Add(coc_key, CType(o, Integer))
                ElseIf create Then

                    ' The new id is only cached here, and no dt_chain_of_custody row is written by
                    ' this method. Later calls with the same chain_of_custody text return this id.
                    _cocIdCache.Add(coc_key, Efd.package.Connection.NewId(SyreRa.Common.Data.Connection.Ids.dt_chain_of_custody))

                Else
                    _cocIdCache.Add(coc_key, -1)
                    SyreRa.Common.log4net.GetLogger(GetType(EDGE_Handler)).[Error]("Unable to find chain_of_custody_id for " + coc_key.ToString())
                End If
            End If
        End If

        ' Every path above leaves an entry for the key, so this read always finds one.
        Return _cocIdCache(coc_key)
    End Function


    ''' <summary>
    ''' Reads qc_sys_sample_code but shares _sampleIdCache with FindSampleId, so a code resolved by
    ''' either function is reused by the other.
    ''' </summary>
    Public Function FindQCSampleId(ByVal eddRow As DataRow) As Integer
        Dim sys_sample_code As String = eddRow("qc_sys_sample_code").ToString()
        If Not _sampleIdCache.ContainsKey(sys_sample_code) Then
            Dim sql As String = String.Format("select sample_id from dt_sample where facility_id={0} and sys_sample_code='{1}'", Efd.package.Connection.FacilityId, sys_sample_code.ToString().Replace("'", "''"))
            ' The database is searched first, then the package's dt_sample table if it exists.
            ' When neither has the code, -1 is cached, and this function does not look that code
            ' up again.
            Dim o As Object = Efd.package.Connection.ExecuteScalar(sql)
            If o IsNot Nothing AndAlso o IsNot DBNull.Value Then
                _sampleIdCache.Add(sys_sample_code, CType(o, Integer))
            Else
                If CType(Efd.package, DataSet).Tables.Contains("dt_sample") Then
                    Dim rows() As DataRow = CType(Efd.package, DataSet).Tables("dt_sample").Select(String.Format("facility_id={0} and sys_sample_code='{1}'", Efd.package.Connection.FacilityId, sys_sample_code.ToString().Replace("'", "''")))
                    If rows.Length > 0 Then
                        _sampleIdCache.Add(sys_sample_code, CType(rows(0)("sample_id"), Integer))
                    Else
                        _sampleIdCache.Add(sys_sample_code, -1)
                    End If
                Else
                    _sampleIdCache.Add(sys_sample_code, -1)
                End If
            End If
        End If
        Return _sampleIdCache(sys_sample_code)
    End Function


    ''' <summary>
    ''' Same lookup as FindQCSampleId, keyed on the row's sys_sample_code.
    ''' </summary>
    Public Function FindSampleId(ByVal eddRow As DataRow) As Integer
        Dim sys_sample_code As String = eddRow("sys_sample_code").ToString()
        If Not _sampleIdCache.ContainsKey(sys_sample_code) Then
            Dim sql As String = String.Format("select sample_id from dt_sample where facility_id={0} and sys_sample_code='{1}'", Efd.package.Connection.FacilityId, sys_sample_code.ToString().Replace("'", "''"))
            Dim o As Object = Efd.package.Connection.ExecuteScalar(sql)
            If o IsNot Nothing AndAlso o IsNot DBNull.Value Then
                _sampleIdCache.Add(sys_sample_code, CType(o, Integer))
            Else
                ' The package may have no dt_sample table, in which case an unknown code resolves
                ' straight to -1.
                If CType(Efd.package, DataSet).Tables.Contains("dt_sample") Then
                    Dim rows() As DataRow = CType(Efd.package, DataSet).Tables("dt_sample").Select(String.Format("facility_id={0} and sys_sample_code='{1}'", Efd.package.Connection.FacilityId, sys_sample_code.ToString().Replace("'", "''")))
                    If rows.Length > 0 Then
                        _sampleIdCache.Add(sys_sample_code, CType(rows(0)("sample_id"), Integer))
                    Else
                        _sampleIdCache.Add(sys_sample_code, -1)
                    End If
                Else
                    _sampleIdCache.Add(sys_sample_code, -1)
                End If
            End If
        End If
        Return _sampleIdCache(sys_sample_code)
    End Function

    ''' <summary>
    ''' Create-mode wrapper for GetCOCMagId. The COC id and sample id inside it are still looked up
    ''' without create.
    ''' </summary>
    Public Function GetCreateCOCMagId(ByVal eddrow As DataRow) As Integer
        Return GetCOCMagId(eddrow, True)
    End Function

    'Returns an existing coc_mag_id from the cache or the package dataset
    'Does not create a new id. Logs an error if no id has been found
    Public Function GetCOCMagId(ByVal eddrow As DataRow) As Integer
        Return GetCOCMagId(eddrow, False)
    End Function


    'Returns an existing coc_mag_id or creates a new one based on the "create" parameter
    Public Function GetCOCMagId(ByVal eddrow As DataRow, ByVal create As Boolean) As Integer
        ' Both parts are resolved without create, so an unknown COC or sample puts -1 into the key
        ' (e.g. "-1-40-ABC") and into the filter below.
        Dim cocId As Integer = Me.GetCOCId(eddrow)
        Dim sampleID As Integer = Me.FindSampleId(eddrow)
        Dim mag = eddrow("method_analyte_group_code").ToString()
        ' The key text matches the preload format, e.g. coc 12, sample 40 and code "ABC" give
        ' "12-40-ABC". Reading CocMagIdsCache here runs the preload first if needed.
        Dim cacheKey As String = String.Format("{0}-{1}-{2}", cocId, sampleID, mag)
        ' A cached -1 is removed in create mode, so the lookup is retried and an id can be
        ' allocated.
        If (create AndAlso CocMagIdsCache.ContainsKey(cacheKey) AndAlso CocMagIdsCache(cacheKey) = -1) Then
            CocMagIdsCache.Remove(cacheKey) 'try again to create
        End If
        If Not Me.CocMagIdsCache.ContainsKey(cacheKey) Then
            ' An empty code also matches rows whose group code is null, so the filter ends
            ' "(method_analyte_group_code='' or method_analyte_group_code is null)". This mirrors
            ' the preload, which stores null codes under empty text.
            Dim npc = If(String.IsNullOrEmpty(mag), " or method_analyte_group_code is null", String.Empty)
            Dim filter As String = String.Format("facility_id={0} and chain_of_custody_id={1} and sample_id={2} and (method_analyte_group_code='{3}'{4})", Efd.package.Connection.FacilityId, cocId, sampleID, mag.Replace("'", "''"), npc)
            ' Only the package table is searched here; database rows reach the cache through the
            ' preload.
            Dim rows() As DataRow = CType(Efd.package, DataSet).Tables("dt_chain_of_custody_mag").Select(filter)
            If rows.Length > 0 Then
                Me.CocMagIdsCache.Add(cacheKey, CType(rows(0)("chain_of_custody_mag_id"), Integer))
            ElseIf create Then
                ' Assigning through the indexer adds the new id under the key. No
                ' dt_chain_of_custody_mag row is written here.
                CocMagIdsCache(cacheKey) = Efd.package.Connection.NewId(SyreRa.Common.Data.Connection.Ids.dt_chain_of_custody_mag)
            Else
                SyreRa.Common.log4net.GetLogger(GetType(EDGE_Handler)).[Error]("Unable to find coc_mag_id for: (COCId-SAMPLEID-MAG)" + cacheKey.ToString())

                ' Cached as -1 after logging, so the error is reported once per key until a create
                ' call replaces it.
                Me.CocMagIdsCache.Add(cacheKey, -1)
            End If
        End If
        Return CocMagIdsCache(cacheKey)
    End Function

    ''' <summary>
    ''' Always yields an id: one from the preload or an earlier call, otherwise a newly allocated
    ''' dt_chain_of_custody_mag_member id. The mag id is looked up without create, so an
    ''' unresolvable mag puts -1 into the key.
    ''' </summary>
    Public Function CreateCOCMagMemberId(ByVal eddRow As DataRow) As Integer
        Dim coc_id As Integer = Me.GetCOCId(eddRow)
        Dim coc_mag_id As Integer = Me.GetCOCMagId(eddRow)
        Dim casrn = eddRow.Item("cas_rn").ToString

        ' Null columns become empty text through ToString, which is how the preload writes nulls.
        ' A database row and an EDD row for the same member therefore produce one key, e.g.
        ' "12-77-A-M-T-".
        Dim cache_key As String = String.Format("{0}-{1}-{2}-{3}-{4}-{5}", coc_id, coc_mag_id, casrn, eddRow.Item("analytic_method").ToString(), eddRow.Item("total_or_dissolved").ToString(), eddRow.Item("spm_contract_method_id").ToString())


        If Not Me.CocMagMembersIdsCache.ContainsKey(cache_key) Then
            Me.CocMagMembersIdsCache.Add(cache_key, Efd.package.Connection.NewId(SyreRa.Common.Data.Connection.Ids.dt_chain_of_custody_mag_member))
        End If
        Return CocMagMembersIdsCache(cache_key)


    End Function

    ''' <summary>
    ''' Returns the cached id for the mag and container pair, or allocates one with NewId called
    ''' without a table identifier. The mag id is looked up without create.
    ''' </summary>
    Public Function CreateCOCMagContId(ByVal eddRow As DataRow) As Integer
        Dim container_code As String = eddRow.Item("container_code").ToString
        Dim coc_mag_id As Integer = Me.GetCOCMagId(eddRow)
        Dim cache_key As String = String.Format("{0}-{1}", coc_mag_id, container_code)

        If Not Me.CocMagContIdsCache.ContainsKey(cache_key) Then
            Me.CocMagContIdsCache.Add(cache_key, Efd.package.Connection.NewId())
        End If
        Return CocMagContIdsCache(cache_key)
    End Function


    ''' <summary>
    ''' Column-change handler for survey info rows. The column name is lowercased, and a change to
    ''' any column that feeds sys_sample_code or decides whether it is built triggers a rebuild; all
    ''' other columns are ignored.
    ''' </summary>
    Private Sub CheckSurvey_Info_v2(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        'Things to check for in survey_info v2
        'sys_sample_code is rebuilt when one of its parts changes

        Select Case e.Column.ColumnName.ToLower()
            Case "operator_id"
                EDGE_buildSampleId(e)
            Case "state_code"
                EDGE_buildSampleId(e)
            Case "county_code"
                EDGE_buildSampleId(e)
            Case "sample_date"
                EDGE_buildSampleId(e)
            Case "sample_time"
                EDGE_buildSampleId(e)
            Case "sample_frequency"
                EDGE_buildSampleId(e)
            Case "water_sampler_id", "no_sample_taken"
                EDGE_buildSampleId(e)
            Case Else
        End Select

    End Sub

    Private Sub EDGE_buildSampleId(ByVal e As System.Data.DataColumnChangeEventArgs)

        Dim sdr As DataRow = e.Row

        ' No rebuild happens while data is loading or when the handler is not in EDGE mode, so
        ' loaded sys_sample_code values are kept as they arrive.
        If Not IsLoading AndAlso IsEdge Then
            ' A no_sample_taken value starting with Y or y suppresses the rebuild; a null or any
            ' other value allows it.
            If sdr.IsNull("no_sample_taken") OrElse Not sdr("no_sample_taken").ToString().ToUpper.StartsWith("Y") Then
                Dim d As DateTime
                ' All six parts must be present and sample_date must parse as a date; otherwise
                ' the existing sys_sample_code is left unchanged. sample_time is not read here, so
                ' the time in the code comes from sample_date.
                If Not sdr.IsNull("water_sampler_id") AndAlso
                    Not sdr.IsNull("operator_id") AndAlso
                    Not sdr.IsNull("county_code") AndAlso
                    Not sdr.IsNull("state_code") AndAlso
                    Not sdr.IsNull("sample_date") AndAlso
                    Not sdr.IsNull("sample_frequency") AndAlso
                    DateTime.TryParse(sdr("sample_date").ToString, d) Then


                    ' The format is operator-state-county-MMddyy-HHmm-frequency-sampler, with the
                    ' date as six digits and the time as four 24-hour digits. Setting
                    ' sys_sample_code raises another column change, but that column falls into
                    ' Case Else, so the handler does not loop.
                    sdr("sys_sample_code") = String.Format("{0}-{1}-{2}-{3}-{4}-{5}", sdr("operator_id"),
                                                    sdr("state_code"), sdr("county_code"), d.ToString("MMddyy-HHmm"), sdr("sample_frequency"), sdr("water_sampler_id"))

                End If
            End If
            sdr = Nothing
        End If
    End Sub

#End Region




    ''' <summary>
    ''' AndAlso short-circuits, so FieldCheck runs only when IsLocationParameter is True.
    ''' </summary>
    Public Function HasLocParamFieldCheck(ByVal eddRow As DataRow, ByVal targetRow As DataRow, ByVal field As String) As Boolean

        Return IsLocationParameter() AndAlso FieldCheck(eddRow, targetRow, field)
    End Function

    ''' <summary>
    ''' Unlike HasSysSampleCode, this check ignores no_sample_taken.
    ''' </summary>
    Public Function HasSysSampleCode_Flow(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("sys_sample_code")
    End Function

    ''' <summary>
    ''' Requires a sys_sample_code and a no_sample_taken that is null or starts with n or N. For
    ''' example, "No" passes, while "Yes" and any value starting with another letter fail.
    ''' </summary>
    Public Function HasSysSampleCode(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("sys_sample_code") AndAlso (eddRow.IsNull("no_sample_taken") OrElse eddRow("no_sample_taken").ToString().ToLower().StartsWith("n"))
    End Function
    Public Function HasSysSampleCode_Sub(ByVal eddRow As DataRow) As Boolean
        ' Applies the same test as HasSysSampleCode, then returns the result of
        ' IsLocationParameter_Sub.
        If Not eddRow.IsNull("sys_sample_code") AndAlso (eddRow.IsNull("no_sample_taken") OrElse eddRow("no_sample_taken").ToString().ToLower().StartsWith("n")) Then
            Return Me.IsLocationParameter_Sub()
        End If
        Return False
    End Function

    'Location parameters
    Public Function HasWellName(ByVal eddRow As DataRow) As Boolean

        ' Uses And rather than AndAlso, so IsLocationParameter is evaluated even when well_name is
        ' null; the Boolean result is the same either way.
        Return Not eddRow.IsNull("well_name") And Me.IsLocationParameter

    End Function

    ''' <summary>
    ''' The _Sub variants are gated by IsLocationParameter_Sub instead of IsLocationParameter.
    ''' </summary>
    Public Function HasWellName_Sub(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("well_name") And Me.IsLocationParameter_Sub()

    End Function

    Public Function HasPadName(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("pad_name") And Me.IsLocationParameter

    End Function

    Public Function HasPadName_Sub(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("pad_name") And Me.IsLocationParameter_Sub()

    End Function

    Public Function HasParcelNumber(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("parcel_number") And Me.IsLocationParameter

    End Function

    Public Function HasParcelNumber_Sub(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("parcel_number") And Me.IsLocationParameter_Sub

    End Function

    Public Function HasStateCode(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("state_code") And Me.IsLocationParameter
    End Function

    Public Function HasCountyCode(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("county_code") And Me.IsLocationParameter
    End Function

    Public Function HasSampler(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("sampler") And Me.IsLocationParameter
    End Function

    Public Function HasSampleDate(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("sample_date") And Me.IsLocationParameter
    End Function

    Public Function HasSampleDate_Sub(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("sample_date") And Me.IsLocationParameter_Sub()
    End Function

    Public Function HasSampleTime(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("sample_time") And Me.IsLocationParameter
    End Function

    Public Function HasSampleTime_Sub(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("sample_time") And Me.IsLocationParameter_Sub
    End Function

    ''' <summary>
    ''' Unlike the sample date and time checks above, this one has no location-parameter gate, and
    ''' neither do the checks from here through HasPersonIntervOther.
    ''' </summary>
    Public Function HaSampleFrequency(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("sample_frequency")
    End Function


    Public Function HasWaterSamplerId(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("water_sampler_id")
    End Function

    Public Function HasNoSampleTaken(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("no_sample_taken")
    End Function
    Public Function HasNoSampleDetails(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("no_sample_details")
    End Function
    Public Function HasPersonInterviewed(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("person_interviewed")
    End Function
    Public Function HasPersonIntervOther(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("person_interv_other")
    End Function

    ''' <summary>
    ''' Each contact name, address and phone check from here through HasOtherPhoneNumber is gated by
    ''' IsLocationParameter with the same non-short-circuit And.
    ''' </summary>
    Public Function HasName(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("name") And Me.IsLocationParameter
    End Function

    Public Function HasAddress1(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("address1") And Me.IsLocationParameter
    End Function

    Public Function HasCity(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("city") And Me.IsLocationParameter
    End Function
    Public Function HasState(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("state") And Me.IsLocationParameter
    End Function
    Public Function HasPostalCode(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("postal_code") And Me.IsLocationParameter
    End Function
    Public Function HasPhoneNumber(ByVal eddRow As DataRow) As Boolean

        Return Not eddRow.IsNull("phone_number") And Me.IsLocationParameter
    End Function

    Public Function HasOtherName(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("other_name") And Me.IsLocationParameter
    End Function

    Public Function HasOtherAddress1(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("other_address1") And Me.IsLocationParameter
    End Function

    Public Function HasOtherCity(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("other_city") And Me.IsLocationParameter
    End Function

    Public Function HasOtherState(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("other_state") And Me.IsLocationParameter
    End Function
    Public Function HasOtherPostalCode(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("other_postal_code") And Me.IsLocationParameter
    End Function
    Public Function HasOtherPhoneNumber(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("other_phone_number") And Me.IsLocationParameter
    End Function

    ''' <summary>
    ''' The reported and observed condition checks test the column alone, with no location-parameter
    ''' gate.
    ''' </summary>
    Public Function HasReportedStaining(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reported_staining")
    End Function
    Public Function HasReportedOdor(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reported_odor")
    End Function
    Public Function HasReportedCloudiness(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reported_cloudiness")
    End Function
    Public Function HasReportedSheen(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reported_sheen")
    End Function
    Public Function HasReportEffervescence(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("report_effervescence")
    End Function
    Public Function HasReportedTaste(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reported_taste")
    End Function
    Public Function HasObservedStaining(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("observed_staining")
    End Function
    Public Function HasObservedOdor(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("observed_odor")
    End Function
    Public Function HasObservedCloudiness(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("observed_cloudiness")
    End Function

End Class
