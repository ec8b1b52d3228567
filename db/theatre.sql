-- Schema and sample data of the Theatre Parameter page. Loading it again starts afresh.
DROP TABLE IF EXISTS ns_param, th_medical_store, medical_store, lab_counter, pharmacy_counter,
    pharmacy, outlet, hospital, fee_service CASCADE;

CREATE TABLE fee_service (
    sv_code  varchar(10) PRIMARY KEY,
    svc_desc varchar(100) NOT NULL
);

-- One row a hospital with its theatre settings.
CREATE TABLE hospital (
    mh_code                        varchar(10) PRIMARY KEY,
    mhc_desc                       varchar(100) NOT NULL,
    mhc_def_thoucode               varchar(10),
    mhn_theatquerybackdays         integer,
    mhn_theateditblockdays         integer,
    mhc_thchangeoutlet             char(1),
    mhc_theatenablepatientreg      char(1) NOT NULL DEFAULT 'N',
    mhc_theatanaestreq             char(1) NOT NULL DEFAULT 'N',
    mhc_thallownonconfirmsurgreq   char(1) NOT NULL DEFAULT 'N',
    mhc_theatdiagreq               char(1) NOT NULL DEFAULT 'N',
    mhc_theatpaytype               char(1) NOT NULL DEFAULT 'N',
    mhc_chksurgeonavailabiliity    char(1) NOT NULL DEFAULT 'N',
    mhc_chkanaesthavailabiliity    char(1) NOT NULL DEFAULT 'N',
    mhc_chkcirnurseavailabiliity   char(1) NOT NULL DEFAULT 'N',
    mhc_chkequipavailabiliity      char(1) NOT NULL DEFAULT 'N',
    mhc_chkscrupnurseavailabiliity char(1) NOT NULL DEFAULT 'N',
    mhc_surgeonaprovalreqd         char(1) NOT NULL DEFAULT 'N',
    mhc_anaesthaprovalreqd         char(1) NOT NULL DEFAULT 'N',
    mhc_equipmentaprovalreqd       char(1) NOT NULL DEFAULT 'N',
    mhc_circulnsaprovalreqd        char(1) NOT NULL DEFAULT 'N',
    mhc_scrupnsaprovalreqd         char(1) NOT NULL DEFAULT 'N',
    mhc_ersmstoanesth              char(1) NOT NULL DEFAULT 'N',
    mhc_ersmstosurgeon             char(1) NOT NULL DEFAULT 'N',
    mhc_ersmstonurse               char(1) NOT NULL DEFAULT 'N',
    mhc_sternalenable              char(1) NOT NULL DEFAULT 'N',
    mhc_thsreqadmntype             char(1) NOT NULL DEFAULT 'N',
    mhc_thsreqotherdetails         char(1) NOT NULL DEFAULT 'N',
    mhn_pendresouraprvlhrs         integer NOT NULL DEFAULT 12,
    mhc_allowsummarysurgfee        char(1) NOT NULL DEFAULT 'N',
    mhc_surgeonfee                 varchar(10) REFERENCES fee_service,
    mhc_anaesthfee                 varchar(10) REFERENCES fee_service,
    mhc_anaesthcharge              varchar(10) REFERENCES fee_service
);

-- Theatre ("T") and lab ("L") outlets.
CREATE TABLE outlet (
    ou_code  varchar(10) PRIMARY KEY,
    ouc_desc varchar(100) NOT NULL,
    ouc_type char(1) NOT NULL,
    mh_code  varchar(10) NOT NULL REFERENCES hospital
);

CREATE TABLE pharmacy (
    ph_code  varchar(10) PRIMARY KEY,
    phc_name varchar(100) NOT NULL,
    mh_code  varchar(10) NOT NULL REFERENCES hospital
);

CREATE TABLE pharmacy_counter (
    pc_code  varchar(10) PRIMARY KEY,
    pcc_desc varchar(100) NOT NULL,
    ph_code  varchar(10) NOT NULL REFERENCES pharmacy,
    mh_code  varchar(10) NOT NULL REFERENCES hospital
);

CREATE TABLE lab_counter (
    cn_code  varchar(10) PRIMARY KEY,
    cnc_desc varchar(100) NOT NULL,
    mh_code  varchar(10) NOT NULL REFERENCES hospital
);

