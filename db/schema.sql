-- Schema of the outpatient visit-closing page (PostgreSQL), with the reference rows its jobs need.

-- The page's criteria truncate the visit date as Oracle does.
CREATE FUNCTION trunc(timestamp) RETURNS date AS 'SELECT $1::date' LANGUAGE sql IMMUTABLE;

CREATE TABLE hospital (
    ho_code    varchar(10) PRIMARY KEY,
    ho_name    varchar(100) NOT NULL,
    ho_decimal integer NOT NULL          -- decimal places of amounts
);

CREATE TABLE hospital_settings (
    web_image_path varchar(200) NOT NULL
);

CREATE TABLE users (
    us_code  varchar(10) PRIMARY KEY,
    usc_name varchar(100) NOT NULL,
    ho_code  varchar(10) NOT NULL REFERENCES hospital
);

CREATE TABLE menu (
    cmenu_uniqueid varchar(50) PRIMARY KEY,
    cmenu_name     varchar(100) NOT NULL,
    cmenu_module   varchar(10) NOT NULL,
    cmenu_type     char(1) NOT NULL
);

-- The menu entries (rights) each user holds in a hospital.
CREATE TABLE user_menu (
    us_code        varchar(10) NOT NULL REFERENCES users,
    ho_code        varchar(10) NOT NULL REFERENCES hospital,
    cmenu_uniqueid varchar(50) NOT NULL REFERENCES menu,
    PRIMARY KEY (us_code, ho_code, cmenu_uniqueid)
);

CREATE TABLE doctor (
    do_code varchar(10) PRIMARY KEY,
    do_name varchar(100) NOT NULL
);

CREATE TABLE patient (
    pt_no      varchar(10) PRIMARY KEY,  -- 'PT' and eight digits
    sac_alias  varchar(10) NOT NULL DEFAULT '',
    ptc_ptname varchar(100) NOT NULL,
    pt_photo   varchar(200) NOT NULL DEFAULT ''
);

CREATE TABLE closing_reason (
    rs_code  varchar(10) PRIMARY KEY,
    rsc_desc varchar(100) NOT NULL
);

-- A visit, made by a user; it waits in the pending list until it is closed.
CREATE TABLE op_visit (
    vsc_slno        varchar(20) PRIMARY KEY,
    us_code         varchar(10) NOT NULL REFERENCES users,
    vsc_closed      char(1) NOT NULL DEFAULT 'N',
    vsc_authremarks varchar(500)
);

-- The visit's detail: hospital, patient, doctor, date, and a close that someone prepared.
CREATE TABLE op_visit_detail (
    vsd_slno          varchar(20) PRIMARY KEY,
    vsc_slno          varchar(20) NOT NULL REFERENCES op_visit,
    vsc_mhcode        varchar(10) NOT NULL REFERENCES hospital,
    pt_no             varchar(10) NOT NULL REFERENCES patient,
    do_code           varchar(10) NOT NULL REFERENCES doctor,
    vsd_date          timestamp NOT NULL,
    vsd_closereason   varchar(10) REFERENCES closing_reason,
    vsd_closeremarks  varchar(500),
    vsd_closeprepuser varchar(10) REFERENCES users,
    vsd_closeprepdate timestamp
);

-- Bills of a visit; a bill is collected once it has a receipt number.
CREATE TABLE op_bill (
    rp_no    varchar(20) PRIMARY KEY,
    vsc_slno varchar(20) NOT NULL REFERENCES op_visit,
    pt_no    varchar(10) NOT NULL REFERENCES patient,
    do_code  varchar(10) NOT NULL REFERENCES doctor,
    rp_type  varchar(50) NOT NULL,
    rpd_date timestamp NOT NULL,
    counter  varchar(20) NOT NULL,
    netamt   numeric(14, 3) NOT NULL,
    insured  char(1) NOT NULL DEFAULT 'N',
    us_code  varchar(10) NOT NULL REFERENCES users,
    rpc_slno varchar(20)
);

-- Close entries: one per receipt of a closed visit, or one when it has none.
CREATE TABLE op_visit_close (
    vcl_slno       serial PRIMARY KEY,
    vsc_slno       varchar(20) NOT NULL REFERENCES op_visit,
    vsd_slno       varchar(20),
    mhcode         varchar(10),
    do_code        varchar(10),
    pt_no          varchar(10),
    rpc_cnt        varchar(20),
    rpc_code       varchar(20),
    rpc_slno       varchar(20),
    opcslno_cash   varchar(10),
    opcslno_credit varchar(10),
    reason         varchar(10),
    remarks        varchar(500),
    closed_uscode  varchar(10),
    closed_date    timestamp NOT NULL,
    ip             varchar(50),
    bill_status    char(1)
);

INSERT INTO hospital (ho_code, ho_name, ho_decimal) VALUES ('H01', 'City Hospital', 3);

INSERT INTO hospital_settings (web_image_path) VALUES ('../Img');

INSERT INTO menu (cmenu_uniqueid, cmenu_name, cmenu_module, cmenu_type)
VALUES ('ALLOW_VISIT_CLOSE', 'Allow visit close', 'OP', 'S');

INSERT INTO closing_reason (rs_code, rsc_desc) VALUES
    ('R01', 'Consultation completed'),
    ('R02', 'Patient did not turn up'),
    ('R03', 'Visit entered by mistake'),
    ('R04', 'Referred to another hospital');
