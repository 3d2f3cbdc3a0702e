-- The RightFax database (PostgreSQL dialect), loaded with search_path=rightfax behind the SQL Server
-- stand-in. Stands in for the fax server's own database: only the users and groups that the RightFax
-- COM API stand-in (stubs/RFCOMAPILib) reads and writes, and the columns that the service's own
-- statements update (users.userdidnumber, users.sid, users.routefmt). Names are unquoted (lower-case).

-- A fax group (RFCOMAPILib.Group). notifytype holds NotifyType flags; faxage* are days.
create table groups (
    groupid varchar(256) primary key,
    notifytype integer,
    faxagedeleted integer,
    faxagefailed integer,
    faxageincomplete integer,
    faxagenew integer,
    faxagereceived integer,
    faxagesent integer
);
-- SQL Server's default collation is case-insensitive: one group per ID whatever its case.
create unique index groups_groupid_ci on groups (lower(groupid));

-- A fax user (RFCOMAPILib.User). groupid is the ID of the user's group (User.MemberOfGroup);
-- userdidnumber holds User.DIDNumber; routefmt and webclientimageformat hold UserRouteFormatType
-- values (the service writes routefmt=11 for "neither PDF nor TIFF"); sid is written only by the
-- service (UPDATE users set [SID]=...).
create table users (
    userid varchar(256) primary key,
    username text,
    personalvoicenumber text,
    personalfaxnumber text,
    generalfaxnumber text,
    emailaddress text,
    password text,
    userdidnumber varchar(64),
    routeinfo text,
    routetype integer,
    notifyinfo text,
    notifytype integer,
    defaultfromname text,
    isntauthenticationrequired boolean not null default false,
    groupid varchar(256),
    routefmt integer,
    webclientimageformat integer,
    sid text
);
create unique index users_userid_ci on users (lower(userid));
