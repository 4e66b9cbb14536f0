-- Stand-in for FREBill's Oracle database, which can't be had here: the tables, the directory view
-- (reached through a database link in Oracle) and the OITSHARE packages as PostgreSQL functions.
-- Loaded into a database named oitshare, so that OITSHARE.PACKAGE.PROC reads as
-- database.schema.function. Result columns are quoted in upper case, as Oracle names them.

CREATE SCHEMA odidir_admin;
CREATE SCHEMA fr_ebill_pkg;
CREATE SCHEMA web_lookup_pkg;

-- The ODI directory: who may sign in, by gateway user id.
CREATE TABLE odidir_admin.person (
    person_id        integer PRIMARY KEY,
    person_lname     varchar(40),
    person_fname     varchar(40),
    callania_user_id varchar(30) NOT NULL
);
CREATE VIEW odidir_admin.personnpnodiuser_vw AS
    SELECT person_id, person_lname, person_fname, callania_user_id FROM odidir_admin.person;

-- Billing periods; each begins on a Sunday, so its weeks end on Saturdays.
CREATE TABLE fr_ebill_period (
    prd_from_dte timestamp NOT NULL,
    prd_to_dte   timestamp NOT NULL
);

CREATE FUNCTION fr_ebill_pkg.fr_ebill_weekends_sel()
RETURNS TABLE ("PRD_FROM_DTE" timestamp, "PRD_TO_DTE" timestamp) LANGUAGE sql AS $$
    SELECT prd_from_dte, prd_to_dte FROM fr_ebill_period ORDER BY prd_from_dte
$$;

-- Lookup values by field; FR_EBILL_NCD holds the non-billable reasons.
CREATE TABLE web_lookup (
    field_name  varchar(30) NOT NULL,
    code        varchar(10) NOT NULL,
    description varchar(80),
    PRIMARY KEY (field_name, code)
);

CREATE FUNCTION web_lookup_pkg.get_web_lookup(p_code varchar, p_field_name varchar)
RETURNS TABLE ("CODE" varchar, "DESCRIPTION" varchar) LANGUAGE sql AS $$
    SELECT code, description FROM web_lookup
    WHERE field_name = p_field_name AND (p_code IS NULL OR code = p_code)
    ORDER BY description
$$;

-- Insurance companies by NAIC number.
CREATE TABLE company (
    naic_num     varchar(5) PRIMARY KEY,
    company_name varchar(80) NOT NULL
);

CREATE FUNCTION fr_ebill_pkg.fr_ebill_company_sel(p_naic_num varchar, OUT p_company_name varchar)
LANGUAGE sql AS $$
    SELECT (SELECT company_name FROM company WHERE naic_num = p_naic_num)
$$;

-- An examiner's hours for one week: billable against a company (naic_num) or non-billable for a
-- reason (non_bill_cd).
CREATE TABLE fr_ebill_time (
    examiner_id  varchar(30) NOT NULL,
    week_end_dte timestamp NOT NULL,
    naic_num     varchar(5) REFERENCES company,
    non_bill_cd  varchar(10),
    sun_reg_hrs double precision,
    sun_ot_hrs  double precision,
    mon_reg_hrs double precision,
    mon_ot_hrs  double precision,
    tue_reg_hrs double precision,
    tue_ot_hrs  double precision,
    wed_reg_hrs double precision,
    wed_ot_hrs  double precision,
    thu_reg_hrs double precision,
    thu_ot_hrs  double precision,
    fri_reg_hrs double precision,
    fri_ot_hrs  double precision,
    sat_reg_hrs double precision,
    sat_ot_hrs  double precision,
    travel_exp   double precision,
    row_ins_uid  varchar(30),
    row_ins_dte  timestamp DEFAULT now(),
    row_upd_uid  varchar(30),
    row_upd_dte  timestamp
);

-- p_retval is the number of rows written.
CREATE FUNCTION fr_ebill_pkg.fr_ebill_time_ins(
    p_examiner_id varchar, p_week_end_dte timestamp, p_naic_num varchar, p_non_bill_cd varchar,
    p_sun_reg_hrs double precision, p_sun_ot_hrs double precision,
    p_mon_reg_hrs double precision, p_mon_ot_hrs double precision,
    p_tue_reg_hrs double precision, p_tue_ot_hrs double precision,
    p_wed_reg_hrs double precision, p_wed_ot_hrs double precision,
    p_thu_reg_hrs double precision, p_thu_ot_hrs double precision,
    p_fri_reg_hrs double precision, p_fri_ot_hrs double precision,
    p_sat_reg_hrs double precision, p_sat_ot_hrs double precision,
    p_travel_exp double precision, p_row_ins_uid varchar, OUT p_retval numeric)
