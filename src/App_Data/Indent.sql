-- The indent module's schema and master rows; safe to load twice.
CREATE TABLE IF NOT EXISTS outlet (
    ouc_code varchar(10) PRIMARY KEY,
    ouc_hocode varchar(10) NOT NULL,
    ouc_desc varchar(100) NOT NULL
);
CREATE TABLE IF NOT EXISTS store (
    st_code varchar(10) PRIMARY KEY,
    psc_desc varchar(100) NOT NULL,
    st_type varchar(2) NOT NULL -- ST store, PH pharmacy
);
CREATE TABLE IF NOT EXISTS store_requisition (
    src_slno serial PRIMARY KEY,
    sr_no integer NOT NULL,
    srd_date date NOT NULL,
    st_code varchar(10) NOT NULL REFERENCES store,
    src_hocode varchar(10) NOT NULL,
    ouc_code varchar(10) NOT NULL REFERENCES outlet,
    src_request varchar(100),
    us_code varchar(20) NOT NULL,
    srd_priority varchar(4) NOT NULL CHECK (srd_priority IN ('High', 'Low')),
    src_status char(1) NOT NULL DEFAULT 'P' -- P pending
);
INSERT INTO outlet VALUES ('OU01', 'HO01', 'main outlet') ON CONFLICT DO NOTHING;
INSERT INTO store VALUES ('ST01', 'general store', 'ST'), ('ST02', 'linen store', 'ST'), ('PH01', 'main pharmacy', 'PH')
    ON CONFLICT DO NOTHING;
