-- Stand-in for the host database: the tables and views the 002 handler's SQL reads, and the id sequences of Connection.NewId.
create table dt_facility (facility_id integer primary key, facility_code text, facility_name text, prp_agency text, data_provider text,
  facility_type text, program_code text, address_1 text, address_2 text, city text, county text, state text, country text, postal_code text,
  coord_type_code text, phone_number text, alt_phone_number text, fax_number text, email_address text, remark text, client text,
  identifier text, sys_region_code text, project_manager text, coord_unit text, elev_unit text);
create table dt_location (facility_id integer, sys_loc_code text, loc_name text, loc_type text, loc_desc text);
create view vw_location as select * from dt_location;
create table dt_well (facility_id integer, sys_loc_code text, top_casing_elev numeric, well_diameter numeric);
create table dt_lithology (facility_id integer, sys_loc_code text, start_depth numeric, end_depth numeric, geo_unit_code_1 text);
create table dt_task (facility_id integer, task_code text, task_desc text, start_date timestamp);
create table dt_planned_sample (facility_id integer, sample_id integer, sys_sample_code text, parent_sample_code text, sample_name text,
  matrix_code text, sample_type_code text, sample_source text, sample_date timestamp, sys_loc_code text, sampler text,
  sampling_company_code text, task_code text);
create table dt_planned_test (facility_id integer, sample_id integer, contract_method_id integer, mth_anl_group_code text);
create table dt_sample_plan_contract_method (contract_method_id integer, analytic_method text, preservative text, contractor_code text);
create table rt_mth_anl_group (method_analyte_group_code text, group_type text);
create table rt_mth_anl_group_member (method_analyte_group_code text, cas_rn text);
create table rt_analyte (cas_rn text, chemical_name text);
create table rt_company (company_code text, company_name text);
create table st_config (config_section text, config_key text, object_type text, object_value text, string_value text);
create table dt_equipment (facility_id integer, equipment_code text, equipment_type text);
create table dt_action_level (action_level_code text, action_level_type text, action_level_desc text);
create table dt_sample (facility_id integer, sample_id integer, sys_sample_code text, sample_date timestamp, sys_loc_code text);
create table dt_chain_of_custody (facility_id integer, chain_of_custody_id integer, chain_of_custody text);
create table dt_chain_of_custody_mag (facility_id integer, chain_of_custody_id integer, sample_id integer, method_analyte_group_code text, chain_of_custody_mag_id integer);
create table dt_chain_of_custody_mag_member (facility_id integer, chain_of_custody_id integer, chain_of_custody_mag_id integer, cas_rn text,
  analytic_method text, total_or_dissolved text, spm_contract_method_id integer, chain_of_custody_mag_member_id integer);
create table dt_chain_of_custody_mag_cont (facility_id integer, chain_of_custody_mag_id integer, container_code text, chain_of_custody_mag_cont_id integer);
create table dt_logger (facility_id integer, logger_id integer, logger_code text, sys_loc_code text);
create table dt_logger_series (facility_id integer, logger_series_id integer, logger_id integer, series_name text,
  custom_field_1 text, custom_field_2 text, custom_field_3 text, custom_field_4 text, custom_field_5 text);
create table dt_logger_datum (logger_series_id integer, datum_utc_dt timestamp, datum_value numeric);
create table dt_measure_datum (sys_loc_code text, datum_value numeric, start_date timestamp);
create table dt_note (note_id integer, note_title text, created_date timestamp);
create sequence id_default start 1000;
create sequence id_sample start 1000;
create sequence id_facility start 1000;
create sequence id_dt_chain_of_custody start 1000;
create sequence id_dt_chain_of_custody_mag start 1000;
create sequence id_dt_chain_of_custody_mag_member start 1000;
create sequence id_loggerseriesid start 1000;
create sequence id_31 start 1000;