LANGUAGE plpgsql AS $$
BEGIN
    INSERT INTO fr_ebill_time (examiner_id, week_end_dte, naic_num, non_bill_cd,
        sun_reg_hrs, sun_ot_hrs, mon_reg_hrs, mon_ot_hrs, tue_reg_hrs, tue_ot_hrs, wed_reg_hrs, wed_ot_hrs, thu_reg_hrs, thu_ot_hrs, fri_reg_hrs, fri_ot_hrs, sat_reg_hrs, sat_ot_hrs, travel_exp, row_ins_uid)
    VALUES (p_examiner_id, p_week_end_dte, p_naic_num, p_non_bill_cd,
        p_sun_reg_hrs, p_sun_ot_hrs, p_mon_reg_hrs, p_mon_ot_hrs, p_tue_reg_hrs, p_tue_ot_hrs, p_wed_reg_hrs, p_wed_ot_hrs, p_thu_reg_hrs, p_thu_ot_hrs, p_fri_reg_hrs, p_fri_ot_hrs, p_sat_reg_hrs, p_sat_ot_hrs, p_travel_exp, p_row_ins_uid);
    GET DIAGNOSTICS p_retval = ROW_COUNT;
END
$$;

CREATE FUNCTION fr_ebill_pkg.fr_ebill_time_upd(
    p_examiner_id varchar, p_week_end_dte timestamp, p_naic_num varchar, p_non_bill_cd varchar,
    p_sun_reg_hrs double precision, p_sun_ot_hrs double precision,
    p_mon_reg_hrs double precision, p_mon_ot_hrs double precision,
    p_tue_reg_hrs double precision, p_tue_ot_hrs double precision,
    p_wed_reg_hrs double precision, p_wed_ot_hrs double precision,
    p_thu_reg_hrs double precision, p_thu_ot_hrs double precision,
    p_fri_reg_hrs double precision, p_fri_ot_hrs double precision,
    p_sat_reg_hrs double precision, p_sat_ot_hrs double precision,
    p_travel_exp double precision, p_row_upd_uid varchar, OUT p_retval numeric)
LANGUAGE plpgsql AS $$
BEGIN
    UPDATE fr_ebill_time SET
        sun_reg_hrs = p_sun_reg_hrs, sun_ot_hrs = p_sun_ot_hrs,
        mon_reg_hrs = p_mon_reg_hrs, mon_ot_hrs = p_mon_ot_hrs,
        tue_reg_hrs = p_tue_reg_hrs, tue_ot_hrs = p_tue_ot_hrs,
        wed_reg_hrs = p_wed_reg_hrs, wed_ot_hrs = p_wed_ot_hrs,
        thu_reg_hrs = p_thu_reg_hrs, thu_ot_hrs = p_thu_ot_hrs,
        fri_reg_hrs = p_fri_reg_hrs, fri_ot_hrs = p_fri_ot_hrs,
        sat_reg_hrs = p_sat_reg_hrs, sat_ot_hrs = p_sat_ot_hrs,
        travel_exp = p_travel_exp, row_upd_uid = p_row_upd_uid, row_upd_dte = now()
    WHERE examiner_id = p_examiner_id AND week_end_dte = p_week_end_dte
        AND naic_num IS NOT DISTINCT FROM p_naic_num AND non_bill_cd IS NOT DISTINCT FROM p_non_bill_cd;
    GET DIAGNOSTICS p_retval = ROW_COUNT;
END
$$;

CREATE FUNCTION fr_ebill_pkg.fr_ebill_time_billable_sel(p_examiner_id varchar, p_week_end_dte timestamp, p_naic_num varchar)
RETURNS TABLE ("COMPANY_NAME" varchar, "NAIC_NUM" varchar, "SUN_REG_HRS" double precision, "SUN_OT_HRS" double precision, "MON_REG_HRS" double precision, "MON_OT_HRS" double precision, "TUE_REG_HRS" double precision, "TUE_OT_HRS" double precision, "WED_REG_HRS" double precision, "WED_OT_HRS" double precision, "THU_REG_HRS" double precision, "THU_OT_HRS" double precision, "FRI_REG_HRS" double precision, "FRI_OT_HRS" double precision, "SAT_REG_HRS" double precision, "SAT_OT_HRS" double precision, "TRAVEL_EXP" double precision)
LANGUAGE sql AS $$
    SELECT c.company_name, t.naic_num, t.sun_reg_hrs, t.sun_ot_hrs, t.mon_reg_hrs, t.mon_ot_hrs, t.tue_reg_hrs, t.tue_ot_hrs, t.wed_reg_hrs, t.wed_ot_hrs, t.thu_reg_hrs, t.thu_ot_hrs, t.fri_reg_hrs, t.fri_ot_hrs, t.sat_reg_hrs, t.sat_ot_hrs, t.travel_exp
    FROM fr_ebill_time t JOIN company c ON c.naic_num = t.naic_num
    WHERE t.examiner_id = p_examiner_id AND t.week_end_dte = p_week_end_dte
        AND (p_naic_num IS NULL OR t.naic_num = p_naic_num)
    ORDER BY c.company_name