CREATE TABLE medical_store (
    st_code  varchar(10) PRIMARY KEY,
    psc_desc varchar(100) NOT NULL
);

-- The medical stores chosen on the page.
CREATE TABLE th_medical_store (
    st_code varchar(10) PRIMARY KEY REFERENCES medical_store
);

-- The outlet rows: pharmacy, counters, lab, surgery and idle time of a theatre outlet.
CREATE TABLE ns_param (
    ns_key        serial PRIMARY KEY,
    mh_code       varchar(10) NOT NULL REFERENCES hospital,
    ou_code       varchar(10) NOT NULL REFERENCES outlet,
    ph_code       varchar(10) REFERENCES pharmacy,
    pc_code       varchar(10) REFERENCES pharmacy_counter,
    ou_labcode    varchar(10) REFERENCES outlet,
    cn_code       varchar(10) REFERENCES lab_counter,
    tc_needthrate char(1),
    nsn_idletime  integer
);

INSERT INTO fee_service VALUES
    ('SV01', 'Surgeon Consultation Fee'),
    ('SV02', 'Anesthesiologist Visit Fee'),
    ('SV03', 'Anesthesia Gas Charges'),
    ('SV04', 'Assistant Surgeon Fee'),
    ('SV05', 'Recovery Room Charges');

INSERT INTO hospital (mh_code, mhc_desc, mhc_def_thoucode, mhn_theatquerybackdays, mhn_theateditblockdays,
    mhc_theatenablepatientreg, mhc_theatanaestreq, mhc_theatdiagreq, mhc_chksurgeonavailabiliity,
    mhc_surgeonaprovalreqd, mhc_ersmstosurgeon, mhc_sternalenable, mhn_pendresouraprvlhrs,
    mhc_allowsummarysurgfee, mhc_surgeonfee, mhc_anaesthfee, mhc_anaesthcharge)
VALUES ('H01', 'City General Hospital', 'T02', 7, 3, 'Y', 'Y', 'Y', 'Y', 'Y', 'Y', 'Y', 24, 'Y', 'SV01', 'SV02', 'SV03');
INSERT INTO hospital (mh_code, mhc_desc, mhc_theatpaytype, mhc_thsreqadmntype) VALUES
    ('H02', 'Riverside Hospital', 'Y', 'Y');

INSERT INTO outlet VALUES
    ('T01', 'Main Theatre', 'T', 'H01'),
    ('T02', 'Cardiac Theatre', 'T', 'H01'),
    ('T03', 'Eye Theatre', 'T', 'H01'),
    ('L01', 'Central Lab', 'L', 'H01'),
    ('L02', 'Pathology Lab', 'L', 'H01'),
    ('T11', 'Riverside Day Surgery', 'T', 'H02'),
    ('L11', 'Riverside Lab', 'L', 'H02');

INSERT INTO pharmacy VALUES
    ('P01', 'Main Pharmacy', 'H01'),
    ('P02', 'Theatre Pharmacy', 'H01'),
    ('P11', 'Riverside Pharmacy', 'H02');

INSERT INTO pharmacy_counter VALUES
    ('PC01', 'Main Counter', 'P01', 'H01'),
    ('PC02', 'Theatre Counter', 'P02', 'H01'),
    ('PC11', 'Riverside Counter', 'P11', 'H02');

INSERT INTO lab_counter VALUES
    ('C01', 'Lab Counter A', 'H01'),
    ('C02', 'Lab Counter B', 'H01'),
    ('C11', 'Riverside Lab Counter', 'H02');

INSERT INTO medical_store VALUES
    ('MS01', 'Central Medical Store'),
    ('MS02', 'Surgical Supplies Store'),
    ('MS03', 'Cardiac Store'),
    ('MS04', 'Paediatric Store');

INSERT INTO th_medical_store VALUES ('MS01'), ('MS02');

INSERT INTO ns_param (mh_code, ou_code, ph_code, pc_code, ou_labcode, cn_code, tc_needthrate, nsn_idletime) VALUES
    ('H01', 'T01', 'P01', 'PC01', 'L01', 'C01', 'Y', 15),
    ('H01', 'T02', 'P02', 'PC02', 'L02', 'C02', 'N', 10);
