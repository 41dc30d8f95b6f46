-- Medical records: patients, doctors, reasons and the movements of their charts.
CREATE TABLE IF NOT EXISTS patient (pt_no varchar(20) PRIMARY KEY, ptc_ptname varchar(100) NOT NULL);
CREATE TABLE IF NOT EXISTS doctor (do_code varchar(20) PRIMARY KEY, dctr_name varchar(100) NOT NULL);
CREATE TABLE IF NOT EXISTS reason (rsc_code varchar(20) PRIMARY KEY, rsc_desc varchar(200) NOT NULL);
CREATE TABLE IF NOT EXISTS chart_detail (
    chd_id serial PRIMARY KEY,
    pt_no varchar(20) NOT NULL REFERENCES patient,
    typ varchar(2) NOT NULL CHECK (typ IN ('OP', 'IP')),
    do_code varchar(20) REFERENCES doctor,
    descr varchar(200),
    rsc_code varchar(20) REFERENCES reason,
    chd_out timestamp NOT NULL,
    chd_in timestamp
);