$$;

CREATE FUNCTION fr_ebill_pkg.fr_ebill_time_non_billable_sel(p_examiner_id varchar, p_week_end_dte timestamp, p_non_bill_cd varchar)
RETURNS TABLE ("DESCRIPTION" varchar, "NON_BILL_CD" varchar, "SUN_REG_HRS" double precision, "MON_REG_HRS" double precision, "TUE_REG_HRS" double precision, "WED_REG_HRS" double precision, "THU_REG_HRS" double precision, "FRI_REG_HRS" double precision, "SAT_REG_HRS" double precision, "TRAVEL_EXP" double precision)
LANGUAGE sql AS $$
    SELECT l.description, t.non_bill_cd, t.sun_reg_hrs, t.mon_reg_hrs, t.tue_reg_hrs, t.wed_reg_hrs, t.thu_reg_hrs, t.fri_reg_hrs, t.sat_reg_hrs, t.travel_exp
    FROM fr_ebill_time t LEFT JOIN web_lookup l ON l.field_name = 'FR_EBILL_NCD' AND l.code = t.non_bill_cd
    WHERE t.examiner_id = p_examiner_id AND t.week_end_dte = p_week_end_dte AND t.non_bill_cd IS NOT NULL
        AND (p_non_bill_cd IS NULL OR t.non_bill_cd = p_non_bill_cd)
    ORDER BY l.description
$$;

-- The week's totals over all the examiner's rows, billable and non-billable.
CREATE FUNCTION fr_ebill_pkg.fr_ebill_totals_sel(p_examiner_id varchar, p_week_end_dte timestamp)
RETURNS TABLE ("SUN_REG_HRS" double precision, "SUN_OT_HRS" double precision, "MON_REG_HRS" double precision, "MON_OT_HRS" double precision, "TUE_REG_HRS" double precision, "TUE_OT_HRS" double precision, "WED_REG_HRS" double precision, "WED_OT_HRS" double precision, "THU_REG_HRS" double precision, "THU_OT_HRS" double precision, "FRI_REG_HRS" double precision, "FRI_OT_HRS" double precision, "SAT_REG_HRS" double precision, "SAT_OT_HRS" double precision, "TOTAL_HRS" double precision, "TRAVEL_EXP" double precision)
LANGUAGE sql AS $$
    SELECT sum(sun_reg_hrs), sum(sun_ot_hrs), sum(mon_reg_hrs), sum(mon_ot_hrs), sum(tue_reg_hrs), sum(tue_ot_hrs), sum(wed_reg_hrs), sum(wed_ot_hrs), sum(thu_reg_hrs), sum(thu_ot_hrs), sum(fri_reg_hrs), sum(fri_ot_hrs), sum(sat_reg_hrs), sum(sat_ot_hrs),
        sum(coalesce(sun_reg_hrs, 0) + coalesce(sun_ot_hrs, 0) + coalesce(mon_reg_hrs, 0) + coalesce(mon_ot_hrs, 0) + coalesce(tue_reg_hrs, 0) + coalesce(tue_ot_hrs, 0) + coalesce(wed_reg_hrs, 0) + coalesce(wed_ot_hrs, 0) + coalesce(thu_reg_hrs, 0) + coalesce(thu_ot_hrs, 0) + coalesce(fri_reg_hrs, 0) + coalesce(fri_ot_hrs, 0) + coalesce(sat_reg_hrs, 0) + coalesce(sat_ot_hrs, 0)), sum(travel_exp)
    FROM fr_ebill_time
    WHERE examiner_id = p_examiner_id AND week_end_dte = p_week_end_dte
$$;

INSERT INTO odidir_admin.person VALUES
    (1, 'Smith', 'Jane', 'jsmith'),
    (2, 'Doe', 'John', 'jdoe'),
    (3, 'Brown', 'Ann', 'abrown');

INSERT INTO fr_ebill_period VALUES
    ('2026-11-01', '2026-11-28'),
    ('2026-11-29', '2026-12-26'),
    ('2026-12-27', '2027-01-30');

INSERT INTO web_lookup VALUES
    ('FR_EBILL_NCD', 'ADM', 'Administrative'),
    ('FR_EBILL_NCD', 'TRN', 'Training'),
    ('FR_EBILL_NCD', 'HOL', 'Holiday'),
    ('FR_EBILL_NCD', 'VAC', 'Vacation'),
    ('FR_EBILL_NCD', 'SCK', 'Sick Leave');

INSERT INTO company VALUES
    ('12345', 'Buckeye Mutual Insurance Company'),
    ('23456', 'Lake Erie Casualty Company'),
    ('34567', 'Scioto Life Insurance Company');
