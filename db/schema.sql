-- PCJIMS Drop Box: the court database's tables, in PostgreSQL, as the program's SQL uses them.
-- Stands in for the court's DB2 for i files: schemas GALCRT (court records), GALIMG (imaging),
-- GALGEN (general) and GALQUE (e-filing queue). Names are unquoted (folded to lower case), as the
-- program writes them. Columns are NOT NULL with a default, as DB2 files are. Dates are yyyyMMdd
-- integers and times HHmm integers unless noted.
-- Load into an empty database as a superuser: psql -d pcjims -f db/schema.sql

CREATE SCHEMA galcrt;
CREATE SCHEMA galimg;
CREATE SCHEMA galgen;
CREATE SCHEMA galque;

-- DB2's IfNull (the program's "IfNull(KEYNUM,0)").
CREATE FUNCTION ifnull(anyelement, anyelement) RETURNS anyelement
    LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2)';

-- Counties by NCIC code.
CREATE TABLE galcrt.arycty (
    ctynci      varchar(4)  NOT NULL PRIMARY KEY,
    ctynam      varchar(30) NOT NULL DEFAULT ''
);

-- Judges: name as written on cases and hearings, and the judge's sign-in user.
CREATE TABLE galcrt.aryjdg (
    jdgnam      varchar(30) NOT NULL PRIMARY KEY,
    jdgusr      varchar(10) NOT NULL DEFAULT ''
);

-- The court itself (one row): clerk's name and county name for the file stamp.
CREATE TABLE galcrt.arysft (
    sftclknam   varchar(40) NOT NULL DEFAULT '',
    sftctynam   varchar(30) NOT NULL DEFAULT ''
);

-- Hearings per case litigant; HRGHDT the hearing date.
CREATE TABLE galcrt.hrgdta (
    hrgyer      smallint    NOT NULL,
    hrgtyp      varchar(2)  NOT NULL,
    hrgseq      integer     NOT NULL,
    hrgltp      varchar(2)  NOT NULL,
    hrglit      smallint    NOT NULL,
    hrghdt      integer     NOT NULL DEFAULT 0,
    hrgjdg      varchar(30) NOT NULL DEFAULT ''
);

-- Case master, one row per litigant: civil and all non-criminal cases. MASSUB sub type, MASIMP
-- impounded and MASSUP suppressed flags, MASATY attorney, MASCDT closed and MASFDT filed dates,
-- MASASGJDG assigned judge, MASSA state's attorney (circuit court cases).
CREATE TABLE galcrt.masciv (
    masyer      smallint    NOT NULL,
    mastyp      varchar(2)  NOT NULL,
    masseq      integer     NOT NULL,
    masltp      varchar(2)  NOT NULL,
    maslit      smallint    NOT NULL,
    masnam      varchar(40) NOT NULL DEFAULT '',
    massub      smallint    NOT NULL DEFAULT 0,
    masimp      varchar(1)  NOT NULL DEFAULT 'N',
    massup      varchar(1)  NOT NULL DEFAULT 'N',
    masaty      varchar(40) NOT NULL DEFAULT '',
    mascdt      integer     NOT NULL DEFAULT 0,
    masfdt      integer     NOT NULL DEFAULT 0,
    masasgjdg   varchar(30) NOT NULL DEFAULT '',
    massa       varchar(30) NOT NULL DEFAULT '',
    PRIMARY KEY (masyer, mastyp, masseq, masltp, maslit)
);

-- Case master for criminal and traffic cases taken in by the clerk.
CREATE TABLE galcrt.mascrm (
    masyer      smallint    NOT NULL,
    mastyp      varchar(2)  NOT NULL,
    masseq      integer     NOT NULL,
    masltp      varchar(2)  NOT NULL,
    maslit      smallint    NOT NULL,
    masnam      varchar(40) NOT NULL DEFAULT '',
    massub      smallint    NOT NULL DEFAULT 0,
    masimp      varchar(1)  NOT NULL DEFAULT 'N',
    massup      varchar(1)  NOT NULL DEFAULT 'N',
    masaty      varchar(40) NOT NULL DEFAULT '',
    mascdt      integer     NOT NULL DEFAULT 0,
    masfdt      integer     NOT NULL DEFAULT 0,
    masasgjdg   varchar(30) NOT NULL DEFAULT '',
    PRIMARY KEY (masyer, mastyp, masseq, masltp, maslit)
);

-- Stop dates: STPRTP 'H' marks STPCDT as a court holiday.
CREATE TABLE galcrt.stpdat (
    stprtp      varchar(1)  NOT NULL,
    stpcdt      integer     NOT NULL,
    PRIMARY KEY (stprtp, stpcdt)
);

-- Wills ("W" cases): TESTOR the testator, TESIMGCAS imaged-case flag.
CREATE TABLE galcrt.testat (
    tesyer      smallint    NOT NULL,
    testyp      varchar(2)  NOT NULL,
    tesseq      integer     NOT NULL,
    tesltp      varchar(2)  NOT NULL,
    teslit      smallint    NOT NULL,
    testor      varchar(40) NOT NULL DEFAULT '',
    tesimgcas   varchar(1)  NOT NULL DEFAULT 'N',
    PRIMARY KEY (tesyer, testyp, tesseq, tesltp, teslit)
);

