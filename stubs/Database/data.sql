-- Stand-in data: one facility with a planned field task at two wells.
insert into dt_facility (facility_id, facility_code, facility_name, state, coord_type_code, elev_unit) values (1, 'FAC1', 'North Plant', 'TX', 'LL', 'ft');
insert into dt_location values (1, 'MW-1', 'Monitoring well 1', 'MW', 'north fence'), (1, 'MW-2', 'Monitoring well 2', 'MW', 'south fence');
insert into dt_well values (1, 'MW-1', 101.5, 2), (1, 'MW-2', 99.25, 4);
insert into dt_lithology values (1, 'MW-1', 0, 5, 'CL'), (1, 'MW-1', 5, 12, 'SP');
insert into dt_task values (1, 'T-2024-Q1', 'First quarter sampling', '2024-01-15');
insert into dt_planned_sample values (1, 11, 'MW-1-20240115', null, 'MW-1 Q1', 'WG', 'N', 'FIELD', '2024-01-15 10:00', 'MW-1', 'JD', 'ACME', 'T-2024-Q1'),
  (1, 12, 'MW-2-20240115', null, 'MW-2 Q1', 'WG', 'N', 'FIELD', '2024-01-15 11:30', 'MW-2', 'JD', 'ACME', 'T-2024-Q1');
insert into dt_sample_plan_contract_method values (7, 'SM2320B', 'NONE', 'LAB1');
insert into dt_planned_test values (1, 11, 7, 'FIELD_PARAMS'), (1, 12, 7, 'FIELD_PARAMS');
insert into rt_mth_anl_group values ('FIELD_PARAMS', 'Field');
insert into rt_mth_anl_group_member values ('FIELD_PARAMS', 'PH'), ('FIELD_PARAMS', 'TEMP');
insert into rt_analyte values ('PH', 'pH'), ('TEMP', 'Temperature');
insert into rt_company values ('ACME', 'Acme Environmental');
insert into dt_equipment values (1, 'YSI-01', 'Water quality meter');
insert into dt_action_level values ('EDGE_FIELD', 'Purging', 'Standard purging');
