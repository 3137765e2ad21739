-- The tables of the Pending Advance Refund page, for PostgreSQL with the orafce extension (Oracle's TO_DATE).
-- Connections set search_path to oracle, public, pg_catalog (see the connection string in Web.config).
CREATE EXTENSION IF NOT EXISTS orafce;

CREATE TABLE HOSPITALSETTINGS (
    MH_CODE    varchar(10) PRIMARY KEY,
    PTC_PREFIX varchar(5)  NOT NULL DEFAULT '',
    PTN_LENGTH integer     NOT NULL           -- length of a patient number, prefix included
);

CREATE TABLE USERMAST (
    US_CODE  varchar(20) PRIMARY KEY,
    USC_NAME varchar(100) NOT NULL
);

CREATE TABLE USERMENU (
    MH_CODE        varchar(10) NOT NULL,
    US_CODE        varchar(20) NOT NULL REFERENCES USERMAST,
    CMENU_MODULE   varchar(5)  NOT NULL,
    CMENU_UNIQUEID varchar(30) NOT NULL,
    PRIMARY KEY (MH_CODE, US_CODE, CMENU_MODULE, CMENU_UNIQUEID)
);

CREATE TABLE PATIENT (
    PT_NO      varchar(20) PRIMARY KEY,
    PTC_PTNAME varchar(150) NOT NULL
);

CREATE TABLE REFUNDREQMAST (
    RRC_SLNO       serial PRIMARY KEY,
    RFD_DATE       timestamp    NOT NULL DEFAULT now(),
    MH_CODE        varchar(10)  NOT NULL,
    PT_NO          varchar(20)  NOT NULL REFERENCES PATIENT,
    US_CODE        varchar(20)  NOT NULL REFERENCES USERMAST,
    IP_NO          varchar(20),
    AR_NO          varchar(20),
    RFC_TYPE       varchar(10),
    RFC_MODULESLNO varchar(20),
    RFC_BILLTYPE   varchar(10)  NOT NULL DEFAULT '',
    RFC_REMARKS    varchar(250),
    REFPAYMODE     varchar(30),
    RFC_APPROVED   char(1)      NOT NULL DEFAULT 'N',
    RFC_CANCEL     char(1)      NOT NULL DEFAULT 'N',
    OPC_OP         char(1)      NOT NULL DEFAULT 'N',
    OPC_IP         char(1)      NOT NULL DEFAULT 'N',
    OPC_BILL       char(1)      NOT NULL DEFAULT 'N',
    OPC_PHARM      char(1)      NOT NULL DEFAULT 'N'
);