-- Filing codes: EVTCOD docket event, SECURE security code, RSENTRY record sheet text, KEYWORDS
-- lower-case words separated by "/", CASETYPES case types separated by ",", EFILECODE > 0 when
-- e-filing may use it.
CREATE TABLE galimg.imgfilecodes (
    imgfcid     integer     NOT NULL PRIMARY KEY,
    fcdesc      varchar(60) NOT NULL DEFAULT '',
    evtcod      integer     NOT NULL DEFAULT 0,
    secure      varchar(1)  NOT NULL DEFAULT 'N',
    rsentry     varchar(60) NOT NULL DEFAULT '',
    keywords    varchar(200) NOT NULL DEFAULT '',
    casetypes   varchar(200) NOT NULL DEFAULT '',
    activeflg   varchar(1)  NOT NULL DEFAULT 'Y',
    efilecode   integer     NOT NULL DEFAULT 0
);

-- Form IDs per office (GRPID) for a filing code.
CREATE TABLE galimg.imgformids (
    formid      varchar(30) NOT NULL,
    grpid       varchar(20) NOT NULL,
    imgfcid     integer     NOT NULL,
    formname    varchar(60) NOT NULL DEFAULT ''
);

-- Signature-queue document locks. LOCKDATE is an eight-digit yyyyMMdd string.
CREATE TABLE galimg.imgdblck (
    docpath     varchar(260) NOT NULL,
    userid      varchar(30) NOT NULL,
    lockdate    char(8)     NOT NULL,
    locktime    smallint    NOT NULL DEFAULT 0
);

-- Named counters.
CREATE TABLE galgen.genseq (
    seqdsc      varchar(20) NOT NULL PRIMARY KEY,
    seqnum      integer     NOT NULL DEFAULT 0
);

-- Stored signatures: SIGIMG the encrypted image.
CREATE TABLE galgen.gensig (
    sigusr      varchar(30) NOT NULL PRIMARY KEY,
    sigimg      bytea       NOT NULL
);

-- The e-filing queue. SBMXML the submission's XML.
CREATE TABLE galque.submit (
    sbmkey      integer     NOT NULL PRIMARY KEY,
    sbmreqtyp   integer     NOT NULL DEFAULT 0,
    sbmsrc      integer     NOT NULL DEFAULT 0,
    sbmsts      integer     NOT NULL DEFAULT 0,
    sbmusr      varchar(30) NOT NULL DEFAULT '',
    sbmdat      integer     NOT NULL DEFAULT 0,
    sbmtim      integer     NOT NULL DEFAULT 0,
    sbmyer      smallint    NOT NULL DEFAULT 0,
    sbmtyp      varchar(2)  NOT NULL DEFAULT '',
    sbmseq      integer     NOT NULL DEFAULT 0,
    sbmltp      varchar(2)  NOT NULL DEFAULT '',
    sbmlit      smallint    NOT NULL DEFAULT 0,
    sbmmsg      varchar(256) NOT NULL DEFAULT '',
    sbmxml      text        NOT NULL DEFAULT '',
    sbmres      integer     NOT NULL DEFAULT 0,
    sbmrtnmsg   varchar(256) NOT NULL DEFAULT '',
    sbmrtnxml   text        NOT NULL DEFAULT '',
    sbmasgusr   varchar(30) NOT NULL DEFAULT '',
    sbmduedat   integer     NOT NULL DEFAULT 0,
    sbmresdat   integer     NOT NULL DEFAULT 0,
    sbmparkey   integer     NOT NULL DEFAULT 0,
    sbmhrgdts   integer     NOT NULL DEFAULT 0,
    sbmhrgtms   integer     NOT NULL DEFAULT 0,
    sbmacvflg   varchar(1)  NOT NULL DEFAULT 'N',
    sbmacvdat   integer     NOT NULL DEFAULT 0,
    sbmchgusr   varchar(30) NOT NULL DEFAULT '',
    sbmchgdat   integer     NOT NULL DEFAULT 0,
    sbmchgtim   integer     NOT NULL DEFAULT 0
);

-- The single-row counter that hands out SBMKEY (KEYNUM may be NULL: the program reads it with IfNull).
CREATE TABLE galque.submitkey (
    keynum      integer
);

-- Rows the program needs in order to run.
INSERT INTO galgen.genseq (seqdsc, seqnum) VALUES ('EDOCID', 0);
INSERT INTO galque.submitkey (keynum) VALUES (0);

-- Lets a signed-in user change their own password (Technical > Other > Change Password).
CREATE FUNCTION galgen.setpassword(text) RETURNS void LANGUAGE plpgsql AS
$$BEGIN EXECUTE format('ALTER ROLE %I PASSWORD %L', session_user, $1); END$$;

-- Sign-in users are roles in pcjims_user. Submission files as YOUR_DB_USER.
CREATE ROLE pcjims_user NOLOGIN;
GRANT USAGE ON SCHEMA galcrt, galimg, galgen, galque TO pcjims_user;
GRANT SELECT, INSERT, UPDATE, DELETE ON ALL TABLES IN SCHEMA galcrt, galimg, galgen, galque TO pcjims_user;
CREATE ROLE "YOUR_DB_USER" LOGIN PASSWORD 'YOUR_DB_PASSWORD' IN ROLE pcjims_user;
