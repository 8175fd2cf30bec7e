-- Stand-in for the RMS Store Operations database (Microsoft SQL Server in a real store): the RMS tables
-- the connector and the RMS POS stand-in read and write, on PostgreSQL. Names are unquoted, so
-- PostgreSQL keeps them in lower case; the connector's SQL Server names ([b_OrderData], Customer, ...)
-- reach them through the framework stand-in's DataAccess. The connector's own tables and columns
-- (b_version, b_device, b_orderdata, lorlaVel ids) are not here: DataConnector.UpdateDatabase adds them.
DROP TABLE IF EXISTS custombutton, customer, shipto, item, tender, cashier, reasoncode, "transaction",
    transactionentry, tenderentry, shipping, b_version, b_device, b_orderdata CASCADE;

-- Custom buttons of the POS screen: RMS creates the object named by Command (or opens the URL).
CREATE TABLE custombutton (
    id             serial PRIMARY KEY,
    sequencenumber integer NOT NULL DEFAULT 0,
    type           integer NOT NULL DEFAULT 1,
    command        varchar(255) NOT NULL,
    caption        varchar(50) NOT NULL DEFAULT '',
    picture        varchar(255) NOT NULL DEFAULT ''
);

CREATE TABLE customer (
    id            serial PRIMARY KEY,
    accountnumber varchar(20) NOT NULL UNIQUE,
    firstname     varchar(30) NOT NULL DEFAULT '',
    lastname      varchar(50) NOT NULL DEFAULT '',
    company       varchar(50) NOT NULL DEFAULT '',
    address       varchar(50) NOT NULL DEFAULT '',
    address2      varchar(50) NOT NULL DEFAULT '',
    city          varchar(50) NOT NULL DEFAULT '',
    state         varchar(20) NOT NULL DEFAULT '',
    zip           varchar(15) NOT NULL DEFAULT '',
    country       varchar(20) NOT NULL DEFAULT '',
    phonenumber   varchar(30) NOT NULL DEFAULT '',
    emailaddress  varchar(255) NOT NULL DEFAULT ''
);

-- Ship-to addresses of customers.
CREATE TABLE shipto (
    id         serial PRIMARY KEY,
    customerid integer NOT NULL REFERENCES customer(id),
    name       varchar(50) NOT NULL DEFAULT '',
    company    varchar(50) NOT NULL DEFAULT '',
    address    varchar(50) NOT NULL DEFAULT '',
    address2   varchar(50) NOT NULL DEFAULT '',
    city       varchar(50) NOT NULL DEFAULT '',
    state      varchar(20) NOT NULL DEFAULT '',
    zip        varchar(15) NOT NULL DEFAULT '',
    country    varchar(20) NOT NULL DEFAULT ''
);

CREATE TABLE item (
    id             serial PRIMARY KEY,
    itemlookupcode varchar(25) NOT NULL UNIQUE,
    description    varchar(30) NOT NULL DEFAULT '',
    price          numeric(19,4) NOT NULL DEFAULT 0,
    taxable        boolean NOT NULL DEFAULT true
);

CREATE TABLE tender (
    id          serial PRIMARY KEY,
    description varchar(25) NOT NULL,
    code        varchar(10) NOT NULL DEFAULT ''
);

CREATE TABLE cashier (
    id     serial PRIMARY KEY,
    number varchar(9) NOT NULL UNIQUE,
    name   varchar(50) NOT NULL DEFAULT ''
);

CREATE TABLE reasoncode (
    id          serial PRIMARY KEY,
    code        varchar(17) NOT NULL,
    description varchar(30) NOT NULL DEFAULT '',
    type        integer NOT NULL DEFAULT 0
);

-- Closed transactions, written by the POS at tender end.
CREATE TABLE "transaction" (
    transactionnumber serial PRIMARY KEY,
    customerid        integer NOT NULL DEFAULT 0,
    cashierid         integer NOT NULL DEFAULT 0,
    total             numeric(19,4) NOT NULL DEFAULT 0,
    salestax          numeric(19,4) NOT NULL DEFAULT 0,
    "time"            timestamp NOT NULL DEFAULT now(),
    recallid          integer NOT NULL DEFAULT 0,
    recalltype        integer NOT NULL DEFAULT 0,
    comment           varchar(255) NOT NULL DEFAULT '',
    referencenumber   varchar(50) NOT NULL DEFAULT ''
);

CREATE TABLE transactionentry (
    id                serial PRIMARY KEY,
    transactionnumber integer NOT NULL REFERENCES "transaction"(transactionnumber),
    itemid            integer NOT NULL REFERENCES item(id),
    price             numeric(19,4) NOT NULL DEFAULT 0,
    fullprice         numeric(19,4) NOT NULL DEFAULT 0,
    quantity          numeric(19,4) NOT NULL DEFAULT 0,
    comment           varchar(255) NOT NULL DEFAULT ''
);

CREATE TABLE tenderentry (
    id                serial PRIMARY KEY,
    transactionnumber integer NOT NULL REFERENCES "transaction"(transactionnumber),
    tenderid          integer NOT NULL REFERENCES tender(id),
    description       varchar(25) NOT NULL DEFAULT '',
    amount            numeric(19,4) NOT NULL DEFAULT 0
);

-- Shipping charges of transactions.
CREATE TABLE shipping (
    id                serial PRIMARY KEY,
    transactionnumber integer NOT NULL,
    shiptoid          integer NOT NULL DEFAULT 0,
    charge            numeric(19,4) NOT NULL DEFAULT 0
);
