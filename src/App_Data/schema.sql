-- Tables of the patient messages screen. Unquoted names: PostgreSQL keeps them in lower case.
CREATE TABLE users (
    US_CODE  varchar(20) PRIMARY KEY,
    USC_NAME varchar(100) NOT NULL
);

CREATE TABLE patients (
    PtNo       varchar(20) PRIMARY KEY,
    PtFullName varchar(200) NOT NULL,
    PtDob      date NOT NULL,
    PtGender   varchar(10) NOT NULL,
    PtMobile   varchar(20),
    PtPhone    varchar(20),
    PtAddress1 varchar(200),
    PtAddress2 varchar(200),
    PtAddress3 varchar(200)
);

-- PMC_STATUS: Y active, N cancelled. PMC_BLOCKREMOVED: A or B when the message lifted an alert or
-- a block, else N.
CREATE TABLE patient_messages (
    PMN_SLNO          serial PRIMARY KEY,
    PT_NO             varchar(20) NOT NULL,
    MH_CODE           varchar(20) NOT NULL,
    PMC_SUBJECT       text NOT NULL,
    PMC_PRIORITY      varchar(1) NOT NULL,
    PMC_STATUS        varchar(1) NOT NULL,
    PMC_SHOWALERT     varchar(1) NOT NULL,
    PMC_BLOCKACTIVITY varchar(1) NOT NULL,
    PMC_BLOCKREMOVED  varchar(1) NOT NULL,
    US_CODE           varchar(20) NOT NULL,
    PMD_DATE          timestamp NOT NULL DEFAULT now(),
    MODI_USERCODE     varchar(20),
    PMD_MODIDATE      timestamp
);

-- The patient's block (PTC_STOP Y) or alert (N) per hospital; PTC_PTMERGE Y marks a merged patient.
CREATE TABLE patient_blocks (
    PTC_PTNO    varchar(20) NOT NULL,
    PTC_MHCODE  varchar(20) NOT NULL,
    PTC_STOP    varchar(1) NOT NULL,
    PTC_DESC    text NOT NULL,
    PTC_PTMERGE varchar(1) NOT NULL,
    PRIMARY KEY (PTC_PTNO, PTC_MHCODE)
);

-- Blocks and alerts lifted: the text they had and what was lifted (A or B).
CREATE TABLE patient_block_history (
    PBH_SLNO    serial PRIMARY KEY,
    PBH_PTNO    varchar(20) NOT NULL,
    PBH_MHCODE  varchar(20) NOT NULL,
    PBH_DESC    text,
    PBH_REMOVED varchar(1) NOT NULL,
    US_CODE     varchar(20) NOT NULL,
    PBH_DATE    timestamp NOT NULL DEFAULT now()
);
