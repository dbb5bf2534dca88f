-- The SSO database on PostgreSQL. Identifiers stay unquoted so that they fold to lower case.
-- The admin screens' SQL is SQL Server dialect; the two definitions below let it run as written.

-- String concatenation with + ("RoleId + ' - ' + RoleDescription", "Name+UserName like ...").
CREATE FUNCTION text_plus(a text, b text) RETURNS text AS 'SELECT a || b' LANGUAGE sql IMMUTABLE;
CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = text_plus);

-- Bit columns compared with integers ("IsActive = 1", "v.IsTIMSSVendor = 1").
CREATE FUNCTION bool_eq_int(a boolean, b integer) RETURNS boolean AS 'SELECT a = (b <> 0)' LANGUAGE sql IMMUTABLE;
CREATE OPERATOR = (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = bool_eq_int);

CREATE TABLE association (
    id serial PRIMARY KEY,
    name text NOT NULL,
    defaulturl text NOT NULL,
    isdefault boolean NOT NULL DEFAULT false
);

CREATE TABLE vendor (
    id integer PRIMARY KEY,
    name text NOT NULL,
    identifier integer NOT NULL UNIQUE,
    username text NOT NULL UNIQUE,
    password text NOT NULL,
    block text NOT NULL,
    licensekey text,
    licensestartdate timestamp,
    licenseenddate timestamp,
    loginredirecturl text,
    killsessionurl text,
    enablekillsessionurl boolean NOT NULL DEFAULT false,
    addoper text,
    adddate timestamp,
    editoper text,
    editdate timestamp,
    concurrencyid integer NOT NULL DEFAULT 0,
    istimssvendor boolean NOT NULL DEFAULT false,
    isadminvendor boolean NOT NULL DEFAULT false,
    emailaddress text
);

-- The web-service methods a vendor can be granted; name is the method name at the end of its URL.
CREATE TABLE webservice (
    id integer PRIMARY KEY,
    name text NOT NULL UNIQUE
);

CREATE TABLE vendorwebservicesecurity (
    vendorid integer NOT NULL REFERENCES vendor (id) ON DELETE CASCADE,
    webserviceid integer NOT NULL REFERENCES webservice (id),
    grantaccess integer NOT NULL DEFAULT 0,
    addoper text,
    adddate timestamp,
    PRIMARY KEY (vendorid, webserviceid)
);

CREATE TABLE customer (
    id serial PRIMARY KEY,
    username text NOT NULL,
    passwordhash text NOT NULL,
    passwordsalt text NOT NULL,
    email text NOT NULL,
    firstname text,
    lastname text,
    disableaccountflag boolean NOT NULL DEFAULT false,
    changeemailrequired boolean NOT NULL DEFAULT false,
    addoper text,
    adddate timestamp,
    editoper text,
    editdate timestamp
);
CREATE UNIQUE INDEX customer_username ON customer (lower(username));

-- A customer's identifier at a vendor; the TIMSS identifier is the one at the vendor with IsTIMSSVendor.
CREATE TABLE vendorcustomer (
    id serial PRIMARY KEY,
    vendorid integer NOT NULL REFERENCES vendor (id) ON DELETE CASCADE,
    customerid integer NOT NULL REFERENCES customer (id) ON DELETE CASCADE,
    vendorcustomerid text NOT NULL,
    addoper text,
    adddate timestamp,
    UNIQUE (vendorid, customerid)
);

CREATE TABLE ssosession (
    sessionidentifier text PRIMARY KEY,
    customerid integer NOT NULL REFERENCES customer (id) ON DELETE CASCADE,
    rememberme boolean NOT NULL DEFAULT false,
    createdate timestamp NOT NULL,
    expiredate timestamp NOT NULL,
    enddate timestamp
);

-- Single-use customer tokens, each for one session and one vendor.
CREATE TABLE customertoken (
    token text PRIMARY KEY,
    sessionidentifier text NOT NULL REFERENCES ssosession (sessionidentifier) ON DELETE CASCADE,
    vendoridentifier integer NOT NULL,
    used boolean NOT NULL DEFAULT false,
    createdate timestamp NOT NULL
);

CREATE TABLE passwordreset (
    resetidentifier text PRIMARY KEY,
    customerid integer NOT NULL REFERENCES customer (id) ON DELETE CASCADE,
    createdate timestamp NOT NULL,
    used boolean NOT NULL DEFAULT false
);

CREATE TABLE customerlogin (
    id serial PRIMARY KEY,
    customerid integer REFERENCES customer (id) ON DELETE CASCADE,
    username text,
    vendorusername text,
    calledfrom text,
    logindate timestamp NOT NULL,
    successful boolean NOT NULL
);

CREATE TABLE imsrole (
    roleid text PRIMARY KEY,
    roledescription text,
    isactive boolean NOT NULL DEFAULT true,
    iswebenabled boolean NOT NULL DEFAULT false,
    roletablesource text,
    customerkeytemplate text,
    accessleveltype integer,
    accesslevel1criteria text,
    accesslevel2criteria text,
    rolestarttime timestamp,
    addoper text,
    adddate timestamp,
    editoper text,
    editdate timestamp
);

CREATE TABLE imsroledetail (
    roleid text NOT NULL REFERENCES imsrole (roleid) ON DELETE CASCADE,
    updatetype text NOT NULL,
    isactive boolean NOT NULL DEFAULT true,
    sqlcriteria text,
    runinterval integer,
    addoper text,
    adddate timestamp,
    editoper text,
    editdate timestamp,
    PRIMARY KEY (roleid, updatetype)
);

CREATE TABLE imsjobs (
    jobid serial PRIMARY KEY,
    roleid text NOT NULL,
    jobupdatetype text NOT NULL,
    jobprocessstate text,
    jobstatus text,
    jobstarttime timestamp,
    jobendtime timestamp,
    comment text
);

CREATE TABLE imsrolecustomer (
    roleid text NOT NULL REFERENCES imsrole (roleid) ON DELETE CASCADE,
    customerid integer NOT NULL REFERENCES customer (id) ON DELETE CASCADE,
    searchname text,
    manualoverride integer,
    disabled integer,
    addoper text,
    adddate timestamp,
    editoper text,
    editdate timestamp,
    PRIMARY KEY (roleid, customerid)
);

CREATE TABLE logmessage (
    id serial PRIMARY KEY,
    code text NOT NULL,
    message text,
    logdate timestamp NOT NULL
);
