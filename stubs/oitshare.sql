-- Stand-in for FREBill's Oracle database, which can't be had here: the tables, the directory view
-- (reached through a database link in Oracle) and the OITSHARE packages as PostgreSQL functions.
-- Loaded into a database named oitshare, so that OITSHARE.PACKAGE.PROC reads as
-- database.schema.function. Result columns are quoted in upper case, as Oracle names them.

CREATE SCHEMA odidir_admin;
CREATE SCHEMA fr_ebill_pkg;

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

INSERT INTO odidir_admin.person VALUES
    (1, 'Smith', 'Jane', 'jsmith'),
    (2, 'Doe', 'John', 'jdoe'),
    (3, 'Brown', 'Ann', 'abrown');

INSERT INTO fr_ebill_period VALUES
    ('2026-11-01', '2026-11-28'),
    ('2026-11-29', '2026-12-26'),
    ('2026-12-27', '2027-01-30');
